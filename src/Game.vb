Imports Microsoft.Xna.Framework
Imports Microsoft.Xna.Framework.Audio
Imports Microsoft.Xna.Framework.Content
Imports Microsoft.Xna.Framework.GamerServices
Imports Microsoft.Xna.Framework.Graphics
Imports Microsoft.Xna.Framework.Input
Imports Microsoft.Xna.Framework.Media

''' <summary>
''' This is the main type for your game
''' </summary>
Public Class Game
	Inherits Microsoft.Xna.Framework.Game
	Private graphics As GraphicsDeviceManager
	Private SpriteBatch As SpriteBatch

	Dim rocket As Texture2D
	Dim position As New Vector2()
	Dim position2 As New Vector2()

	Public Sub New()
		graphics = New GraphicsDeviceManager(Me)
		Content.RootDirectory = "Content"
	End Sub

	Protected Overrides Sub LoadContent()
		SpriteBatch = New SpriteBatch(GraphicsDevice)
		rocket = Content.Load(Of Texture2D)("rocket")
		font = Content.Load(Of SpriteFont)("font")
		position = New Vector2(200, 240)
		position2 = New Vector2(600, 240)
	End Sub

	''' <summary>
	''' Allows the game to perform any initialization it needs to before starting to run.
	''' This is where it can query for any required services and load any non-graphic
	''' related content.  Calling MyBase.Initialize will enumerate through any components
	''' and initialize them as well.
	''' </summary>
	Protected Overrides Sub Initialize()

		MyBase.Initialize()
	End Sub

	''' <summary>
	''' UnloadContent will be called once per game and is the place to unload
	''' all content.
	''' </summary>
	Protected Overrides Sub UnloadContent()
		MyBase.UnloadContent()
	End Sub

	Dim rotation As Single

	Private Sub Move(ByVal speed_ As Single)
		' And evaluates both sides, so rocket must be loaded even when speed_ is zero or negative.
		' Each edge test blocks only forward motion toward that edge, so the rocket can still leave an
		' edge by turning away from it or by backing off with a negative speed.
		If (speed_ > 0) And (Math.Cos(rotation) > 0) And (position.X + rocket.Width >= GraphicsDevice.Viewport.Width) Then
			Return
		End If

		If (speed_ > 0) And (Math.Sin(rotation) > 0) And (position.Y + rocket.Height >= GraphicsDevice.Viewport.Height) Then
			Return
		End If

		If (speed_ > 0) And (Math.Cos(rotation) < 0) And (position.X - rocket.Width <= 0) Then
			Return
		End If

		If (speed_ > 0) And (Math.Sin(rotation) < 0) And (position.Y - rocket.Height <= 0) Then
			Return
		End If

		' Rotation is in radians with 0 pointing right; rotation 0 and speed 3 moves position by
		' (3, 0).
		Dim moveDirection As New Vector2(CSng(Math.Cos(rotation)), CSng(Math.Sin(rotation)))
		moveDirection.Normalize()


		position += moveDirection * speed_
	End Sub
	Dim dummyTexture As Texture2D
	Dim font As SpriteFont
	Dim scale As Single
	Dim origin As Vector2
	Dim leftTop As Vector2
	Dim rightTop As Vector2
	Dim leftBottom As Vector2
	Dim rightBottom As Vector2

	''' <summary>
	''' Rotates source about target by radians. On screen, where Y grows downward, positive angles
	''' turn clockwise. Example: source (2,1), target (1,1), Pi/2 gives (1,2).
	''' </summary>
	Public Shared Function RotateAround(source As Vector2, target As Vector2, radians As Single) As Vector2
		Dim delta As Vector2 = source - target
		Dim newX As Single = CSng(((delta.X) * Math.Cos(radians) - delta.Y * Math.Sin(radians)))
		Dim newY As Single = CSng(((delta.X) * Math.Sin(radians) + delta.Y * Math.Cos(radians)))
		Return target + New Vector2(newX, newY)
	End Function

	Dim r As List(Of Vector2)
	Dim r2 As List(Of Vector2)

	''' <summary>
	''' True when the convex polygons a and b, corners in order, overlap: no edge normal of either
	''' separates them.
	''' </summary>
	Public Shared Function Collide(a As List(Of Vector2), b As List(Of Vector2)) As Boolean
		For Each polygon In {a, b}
			For i = 0 To polygon.Count - 1
				Dim edge As Vector2 = polygon((i + 1) Mod polygon.Count) - polygon(i)
				Dim normal As New Vector2(-edge.Y, edge.X)
				If a.Max(Function(p) Vector2.Dot(p, normal)) < b.Min(Function(p) Vector2.Dot(p, normal)) OrElse
					b.Max(Function(p) Vector2.Dot(p, normal)) < a.Min(Function(p) Vector2.Dot(p, normal)) Then Return False
			Next
		Next
		Return True
	End Function

	Protected Overrides Sub Update(ByVal gameTime As GameTime)
		Dim state As KeyboardState = Keyboard.GetState()
		If state.IsKeyDown(Keys.Left) Then rotation -= 0.05F
		If state.IsKeyDown(Keys.Right) Then rotation += 0.05F
		If state.IsKeyDown(Keys.Up) Then Move(3)
		If state.IsKeyDown(Keys.Down) Then Move(-3)

		origin = New Vector2(CSng(rocket.Width / 2), CSng(rocket.Height / 2))
		leftTop = -origin
		rightTop = New Vector2(origin.X, -origin.Y)
		rightBottom = origin
		leftBottom = New Vector2(-origin.X, origin.Y)
		r = New List(Of Vector2)
		r2 = New List(Of Vector2)
		For Each corner In {leftTop, rightTop, rightBottom, leftBottom}
			r.Add(RotateAround(position + corner, position, rotation))
			r2.Add(position2 + corner)
		Next
		msg = Collide(r, r2).ToString
		MyBase.Update(gameTime)
	End Sub

	Dim msg As String
	Dim msg2 As String
	''' <summary>
	''' This is called when the game should draw itself.
	''' </summary>
	''' <param name="gameTime">Provides a snapshot of timing values.</param>
	Protected Overrides Sub Draw(ByVal gameTime As GameTime)
		GraphicsDevice.Clear(Color.CornflowerBlue)

		SpriteBatch.Begin()

		' Pivot at the sprite centre, so position marks the centre and rotation turns in place.
		Dim origin As New Vector2(CSng(rocket.Width / 2), CSng(rocket.Height / 2))


		SpriteBatch.Draw(rocket, position, Nothing, Color.White, rotation, origin, 1.0F, SpriteEffects.None, 1)
		SpriteBatch.Draw(rocket, position2, Nothing, Color.White, 0, origin, 1.0F, SpriteEffects.None, 1)

		' Shown in degrees; rotation itself stays in radians.
		SpriteBatch.DrawString(font, "angle:" + MathHelper.ToDegrees(rotation).ToString, New Vector2(100, 100), Color.White)
		SpriteBatch.DrawString(font, "collision :" + msg, New Vector2(100, 120), Color.White)

		SpriteBatch.End()
		MyBase.Draw(gameTime)
	End Sub
End Class
