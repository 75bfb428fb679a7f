' Animates a projectile fired at a wall that has a gap, in a scene scaled from metres to pixels.
' SetTestVariables sets the scale, the wall gap and the firing values, then calls ResetVariables.
' Update, while Enabled, recomputes the ball's position in closed form from elapsed simulated time
' T. It clamps the ball at the screen edges and at the wall, flags when it leaves the top of the
' view, and sets Finished when it comes back to the ground. Draw renders the scene at full size,
' and DrawToCustomImage renders it at half size onto a bitmap.
Option Explicit On

Partial Public Class ProjectileMotionSimulation
Inherits BaseScreen

    Public Mode As SimulationMode
    Public Finished As Boolean
    Public Visible As Boolean
    ''' <summary>
    ''' Pixels per metre, shared by Metres and Pixels.
    ''' </summary>
    Public Scale As Double

    Dim Size As Size
    Dim GroundY As Integer
    Dim BallRadius As Integer
    Public BallMass As Integer
    Public BallV As PointF
    Public BallF As PointF
    Public InitialBallS As PointF
    Public BallS As PointF
    Public BallAngle As Double
    Public BallSpeed As Double
    Dim BallOutOfTop As Boolean
    Dim AmountOutOfTop As Decimal
    Public g As Double

    Public T As Double
    Public Tmicros As Integer
    Public TTimer As DateTime
    Public Enabled As Boolean

    Dim WallX As Integer
    Dim WallWidth As Integer
    Public WallY1 As Double
    Public WallY2 As Double

    Dim BallOffset As Point

    Public FiringAngle As Single
    Public FiringV As PointF
    Public FiringSpeed As Single

    Sub SetTestVariables(ByVal InputWallHeight As Integer, ByVal InputWallGap As Integer, ByVal InputFiringSpeed As Single, ByVal InputFiringAngle As Single, ByVal InputGroundDistance As Single)
        ' The ground distance spans 550 px, e.g. 11 m gives Scale 50.
        Scale = 550 / InputGroundDistance
        ' Wall edges are screen y values measured up from 500. With Scale 50, height 2 and gap 1
        ' give WallY2 = 400 and WallY1 = 350.
        WallY2 = 500 - Pixels(InputWallHeight)
        WallY1 = 500 - Pixels(InputWallHeight + InputWallGap)
        FiringSpeed = InputFiringSpeed
        FiringAngle = InputFiringAngle

        ' Called last so the reset sees the new scale and firing values.
        ResetVariables()
    End Sub

    Function Metres(ByVal Pixels As Double) As Double
        Metres = Pixels / Scale
    End Function

    Function Pixels(ByVal Metres As Double) As Double
        Pixels = Metres * Scale
    End Function

    Public Overrides Sub Update()
        If Enabled = True Then
            Dim TimeElapsed As TimeSpan = Now - TTimer
            ' Runs at most one batch per 25 ms of wall-clock time.
            If TimeElapsed.TotalMilliseconds > 25 Then
                TTimer = Now
                Dim TempX As Double
                Dim TempY As Double
                ' Each batch makes 10,000 steps of 1 µs, advancing T by 0.01 s.
                For I = 1 To 10000
                    ' Positions come straight from s = ut + ½gt² at the current T, so no error
                    ' builds up from step to step.
                    TempX = InitialBallS.X + Pixels((FiringV.X * T))
                    TempY = InitialBallS.Y + Pixels((FiringV.Y * T) + (0.5 * g * Math.Pow(T, 2)))
                    ' BallV.Y is recomputed on every step, so zeroing it below only skips the Y
                    ' update within that step.
                    BallV.Y = FiringV.Y + (g * T)
                    ' BallV.X is only ever zeroed here, never restored, so once the ball hits an
                    ' edge or the wall its X stays fixed.
                    If Math.Abs(BallV.X) > 0 Then
                        ' A wall hit needs the ball to cross WallX during this step while its
                        ' screen height lies outside the band between WallY1 and WallY2.
                        If TempX < 0 Or (BallS.X <= WallX And TempX >= WallX And (GroundY - TempY <= WallY1 Or GroundY - TempY >= WallY2)) Or TempX > Size.Width - BallRadius Then
                            If TempX < 0 Then
                                BallS.X = 0
                                BallV.X = 0
                            ElseIf TempX >= Size.Width - BallRadius Then
                                BallS.X = Size.Width - BallRadius
                                BallV.X = 0
                            ElseIf TempX > WallX Then
                                BallS.X = WallX
                                BallV.X = 0
                            End If
                        Else
                            BallS.X = TempX
                        End If
                    End If
                    If Math.Abs(BallV.Y) > 0 Then
                        If TempY < 0 Or TempY > GroundY - 2 * BallRadius Then
                            ' Above the view, the ball is pinned at the top and the overshoot is
                            ' kept in metres, to two places, for the label.
                            If TempY > GroundY - 2 * BallRadius Then
                                BallOutOfTop = True
                                AmountOutOfTop = Math.Round(Metres(TempY - (GroundY - 2 * BallRadius)), 2)
                                BallS.Y = GroundY - 2 * BallRadius
                                BallV.Y = 0
                            ElseIf TempY < 0 Then
                                BallS.Y = 0
                                BallV.Y = 0
                                BallV.X = 0
                                Finished = True
                            End If
                        Else
                            BallS.Y = TempY
                            BallOutOfTop = False
                        End If
                    End If

                    Tmicros += 1
                    T = Tmicros / 1000000
                Next
            End If
        End If
    End Sub

    Public Overrides Sub Draw()
        ' Draw Ground
        Main.GFX.FillRectangle(Brushes.LightSkyBlue, Location.X, Location.Y, Size.Width, GroundY)
        Main.GFX.FillRectangle(Brushes.ForestGreen, Location.X, Location.Y + GroundY, Size.Width, Size.Height - GroundY)

        ' Draw Wall
        Main.GFX.FillRectangle(Brushes.Gray, Location.X + WallX + BallRadius, Location.Y, WallWidth, CType(WallY1, Int32) - BallRadius)
        Main.GFX.FillRectangle(Brushes.Gray, Location.X + WallX + BallRadius, Location.Y + CType(WallY2, Int32) + BallRadius, WallWidth, GroundY - CType(WallY2, Int32) - BallRadius)

        ' Draw Ball
        If BallOutOfTop = True Then
            Main.GFX.FillEllipse(New SolidBrush(Color.FromArgb(50, Color.Black)), Location.X + BallS.X - BallRadius, Location.Y + GroundY - BallS.Y - 2 * BallRadius, 2 * BallRadius, 2 * BallRadius)
            Main.GFX.DrawLine(New Pen(Brushes.Red, 3), Location.X + BallS.X, Location.Y + (3 * BallRadius) + (2 * BallRadius), Location.X + BallS.X, Location.Y + (2 * BallRadius))
            Main.GFX.DrawLine(New Pen(Brushes.Red, 3), Location.X + BallS.X - BallRadius, Location.Y + BallRadius + (2 * BallRadius), Location.X + BallS.X, Location.Y + (2 * BallRadius))
            Main.GFX.DrawLine(New Pen(Brushes.Red, 3), Location.X + BallS.X + BallRadius, Location.Y + BallRadius + (2 * BallRadius), Location.X + BallS.X, Location.Y + (2 * BallRadius))
            Main.GFX.DrawString(AmountOutOfTop.ToString() + "m", Main.Arial_12_Bold, Brushes.Red, Location.X + BallS.X + (BallRadius * 2), Location.Y + (2 * BallRadius))
        Else
            Main.GFX.FillEllipse(Brushes.Black, Location.X + BallS.X - BallRadius, Location.Y + GroundY - BallS.Y - 2 * BallRadius, 2 * BallRadius, 2 * BallRadius)
        End If
    End Sub

    ''' <summary>
    ''' Redraws the scene at half size with integer division and no off-top arrow. The ball's width
    ''' and height of BallRadius are half its full-size 2 × BallRadius.
    ''' </summary>
    Public Sub DrawToCustomImage(ByRef BMP As Image)
        Dim G As Graphics = Graphics.FromImage(BMP)
        ' Draw Ground
        G.FillRectangle(Brushes.LightSkyBlue, 0, 0, Size.Width \ 2, GroundY \ 2)
        G.FillRectangle(Brushes.ForestGreen, 0, GroundY \ 2, Size.Width \ 2, (Size.Height - GroundY) \ 2)

        ' Draw Wall
        G.FillRectangle(Brushes.Gray, (WallX + BallRadius) \ 2, 0, WallWidth \ 2, (CType(WallY1, Int32) - BallRadius) \ 2)
        G.FillRectangle(Brushes.Gray, (WallX + BallRadius) \ 2, (CType(WallY2, Int32) + BallRadius) \ 2, WallWidth \ 2, (GroundY - CType(WallY2, Int32) - BallRadius) \ 2)

        ' Draw Ball
        G.FillEllipse(Brushes.Black, (BallS.X - BallRadius) \ 2, (GroundY - BallS.Y - 2 * BallRadius) \ 2, BallRadius, BallRadius)
        G.Dispose()
    End Sub
End Class
