''' <summary>
''' xUnit tests drive Game one frame at a time and reach its private instance fields and its Move
''' method through reflection, so the field names used here must match exactly. They check that a
''' frame loads the rocket and font, that RotateAround turns clockwise in screen coordinates, that
''' Move blocks only forward motion at the edge, and that the collision message follows placement.
''' </summary>
Public Class GameTests
	Const Flags = BindingFlags.NonPublic Or BindingFlags.Instance

	Shared Function GetValue(game As Game, name As String) As Object
		Return GetType(Game).GetField(name, Flags).GetValue(game)
	End Function

	Shared Sub SetValue(game As Game, name As String, value As Object)
		GetType(Game).GetField(name, Flags).SetValue(game, value)
	End Sub

	<Fact>
	Sub RunsOneFrame()
		Using game As New Game()
			game.RunOneFrame()
			Assert.NotNull(GetValue(game, "rocket"))
			Assert.NotNull(GetValue(game, "font"))
		End Using
	End Sub

	<Fact>
	Sub RotateAroundTurnsClockwiseOnScreen()
		' Turning (2,1) a quarter turn around (1,1) lands on (1,2), which is clockwise when y
		' grows downward.
		Assert.InRange(Vector2.Distance(New Vector2(1, 2), Game.RotateAround(New Vector2(2, 1), New Vector2(1, 1), MathHelper.PiOver2)), 0, 0.0001F)
	End Sub

	<Fact>
	Sub MoveGoesAlongHeadingAndStopsOnlyForwardAtEdges()
		Using game As New Game()
			game.RunOneFrame()
			Dim move = GetType(Game).GetMethod("Move", Flags)
			move.Invoke(game, {3.0F})
			Assert.Equal(New Vector2(203, 240), GetValue(game, "position"))
			SetValue(game, "position", New Vector2(740, 240))
			move.Invoke(game, {3.0F})
			' At x 740, forward motion is blocked, while backing up still moves the rocket.
			Assert.Equal(New Vector2(740, 240), GetValue(game, "position"))
			move.Invoke(game, {-3.0F})
			Assert.Equal(New Vector2(737, 240), GetValue(game, "position"))
			SetValue(game, "rotation", MathHelper.Pi)
			move.Invoke(game, {3.0F})
			Assert.Equal(New Vector2(734, 240), GetValue(game, "position"))
		End Using
	End Sub

	<Fact>
	Sub ShowsWhetherRocketsCollide()
		Using game As New Game()
			game.RunOneFrame()
			' The other rocket stays at (600, 240); the turned one's bounding box overlaps it, the rocket doesn't.
			For Each placing In {(200, 240, 0F, "False"), (560, 240, 0F, "True"), (540, 284, MathHelper.PiOver4, "False")}
				SetValue(game, "position", New Vector2(placing.Item1, placing.Item2))
				SetValue(game, "rotation", placing.Item3)
				game.RunOneFrame()
				Assert.Equal(placing.Item4, CStr(GetValue(game, "msg")))
			Next
		End Using
	End Sub
End Class
