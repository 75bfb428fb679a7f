' Sets a forces-on-slopes test question from a random mass, distance, angle and friction, takes
' three typed answers, then runs ForcesOnSlopesSimulation and grades the answers once it ends. The
' constructor hands the chosen values to the simulation and lays out the question rows.
' HandleInput takes typed answers only before the run. It starts the run only when all three boxes
' are filled. Update notices the first frame after the simulation finishes, builds the score list
' and replaces the simulation with a TestReport. Draw then shows that report instead.
Option Explicit On

Public Class ForcesOnSlopesTest
Inherits BaseScreen

    Dim MenuButton As TextButton
    Dim SettingsButton As TextButton

    Dim AnswerBox1 As NumberBox
    Dim AnswerBox2 As NumberBox
    Dim AnswerBox3 As NumberBox
    Dim MarkButton As TextButton
    ''' <summary>
    ''' Stored already rounded to two places, so grading can compare it directly with the rounded
    ''' typed answer.
    ''' </summary>
    Dim CorrectTimeAnswer As Decimal

    Dim Simulation As ForcesOnSlopesSimulation
    Dim Report As TestReport

    ''' <summary>
    ''' Set when MARK is pressed with an empty box. Draw then blinks the two-decimal-place notice in
    ''' blue instead of showing it steadily in red.
    ''' </summary>
    Dim twoDPWarning As Boolean

    Dim Mass As Single
    Dim DistanceToWall As Single
    Dim Friction As Single
    Dim SlopeAngle As Single

    Public Sub New()
        Dim Red As Color = Color.FromArgb(199, 0, 0)
        Dim currY As Integer

        Name = "ForcesOnSlopesTest"
        Simulation = New ForcesOnSlopesSimulation
        ' The four values are kept here as well as in the simulation because Draw rebuilds the
        ' question text from them every frame.
        Mass = Main.Rand.Next(1, 11)
        DistanceToWall = Main.Rand.Next(2, 21)
        SlopeAngle = Main.Rand.Next(10, 61)
        ' Friction stays below the weight along the slope, so the block always reaches the wall.
        Friction = Main.Rand.Next(0, CInt(Math.Floor(Mass * Simulation.g * Math.Sin(Main.Rad(SlopeAngle)))))
        ' Must run before CorrectTimeAnswer is computed, because that reads
        ' Simulation.Acceleration.
        Simulation.SetTestVariables(Mass, DistanceToWall, Friction, SlopeAngle)
        Simulation.Mode = SimulationMode.Test
        Simulation.Visible = True
        ' From rest, s = ½at², so t = √(2s/a).
        CorrectTimeAnswer = Math.Round(CDec(Math.Sqrt(2 * DistanceToWall / Simulation.Acceleration)), 2)

        MenuButton = New TextButton(New Point(720, 20), New Size(110, 50), "Menu", Main.Arial_15_Bold, New Point(29, 13), 3, Color.White, Red, Red, Red, Color.White, Red, Red, Color.White, Color.Black)
        SettingsButton = New TextButton(New Point(840, 20), New Size(110, 50), "Settings", Main.Arial_15_Bold, New Point(15, 13), 3, Color.White, Red, Red, Red, Color.White, Red, Red, Color.White, Color.Black)
        ' Each answer box stands beside its prompt, on the rows that Draw lays out.
        currY = Main.AutoFitText(0, 103, 274, Main.Arial_15, "A block of mass " + Mass.ToString() + "kg is released from rest on a slope at an angle of " + SlopeAngle.ToString() + "° to the horizontal, with a constant friction of " + Friction.ToString() + "N. A wall perpendicular to the slope is " + DistanceToWall.ToString() + "m away from the block.", False)
        currY = Main.AutoFitText(0, currY, 274, Main.Arial_15, "1) Calculate the normal reaction force on the block (N). [1]", False)
        ' The box takes currY before the "R:" label advances it, so label (x 0) and box (x 35)
        ' share one row.
        AnswerBox1 = New NumberBox(New Point(35, currY), New Size(150, 28), 2, 7, Main.Arial_15, Color.Black, Red)
        currY = Main.AutoFitText(0, currY, 274, Main.Arial_15, "R:", False)
        currY = Main.AutoFitText(0, currY, 274, Main.Arial_15, "2) Calculate the acceleration of the block (m/s²). [2]", False)
        AnswerBox2 = New NumberBox(New Point(35, currY), New Size(150, 28), 2, 7, Main.Arial_15, Color.Black, Red)
        currY = Main.AutoFitText(0, currY, 274, Main.Arial_15, "a:", False)
        currY = Main.AutoFitText(0, currY, 274, Main.Arial_15, "3) Calculate the time taken for the mass to hit the wall (s). [2]", False)
        AnswerBox3 = New NumberBox(New Point(35, currY), New Size(150, 28), 2, 7, Main.Arial_15, Color.Black, Red)
        currY = Main.AutoFitText(0, currY, 274, Main.Arial_15, "t:", False)
        MarkButton = New TextButton(New Point(35, currY), New Size(120, 40), "MARK", Main.Arial_15_Bold, New Point(30, 9), 3, Color.White, Red, Red, Red, Color.White, Red, Red, Color.White, Color.Black)
    End Sub

    Public Overrides Sub HandleInput()
        ' Each exit replaces this screen, so the random question is lost and a new one is drawn
        ' next time.
        If MenuButton.Clicked() = "Clicked" Then
            ScreenManager.UnloadScreen(Name)
            ScreenManager.AddScreen(New TestMenu)
        End If
        If SettingsButton.Clicked() = "Clicked" Then
            ScreenManager.UnloadScreen(Name)
            ScreenManager.AddScreen(New Settings({New TestMenu}))
        End If
        ' Answers can be edited and marked only before the run: once Enabled is set, or the run
        ' has finished, the boxes and MARK are ignored.
        If Simulation.Finished = False And Simulation.Enabled = False Then
            AnswerBox1.HandleInput()
            AnswerBox2.HandleInput()
            AnswerBox3.HandleInput()
            If MarkButton.Clicked() = "Clicked" Then
                If AnswerBox1.CheckFilled() = True And AnswerBox2.CheckFilled() = True And AnswerBox3.CheckFilled() = True Then
                    twoDPWarning = False
                    ' Starting the run is what leads to grading. Update scores the answers after
                    ' the simulation reports Finished.
                    Simulation.Enabled = True
                Else
                    twoDPWarning = True
                End If
            End If
        End If
    End Sub

    Public Overrides Sub Update()
        ' True on one frame only, because the block clears Enabled, so scoring and report creation
        ' happen once per test.
        If Simulation.Finished = True And Simulation.Enabled = True Then
            Dim ScoreList As New List(Of TestQuestionPart)
            Dim Score As TestQuestionPart

            Simulation.Enabled = False
            Simulation.Visible = False

            Score.ScoreOutOf = 1
            Score.CorrectAnswer = "R: " & Math.Round(Simulation.Mass * Simulation.g * Math.Cos(Main.Rad(Simulation.SlopeAngle)), 2) & "N"
            ' Both sides are rounded to two places, so "24.5" and "24.501" both match a correct
            ' value of 24.50.
            If Math.Round(CType(AnswerBox1.Text, Double), 2) = Math.Round(Simulation.Mass * Simulation.g * Math.Cos(Main.Rad(Simulation.SlopeAngle)), 2) Then
                Score.ScoreAchieved = 1
            Else
                Score.ScoreAchieved = 0
            End If
            ScoreList.Add(Score)

            Score.ScoreOutOf = 2
            ' Net force down the slope over mass, e.g. a 30 N weight component, 10 N friction and
            ' 5 kg give (30 − 10) / 5 = 4 m/s².
            Score.CorrectAnswer = "a: " & Math.Round((Simulation.Mass * Simulation.g * Math.Sin(Main.Rad(Simulation.SlopeAngle)) - Simulation.Friction) / Simulation.Mass, 2) & "m/s²"
            If Math.Round(CType(AnswerBox2.Text, Double), 2) = Math.Round((Simulation.Mass * Simulation.g * Math.Sin(Main.Rad(Simulation.SlopeAngle)) - Simulation.Friction) / Simulation.Mass, 2) Then
                ' Marks are all or nothing: a correct answer earns both marks, anything else earns
                ' zero.
                Score.ScoreAchieved = 2
            Else
                Score.ScoreAchieved = 0
            End If
            ScoreList.Add(Score)

            Score.ScoreOutOf = 2
            Score.CorrectAnswer = "t: " & CorrectTimeAnswer.ToString() & "s"
            If Math.Round(CType(AnswerBox3.Text, Double), 2) = CorrectTimeAnswer Then
                Score.ScoreAchieved = 2
            Else
                Score.ScoreAchieved = 0
            End If
            ScoreList.Add(Score)

            Report = New TestReport("Forces On Slopes", ScoreList)
        End If
        Simulation.Update()
        ' Report exists only after the scoring block has run, so it is updated only in this
        ' finished-and-stopped state.
        If Simulation.Finished = True And Simulation.Enabled = False Then
            Report.Update()
        End If
    End Sub

    Public Overrides Sub Draw()
        ' Centres the title on x = 261 by subtracting half its measured width.
        Main.GFX.DrawString("Forces On Slopes", Main.Arial_30_Bold, New SolidBrush(Color.FromArgb(199, 0, 0)), New Point(261 - Main.GFX.MeasureString("Forces On Slopes", Main.Arial_30_Bold).Width \ 2, 25))
        Main.GFX.DrawString("TEST", Main.Arial_50_Bold, New SolidBrush(Color.FromArgb(199, 0, 0)), New Point(522, 10))
        If twoDPWarning = True Then
            ' Shows the notice for 800 ms of each second, so the warning blinks.
            If Now.Millisecond < 800 Then
                Main.GFX.DrawString("All numerical answers must be given to at least two decimal places.", Main.Arial_10, Brushes.Blue, 274 + (2 / 7), 82 + (6 / 7))
            End If
        Else
            Main.GFX.DrawString("All numerical answers must be given to at least two decimal places.", Main.Arial_10, New SolidBrush(Color.FromArgb(199, 0, 0)), 274 + (2 / 7), 82 + (6 / 7))
        End If
        MenuButton.Draw()
        SettingsButton.Draw()

        ' These lines bound the area right of x 274 and below y 103 where the simulation or report
        ' is drawn.
        Main.GFX.DrawLine(New Pen(New SolidBrush(Color.FromArgb(199, 0, 0)), 5), New Point(274, 103), New Point(960, 103))
        Main.GFX.DrawLine(New Pen(New SolidBrush(Color.FromArgb(199, 0, 0)), 5), New Point(274, 101), New Point(274, 720))

        ' In this class, Visible is cleared only in the same step that assigns Report, so the Else
        ' branch has a report to draw.
        If Simulation.Visible = True Then
            Simulation.Draw()
        Else
            Report.Draw()
        End If

        Dim currY As Integer
        ' These calls must repeat the constructor's texts in the same order, or the answer boxes
        ' placed there will sit beside the wrong rows.
        currY = Main.AutoFitText(0, 103, 274, Main.Arial_15, "A block of mass " + Mass.ToString() + "kg is released from rest on a slope at an angle of " + SlopeAngle.ToString() + "° to the horizontal, with a constant friction of " + Friction.ToString() + "N. A wall perpendicular to the slope is " + DistanceToWall.ToString() + "m away from the block.", True)

        currY = Main.AutoFitText(0, currY, 274, Main.Arial_15, "1) Calculate the normal reaction force on the block (N). [1]", True)
        currY = Main.AutoFitText(0, currY, 274, Main.Arial_15, "R:", True)
        AnswerBox1.Draw()

        currY = Main.AutoFitText(0, currY, 274, Main.Arial_15, "2) Calculate the acceleration of the block (m/s²). [2]", True)
        currY = Main.AutoFitText(0, currY, 274, Main.Arial_15, "a:", True)
        AnswerBox2.Draw()

        currY = Main.AutoFitText(0, currY, 274, Main.Arial_15, "3) Calculate the time taken for the mass to hit the wall (s). [2]", True)
        currY = Main.AutoFitText(0, currY, 274, Main.Arial_15, "t:", True)
        AnswerBox3.Draw()

        MarkButton.Draw()
    End Sub
End Class
