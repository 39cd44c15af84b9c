''' <summary>
''' Entry point: creates a Game and runs it until it exits.
''' </summary>
Module Program
	Sub Main()
		Call New Game().Run()
	End Sub
End Module
