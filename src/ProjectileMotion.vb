''' <summary>
''' Runs the projectile screen, in which number boxes for the ball, the wall, the horizontal
''' distance and the time sit beside a ProjectileMotionSimulation controlled by play, pause, stop
''' and the space key. Entered metres are turned into the simulation's pixel and scale fields, and
''' GetValuesFromSim turns them back for display. The conversions in HandleInput and
''' GetValuesFromSim therefore have to stay mirror images of each other. Edits apply only while the
''' simulation is stopped at time zero, and each one resets it. Update refreshes the boxes only
''' while running, and Draw repeats the constructor's row layout.
''' </summary>
Public Class ProjectileMotion : Inherits BaseScreen

    Private MenuButton As TextButton
    Private SettingsButton As TextButton
    Private PlayButton As PictureButton
    Private PauseButton As PictureButton
    Private StopButton As PictureButton

    Private Simulation As ProjectileMotionSimulation

    Private PositionXBox As NumberBox
    Private PositionYBox As NumberBox
    Private VelocityXBox As NumberBox
    Private VelocityYBox As NumberBox
    Private BallSpeedBox As NumberBox
    Private BallAngleBox As NumberBox
    Private WallHeightBox As NumberBox
    Private WallGapBox As NumberBox
    Private XDistanceBox As NumberBox
    Private TimeBox As NumberBox

    Public Sub New()
        Dim Blue As Color = Color.FromArgb(0, 90, 194)
        Dim Line As Integer

        Name = "ProjectileMotion"
        MenuButton = New TextButton(New Point(720, 20), New Size(110, 50), "Menu", Main.Arial_15_Bold, New Point(29, 13), 3, Color.White, Blue, Blue, Blue, Color.White, Blue, Blue, Color.White, Color.Black)
        SettingsButton = New TextButton(New Point(840, 20), New Size(110, 50), "Settings", Main.Arial_15_Bold, New Point(15, 13), 3, Color.White, Blue, Blue, Blue, Color.White, Blue, Blue, Color.White, Color.Black)
        PlayButton = New PictureButton(New Point(480, 20), My.Resources.PlayDefault, My.Resources.PlayHover, My.Resources.PlayDown, -1, -1)
        PauseButton = New PictureButton(New Point(540, 20), My.Resources.PauseDefault, My.Resources.PauseHover, My.Resources.PauseDown, -1, -1)
        StopButton = New PictureButton(New Point(600, 20), My.Resources.StopDefault, My.Resources.StopHover, My.Resources.StopDown, -1, -1)

        ' Each box stands beside its label, on the rows that Draw lays out; X and Y share a row.
        Line = Main.AutoFitText(0, 103, 274, Main.Arial_15, "Ball Position", False)
        ' The X and Y boxes share the row under the Ball Position heading, at x 25 and x 162. Draw
        ' writes the X: and Y: labels beside them at x 0 and about x 137.
        PositionXBox = New NumberBox(New Point(25, Line), New Size(100, 28), 2, 7, Main.Arial_15, Color.Black, Blue)
        PositionYBox = New NumberBox(New Point(162, Line), New Size(100, 28), 2, 7, Main.Arial_15, Color.Black, Blue)
        ' The X: and Y: labels are drawn with DrawString rather than AutoFitText, so the row is
        ' advanced by hand by the text height plus 15, the same step Draw takes.
        Line += Main.GFX.MeasureString("Y:", Main.Arial_15).Height + 15
        Line = Main.AutoFitText(0, Line, 274, Main.Arial_15, "Ball Velocity", False)
        VelocityXBox = New NumberBox(New Point(25, Line), New Size(100, 28), 2, 7, Main.Arial_15, Color.Black, Blue)
        VelocityYBox = New NumberBox(New Point(162, Line), New Size(100, 28), 2, 7, Main.Arial_15, Color.Black, Blue)
        Line += Main.GFX.MeasureString("Y:", Main.Arial_15).Height + 15
        ' From here on, each box takes Line before its label moves it on, which puts the box at x
        ' 190 on that label's row. TimeBox lands on the row after Horizontal Distance, where Draw
        ' writes Time:.
        BallSpeedBox = New NumberBox(New Point(190, Line), New Size(80, 28), 2, 7, Main.Arial_15, Color.Black, Blue)
        Line = Main.AutoFitText(0, Line, 274, Main.Arial_15, "Ball Speed:", False)
        BallAngleBox = New NumberBox(New Point(190, Line), New Size(80, 28), 2, 7, Main.Arial_15, Color.Black, Blue)
        Line = Main.AutoFitText(0, Line, 274, Main.Arial_15, "Angle of Motion:", False)
        WallHeightBox = New NumberBox(New Point(190, Line), New Size(80, 28), 2, 7, Main.Arial_15, Color.Black, Blue)
        Line = Main.AutoFitText(0, Line, 274, Main.Arial_15, "Wall Height:", False)
        WallGapBox = New NumberBox(New Point(190, Line), New Size(80, 28), 2, 7, Main.Arial_15, Color.Black, Blue)
        Line = Main.AutoFitText(0, Line, 274, Main.Arial_15, "Wall Gap:", False)
        XDistanceBox = New NumberBox(New Point(190, Line), New Size(80, 28), 2, 7, Main.Arial_15, Color.Black, Blue)
        Line = Main.AutoFitText(0, Line, 274, Main.Arial_15, "Horizontal Distance:", False)
        TimeBox = New NumberBox(New Point(190, Line), New Size(80, 28), 2, 7, Main.Arial_15, Color.Black, Blue)

        Simulation = New ProjectileMotionSimulation
        GetValuesFromSim()
    End Sub

    Public Overrides Sub HandleInput()
        Dim ResetSim As Boolean = True

        ' Settings receives a new ProjectileMotion rather than this instance, so the current
        ' simulation state is not passed along.
        If MenuButton.Clicked() = "Clicked" Then
            ScreenManager.UnloadScreen(Name)
            ScreenManager.AddScreen(New SimulationMenu)
        End If

        If SettingsButton.Clicked() = "Clicked" Then
            ScreenManager.UnloadScreen(Name)
            ScreenManager.AddScreen(New Settings({New ProjectileMotion}))
        End If


        ' Play and the space key both stamp TTimer with the current time before enabling. Stop
        ' disables and resets the simulation, then rewrites the boxes.
        If PlayButton.Clicked() = "Clicked" Then
            Simulation.TTimer = Now
            Simulation.Enabled = True
        ElseIf PauseButton.Clicked() = "Clicked" Then
            Simulation.Enabled = False
        ElseIf StopButton.Clicked() = "Clicked" Then
            Simulation.Enabled = False
            Simulation.ResetVariables()
            GetValuesFromSim()
        End If


        ' Each Space entry in KeysDown flips the running state once.
        For Each Key As Integer In Main.KeysDown
            If Key = Keys.Space Then
                If Simulation.Enabled Then
                    Simulation.Enabled = False
                Else
                    Simulation.TTimer = Now
                    Simulation.Enabled = True
                End If
            End If
        Next


        ' Edits count only while stopped at time zero. The ElseIf chain gives input to boxes in
        ' order and stops at the first that reports Entered with text, so later boxes wait for a
        ' later frame.
        If Simulation.Enabled = False And Simulation.T = 0 Then
            If PositionXBox.HandleInput() = "Entered" And PositionXBox.Text <> "" Then
                ' X is shifted by 50 pixels after conversion, and GetValuesFromSim subtracts the
                ' same 50 before converting back. Y has no offset. Both entries set InitialBallS,
                ' while the boxes read back BallS.
                Simulation.InitialBallS.X = Simulation.Pixels(CDec(PositionXBox.Text)) + 50
            ElseIf PositionYBox.HandleInput() = "Entered" And PositionYBox.Text <> "" Then
                Simulation.InitialBallS.Y = Simulation.Pixels(CDec(PositionYBox.Text))

            ElseIf VelocityXBox.HandleInput() = "Entered" And VelocityXBox.Text <> "" Then
                ' Each of the velocity, speed and angle boxes sets only its own firing field; none
                ' of them writes the others.
                Simulation.FiringV.X = CDec(VelocityXBox.Text)
            ElseIf VelocityYBox.HandleInput() = "Entered" And VelocityYBox.Text <> "" Then
                Simulation.FiringV.Y = CDec(VelocityYBox.Text)

            ElseIf BallSpeedBox.HandleInput() = "Entered" And BallSpeedBox.Text <> "" Then
                Simulation.FiringSpeed = CDec(BallSpeedBox.Text)

            ElseIf BallAngleBox.HandleInput() = "Entered" And BallAngleBox.Text <> "" Then
                Simulation.FiringAngle = CDec(BallAngleBox.Text)


            ElseIf WallHeightBox.HandleInput() = "Entered" And WallHeightBox.Text <> "" Then
                ' Heights count up from screen y 500, so pixels are subtracted because screen y
                ' grows downward. WallY2 marks the top of the height, and WallY1 marks height plus
                ' gap. Both wall branches recompute both edges from both boxes' current text,
                ' which keeps the edges consistent whichever box is edited.
                Simulation.WallY2 = 500 - Simulation.Pixels(CDec(WallHeightBox.Text))
                Simulation.WallY1 = 500 - Simulation.Pixels(CDec(WallHeightBox.Text) + CDec(WallGapBox.Text))
            ElseIf WallGapBox.HandleInput() = "Entered" And WallGapBox.Text <> "" Then
                Simulation.WallY2 = 500 - Simulation.Pixels(CDec(WallHeightBox.Text))
                Simulation.WallY1 = 500 - Simulation.Pixels(CDec(WallHeightBox.Text) + CDec(WallGapBox.Text))

            ElseIf XDistanceBox.HandleInput() = "Entered" And XDistanceBox.Text <> "" Then
                If CDec(XDistanceBox.Text) <> 0 Then
                    ' Scale is pixels per metre over a 550-pixel span. A distance of 11 gives 50,
                    ' and GetValuesFromSim shows 550 / 50 = 11 again. Zero is refused because it
                    ' would be the divisor.
                    Simulation.Scale = 550 / CDec(XDistanceBox.Text)
                Else
                    Main.MessageBox("Error: Horizontal Distance cannot be 0")
                End If


            Else
                ' No box reported an entry with text, so there is no reset. Any non-empty entry, a
                ' refused distance included, resets the simulation and rewrites the boxes, which
                ' restores a refused value.
                ResetSim = False
            End If

            If ResetSim Then
                Simulation.ResetVariables()
                GetValuesFromSim()
            End If
        End If



    End Sub

    Private Sub GetValuesFromSim()
        ' Positions and wall edges are stored in pixels and converted back to metres here, rounded
        ' to two places.
        PositionXBox.Text = Math.Round(Simulation.Metres(Simulation.BallS.X - 50), 2)
        PositionYBox.Text = Math.Round(Simulation.Metres(Simulation.BallS.Y), 2)

        VelocityXBox.Text = Math.Round(Simulation.BallV.X, 2)
        VelocityYBox.Text = Math.Round(Simulation.BallV.Y, 2)

        ' Speed is the length of BallV, so (3, 4) gives 5.
        BallSpeedBox.Text = Math.Round(Math.Sqrt((Simulation.BallV.X ^ 2) + (Simulation.BallV.Y ^ 2)), 2)
        ' Atan2 takes the signs of both parts, so motion to the left reads past 90 degrees. For
        ' example, (3, 3) gives 45 and (-3, 3) gives 135.
        BallAngleBox.Text = Math.Round(Main.Deg(Math.Atan2(Simulation.BallV.Y, Simulation.BallV.X)), 2)

        WallHeightBox.Text = Math.Round(Simulation.Metres(500 - Simulation.WallY2), 2)
        ' The gap reads the rounded height already written to WallHeightBox, so the height must be
        ' filled in first. With height 2 and gap 1, WallY1 stands for 3 metres and the box shows 3
        ' - 2 = 1.
        WallGapBox.Text = Math.Round(Simulation.Metres(500 - Simulation.WallY1) - WallHeightBox.Text, 2)

        XDistanceBox.Text = Math.Round(550 / Simulation.Scale, 2)

        TimeBox.Text = Math.Round(Simulation.T, 2)
    End Sub

    Public Overrides Sub Update()
        Simulation.Update()
        ' Boxes are rewritten only while running, so text being typed while stopped is not
        ' overwritten.
        If Simulation.Enabled Then
            GetValuesFromSim()
        End If
    End Sub

    Public Overrides Sub Draw()
        Dim Line As Integer = 0

        'Title
        Main.GFX.DrawString("Projectile Motion", Main.Arial_30_Bold, New SolidBrush(Color.FromArgb(0, 90, 194)), New Point(261 - Main.GFX.MeasureString("Projectile Motion", Main.Arial_30_Bold).Width \ 2, 25))

        'Main Buttons
        PlayButton.Draw()
        PauseButton.Draw()
        StopButton.Draw()
        MenuButton.Draw()
        SettingsButton.Draw()

        'Draw Lines
        Main.GFX.DrawLine(New Pen(New SolidBrush(Color.FromArgb(0, 90, 194)), 5), New Point(274, 103), New Point(960, 103))
        ' The dividers frame the 274-pixel left panel that the labels fit into. The vertical line
        ' starts at y 101 so that it meets the 5-pixel-wide horizontal line.
        Main.GFX.DrawLine(New Pen(New SolidBrush(Color.FromArgb(0, 90, 194)), 5), New Point(274, 101), New Point(274, 720))

        'Ball Information
        Line = Main.AutoFitText(0, 103, 274, Main.Arial_15, "Ball Position", True)
        Main.GFX.DrawString("X:", Main.Arial_15, Brushes.Black, 0, Line)
        PositionXBox.Draw()
        Main.GFX.DrawString("Y:", Main.Arial_15, Brushes.Black, 137.14285318498772, Line)
        ' The row advances before PositionYBox.Draw, but the box keeps the position the
        ' constructor gave it, so it still draws on the X row.
        Line += Main.GFX.MeasureString("Y:", Main.Arial_15).Height + 15
        PositionYBox.Draw()

        Line = Main.AutoFitText(0, Line, 274, Main.Arial_15, "Ball Velocity", True)
        Main.GFX.DrawString("X:", Main.Arial_15, Brushes.Black, 0, Line)
        VelocityXBox.Draw()
        Main.GFX.DrawString("Y:", Main.Arial_15, Brushes.Black, 137.14285318498772, Line)
        Line += Main.GFX.MeasureString("Y:", Main.Arial_15).Height + 15
        VelocityYBox.Draw()

        Line = Main.AutoFitText(0, Line, 274, Main.Arial_15, "Ball Speed:", True)
        BallSpeedBox.Draw()
        Line = Main.AutoFitText(0, Line, 274, Main.Arial_15, "Angle of Motion:", True)
        BallAngleBox.Draw()

        'Wall Information
        Line = Main.AutoFitText(0, Line, 274, Main.Arial_15, "Wall Height:", True)
        WallHeightBox.Draw()
        Line = Main.AutoFitText(0, Line, 274, Main.Arial_15, "Wall Gap:", True)
        WallGapBox.Draw()

        'Distance Information
        Line = Main.AutoFitText(0, Line, 274, Main.Arial_15, "Horizontal Distance:", True)
        XDistanceBox.Draw()
        Line = Main.AutoFitText(0, Line, 274, Main.Arial_15, "Time:", True)
        TimeBox.Draw()

        'Draw Simulation
        Simulation.Draw()

    End Sub

End Class
