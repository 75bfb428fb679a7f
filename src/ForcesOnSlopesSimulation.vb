''' <summary>
''' Models a block sliding from rest down a slope towards a wall, and draws it. ResetVariables must
''' follow any input change. It fits the slope within 480 by 614 px, sets the pixels-per-metre Scale
''' from the slope length and the wall distance, and derives acceleration from mass, gravity, angle
''' and friction. While Enabled, Update advances time in microsecond steps using displacement ½at²,
''' and sets Finished at the wall. DrawScene renders that state full size on the main screen, or at
''' half size into a preview image.
''' </summary>
Public Class ForcesOnSlopesSimulation
    Inherits BaseScreen

    Public Mode As SimulationMode
    Public Finished As Boolean
    Public Visible As Boolean
    Public Scale As Double
    Dim Size As Size
    Dim CritAngle As Single

    'Variables
    Public g As Double
    Public T As Double
    Public Tmicros As Integer
    Public TTimer As DateTime
    Public Enabled As Boolean

    Public Mass, Acceleration, Velocity, SlopeAngle, Displacement, Friction As Single
    Public WallPosition, WallHeight As Single
    Public SlopeX, SlopeY, SlopeLength, SlopeDistance As Single

    Public Sub New()
        Location = New Point(274, 103)
        Size = New Size(686, 617)
        g = 9.8
        ' Above this angle a slope 480 px wide would be taller than 614 px.
        CritAngle = Main.Deg(Math.Atan(614 / 480))
        Visible = True
        WallHeight = 60
        Mass = 2
        SlopeDistance = 10
        Friction = 3
        SlopeAngle = 30
        ResetVariables()
    End Sub
    Public Sub ResetVariables()
        If SlopeAngle <= CritAngle Then
            SlopeX = 480
            ' At the default 30, SlopeY ≈ 277.1 and SlopeLength ≈ 554.3; above CritAngle, an angle
            ' of 60 gives SlopeX = 614 / tan 60 ≈ 354.5.
            SlopeY = SlopeX * Math.Tan(Main.Rad(SlopeAngle))
        Else
            SlopeY = 614
            SlopeX = 614 / Math.Tan(Main.Rad(SlopeAngle))
        End If
        SlopeLength = Math.Sqrt((SlopeX ^ 2) + (SlopeY ^ 2)) 'Pythagoras's Theorem

        ' SlopeDistance metres must span 0.8 of the slope less 60 px; the defaults give (443.4 −
        ' 60) / 10 ≈ 38.3 px per metre.
        Scale = ((0.8 * SlopeLength) - 60) / SlopeDistance
        ' Capping friction at the downslope weight keeps acceleration from going negative; at the
        ' cap it is 0 and the block stays put. With the defaults, 2 × 9.8 × sin 30 = 9.8, so
        ' Acceleration = (9.8 − 3) / 2 = 3.4.
        If Friction > Mass * g * Math.Sin(Main.Rad(SlopeAngle)) Then Friction = Mass * g * Math.Sin(Main.Rad(SlopeAngle))
        Acceleration = ((Mass * g * Math.Sin(Main.Rad(SlopeAngle))) - Friction) / (Mass)
        Friction = (Mass * g * Math.Sin(Main.Rad(SlopeAngle))) - (Mass * Acceleration)
        Displacement = 0
        Velocity = 0
        Tmicros = 0
        T = 0
    End Sub


    Public Sub SetTestVariables(ByVal InputMass As Single, ByVal InputDistanceToWall As Single, ByVal InputFriction As Single, ByVal InputSlopeAngle As Single)
        Mass = InputMass
        SlopeDistance = InputDistanceToWall
        Friction = InputFriction
        SlopeAngle = InputSlopeAngle

        ResetVariables()
    End Sub

    Public Function Metres(ByVal Pixels As Double) As Double
        Return Pixels / Scale
    End Function

    Public Function Pixels(ByVal Metres As Double) As Double
        Return Metres * Scale
    End Function

    Public Overrides Sub Update()
        If Enabled Then
            ' Each tick, at least 25 ms apart, runs 10000 one-microsecond steps, advancing T by
            ' 0.01 s.
            If (Now - TTimer).TotalMilliseconds > 25 Then

                TTimer = Now
                For i As Integer = 1 To 10000
                    ' Closed form from rest, so no error builds up across steps; at a = 3.4 the 10
                    ' m wall is reached at T = √(20 / 3.4) ≈ 2.43 s.
                    Dim W As Single = (0.5 * Acceleration * T ^ 2)
                    Velocity = Acceleration * T
                    If Velocity > 0 Then
                        If W >= SlopeDistance Then
                            Velocity = 0
                            Displacement = SlopeDistance
                            ' With Acceleration zeroed, later steps give Velocity 0 and skip this
                            ' branch, so the block stays at the wall while T keeps counting.
                            Acceleration = 0
                            Finished = True
                        Else
                            Displacement = W
                        End If
                    End If

                    Tmicros = Tmicros + 1
                    T = Tmicros / 1000000
                Next

            End If
        End If
    End Sub

    Public Overrides Sub Draw()
        DrawScene(Main.GFX, Location, 1)
    End Sub

    Public Sub DrawToCustomImage(ByRef BMP As Image)
        Dim G As Graphics = Graphics.FromImage(BMP)
        DrawScene(G, New Point(0, 0), 0.5)
        G.Dispose()
    End Sub

    ''' <summary>
    ''' The slope's foot is at the bottom right of the area, and the block and the wall are drawn
    ''' along its surface. Along the slope from its top, the 40 px block starts a tenth of the way
    ''' down and the 20 px wall stands Pixels(SlopeDistance) beyond the block's front, which the
    ''' 60 px that ResetVariables takes off the Scale leaves room for.
    ''' </summary>
    Private Sub DrawScene(ByVal GFX As Graphics, ByVal Origin As Point, ByVal Zoom As Single)
        Dim SlopeLeft As Single = (Size.Width - SlopeX) / 2
        Dim BlockPosition As Single = 0.1 * SlopeLength + Pixels(Displacement)
        ' The wall's far face lands at 0.9 of the slope: at 30, 55.4 + 40 + 383.4 = 478.8, plus
        ' the wall's 20 gives 498.8 of 554.3.
        WallPosition = 0.1 * SlopeLength + 40 + Pixels(SlopeDistance)

        GFX.TranslateTransform(Origin.X, Origin.Y)
        GFX.ScaleTransform(Zoom, Zoom)
        GFX.FillRectangle(Brushes.LightSkyBlue, 0, 0, Size.Width, Size.Height)
        GFX.FillPolygon(Brushes.ForestGreen, {New PointF(SlopeLeft, Size.Height - SlopeY), New PointF(SlopeLeft, Size.Height), New PointF(SlopeLeft + SlopeX, Size.Height)})

        GFX.TranslateTransform(SlopeLeft, Size.Height - SlopeY)
        ' Rotating about the slope's top vertex runs the x axis down the surface, so rectangles
        ' drawn at negative y rest on it.
        GFX.RotateTransform(SlopeAngle)
        GFX.FillRectangle(Brushes.Gray, WallPosition, -WallHeight, 20, WallHeight)
        GFX.FillRectangle(Brushes.DimGray, BlockPosition, -40, 40, 40)
        GFX.DrawString(Mass & "kg", Main.Arial_8, Brushes.White, BlockPosition + 2, -38)
        GFX.ResetTransform()
    End Sub
End Class
