' Animates two masses joined by a string over a pulley: m1 slides along a table with friction and
' m2 hangs. ResetVariables derives the scale, acceleration and tension from the masses, friction
' and xDist, and puts both masses at their start positions. Update, while Enabled, moves them from
' elapsed simulated time T until m2 has fallen yDist, then sets Finished. Draw and
' DrawToCustomImage paint the scene at full and half size.
Option Explicit On

Public Class ResolvingForcesSimulation
Inherits BaseScreen

    Public Mode As SimulationMode
    Public Finished As Boolean
    Public Visible As Boolean
    Public Scale As Double

    Dim Size As Size

    Public g As Double

    Public T As Double
    Public Tmicros As Integer
    Public TTimer As DateTime
    Public Enabled As Boolean

    Public m1Mass As Single
    Public m2Mass As Single
    Public Friction As Single

    Public Acceleration As Single
    Public Velocity As Single
    Public Tension As Single

    Public m1X As Single
    Public m2Y As Single

    Public xDist As Single
    ''' <summary>
    ''' Always 0.8 × xDist, so the fall distance is tied to the table distance.
    ''' </summary>
    Public yDist As Single

    Public Sub New()
        Location = New Point(274, 103)
        Size = New Size(686, 617)
        g = 9.8
        Visible = True
        m1Mass = 3
        m2Mass = 2
        Friction = 4
        xDist = 5
        yDist = xDist * 0.8
        ResetVariables()
    End Sub

    Public Sub ResetVariables()
        ' Pixels(xDist) is 250 and Pixels(yDist) is 200 for any xDist, so the drawn layout never
        ' changes size.
        Scale = 250 / xDist
        m1X = xDist
        m2Y = 0
        Velocity = 0
        ' Defaults: (2 × 9.8 − 4) / (3 + 2) = 3.12 m/s².
        Acceleration = ((m2Mass * g) - Friction) / (m1Mass + m2Mass)
        ' Defaults: 3 × 3.12 + 4 = 13.36 N.
        Tension = (Acceleration * m1Mass) + Friction
        Tmicros = 0
        T = 0
    End Sub

    Public Sub SetTestVariables(ByVal InputM1Mass As Single, ByVal InputM2Mass As Single, ByVal InputFriction As Single, ByVal InputXDist As Single)
        m1Mass = InputM1Mass
        m2Mass = InputM2Mass
        Friction = InputFriction
        xDist = InputXDist
        yDist = xDist * 0.8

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
            If TimeElapsed.TotalMilliseconds > 25 Then
                TTimer = Now
                Dim TempX As Single
                Dim TempY As Single
                For I = 1 To 10000
                    ' m1 moves toward the pulley by the same distance m2 falls, keeping the string
                    ' length fixed.
                    TempX = xDist - (0.5 * Acceleration * Math.Pow(T, 2))
                    TempY = 0.5 * Acceleration * Math.Pow(T, 2)
                    Velocity = Acceleration * T
                    ' When friction is at least m2·g, Acceleration and Velocity never rise above
                    ' zero, so nothing moves and Finished is never set.
                    If Velocity > 0 Then
                        If TempY >= yDist Then
                            Velocity = 0
                            ' Zeroing Acceleration halts later steps. ResetVariables must run
                            ' before another run, since it recomputes Acceleration.
                            Acceleration = 0
                            m2Y = yDist
                            ' xDist − yDist, which equals 0.2 × xDist. With defaults, m2 lands
                            ' after √(2 × 4 / 3.12) ≈ 1.60 s.
                            m1X = xDist * 0.2
                            Finished = True
                        Else
                            m1X = TempX
                            m2Y = TempY
                        End If
                    End If

                    Tmicros += 1
                    T = Tmicros / 1000000
                Next
            End If
        End If
    End Sub

    Public Overrides Sub Draw()
        ' With the fixed Location and Size, Centre is (617, 411).
        Dim Centre As Point = New Point(Location.X + Size.Width \ 2, Location.Y + Size.Height \ 2)

        ' Pulley
        Main.GFX.FillRectangle(Brushes.LightSkyBlue, Location.X, Location.Y, Size.Width, Size.Height)
        Main.GFX.DrawLine(New Pen(Brushes.Black, 10), Centre.X + 10, Centre.Y + 10, Centre.X - 15, Centre.Y - 15)
        Main.GFX.FillEllipse(Brushes.Brown, Centre.X - 40, Centre.Y - 40, 30, 30)
        Main.GFX.FillEllipse(Brushes.Silver, Centre.X - 30, Centre.Y - 30, 10, 10)
        Main.GFX.FillRectangle(Brushes.ForestGreen, Centre.X, Centre.Y, Size.Width - Size.Width \ 2, Size.Height - Size.Height \ 2)
        ' m1's left edge runs from 880 at the start to 680 when m2 lands.
        Main.GFX.FillRectangle(Brushes.Gray, CType(Math.Round(630 + Pixels(m1X)), Int32), Centre.Y - 80, 70, 80)
        Main.GFX.DrawString("m1: " + m1Mass.ToString() + "kg", Main.Arial_8, Brushes.White, CType(Math.Round(630 + Pixels(m1X)), Int32), Centre.Y - 80)
        Main.GFX.FillRectangle(Brushes.Gray, Centre.X - 70, CType(Math.Round(430 + Pixels(m2Y)), Int32), 60, 50)
        Main.GFX.DrawString("m2: " + m2Mass.ToString() + "kg", Main.Arial_8, Brushes.White, Centre.X - 70, CType(Math.Round(430 + Pixels(m2Y)), Int32))
        Main.GFX.DrawLine(New Pen(Brushes.Goldenrod, 2), Centre.X - 25, Centre.Y - 39, CType(Math.Round(630 + Pixels(m1X)), Int32), Centre.Y - 39)
        Main.GFX.DrawArc(New Pen(Brushes.Goldenrod, 2), Centre.X - 40, Centre.Y - 40, 30, 30, 90 * 2, 90)
        Main.GFX.DrawLine(New Pen(Brushes.Goldenrod, 2), Centre.X - 39, Centre.Y - 25, Centre.X - 39, CType(Math.Round(430 + Pixels(m2Y)), Int32))
        ' 480 is m2's start y of 430 plus its 50 px height, so this floor's top is exactly where
        ' m2's bottom ends.
        Main.GFX.FillRectangle(Brushes.ForestGreen, Location.X, CType(480 + Pixels(yDist), Int32), Size.Width \ 2, Location.Y + Size.Height - CType(480 + Pixels(yDist), Int32))
    End Sub

    Public Sub DrawToCustomImage(ByRef BMP As Image)
        Dim Centre As Point = New Point(Size.Width \ 4, Size.Height \ 4)
        Dim G As Graphics = Graphics.FromImage(BMP)

        ' Pulley
        G.FillRectangle(Brushes.LightSkyBlue, 0, 0, Size.Width \ 2, Size.Height \ 2)
        G.DrawLine(New Pen(Brushes.Black, 10), Centre.X + 5, Centre.Y + 5, Centre.X - 7, Centre.Y - 7)
        G.FillEllipse(Brushes.Brown, Centre.X - 20, Centre.Y - 20, 15, 15)
        G.FillEllipse(Brushes.Silver, Centre.X - 15, Centre.Y - 15, 5, 5)
        G.FillRectangle(Brushes.ForestGreen, Centre.X, Centre.Y, (Size.Width - (Size.Width \ 2)) \ 2, (Size.Height - (Size.Height \ 2)) \ 2)
        ' Integer division binds tighter than addition, so only the pixel offset is halved, not
        ' Centre.X.
        G.FillRectangle(Brushes.Gray, Centre.X + Math.Round(Pixels(m1X)) \ 2, Centre.Y - 40, 35, 40)
        G.FillRectangle(Brushes.Gray, Centre.X - 35, Centre.Y + 20 + Math.Round(Pixels(m2Y)) \ 2, 30, 25)
        G.DrawLine(New Pen(Brushes.Goldenrod, 2), Centre.X - 12, Centre.Y - 19, Centre.X + Math.Round(Pixels(m1X)) \ 2, Centre.Y - 19)
        G.DrawArc(New Pen(Brushes.Goldenrod, 2), Centre.X - 20, Centre.Y - 20, 15, 15, 90 * 2, 90)
        G.DrawLine(New Pen(Brushes.Goldenrod, 2), Centre.X - 19, Centre.Y - 12, Centre.X - 19, Centre.Y + 20 + Math.Round(Pixels(m2Y)) \ 2)
        G.FillRectangle(Brushes.ForestGreen, 0, (480 + Pixels(yDist)) \ 2, Size.Width \ 4, (Size.Height - (480 + Pixels(yDist))) \ 2)
        G.Dispose()
    End Sub
End Class
