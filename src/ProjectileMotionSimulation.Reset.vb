Option Explicit On

Partial Public Class ProjectileMotionSimulation

    Public Sub New()
        Location = New Point(274, 103)
        Size = New Size(686, 617)
        GroundY = 500
        BallRadius = 10
        ' The ball starts 50 px in, and Scale fits the horizontal distance into the 550 px between
        ' it and the wall.
        InitialBallS = New PointF(50, 0)
        WallX = 600
        WallWidth = 20
        g = -9.8
        Scale = 550 / 20
        WallY2 = 500 - Pixels(2)
        WallY1 = 500 - Pixels(2 + 2)
        FiringSpeed = 15
        FiringAngle = 45
        Visible = True

        ResetVariables()
    End Sub

    ''' <summary>
    ''' Puts the ball back at its start with the firing velocity made from FiringSpeed and
    ''' FiringAngle.
    ''' </summary>
    Public Sub ResetVariables()
        BallS = InitialBallS
        FiringV = New PointF(FiringSpeed * Math.Cos(Main.Rad(FiringAngle)), FiringSpeed * Math.Sin(Main.Rad(FiringAngle)))
        BallV = FiringV
        Tmicros = 0
        T = 0
        Finished = False
        BallOutOfTop = False
        AmountOutOfTop = 0
    End Sub
End Class
