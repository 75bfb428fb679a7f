' Runs one randomly generated projectile question. The constructor picks the launch and wall
' values, hands them to a ProjectileMotionSimulation, works out the expected answers and lays out
' the question panel. HandleInput collects the typed components and the time, plus a Yes/No
' choice; that choice fixes the final part's result and starts the simulation. Update waits for
' the simulation to finish, marks every part into a TestReport and hides the simulation, and Draw
' then shows the report in its place. Simulation.Enabled and Simulation.Finished together mark the
' stage: answering, animating or reporting.
Imports MechanicsSimulation.Main

Public Class ProjectileMotionTest
    Inherits BaseScreen

    Dim MenuButton, SettingsButton As TextButton
    Dim AnswerBox1, AnswerBox2, AnswerBox3 As NumberBox
    Dim AnswerButton1, AnswerButton2 As TextButton
    Dim CorrectFinalAnswer As String
    Dim CorrectTimeAnswer As Decimal
    Dim BallReachesWall, CorrectButton As Boolean
    Dim Simulation As ProjectileMotionSimulation
    Dim Report As TestReport
    Dim twoDPWarning As Boolean
    Dim WallHeight, WallGap As Integer
    Dim XDistance, Speed, Angle As Single

    Public Sub New()
        Dim Red As Color = Color.FromArgb(199, 0, 0)
        Dim VertPosition As Integer
        Dim TimeAtWall, HeightAtWall As Double

        Name = "ProjectileMotionTest"
        Simulation = New ProjectileMotionSimulation
        ' Every value comes from Main.Rand, so each new screen gets a new question with
        ' whole-number inputs.
        Speed = Main.Rand.Next(10, 26)
        Angle = Main.Rand.Next(20, 71)
        XDistance = Main.Rand.Next(5, 26)
        WallHeight = Main.Rand.Next(1, 6)
        WallGap = Main.Rand.Next(1, 4)
        ' SetTestVariables runs before any expected answer is worked out. Those answers read
        ' Simulation.FiringV and Simulation.g rather than recomputing from Speed and Angle, so the
        ' marking uses the simulation's own values.
        Simulation.SetTestVariables(WallHeight, WallGap, Speed, Angle, XDistance)
        Simulation.Mode = SimulationMode.Test
        Simulation.Visible = True
        ' The wall stands XDistance from the ball's start, so the ball reaches it when its range,
        ' v²·sin 2θ / |g|, is at least that, and goes through when it is then between the gap's edges.
        BallReachesWall = Speed ^ 2 * Math.Sin(2 * Main.Rad(Angle)) / Math.Abs(Simulation.g) >= XDistance
        ' Horizontal speed is constant, so the time to cover XDistance is XDistance / vx, and the
        ' height at that time is vy·t + ½g·t². With FiringV (10, 10), g of −9.8 and XDistance 20,
        ' t = 2 s and height = 20 − 19.6 = 0.4 m.
        TimeAtWall = XDistance / Simulation.FiringV.X
        HeightAtWall = Simulation.FiringV.Y * TimeAtWall + 0.5 * Simulation.g * TimeAtWall ^ 2
        ' The time is kept as a Decimal rounded to two places, the same precision Update rounds
        ' the typed time to before comparing.
        CorrectTimeAnswer = Math.Round(CDec(TimeAtWall), 2)
        ' The gap test is strict at both edges. With WallHeight 2 and WallGap 3 the height must
        ' lie strictly between 2 and 5, so the 0.4 m above gives "No", as does any case where the
        ' range falls short of the wall.
        If BallReachesWall And HeightAtWall > WallHeight And HeightAtWall < WallHeight + WallGap Then
            CorrectFinalAnswer = "Yes"
        Else
            CorrectFinalAnswer = "No"
        End If

        MenuButton = New TextButton(New Point(720, 20), New Size(110, 50), "Menu", Main.Arial_15_Bold, New Point(29, 13), 3, Color.White, Red, Red, Red, Color.White, Red, Red, Color.White, Color.Black)
        SettingsButton = New TextButton(New Point(840, 20), New Size(110, 50), "Settings", Main.Arial_15_Bold, New Point(15, 13), 3, Color.White, Red, Red, Red, Color.White, Red, Red, Color.White, Color.Black)
        ' Each answer box stands beside its prompt, on the rows that Draw lays out.
        VertPosition = Main.AutoFitText(0, 103, 274, Arial_15, "A ball is fired from a cannon at " & Angle & "° to the horizontal at " & Speed & "m/s. A wall " & XDistance & "m away has a " & WallGap & "m gap " & WallHeight & "m above the ground.", False)
        VertPosition = Main.AutoFitText(0, VertPosition, 274, Arial_15, "1) Calculate the X and Y components of the initial velocity (m/s). [2]", False)
        AnswerBox1 = New NumberBox(New Point(35, VertPosition), New Size(150, 28), 2, 7, Main.Arial_15, Color.Black, Red)
        VertPosition = VertPosition + (Main.GFX.MeasureString("X:", Arial_15).Height + 15)
        AnswerBox2 = New NumberBox(New Point(35, VertPosition), New Size(150, 28), 2, 7, Main.Arial_15, Color.Black, Red)
        ' The time prompt exists only when the ball reaches the wall; otherwise VertPosition stays
        ' on the Y row.
        If BallReachesWall = True Then
            VertPosition = VertPosition + (Main.GFX.MeasureString("Y:", Arial_15).Height + 15)
            VertPosition = Main.AutoFitText(0, VertPosition, 274, Arial_15, "2) Calculate the time at which the ball will reach the wall (s). [1]", False)
        End If
        ' AnswerBox3 is always created, so the field is never Nothing, but HandleInput and Draw
        ' use it only when BallReachesWall is True.
        AnswerBox3 = New NumberBox(New Point(35, VertPosition), New Size(150, 28), 2, 7, Main.Arial_15, Color.Black, Red)
        VertPosition = VertPosition + (Main.GFX.MeasureString("t:", Arial_15).Height + 15)
        ' The last question is numbered 3 or 2, matching the QuestionPart counter that Draw uses
        ' for the same rows.
        VertPosition = Main.AutoFitText(0, VertPosition, 274, Arial_15, If(BallReachesWall, 3, 2) & ") Will the ball go through the gap? [3]", False)
        AnswerButton1 = New TextButton(New Point(35, VertPosition), New Size(100, 40), "Yes", Main.Arial_15_Bold, New Point(32, 9), 3, Color.White, Red, Red, Red, Color.White, Red, Red, Color.White, Color.Black)
        AnswerButton2 = New TextButton(New Point(155, VertPosition), New Size(100, 40), "No", Main.Arial_15_Bold, New Point(36, 9), 3, Color.White, Red, Red, Red, Color.White, Red, Red, Color.White, Color.Black)
    End Sub

    Public Overrides Sub HandleInput()
        Dim ButtonOneClick, ButtonTwoClick As Boolean
        ButtonOneClick = False
        ButtonTwoClick = False
        ' Both navigation buttons replace this screen outright and discard the current question;
        ' Settings is handed a new TestMenu.
        If MenuButton.Clicked = "Clicked" Then
            ScreenManager.UnloadScreen(Name)
            ScreenManager.AddScreen(New TestMenu)
        End If
        If SettingsButton.Clicked = "Clicked" Then
            ScreenManager.UnloadScreen(Name)
            ScreenManager.AddScreen(New Settings(New TestMenu))
        End If
        ' Answers can be changed only before marking starts. Once Simulation.Enabled is set, or
        ' the simulation has finished, input to the boxes and the Yes/No buttons is ignored.
        If Simulation.Finished = False And Simulation.Enabled = False Then
            AnswerBox1.HandleInput()
            AnswerBox2.HandleInput()
            If BallReachesWall = True Then AnswerBox3.HandleInput()
            If AnswerButton1.Clicked = "Clicked" Then ButtonOneClick = True
            If AnswerButton2.Clicked = "Clicked" Then ButtonTwoClick = True
            If ButtonOneClick = True Or ButtonTwoClick = True Then
                ' And binds tighter than Or, so the third clause reads False Or (True And filled):
                ' AnswerBox3 must pass CheckFilled only when the time question is shown.
                If AnswerBox1.CheckFilled = True And AnswerBox2.CheckFilled = True And (BallReachesWall = False Or BallReachesWall = True And AnswerBox3.CheckFilled = True) Then
                    ' The Yes/No choice is judged at click time and kept in CorrectButton, because
                    ' Update does the marking only after the animation ends.
                    If (ButtonOneClick = True And CorrectFinalAnswer = "Yes") Or (ButtonTwoClick = True And CorrectFinalAnswer = "No") Then
                        CorrectButton = True
                    Else
                        CorrectButton = False
                    End If
                    twoDPWarning = False
                    ' Enabling the simulation starts the run that Update waits for. If any
                    ' required box fails CheckFilled, twoDPWarning is set instead and Draw flashes
                    ' the answer-format notice.
                    Simulation.Enabled = True
                Else : twoDPWarning = True
                End If
            End If
        End If
    End Sub

    Public Overrides Sub Update()
        ' This block runs on the one frame where the simulation has finished but is still enabled.
        ' Disabling and hiding it at once stops the block from repeating and switches Draw from
        ' the simulation to the report.
        If Simulation.Finished = True And Simulation.Enabled = True Then
            Dim PartsOfQuestion As New List(Of TestQuestionPart)
            Dim Part As TestQuestionPart
            Simulation.Enabled = False
            Simulation.Visible = False
            Part.ScoreOutOf = 2
            Part.ScoreAchieved = 0
            ' Part 1 gives one mark per component, and both sides are rounded to two places first,
            ' so 14.142 typed as 14.14 still scores.
            Part.CorrectAnswer = "X: " & Math.Round(Simulation.FiringV.X, 2) & "m/s Y: " & Math.Round(Simulation.FiringV.Y, 2) & "m/s"
            If Math.Round(CDbl(AnswerBox1.Text), 2) = Math.Round(Simulation.FiringV.X, 2) Then
                Part.ScoreAchieved += 1
            End If
            If Math.Round(CDbl(AnswerBox2.Text), 2) = Math.Round(Simulation.FiringV.Y, 2) Then
                Part.ScoreAchieved += 1
            End If
            PartsOfQuestion.Add(Part)
            ' The time part is added only when it was asked, so the report holds two or three
            ' parts worth 5 or 6 marks in all.
            If BallReachesWall = True Then
                Part.ScoreOutOf = 1
                Part.ScoreAchieved = 0
                Part.CorrectAnswer = "t: " & CorrectTimeAnswer & "s"
                If Math.Round(CDbl(AnswerBox3.Text), 2) = CorrectTimeAnswer Then
                    Part.ScoreAchieved = 1
                End If
                PartsOfQuestion.Add(Part)
            End If
            Part.ScoreOutOf = 3
            Part.ScoreAchieved = 0
            Part.CorrectAnswer = CorrectFinalAnswer
            ' The final part is all or nothing: 3 marks when CorrectButton was set at click time.
            If CorrectButton = True Then Part.ScoreAchieved = 3
            PartsOfQuestion.Add(Part)
            Report = New TestReport("Projectile Motion", PartsOfQuestion)
        End If
        Simulation.Update()
        ' Simulation.Update runs every frame, but Report.Update is called only in the
        ' finished-and-disabled stage that the marking block sets up, after Report has been
        ' created.
        If Simulation.Finished = True And Simulation.Enabled = False Then
            Report.Update()
        End If
    End Sub

    Public Overrides Sub Draw()
        ' The title is centred on x = 261 by subtracting half its measured width.
        Main.GFX.DrawString("Projectile Motion", Arial_30_Bold, New SolidBrush(Color.FromArgb(199, 0, 0)), New Point(261 - Main.GFX.MeasureString("Projectile Motion", Arial_30_Bold).Width \ 2, 25))
        Main.GFX.DrawString("TEST", Arial_50_Bold, New SolidBrush(Color.FromArgb(199, 0, 0)), New Point(522, 10))
        If twoDPWarning = True Then
            ' While twoDPWarning is set, the notice is drawn in blue only during the first 800 ms
            ' of each second, so it blinks; otherwise it is drawn steadily in red.
            If Now.Millisecond < 800 Then
                Main.GFX.DrawString("All numerical answers must be given to at least two decimal places.", Arial_10, Brushes.Blue, 274.2857, 82.85714285714)
            End If
        Else
            Main.GFX.DrawString("All numerical answers must be given to at least two decimal places.", Arial_10, New SolidBrush(Color.FromArgb(199, 0, 0)), 274.2857, 82.85714285714)
        End If
        MenuButton.Draw()
        SettingsButton.Draw()
        ' These two lines separate the question panel, left of x = 274, from the simulation area
        ' below y = 103.
        Main.GFX.DrawLine(New Pen(New SolidBrush(Color.FromArgb(199, 0, 0)), 5), New Point(274, 103), New Point(960, 103))
        Main.GFX.DrawLine(New Pen(New SolidBrush(Color.FromArgb(199, 0, 0)), 5), New Point(274, 101), New Point(274, 720))
        If Simulation.Visible = True Then
            Simulation.Draw()
        Else : Report.Draw()
        End If
        ' Rows are laid out in the same order and with the same advances as in the constructor,
        ' which placed the answer boxes; changing one layout without the other puts the boxes out
        ' of line.
        Dim QuestionPart As Integer = 1
        Dim VertPosition As Integer = Main.AutoFitText(0, 103, 274, Arial_15, "A ball is fired from a cannon at " & Angle & "° to the horizontal at " & Speed & "m/s. A wall " & XDistance & "m away has a " & WallGap & "m gap " & WallHeight & "m above the ground.", True)
        VertPosition = Main.AutoFitText(0, VertPosition, 274, Arial_15, QuestionPart & ") Calculate the X and Y components of the initial velocity (m/s). [2]", True)
        QuestionPart += 1
        Main.GFX.DrawString("X:", Arial_15, Brushes.Black, 0, VertPosition)
        AnswerBox1.Draw()
        VertPosition = VertPosition + (Main.GFX.MeasureString("X:", Arial_15).Height + 15)
        Main.GFX.DrawString("Y:", Arial_15, Brushes.Black, 0, VertPosition)
        AnswerBox2.Draw()
        If BallReachesWall = True Then
            VertPosition = VertPosition + (Main.GFX.MeasureString("Y:", Arial_15).Height + 15)
            VertPosition = Main.AutoFitText(0, VertPosition, 274, Arial_15, QuestionPart & ") Calculate the time at which the ball will reach the wall (s). [1]", True)
            QuestionPart += 1
            Main.GFX.DrawString("t:", Arial_15, Brushes.Black, 0, VertPosition)
            AnswerBox3.Draw()
        End If
        ' This advance runs even when the time row is skipped, matching the unconditional advance
        ' in the constructor.
        VertPosition = VertPosition + (Main.GFX.MeasureString("t:", Arial_15).Height + 15)
        VertPosition = Main.AutoFitText(0, VertPosition, 274, Arial_15, QuestionPart & ") Will the ball go through the gap? [3]", True)
        AnswerButton1.Draw()
        AnswerButton2.Draw()
    End Sub
End Class
