''' <summary>
''' Results screen for a finished test. The constructor totals the parts and appends the result to
''' the current user's save file at once. Draw lays the report out row by row through DrawRow.
''' Update restarts the test whose title was passed in as Name. ReadTestReports parses the same save
''' format back into MyProgressReport.TestReportInfo records.
''' </summary>
Public Class TestReport
    Inherits BaseScreen

    Dim Size As Size

    Dim AnotherTestButton As TextButton

    Dim CompletionDate As Date
    Dim Parts As List(Of TestQuestionPart)

    Dim TotalAchieved As Integer
    Dim TotalOutOf As Integer

    ''' <summary>
    ''' Marks the test and adds its result to the current user's save file.
    ''' </summary>
    Public Sub New(ByVal Title As String, ByVal InputParts As List(Of TestQuestionPart))
        Dim Red As Color = Color.FromArgb(199, 0, 0)
        ' The file is read before anything is written, so the new record is added to the existing
        ' ones rather than replacing them.
        Dim SavedText As String = ReadSaveFile()

        ' The title doubles as the screen name and is the key Update matches to restart a test.
        Name = Title
        Location = New Point(274, 103)
        Size = New Size(686, 617)
        CompletionDate = Now
        Parts = InputParts
        For Each Part As TestQuestionPart In Parts
            TotalAchieved += Part.ScoreAchieved
            TotalOutOf += Part.ScoreOutOf
        Next
        ' The button is centred under the panel: 274 + 686 \ 2 - 90 gives X 527 for the 180-wide
        ' button.
        AnotherTestButton = New TextButton(New Point(Location.X + Size.Width \ 2 - 90, 650), New Size(180, 50), "Another Test", Main.Arial_15_Bold, New Point(32, 13), 3, Color.White, Red, Red, Red, Color.White, Red, Red, Color.White, Color.Black)

        ' A line break separates records only when earlier text exists, so the first record has no
        ' leading break.
        If SavedText <> "" Then SavedText &= vbLf
        ' Each record is the title, the rounded percent and a round-trip date; Math.Round rounds
        ' halves to even, so a score of 5 out of 8 is stored as 62.
        SavedText &= Name & "," & CInt(Math.Round(TotalAchieved / TotalOutOf * 100)) & "," & CompletionDate.ToString("o")
        IO.File.WriteAllText(Main.CurrentUser & ".sv", Main.EncryptString(SavedText))
    End Sub

    ''' <summary>
    ''' The current user's save file, decrypted: one line a result, with its category, score in %
    ''' and completion date.
    ''' </summary>
    Private Shared Function ReadSaveFile() As String
        If Not IO.File.Exists(Main.CurrentUser & ".sv") Then Return ""
        Return Main.DecryptString(IO.File.ReadAllText(Main.CurrentUser & ".sv"))
    End Function

    Public Shared Function ReadTestReports() As List(Of MyProgressReport.TestReportInfo)
        Dim Reports As New List(Of MyProgressReport.TestReportInfo)
        ' A missing file gives an empty string and so an empty list, and empty lines are dropped
        ' by the split.
        For Each Line As String In ReadSaveFile().Split({vbLf}, StringSplitOptions.RemoveEmptyEntries)
            Dim Fields() As String = Line.Split(","c)
            ' The invariant culture and RoundtripKind read the "o" format written by the
            ' constructor back as the same kind of date.
            Reports.Add(New MyProgressReport.TestReportInfo With {.Category = Fields(0), .Score = CInt(Fields(1)), .CompletionDate = Date.Parse(Fields(2), Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.RoundtripKind)})
        Next
        Return Reports
    End Function

    Public Overrides Sub Update()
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
    ''' Centres the two strings as one run on the panel's middle, drawing the second in red straight
    ''' after the first, and returns the bold row height so callers can advance TempY.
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

        ' Rows start a seventh of the way down: 103 + 617 / 7 gives 191.
        Dim TempY As Integer = Location.Y + Size.Height * 1 / 7

        Main.GFX.DrawString(Name & " Test Report", Main.Arial_20_Bold, New SolidBrush(Color.FromArgb(199, 0, 0)), Location.X + Size.Width \ 2 - Main.GFX.MeasureString(Name & " Test Report", Main.Arial_20_Bold).Width \ 2, TempY)
        TempY += Main.GFX.MeasureString(Name & " Test Report", Main.Arial_20_Bold).Height

        For i = 0 To Parts.Count - 1
            TempY += DrawRow("Part " & i + 1 & ": ", Parts(i).ScoreAchieved & "/" & Parts(i).ScoreOutOf, TempY)
            TempY += DrawRow("Correct Answer: ", Parts(i).CorrectAnswer, TempY)

            ' A blank pair only advances TempY, which spaces the parts apart.
            TempY += DrawRow(" ", " ", TempY)
        Next

        TempY += DrawRow("Total: ", TotalAchieved & "/" & TotalOutOf & " (" & Math.Round(TotalAchieved / TotalOutOf * 100) & "%)", TempY)
        TempY += DrawRow("Date: ", CompletionDate.Date, TempY)

        ' Minutes are padded by hand, so 14:07 shows as 14:07 rather than 14:7; the hour is not
        ' padded.
        If CompletionDate.Minute < 10 Then
            TempY += DrawRow("Time: ", CompletionDate.Hour & ":0" & CompletionDate.Minute, TempY)
        Else
            TempY += DrawRow("Time: ", CompletionDate.Hour & ":" & CompletionDate.Minute, TempY)
        End If

        AnotherTestButton.Draw()
    End Sub
End Class
