' Runs the pulley screen, where a table mass m1 is pulled by a hanging mass m2. A left panel of
' number boxes takes inputs and shows readouts, beside play, pause and stop buttons, and a
' ResolvingForcesSimulation does the stepping and drawing. HandleInput writes entered values into
' the simulation only while it is disabled at T = 0. It then calls ResetVariables and copies the
' results back into every box through GetValuesFromSim; while the simulation is enabled, Update
' does that copy every frame. The constructor and Draw must walk the same AutoFitText label
' sequence, since each box's y comes from that walk.
Imports System.Drawing.Drawing2D

Public Class ResolvingForces
    Inherits BaseScreen

    Private MenuButton As TextButton
    Private SettingsButton As TextButton

    Private PlayButton, PauseButton, StopButton As PictureButton

    Private Simulation As ResolvingForcesSimulation

    ''' <summary>
    ''' Each box is both an input, read in HandleInput, and a readout, overwritten by
    ''' GetValuesFromSim; Velocity, Time and Tension have no input branch.
    ''' </summary>
    Private m1MassBox, m2MassBox, FrictionBox, AccelerationBox, GravityBox, XDistanceBox, YDistanceBox, TimeBox, VelocityBox, TensionBox As NumberBox

    Public Sub New()
        Dim Blue As Color = Color.FromArgb(0, 90, 194)
        Dim y As Integer

        Name = "ResolvingForces"
        MenuButton = New TextButton(New Point(720, 20), New Size(110, 50), "Menu", Main.Arial_15_Bold, New Point(29, 13), 3, Color.White, Blue, Blue, Blue, Color.White, Blue, Blue, Color.White, Color.Black)
        SettingsButton = New TextButton(New Point(840, 20), New Size(110, 50), "Settings", Main.Arial_15_Bold, New Point(15, 13), 3, Color.White, Blue, Blue, Blue, Color.White, Blue, Blue, Color.White, Color.Black)
        PlayButton = New PictureButton(New Point(480, 20), My.Resources.PlayDefault, My.Resources.PlayHover, My.Resources.PlayDown, -1, -1)
        PauseButton = New PictureButton(New Point(540, 20), My.Resources.PauseDefault, My.Resources.PauseHover, My.Resources.PauseDown, -1, -1)
        StopButton = New PictureButton(New Point(600, 20), My.Resources.StopDefault, My.Resources.StopHover, My.Resources.StopDown, -1, -1)

        ' Each box stands beside its label, on the rows that Draw lays out.
        y = Main.AutoFitText(0, 103, 274, Main.Arial_15_Bold, "Mass 1 (m1)", False)
        m1MassBox = New NumberBox(New Point(190, y), New Size(80, 28), 2, 7, Main.Arial_15, Color.Black, Blue)
        y = Main.AutoFitText(0, y, 274, Main.Arial_15, "Mass:", False)
        XDistanceBox = New NumberBox(New Point(190, y), New Size(80, 28), 2, 7, Main.Arial_15, Color.Black, Blue)
        y = Main.AutoFitText(0, y, 274, Main.Arial_15, "Distance to Pulley:", False)
        FrictionBox = New NumberBox(New Point(190, y), New Size(80, 28), 2, 7, Main.Arial_15, Color.Black, Blue)
        y = Main.AutoFitText(0, y, 274, Main.Arial_15, "Friction:", False)
        y = Main.AutoFitText(0, y, 274, Main.Arial_15_Bold, "Mass 2 (m2)", False)
        m2MassBox = New NumberBox(New Point(190, y), New Size(80, 28), 2, 7, Main.Arial_15, Color.Black, Blue)
        y = Main.AutoFitText(0, y, 274, Main.Arial_15, "Mass:", False)
        YDistanceBox = New NumberBox(New Point(190, y), New Size(80, 28), 2, 7, Main.Arial_15, Color.Black, Blue)
        y = Main.AutoFitText(0, y, 274, Main.Arial_15, "Distance to Ground:", False)
        y = Main.AutoFitText(0, y, 274, Main.Arial_15_Bold, "System", False)
        VelocityBox = New NumberBox(New Point(190, y), New Size(80, 28), 2, 7, Main.Arial_15, Color.Black, Blue)
        y = Main.AutoFitText(0, y, 274, Main.Arial_15, "Velocity:", False)
        AccelerationBox = New NumberBox(New Point(190, y), New Size(80, 28), 2, 7, Main.Arial_15, Color.Black, Blue)
        y = Main.AutoFitText(0, y, 274, Main.Arial_15, "Acceleration:", False)
        GravityBox = New NumberBox(New Point(190, y), New Size(80, 28), 2, 7, Main.Arial_15, Color.Black, Blue)
        y = Main.AutoFitText(0, y, 274, Main.Arial_15, "Gravity:", False)
        TimeBox = New NumberBox(New Point(190, y), New Size(80, 28), 2, 7, Main.Arial_15, Color.Black, Blue)
        y = Main.AutoFitText(0, y, 274, Main.Arial_15, "Time:", False)
        ' No label call follows, because Tension is the last row and its label is written only by
        ' Draw, at this same y.
        TensionBox = New NumberBox(New Point(190, y), New Size(80, 28), 2, 7, Main.Arial_15, Color.Black, Blue)

        Simulation = New ResolvingForcesSimulation
        GetValuesFromSim()
    End Sub

    Public Overrides Sub HandleInput()
        Dim DoUpdate As Boolean = True
        ' Both exits unload this screen and its simulation; Settings is handed a new
        ' ResolvingForces, which builds its own new simulation.
        If MenuButton.Clicked = "Clicked" Then
            ScreenManager.UnloadScreen(Name)
            ScreenManager.AddScreen(New SimulationMenu)
        End If
        If SettingsButton.Clicked = "Clicked" Then
            ScreenManager.UnloadScreen(Name)
            ScreenManager.AddScreen(New Settings({New ResolvingForces}))
        End If


        If PlayButton.Clicked = "Clicked" Then
            Simulation.TTimer = Now
            Simulation.Enabled = True
        ElseIf PauseButton.Clicked = "Clicked" Then
            Simulation.Enabled = False
        ElseIf StopButton.Clicked = "Clicked" Then
            ' Stop disables, calls ResetVariables and refreshes the boxes, while Pause only
            ' disables and leaves state and boxes as they were.
            Simulation.Enabled = False
            Simulation.ResetVariables()
            GetValuesFromSim()
        End If


        For Each key In Main.KeysDown
            Select Case key
                Case Keys.Space
                    ' In a single-line If, both statements after Else, joined by the colon, belong
                    ' to the Else branch, so starting with Space stamps TTimer just as Play does.
                    If Simulation.Enabled = True Then Simulation.Enabled = False Else Simulation.TTimer = Now : Simulation.Enabled = True
            End Select
        Next

        ' Entries are accepted only while the simulation is disabled with T at zero, so a paused
        ' run's boxes get no input handling. Boxes are polled in order and the chain stops at the
        ' first one that reports an entry with text, so at most one value changes per frame. An
        ' entry with empty text falls through to the next box.
        If Simulation.Enabled = False And Simulation.T = 0 Then
            If m1MassBox.HandleInput = "Entered" And Not m1MassBox.Text = "" Then
                Simulation.m1Mass = CDec(m1MassBox.Text)
            ElseIf XDistanceBox.HandleInput = "Entered" And Not XDistanceBox.Text = "" Then
                Simulation.xDist = CDec(XDistanceBox.Text)
                ' Distance to ground is kept at 0.8 of distance to pulley, and the y branch
                ' inverts this: entering 5 here gives 4, and entering 4 there gives 5.
                Simulation.yDist = Simulation.xDist * 0.8
            ElseIf FrictionBox.HandleInput = "Entered" And Not FrictionBox.Text = "" Then
                Simulation.Friction = CDec(FrictionBox.Text)
                ' Friction cannot exceed the hanging weight m2·g. With m1 = 2, m2 = 1, g = 9.8 and
                ' friction 3, a = (9.8 − 3) / 3 ≈ 2.27 and tension = 2.27 × 2 + 3 ≈ 7.53, which
                ' equals m2·g − m2·a.
                If Simulation.Friction > Simulation.m2Mass * Simulation.g Then
                    Simulation.Friction = Simulation.m2Mass * Simulation.g
                    Main.MessageBox("Error: Friction cannot be that high")
                End If
                Simulation.Acceleration = (Simulation.m2Mass * Simulation.g - Simulation.Friction) / (Simulation.m1Mass + Simulation.m2Mass)
                Simulation.Tension = Simulation.Acceleration * Simulation.m1Mass + Simulation.Friction
            ElseIf m2MassBox.HandleInput = "Entered" And Not m2MassBox.Text = "" Then
                Simulation.m2Mass = CDec(m2MassBox.Text)
            ElseIf YDistanceBox.HandleInput = "Entered" And Not YDistanceBox.Text = "" Then
                ' A rejected zero leaves both distances unchanged, but DoUpdate stays True, so the
                ' reset below still runs.
                If Not YDistanceBox.Text = "0" Then
                    Simulation.yDist = CDec(YDistanceBox.Text)
                    Simulation.xDist = Simulation.yDist / 0.8
                Else
                    Main.MessageBox("Error: Distance to Ground cannot be 0")
                End If
            ElseIf AccelerationBox.HandleInput = "Entered" And Not AccelerationBox.Text = "" Then
                Simulation.Acceleration = CDec(AccelerationBox.Text)
                ' Friction is solved from the requested acceleration as m2·g − (m1 + m2)·a; with
                ' m1 = 2, m2 = 1 and a = 2 it is 9.8 − 6 = 3.8.
                Simulation.Friction = (Simulation.m2Mass * Simulation.g - Simulation.m1Mass * Simulation.Acceleration - Simulation.m2Mass * Simulation.Acceleration)
                ' An acceleration above m2g / (m1 + m2) would need negative friction, so it is capped
                ' there, where friction is 0.
                If Simulation.Friction < 0 Then
                    Simulation.Friction = 0
                    Simulation.Acceleration = Simulation.m2Mass * Simulation.g / (Simulation.m1Mass + Simulation.m2Mass)
                    Main.MessageBox("Error: Acceleration cannot be that high")
                End If
                Simulation.Tension = Simulation.Acceleration * Simulation.m1Mass + Simulation.Friction
            ElseIf GravityBox.HandleInput = "Entered" And Not GravityBox.Text = "" Then
                Simulation.g = CDec(GravityBox.Text)
            Else
                DoUpdate = False
            End If


            ' After any accepted branch the reset runs and every box is rewritten, so the entered
            ' text is replaced by the simulation's value rounded to 2 places.
            If DoUpdate Then
                Simulation.ResetVariables()
                GetValuesFromSim()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Each value is rounded to 2 decimal places and turned into the box's text; the distance boxes
    ''' show m1X and yDist − m2Y rather than xDist and yDist.
    ''' </summary>
    Private Sub GetValuesFromSim()
        m1MassBox.Text = Math.Round(Simulation.m1Mass, 2)
        m2MassBox.Text = Math.Round(Simulation.m2Mass, 2)
        XDistanceBox.Text = Math.Round(Simulation.m1X, 2)
        FrictionBox.Text = Math.Round(Simulation.Friction, 2)
        YDistanceBox.Text = Math.Round(Simulation.yDist - Simulation.m2Y, 2)
        VelocityBox.Text = Math.Round(Simulation.Velocity, 2)
        GravityBox.Text = Math.Round(Simulation.g, 2)
        AccelerationBox.Text = Math.Round(Simulation.Acceleration, 2)
        TimeBox.Text = Math.Round(Simulation.T, 2)
        TensionBox.Text = Math.Round(Simulation.Tension, 2)
    End Sub

    Public Overrides Sub Update()
        ' The simulation is stepped every frame, but the boxes refresh only while it is enabled,
        ' so after Pause they keep their last values.
        Simulation.Update()
        If Simulation.Enabled Then
            GetValuesFromSim()
        End If
    End Sub

    Public Overrides Sub Draw()
        With Main.GFX
            .DrawString("Resolving Forces", Main.Arial_30_Bold, New SolidBrush(Color.FromArgb(0, 90, 194)), New Point(261 - Main.GFX.MeasureString("Resolving Forces", Main.Arial_30_Bold).Width \ 2, 25)) ' Writes the title at the top of the screen.

            PlayButton.Draw() ' Draws all the buttons
            PauseButton.Draw()
            StopButton.Draw()
            MenuButton.Draw()
            SettingsButton.Draw()
        End With

        Main.GFX.DrawLine(New Pen(New SolidBrush(Color.FromArgb(0, 90, 194)), 5), New Point(274, 103), New Point(960, 103))

        ' Starting at y = 101 makes this 5 px line overlap the horizontal one at the corner;
        ' together they fence the left panel off from the rest of the screen.
        Main.GFX.DrawLine(New Pen(New SolidBrush(Color.FromArgb(0, 90, 194)), 5), New Point(274, 101), New Point(274, 720))
        Dim y As Integer

        ' Repeats the constructor's sequence with the last argument True; each returned y feeds
        ' the next row, so adding or moving a row means changing both lists.
        y = Main.AutoFitText(0, 103, 274, Main.Arial_15_Bold, "Mass 1 (m1)", True)
        y = Main.AutoFitText(0, y, 274, Main.Arial_15, "Mass:", True)
        m1MassBox.Draw()
        y = Main.AutoFitText(0, y, 274, Main.Arial_15, "Distance to Pulley:", True)
        XDistanceBox.Draw()
        y = Main.AutoFitText(0, y, 274, Main.Arial_15, "Friction:", True)
        FrictionBox.Draw()
        y = Main.AutoFitText(0, y, 274, Main.Arial_15_Bold, "Mass 2 (m2)", True)
        y = Main.AutoFitText(0, y, 274, Main.Arial_15, "Mass:", True)
        m2MassBox.Draw()
        y = Main.AutoFitText(0, y, 274, Main.Arial_15, "Distance to Ground:", True)
        YDistanceBox.Draw()
        y = Main.AutoFitText(0, y, 274, Main.Arial_15_Bold, "System", True)
        y = Main.AutoFitText(0, y, 274, Main.Arial_15, "Velocity:", True)
        VelocityBox.Draw()
        y = Main.AutoFitText(0, y, 274, Main.Arial_15, "Acceleration:", True)
        AccelerationBox.Draw()
        y = Main.AutoFitText(0, y, 274, Main.Arial_15, "Gravity:", True)
        GravityBox.Draw()
        y = Main.AutoFitText(0, y, 274, Main.Arial_15, "Time:", True)
        TimeBox.Draw()
        y = Main.AutoFitText(0, y, 274, Main.Arial_15, "Tension:", True)
        TensionBox.Draw()

        Simulation.Draw()
    End Sub
End Class
