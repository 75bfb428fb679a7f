''' <summary>
''' Runs the block-on-a-slope screen, in which number boxes sit beside labels and play, pause and
''' stop drive a ForcesOnSlopesSimulation. Each frame, HandleInput passes button clicks, the space
''' key and box entries to the simulation. Update then advances the simulation and, while it runs,
''' copies its values back into the boxes, and Draw paints the labels, boxes and simulation. Edits
''' reach the simulation only while it is stopped at time zero, and each non-empty entry resets the
''' simulation and rewrites every box from it. The constructor and Draw must step through the labels
''' in the same order so that each box lands on its label's row.
''' </summary>
Public Class ForcesOnSlopes : Inherits BaseScreen

    Private MenuButton As TextButton
    Private SettingsButton As TextButton
    Private PlayButton As PictureButton
    Private PauseButton As PictureButton
    Private StopButton As PictureButton

    Private Simulation As ForcesOnSlopesSimulation

    Private MassBox As NumberBox
    Private FrictionBox As NumberBox
    Private DistanceToWallBox As NumberBox
    Private SlopeAngleBox As NumberBox
    Private AccelerationBox As NumberBox
    Private GravityBox As NumberBox
    Private VelocityBox As NumberBox
    Private TimeBox As NumberBox

    Public Sub New()
        Dim Blue As Color = Color.FromArgb(0, 90, 194)
        Dim Line As Integer

        Name = "ForcesOnSlopes"
        MenuButton = New TextButton(New Point(720, 20), New Size(110, 50), "Menu", Main.Arial_15_Bold, New Point(29, 13), 3, Color.White, Blue, Blue, Blue, Color.White, Blue, Blue, Color.White, Color.Black)
        SettingsButton = New TextButton(New Point(840, 20), New Size(110, 50), "Settings", Main.Arial_15_Bold, New Point(15, 13), 3, Color.White, Blue, Blue, Blue, Color.White, Blue, Blue, Color.White, Color.Black)
        PlayButton = New PictureButton(New Point(480, 20), My.Resources.PlayDefault, My.Resources.PlayHover, My.Resources.PlayDown, -1, -1)
        PauseButton = New PictureButton(New Point(540, 20), My.Resources.PauseDefault, My.Resources.PauseHover, My.Resources.PauseDown, -1, -1)
        StopButton = New PictureButton(New Point(600, 20), My.Resources.StopDefault, My.Resources.StopHover, My.Resources.StopDown, -1, -1)

        ' Each box stands beside its label, on the rows that Draw lays out.
        Line = Main.AutoFitText(0, 103, 274, Main.Arial_15_Bold, "Block", False)
        ' AutoFitText returns the y of the next row, so each box is created before its label's
        ' call moves Line on, which puts it at x 190 on that label's row.
        MassBox = New NumberBox(New Point(190, Line), New Size(80, 28), 2, 7, Main.Arial_15, Color.Black, Blue)
        Line = Main.AutoFitText(0, Line, 274, Main.Arial_15, "Mass:", False)
        DistanceToWallBox = New NumberBox(New Point(190, Line), New Size(80, 28), 2, 7, Main.Arial_15, Color.Black, Blue)
        Line = Main.AutoFitText(0, Line, 274, Main.Arial_15, "Distance to Wall:", False)
        FrictionBox = New NumberBox(New Point(190, Line), New Size(80, 28), 2, 7, Main.Arial_15, Color.Black, Blue)
        Line = Main.AutoFitText(0, Line, 274, Main.Arial_15, "Friction:", False)
        AccelerationBox = New NumberBox(New Point(190, Line), New Size(80, 28), 2, 7, Main.Arial_15, Color.Black, Blue)
        Line = Main.AutoFitText(0, Line, 274, Main.Arial_15, "Acceleration:", False)
        VelocityBox = New NumberBox(New Point(190, Line), New Size(80, 28), 2, 7, Main.Arial_15, Color.Black, Blue)
        Line = Main.AutoFitText(0, Line, 274, Main.Arial_15, "Velocity:", False)
        ' Headings such as Slope and System take up a row with no box, matching the rows Draw
        ' gives them.
        Line = Main.AutoFitText(0, Line, 274, Main.Arial_15_Bold, "Slope", False)
        SlopeAngleBox = New NumberBox(New Point(190, Line), New Size(80, 28), 2, 7, Main.Arial_15, Color.Black, Blue)
        Line = Main.AutoFitText(0, Line, 274, Main.Arial_15, "Angle:", False)
        Line = Main.AutoFitText(0, Line, 274, Main.Arial_15_Bold, "System", False)
        GravityBox = New NumberBox(New Point(190, Line), New Size(80, 28), 2, 7, Main.Arial_15, Color.Black, Blue)
        Line = Main.AutoFitText(0, Line, 274, Main.Arial_15, "Gravity:", False)
        ' TimeBox takes the row after Gravity, which is where Draw writes the Time: label.
        TimeBox = New NumberBox(New Point(190, Line), New Size(80, 28), 2, 7, Main.Arial_15, Color.Black, Blue)

        Simulation = New ForcesOnSlopesSimulation
        GetValuesFromSim()
    End Sub

    Public Overrides Sub HandleInput()
        Dim ResetSim As Boolean = True

        ' Both navigation buttons unload this screen by Name before adding the next one. Settings
        ' is handed a new ForcesOnSlopes rather than this instance, so the current simulation
        ' state is not passed along.
        If MenuButton.Clicked() = "Clicked" Then
            ScreenManager.UnloadScreen(Name)
            ScreenManager.AddScreen(New SimulationMenu)
        End If

        If SettingsButton.Clicked() = "Clicked" Then
            ScreenManager.UnloadScreen(Name)
            ScreenManager.AddScreen(New Settings({New ForcesOnSlopes}))
        End If


        ' Play and the space key both stamp TTimer with the current time before enabling. Stop
        ' disables and resets the simulation, then rewrites the boxes from the reset values.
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


        ' Each Space entry found in KeysDown flips the running state once, so Space works as a
        ' play/pause toggle beside the buttons.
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


        ' A pause partway through leaves T above 0, which keeps the boxes locked. The ElseIf chain
        ' stops calling HandleInput at the first box that reports Entered with text. Acceleration,
        ' Velocity and Time are never given input, so they only display values.
        If Simulation.Enabled = False And Simulation.T = 0 Then
            If MassBox.HandleInput() = "Entered" And MassBox.Text <> "" Then
                Simulation.Mass = CDec(MassBox.Text)

            ElseIf DistanceToWallBox.HandleInput() = "Entered" And DistanceToWallBox.Text <> "" Then
                ' A distance of 0 is refused with a message, and the simulation keeps its old
                ' distance.
                If DistanceToWallBox.Text <> "0" Then
                    Simulation.SlopeDistance = CDec(DistanceToWallBox.Text)
                Else
                    Main.MessageBox("Error: Distance to Wall cannot be 0")
                End If

            ElseIf FrictionBox.HandleInput() = "Entered" And FrictionBox.Text <> "" Then
                ' Friction may not exceed m·g·sin(angle), worked out from the mass, gravity and
                ' angle current at entry. For example, mass 2, g 9.8 and angle 30 give 9.8, so 10
                ' is refused and 9.8 is accepted. At angle 0 the bound is 0, so any positive
                ' friction is refused.
                If CDec(FrictionBox.Text) > Simulation.Mass * Simulation.g * Math.Sin(Main.Rad(Simulation.SlopeAngle)) Then
                    Main.MessageBox("Error: Friction cannot be that high")
                Else
                    Simulation.Friction = CDec(FrictionBox.Text)
                End If

            ElseIf SlopeAngleBox.HandleInput() = "Entered" And SlopeAngleBox.Text <> "" Then
                If CDec(SlopeAngleBox.Text) >= 0 And CDec(SlopeAngleBox.Text) <= 90 Then
                    Simulation.SlopeAngle = CDec(SlopeAngleBox.Text)
                Else
                    Main.MessageBox("Error: Slope angle must be between 0 and 90 degrees")
                End If


            ElseIf GravityBox.HandleInput() = "Entered" And GravityBox.Text <> "" Then
                Simulation.g = CDec(GravityBox.Text)
            Else
                ' This branch is reached when no box reported an entry with text. An Entered box
                ' left empty also ends up here, so nothing is reset and its text stays blank.
                ResetSim = False
            End If

            ' A reset follows every non-empty entry, refused ones included, so GetValuesFromSim
            ' overwrites a refused value with the one the simulation kept.
            If ResetSim Then
                Simulation.ResetVariables()
                GetValuesFromSim()
            End If


        End If

    End Sub

    Private Sub GetValuesFromSim()
        MassBox.Text = Math.Round(Simulation.Mass, 2)
        ' This shows the distance still left rather than SlopeDistance itself. With SlopeDistance
        ' 10 and Displacement 3.456 it reads 6.54, and it shrinks during a run.
        DistanceToWallBox.Text = Math.Round(Simulation.SlopeDistance - Simulation.Displacement, 2)
        FrictionBox.Text = Math.Round(Simulation.Friction, 2)
        AccelerationBox.Text = Math.Round(Simulation.Acceleration, 2)
        VelocityBox.Text = Math.Round(Simulation.Velocity, 2)
        SlopeAngleBox.Text = Math.Round(Simulation.SlopeAngle, 2)
        GravityBox.Text = Math.Round(Simulation.g, 2)
        TimeBox.Text = Math.Round(Simulation.T, 2)
    End Sub

    ''' <summary>
    ''' The simulation advances every frame, but the boxes are rewritten only while it runs, so text
    ''' typed while stopped is not overwritten.
    ''' </summary>
    Public Overrides Sub Update()
        Simulation.Update()
        If Simulation.Enabled Then
            GetValuesFromSim()
        End If
    End Sub

    Public Overrides Sub Draw()
        Dim Line As Integer = 0

        'Title
        Main.GFX.DrawString("Forces On Slopes", Main.Arial_30_Bold, New SolidBrush(Color.FromArgb(0, 90, 194)), New Point(261 - Main.GFX.MeasureString("Forces On Slopes", Main.Arial_30_Bold).Width \ 2, 25))

        'Main Buttons
        PlayButton.Draw()
        PauseButton.Draw()
        StopButton.Draw()
        MenuButton.Draw()
        SettingsButton.Draw()

        'Draw Lines
        Main.GFX.DrawLine(New Pen(New SolidBrush(Color.FromArgb(0, 90, 194)), 5), New Point(274, 103), New Point(960, 103))
        ' The vertical divider at x 274 starts at y 101 so that it meets the 5-pixel-wide
        ' horizontal line at y 103. Together they close off the 274-pixel left panel that the
        ' labels are fitted into.
        Main.GFX.DrawLine(New Pen(New SolidBrush(Color.FromArgb(0, 90, 194)), 5), New Point(274, 101), New Point(274, 720))

        'Slope Information

        Line = Main.AutoFitText(0, 103, 274, Main.Arial_15_Bold, "Block", True)

        Line = Main.AutoFitText(0, Line, 274, Main.Arial_15, "Mass:", True)
        MassBox.Draw()

        Line = Main.AutoFitText(0, Line, 274, Main.Arial_15, "Distance to Wall:", True)
        DistanceToWallBox.Draw()

        Line = Main.AutoFitText(0, Line, 274, Main.Arial_15, "Friction:", True)
        FrictionBox.Draw()


        Line = Main.AutoFitText(0, Line, 274, Main.Arial_15, "Acceleration:", True)
        AccelerationBox.Draw()

        Line = Main.AutoFitText(0, Line, 274, Main.Arial_15, "Velocity:", True)
        VelocityBox.Draw()

        Line = Main.AutoFitText(0, Line, 274, Main.Arial_15_Bold, "Slope", True)

        Line = Main.AutoFitText(0, Line, 274, Main.Arial_15, "Angle:", True)
        SlopeAngleBox.Draw()

        Line = Main.AutoFitText(0, Line, 274, Main.Arial_15_Bold, "System", True)
        Line = Main.AutoFitText(0, Line, 274, Main.Arial_15, "Gravity:", True)
        GravityBox.Draw()

        Line = Main.AutoFitText(0, Line, 274, Main.Arial_15, "Time:", True)
        TimeBox.Draw()

        'Draw Simulation
        Simulation.Draw()

    End Sub

End Class
