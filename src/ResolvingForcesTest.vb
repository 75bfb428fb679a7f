' Runs one randomly generated connected-masses question through the same answer, animate and
' report stages as the projectile test. The constructor sets the masses, friction and distance on
' a ResolvingForcesSimulation and lays out three answer boxes. HandleInput accepts answers until
' MARK starts the simulation, and Update marks them against the simulation's values once it
' finishes. Simulation.Enabled and Simulation.Finished select the stage, and Report exists only
' after marking.
Imports MechanicsSimulation.Main

Public Class ResolvingForcesTest
    Inherits BaseScreen

    Dim MenuButton, SettingsButton As TextButton
    Dim AnswerBox1, AnswerBox2, AnswerBox3 As NumberBox
    Dim MarkButton As TextButton
    Dim CorrectTimeAnswer As Decimal
    Dim Simulation As ResolvingForcesSimulation
    Dim Report As TestReport
    Dim twoDPWarning As Boolean
    Dim m1Mass, m2Mass, Friction, xDist As Single

    Public Sub New()
        Dim Red As Color = Color.FromArgb(199, 0, 0)
        Dim VertPosition As Integer

        Name = "ResolvingForcesTest"
        Simulation = New ResolvingForcesSimulation
        ' The masses and the distance are whole numbers from Main.Rand. They reach
        ' SetTestVariables before the expected time is taken from Simulation.yDist and
        ' Simulation.Acceleration.
        m1Mass = Main.Rand.Next(1, 11)
        m2Mass = Main.Rand.Next(1, 11)
        xDist = Main.Rand.Next(2, 11)
        ' Friction stays below m2's weight, so m2 always reaches the ground.
        Friction = Main.Rand.Next(0, CInt(Math.Floor(m2Mass * Simulation.g)))
        Simulation.SetTestVariables(m1Mass, m2Mass, Friction, xDist)
        Simulation.Mode = SimulationMode.Test
        ' The expected time is fixed here, rounded to two places. With yDist 4 and Acceleration 2
        ' it is √(8/2) = 2.00 s.
        Simulation.Visible = True
        ' From rest, s = ½at², so t = √(2s/a).
        CorrectTimeAnswer = Math.Round(CDec(Math.Sqrt(2 * Simulation.yDist / Simulation.Acceleration)), 2)

        MenuButton = New TextButton(New Point(720, 20), New Size(110, 50), "Menu", Main.Arial_15_Bold, New Point(29, 13), 3, Color.White, Red, Red, Red, Color.White, Red, Red, Color.White, Color.Black)
        SettingsButton = New TextButton(New Point(840, 20), New Size(110, 50), "Settings", Main.Arial_15_Bold, New Point(15, 13), 3, Color.White, Red, Red, Red, Color.White, Red, Red, Color.White, Color.Black)
        ' Each answer box stands beside its prompt, on the rows that Draw lays out.
        VertPosition = Main.AutoFitText(0, 103, 274, Arial_15, "Two masses are connected by a light, inextensible string over a smooth pulley. m1 has a mass of " & m1Mass & "kg and is on a horizontal surface with constant friction of " & Friction & "N. m2 has a mass of " & m2Mass & "kg and is " & xDist * 0.8 & "m above the ground. The system is released from rest.", False)
        VertPosition = Main.AutoFitText(0, VertPosition, 274, Arial_15, "1) Calculate the tension in the string (N). [2]", False)
        AnswerBox1 = New NumberBox(New Point(35, VertPosition), New Size(150, 28), 2, 7, Main.Arial_15, Color.Black, Red)
        VertPosition = Main.AutoFitText(0, VertPosition, 274, Arial_15, "T:", False)
        VertPosition = Main.AutoFitText(0, VertPosition, 274, Arial_15, "2) Calculate the acceleration of the system (m/s²). [2]", False)
        AnswerBox2 = New NumberBox(New Point(35, VertPosition), New Size(150, 28), 2, 7, Main.Arial_15, Color.Black, Red)
        VertPosition = Main.AutoFitText(0, VertPosition, 274, Arial_15, "a:", False)
        VertPosition = Main.AutoFitText(0, VertPosition, 274, Arial_15, "3) Calculate the time taken for m2 to reach the ground (s). [2]", False)
        AnswerBox3 = New NumberBox(New Point(35, VertPosition), New Size(150, 28), 2, 7, Main.Arial_15, Color.Black, Red)
        VertPosition = Main.AutoFitText(0, VertPosition, 274, Arial_15, "t:", False)
        ' MARK sits below the last label row, at the position returned by the final AutoFitText
        ' call.
        MarkButton = New TextButton(New Point(35, VertPosition), New Size(120, 40), "MARK", Main.Arial_15_Bold, New Point(30, 9), 3, Color.White, Red, Red, Red, Color.White, Red, Red, Color.White, Color.Black)
    End Sub

    Public Overrides Sub HandleInput()
        ' Menu and Settings replace this screen and drop the current question.
        If MenuButton.Clicked = "Clicked" Then
            ScreenManager.UnloadScreen(Name)
            ScreenManager.AddScreen(New TestMenu)
        End If
        If SettingsButton.Clicked = "Clicked" Then
            ScreenManager.UnloadScreen(Name)
            ScreenManager.AddScreen(New Settings(New TestMenu))
        End If
        ' The boxes take input only before marking begins, so the answers are fixed once MARK
        ' succeeds.
        If Simulation.Finished = False And Simulation.Enabled = False Then
            AnswerBox1.HandleInput()
            AnswerBox2.HandleInput()
            AnswerBox3.HandleInput()
            If MarkButton.Clicked = "Clicked" Then
                ' All three boxes must pass CheckFilled. Otherwise nothing is marked, and
                ' twoDPWarning makes Draw blink the format notice.
                If AnswerBox1.CheckFilled = True And AnswerBox2.CheckFilled = True And AnswerBox3.CheckFilled = True Then
                    twoDPWarning = False
                    Simulation.Enabled = True
                Else : twoDPWarning = True
                End If
            End If
        End If
    End Sub

    Public Overrides Sub Update()
        ' This block runs once, on the frame where the finished simulation is still enabled.
        ' Disabling and hiding the simulation prevents a second pass and lets Draw show the
        ' report.
        If Simulation.Finished = True And Simulation.Enabled = True Then
            Dim PartsOfQuestion As New List(Of TestQuestionPart)
            Dim Part As TestQuestionPart
            Simulation.Enabled = False
            Simulation.Visible = False
            ' Each part is all or nothing for 2 marks, 6 in total, and both sides are rounded to
            ' two places before comparing.
            Part.ScoreOutOf = 2
            Part.CorrectAnswer = "T: " & Math.Round(Simulation.Tension, 2) & "N"
            If Math.Round(CDbl(AnswerBox1.Text), 2) = Math.Round(Simulation.Tension, 2) Then
                Part.ScoreAchieved = 2
            Else : Part.ScoreAchieved = 0
            End If
            PartsOfQuestion.Add(Part)
            Part.ScoreOutOf = 2
            ' The expected acceleration comes from m1 alone: the net horizontal force on it is T −
            ' F, so a = (T − F) / m1. With Tension 30, Friction 10 and m1Mass 5, that gives 4
            ' m/s².
            Part.CorrectAnswer = "a: " & Math.Round((Simulation.Tension - Simulation.Friction) / m1Mass, 2) & "m/s²"
            If Math.Round(CDbl(AnswerBox2.Text), 2) = Math.Round((Simulation.Tension - Simulation.Friction) / m1Mass, 2) Then
                Part.ScoreAchieved = 2
            Else : Part.ScoreAchieved = 0
            End If
            PartsOfQuestion.Add(Part)
            Part.ScoreOutOf = 2
            Part.CorrectAnswer = "t: " & CorrectTimeAnswer & "s"
            ' The typed time is compared with the Decimal fixed in the constructor, not with a
            ' value recomputed from the finished run.
            If Math.Round(CDbl(AnswerBox3.Text), 2) = CorrectTimeAnswer Then
                Part.ScoreAchieved = 2
            Else : Part.ScoreAchieved = 0
            End If
            PartsOfQuestion.Add(Part)
            Report = New TestReport("Resolving Forces", PartsOfQuestion)
        End If
        ' The simulation is updated every frame, but Report.Update waits for the
        ' finished-and-disabled stage that the marking block sets up.
        Simulation.Update()
        If Simulation.Finished = True And Simulation.Enabled = False Then
            Report.Update()
        End If
    End Sub

    Public Overrides Sub Draw()
        Main.GFX.DrawString("Resolving Forces", Arial_30_Bold, New SolidBrush(Color.FromArgb(199, 0, 0)), New Point(261 - Main.GFX.MeasureString("Resolving Forces", Arial_30_Bold).Width \ 2, 25))
        Main.GFX.DrawString("TEST", Arial_50_Bold, New SolidBrush(Color.FromArgb(199, 0, 0)), New Point(522, 10))
        ' While twoDPWarning is set, the notice blinks blue for 800 ms of each second; otherwise
        ' it is drawn steadily in red.
        If twoDPWarning = True Then
            If Now.Millisecond < 800 Then
                Main.GFX.DrawString("All numerical answers must be given to at least two decimal places.", Arial_10, Brushes.Blue, 274.2857, 82.85714285714)
            End If
        Else
            Main.GFX.DrawString("All numerical answers must be given to at least two decimal places.", Arial_10, New SolidBrush(Color.FromArgb(199, 0, 0)), 274.2857, 82.85714285714)
        End If
        MenuButton.Draw()
        SettingsButton.Draw()
        Main.GFX.DrawLine(New Pen(New SolidBrush(Color.FromArgb(199, 0, 0)), 5), New Point(274, 103), New Point(960, 103))
        Main.GFX.DrawLine(New Pen(New SolidBrush(Color.FromArgb(199, 0, 0)), 5), New Point(274, 101), New Point(274, 720))

        ' Report is drawn only after the marking block has hidden the simulation.
        If Simulation.Visible = True Then
            Simulation.Draw()
        Else : Report.Draw()
        End If
        ' The question text gives m2's height as xDist × 0.8 (xDist 5 shows 4m). These AutoFitText
        ' calls repeat the constructor's sequence so that the boxes stay beside their labels.
        Dim VertPosition As Integer = Main.AutoFitText(0, 103, 274, Arial_15, "Two masses are connected by a light, inextensible string over a smooth pulley. m1 has a mass of " & m1Mass & "kg and is on a horizontal surface with constant friction of " & Friction & "N. m2 has a mass of " & m2Mass & "kg and is " & xDist * 0.8 & "m above the ground. The system is released from rest.", True)
        VertPosition = Main.AutoFitText(0, VertPosition, 274, Arial_15, "1) Calculate the tension in the string (N). [2]", True)
        VertPosition = Main.AutoFitText(0, VertPosition, 274, Arial_15, "T:", True)
        AnswerBox1.Draw()
        VertPosition = Main.AutoFitText(0, VertPosition, 274, Arial_15, "2) Calculate the acceleration of the system (m/s²). [2]", True)
        VertPosition = Main.AutoFitText(0, VertPosition, 274, Arial_15, "a:", True)
        AnswerBox2.Draw()
        VertPosition = Main.AutoFitText(0, VertPosition, 274, Arial_15, "3) Calculate the time taken for m2 to reach the ground (s). [2]", True)
        VertPosition = Main.AutoFitText(0, VertPosition, 274, Arial_15, "t:", True)
        AnswerBox3.Draw()
        MarkButton.Draw()
    End Sub

End Class
