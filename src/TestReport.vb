Public Class TestReport
    Inherits BaseScreen

    Dim Size As Size

    Dim AnotherTestButton As TextButton

    Dim CompletionDate As Date
    Dim Parts As List(Of TestQuestionPart)

    Dim TotalAchieved As Integer
    Dim TotalOutOf As Integer

    Public Overrides Sub Update()
        ' Name selects the test to restart: that test screen is unloaded by name before a fresh
        ' one is added. Other names do nothing.
        If AnotherTestButton.Clicked = "Clicked" Then
            Select Case Name
                Case "Projectile Motion"
                    ScreenManager.UnloadScreen("ProjectileMotionTest")
                    ScreenManager.AddScreen(New ProjectileMotionTest)
                Case "Resolving Forces"
                    ScreenManager.UnloadScreen("ResolvingForcesTest")
                    ScreenManager.AddScreen(New ResolvingForcesTest)

                Case "Forces On Slopes"
                    ScreenManager.UnloadScreen("ForcesOnSlopesTest")
                    ScreenManager.AddScreen(New ForcesOnSlopesTest)
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Centres String1 and String2 as one line and returns the height measured in the bold font;
    ''' the caller moves TempY down by it.
    ''' </summary>
    Private Function DrawRow(String1 As String, String2 As String, TempY As Integer)
        Dim String1Width As Integer = Main.GFX.MeasureString(String1, Main.Arial_15).Width
        Dim String2Width As Integer = Main.GFX.MeasureString(String2, Main.Arial_15).Width

        Main.GFX.DrawString(String1, Main.Arial_15, Brushes.Black, Location.X + Size.Width \ 2 - (String1Width + String2Width) \ 2, TempY)
        Main.GFX.DrawString(String2, Main.Arial_15, New SolidBrush(Color.FromArgb(199, 0, 0)), Location.X + Size.Width \ 2 - (String1Width + String2Width) \ 2 + String1Width, TempY)

        Return Main.GFX.MeasureString(String1 & String2, Main.Arial_15_Bold).Height
    End Function

    Public Overrides Sub Draw()
        Main.GFX.DrawString("User: ", Main.Arial_10, Brushes.Black, Location)
        Main.GFX.DrawString(Main.CurrentUser, Main.Arial_10, New SolidBrush(Color.FromArgb(199, 0, 0)), New Point(Location.X + Main.GFX.MeasureString("User: ", Main.Arial_10).Width, Location.Y))

        ' One seventh of the height down: on a 700-pixel screen the title starts 100 below
        ' Location.Y.
        Dim TempY As Integer = Location.Y + Size.Height * 1 / 7

        Main.GFX.DrawString(Name & " Test Report", Main.Arial_20_Bold, New SolidBrush(Color.FromArgb(199, 0, 0)), Location.X + Size.Width \ 2 - Main.GFX.MeasureString(Name & " Test Report", Main.Arial_20_Bold).Width \ 2, TempY)
        TempY += Main.GFX.MeasureString(Name & " Test Report", Main.Arial_20_Bold).Height

        For i = 0 To Parts.Count - 1
            TempY += DrawRow("Part " & i + 1 & ": ", Parts(i).ScoreAchieved & "/" & Parts(i).ScoreOutOf, TempY)
            TempY += DrawRow("Correct Answer: ", Parts(i).CorrectAnswer, TempY)

            TempY += DrawRow(" ", " ", TempY)
        Next

        ' With 7 of 9 marks this shows 7/9 (78%). A TotalOutOf of 0 gives NaN or infinity rather
        ' than an error, since / divides as Double.
        TempY += DrawRow("Total: ", TotalAchieved & "/" & TotalOutOf & " (" & Math.Round(TotalAchieved / TotalOutOf * 100) & "%)", TempY)
        TempY += DrawRow("Date: ", CompletionDate.Date, TempY)

        ' Minutes under 10 get a leading zero, e.g. 9:05; hours are never padded.
        If CompletionDate.Minute < 10 Then
            TempY += DrawRow("Time: ", CompletionDate.Hour & ":0" & CompletionDate.Minute, TempY)
        Else
            TempY += DrawRow("Time: ", CompletionDate.Hour & ":" & CompletionDate.Minute, TempY)
        End If

        AnotherTestButton.Draw()
    End Sub
End Class
