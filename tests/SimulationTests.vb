''' <summary>
''' Drives the three simulations: Open unloads the title screens and adds one simulation screen,
''' while Flight builds a projectile run on its own that RunFrames updates Alone. RunFrames winds
''' the tick timer back before each frame, so every frame advances a run by one step, and times such
''' as 2.43 s follow from the physics. Entries go through Enter, and DialogsDuring counts the
''' message that an out-of-range value brings; after it the old value stays. Worked values check the
''' results: 15 m/s at 45 degrees clears the wall through its gap, and a 10 m distance doubles Scale
''' from 27.5 to 55.
''' </summary>
Public Class SimulationTests

    ''' <summary>
    ''' The launch buttons' centres: Projectile Motion, Forces On Slopes, Resolving Forces.
    ''' </summary>
    Private ReadOnly LaunchY() As Integer = {206, 412, 617}

    Private Function Open(Of T As BaseScreen)(ByVal NewScreen As T) As T
        StartAtMainMenu()
        For Each Name As String In {"TitleScreenTitle", "SimulationButton", "TestButton", "MyProgressButton"}
            ScreenManager.UnloadScreen(Name)
        Next
        ScreenManager.AddScreen(NewScreen)
        Frame()
        Return NewScreen
    End Function

    Private Function Box(ByVal Screen As BaseScreen, ByVal Name As String) As NumberBox
        Return Field(Of NumberBox)(Screen, Name)
    End Function

    <Fact>
    Public Sub TheSimulationsMenuLaunchesEachSimulation()
        StartAtMainMenu()
        Click(480, 250)
        Assert.Equal({"SimulationMenu"}, ActiveNames())

        Click(240, LaunchY(1))
        Assert.Equal({"ForcesOnSlopes"}, ActiveNames())
        Assert.Equal("2", Box(Screen(Of ForcesOnSlopes)(), "MassBox").Text)
        ClickOn(Field(Of TextButton)(Screen(Of ForcesOnSlopes)(), "MenuButton"))
        Click(240, LaunchY(2))
        Assert.Equal({"ResolvingForces"}, ActiveNames())
        ClickOn(Field(Of TextButton)(Screen(Of ResolvingForces)(), "MenuButton"))
        Click(240, LaunchY(0))
        Assert.Equal({"ProjectileMotion"}, ActiveNames())
        Assert.Equal("20", Box(Screen(Of ProjectileMotion)(), "XDistanceBox").Text)
    End Sub

    <Fact>
    Public Sub HoveringALaunchButtonPlaysItsPreviewInALoop()
        StartAtMainMenu()
        Click(480, 250)
        Dim Menu As SimulationMenu = Screen(Of SimulationMenu)()
        Dim Preview As ProjectileMotionSimulation = Field(Of ProjectileMotionSimulation)(Menu, "PMSimulation")
        MoveMouse(240, LaunchY(0))
        Frame()
        Assert.Equal("Projectile Motion", Field(Of String)(Menu, "VisibleSimulation"))

        Dim Longest As Double = 0
        RunFrames(Preview, Function()
                               Longest = Math.Max(Longest, Preview.T)
                               Return Longest > 1 And Preview.T = 0
                           End Function)
        Assert.True(Preview.Enabled)

        MoveMouse(700, 700)
        RunFrames(Preview, Function() Preview.T > 0.05 Or Field(Of String)(Menu, "VisibleSimulation") = "")
        Assert.Equal(0.0, Preview.T)
    End Sub

    <Fact>
    Public Sub ForcesOnSlopesRunsTheBlockDownToTheWall()
        Dim Slope As ForcesOnSlopes = Open(New ForcesOnSlopes)
        Dim Simulation As ForcesOnSlopesSimulation = Field(Of ForcesOnSlopesSimulation)(Slope, "Simulation")
        Press(Keys.Space)
        RunFrames(Simulation, Function() Simulation.Finished)

        ' m 2 kg, 30 degrees and friction 3 N give a = 3.40 m/s², so 10 m take √(2·10/3.4) = 2.43 s.
        Assert.InRange(Simulation.T, 2.42, 2.44)
        Assert.Equal("0", Box(Slope, "DistanceToWallBox").Text)
        Assert.Equal("0", Box(Slope, "VelocityBox").Text)
    End Sub

    <Fact>
    Public Sub PauseHoldsTheRunAndStopPutsItBackToTheStart()
        Dim Slope As ForcesOnSlopes = Open(New ForcesOnSlopes)
        Dim Simulation As ForcesOnSlopesSimulation = Field(Of ForcesOnSlopesSimulation)(Slope, "Simulation")
        ClickOn(Field(Of PictureButton)(Slope, "PlayButton"))
        RunFrames(Simulation, Function() Simulation.T > 0.5)
        ClickOn(Field(Of PictureButton)(Slope, "PauseButton"))
        Dim Held As Double = Simulation.T
        RunFrames(Simulation, Function() Simulation.T > Held + 0.05 Or Not Simulation.Enabled)
        Assert.Equal(Held, Simulation.T)

        ClickOn(Field(Of PictureButton)(Slope, "StopButton"))
        Assert.Equal(0.0, Simulation.T)
        Assert.Equal(0.0F, Simulation.Displacement)
        Assert.Equal("10", Box(Slope, "DistanceToWallBox").Text)
    End Sub

    <Fact>
    Public Sub TheSlopesFrictionIsCappedAtTheWeightAlongIt()
        StartAtMainMenu()
        Dim Simulation As New ForcesOnSlopesSimulation
        Assert.Equal(3.4, Simulation.Acceleration, 2)
        Simulation.Friction = 20
        Simulation.ResetVariables()
        Assert.Equal(9.8, Simulation.Friction, 2)
        Assert.Equal(0.0, Simulation.Acceleration, 5)
    End Sub

    <Fact>
    Public Sub SlopeEntriesResetTheRunOrGiveTheirMessage()
        Dim Slope As ForcesOnSlopes = Open(New ForcesOnSlopes)
        Dim Simulation As ForcesOnSlopesSimulation = Field(Of ForcesOnSlopesSimulation)(Slope, "Simulation")
        Assert.Equal(1, DialogsDuring(Sub() Enter(Box(Slope, "DistanceToWallBox"), "0")))
        Assert.Equal(1, DialogsDuring(Sub() Enter(Box(Slope, "SlopeAngleBox"), "95")))
        Assert.Equal(1, DialogsDuring(Sub() Enter(Box(Slope, "FrictionBox"), "9.9")))
        Assert.Equal({10.0F, 30.0F, 3.0F}, {Simulation.SlopeDistance, Simulation.SlopeAngle, Simulation.Friction})
        Assert.Equal("30", Box(Slope, "SlopeAngleBox").Text)

        Assert.Equal(0, DialogsDuring(Sub() Enter(Box(Slope, "MassBox"), "4")))
        Enter(Box(Slope, "GravityBox"), "10")
        ' (4 × 10 × sin 30° − 3) / 4 = 4.25
        Assert.Equal("4.25", Box(Slope, "AccelerationBox").Text)
    End Sub

    <Fact>
    Public Sub ResolvingForcesRunsUntilM2ReachesTheGround()
        Dim Pulley As ResolvingForces = Open(New ResolvingForces)
        Dim Simulation As ResolvingForcesSimulation = Field(Of ResolvingForcesSimulation)(Pulley, "Simulation")
        Press(Keys.Space)
        RunFrames(Simulation, Function() Simulation.Finished)

        ' m1 3 kg, m2 2 kg and friction 4 N give a = 3.12 m/s², so the 4 m drop takes 1.60 s.
        Assert.InRange(Simulation.T, 1.59, 1.61)
        Assert.Equal({"1", "0", "13.36"}, {Box(Pulley, "XDistanceBox").Text, Box(Pulley, "YDistanceBox").Text, Box(Pulley, "TensionBox").Text})
    End Sub

    <Fact>
    Public Sub PulleyFrictionIsCappedOrSolvedFromTheAcceleration()
        Dim Pulley As ResolvingForces = Open(New ResolvingForces)
        Dim Simulation As ResolvingForcesSimulation = Field(Of ResolvingForcesSimulation)(Pulley, "Simulation")
        Assert.Equal({3.12F, 13.36F}, {CSng(Math.Round(Simulation.Acceleration, 2)), CSng(Math.Round(Simulation.Tension, 2))})

        Assert.Equal(1, DialogsDuring(Sub() Enter(Box(Pulley, "FrictionBox"), "50")))
        Assert.Equal(19.6, Simulation.Friction, 4)
        Assert.Equal(0.0, Simulation.Acceleration, 4)

        Enter(Box(Pulley, "AccelerationBox"), "2")
        ' F = m2·g − (m1 + m2)·a = 19.6 − 10 and T = m1·a + F
        Assert.Equal({"9.6", "15.6"}, {Box(Pulley, "FrictionBox").Text, Box(Pulley, "TensionBox").Text})

        Assert.Equal(1, DialogsDuring(Sub() Enter(Box(Pulley, "YDistanceBox"), "0")))
        Assert.Equal(4.0F, Simulation.yDist)
    End Sub

    <Fact>
    Public Sub ProjectileMotionRunsUntilTheBallLands()
        Dim Cannon As ProjectileMotion = Open(New ProjectileMotion)
        Dim Simulation As ProjectileMotionSimulation = Field(Of ProjectileMotionSimulation)(Cannon, "Simulation")
        Press(Keys.Space)
        RunFrames(Simulation, Function() Simulation.Finished)

        ' 15 m/s at 45 degrees is 2.57 m high at the wall 20 m away, inside the gap from 2 m to 4 m.
        Assert.Equal(0.0F, Simulation.BallS.Y)
        Assert.True(Simulation.BallS.X > Field(Of Integer)(Simulation, "WallX"))
        Assert.Equal("0", Box(Cannon, "PositionYBox").Text)
    End Sub

    Private Function Flight(ByVal WallHeight As Integer, ByVal WallGap As Integer, ByVal Speed As Single, ByVal Angle As Single, ByVal Distance As Single) As ProjectileMotionSimulation
        StartAtMainMenu()
        Flight = New ProjectileMotionSimulation
        Flight.SetTestVariables(WallHeight, WallGap, Speed, Angle, Distance)
        Flight.Enabled = True
    End Function

    <Fact>
    Public Sub WithNoWallInTheWayTheBallLandsAtItsRange()
        Dim Simulation As ProjectileMotionSimulation = Flight(0, 0, 10, 30, 20)
        RunFrames(Simulation, Function() Simulation.Finished, True)
        ' v²·sin 2θ / |g| = 100 × sin 60° / 9.8 = 8.84 m
        Assert.Equal(8.84, Simulation.Metres(Simulation.BallS.X - 50), 2)
    End Sub

    <Fact>
    Public Sub TheWallStopsTheBallUnlessItIsInTheGap()
        Dim Blocked As ProjectileMotionSimulation = Flight(0, 1, 15, 45, 20)
        RunFrames(Blocked, Function() Blocked.Finished, True)
        Assert.Equal(600.0F, Blocked.BallS.X)

        Dim Through As ProjectileMotionSimulation = Flight(2, 1, 15, 45, 20)
        RunFrames(Through, Function() Through.Finished, True)
        Assert.True(Through.BallS.X > 600)
    End Sub

    <Fact>
    Public Sub ABallAboveTheTopIsMarkedWithHowFarAboveItIs()
        Dim Simulation As ProjectileMotionSimulation = Flight(1, 1, 30, 80, 5)
        RunFrames(Simulation, Function() Field(Of Boolean)(Simulation, "BallOutOfTop"), True)
        Assert.True(Field(Of Decimal)(Simulation, "AmountOutOfTop") > 0)
        Assert.Equal(480.0F, Simulation.BallS.Y)
        Simulation.Draw()

        RunFrames(Simulation, Function() Simulation.Finished, True)
        Assert.False(Field(Of Boolean)(Simulation, "BallOutOfTop"))
    End Sub

    <Fact>
    Public Sub CannonEntriesResetTheFlightOrGiveTheirMessage()
        Dim Cannon As ProjectileMotion = Open(New ProjectileMotion)
        Dim Simulation As ProjectileMotionSimulation = Field(Of ProjectileMotionSimulation)(Cannon, "Simulation")
        Assert.Equal(1, DialogsDuring(Sub() Enter(Box(Cannon, "XDistanceBox"), "0")))
        Assert.Equal(27.5, Simulation.Scale)

        Enter(Box(Cannon, "XDistanceBox"), "10")
        Assert.Equal(55.0, Simulation.Scale)
        Enter(Box(Cannon, "BallSpeedBox"), "20")
        Enter(Box(Cannon, "BallAngleBox"), "30")
        Assert.Equal({"17.32", "10"}, {Box(Cannon, "VelocityXBox").Text, Box(Cannon, "VelocityYBox").Text})
        Enter(Box(Cannon, "WallHeightBox"), "3")
        Enter(Box(Cannon, "WallGapBox"), "1.5")
        Assert.Equal({500 - 55 * 4.5, 500 - 55 * 3.0}, {Simulation.WallY1, Simulation.WallY2})
    End Sub

End Class
