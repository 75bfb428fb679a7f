' Progress page showing the current user's test summary and a score graph for one chosen category.
' Draw lays out the title, the user name and six summary rows with a moving Y cursor and then the
' graph, or it draws a single notice when TestReports is empty. HandleInput leaves for the title
' screens or for Settings through ScreenManager, which applies the additions on its next Update. A
' graph button click makes that button's text the current category and rebuilds GraphPoints
' through SetGraphPoints.
Partial Public Class MyProgressReport : Inherits BaseScreen

    Dim TestReports As List(Of TestReportInfo)
    Dim AverageScore As Integer
    Dim FirstTestDate, RecentTestDate As Date
    Dim BestCategoryName, WorstCategoryName As String

    Dim MainMenuButton As TextButton
    Dim SettingsButton As TextButton

    Dim GraphButtons As List(Of TextButton)
    Dim GraphPoints() As Point
    Dim CurrentCategory As String

    Public Structure TestReportInfo
        Dim Category As String
        Dim Score As Integer
        Dim CompletionDate As Date
    End Structure

    ''' <summary>
    ''' Rounds the mean score of one category's reports with Math.Round's default
    ''' round-half-to-even, so scores of 70 and 75 give 72.5 and then 72. At least one report must
    ''' match, because the division is by the matching count.
    ''' </summary>
    Private Function GetAverageScore(ByVal Category As String) As Integer
        Dim Score As Integer = 0
        Dim Tests As Integer = 0
        For Each Report In TestReports
            If Report.Category = Category Then
                Score += Report.Score
                Tests += 1
            End If
        Next
        Return CInt(Math.Round(Score / Tests))
    End Function

    Public Overrides Sub HandleInput()
        If MainMenuButton.Clicked = "Clicked" Then 'if main menu button has been clicked
            ' UnloadScreen only marks this screen ShutDown, and it is swapped for the queued title
            ' screens on ScreenManager's next Update.
            ScreenManager.UnloadScreen(Name) 'shutdown self
            ScreenManager.AddScreen(New Title) 'add a new title screen
            ScreenManager.AddScreen(New SimulationButton) 'add a new simulation button screen
            ScreenManager.AddScreen(New TestButton) 'add a new test button screen
            ScreenManager.AddScreen(New MyProgressButton) 'add a new my progress button screen
        End If

        If SettingsButton.Clicked = "Clicked" Then 'if settings button clicked
            ScreenManager.UnloadScreen(Name) 'shutdown self
            ' Settings is handed a fresh MyProgressReport, so going back builds the page anew
            ' rather than restoring this instance.
            ScreenManager.AddScreen(New Settings({New MyProgressReport})) 'add a new settings page screen which will return to this screen when finished
        End If

        ' If several graph buttons report a click in one pass, the last one in the list sets the
        ' category.
        For Each Button In GraphButtons 'loop through graph buttons
            If Button.Clicked = "Clicked" Then 'if that button has been clicked
                CurrentCategory = Button.Text
                SetGraphPoints(CurrentCategory)
            End If
        Next

    End Sub

    ''' <summary>
    ''' Draws a black label and a green value side by side so that the pair is centred on x 480. For
    ''' example, widths of 200 and 60 put the label at 350 and the value at 550. Returns the pair's
    ''' text height so Draw can advance its Y cursor.
    ''' </summary>
    Private Function DrawRow(ByVal String1 As String, ByVal String2 As String, ByVal TempY As Integer)
        Dim Width1, Width2 As Integer
        Width1 = Main.GFX.MeasureString(String1, Main.Arial_20).Width
        Width2 = Main.GFX.MeasureString(String2, Main.Arial_20).Width
        Main.GFX.DrawString(String1, Main.Arial_20, Brushes.Black, 480 - (Width1 + Width2) \ 2, TempY)
        Main.GFX.DrawString(String2, Main.Arial_20, New SolidBrush(Color.FromArgb(0, 128, 0)), 480 - (Width1 + Width2) \ 2 + Width1, TempY)
        Return Main.GFX.MeasureString(String1 & String2, Main.Arial_20).Height
    End Function

    Public Overrides Sub Draw()
        ' TempY is the vertical cursor, and each heading and row adds its measured height, with 15
        ' extra pixels below the user name.
        Dim TempY As Integer = 15

        Main.GFX.DrawString("MY PROGRESS", Main.Arial_30_Bold, New SolidBrush(Color.FromArgb(0, 128, 0)), 480 - Main.GFX.MeasureString("MY PROGRESS", Main.Arial_30_Bold).Width \ 2, TempY)
        TempY = TempY + Main.GFX.MeasureString("MY PROGRESS", Main.Arial_30_Bold).Height

        Main.GFX.DrawString(Main.CurrentUser, Main.Arial_30_Bold, Brushes.Black, 480 - Main.GFX.MeasureString(Main.CurrentUser, Main.Arial_30_Bold).Width \ 2, TempY)
        TempY = TempY + (Main.GFX.MeasureString(Main.CurrentUser, Main.Arial_30_Bold).Height + 15)

        MainMenuButton.Draw()
        SettingsButton.Draw()

        ' The summary fields and graph are only drawn when at least one report exists.
        If TestReports.Count > 0 Then
            TempY += DrawRow("Tests Completed: ", TestReports.Count, TempY)
            TempY += DrawRow("Average Score: ", AverageScore & "%", TempY)
            TempY += DrawRow("Date Started: ", FirstTestDate.Date, TempY)
            TempY += DrawRow("Most Recent Test: ", RecentTestDate.Date, TempY)
            TempY += DrawRow("Best Category: ", BestCategoryName, TempY)
            TempY += DrawRow("Worst Category: ", WorstCategoryName, TempY)

            Main.GFX.DrawLine(New Pen(New SolidBrush(Color.FromArgb(0, 128, 0)), 5), 30, 360, 930, 360)
            Main.GFX.DrawString("CATEGORY", Main.Arial_15_Bold, Brushes.Black, 40, 375)

            For Each Button In GraphButtons
                Button.Draw()
            Next
            Main.GFX.DrawString(CurrentCategory, Main.Arial_10, New SolidBrush(Color.FromArgb(0, 128, 0)), 40, 680)

            'Draw Graph
            Main.GFX.DrawRectangle(Pens.Black, 200, 375, 700, 325)

            Main.GFX.DrawLine(New Pen(Brushes.Black, 3), 230, 680, 230, 385)
            Main.GFX.DrawString("100", Main.Arial_12_Bold, Brushes.Black, 198, 380)
            Main.GFX.DrawString("80", Main.Arial_12_Bold, Brushes.Black, 205, 435)
            Main.GFX.DrawString("60", Main.Arial_12_Bold, Brushes.Black, 205, 494)
            Main.GFX.DrawString("%", Main.Arial_15_Bold, Brushes.Black, 205, 523)
            Main.GFX.DrawString("40", Main.Arial_12_Bold, Brushes.Black, 205, 553)
            Main.GFX.DrawString("20", Main.Arial_12_Bold, Brushes.Black, 205, 612)
            Main.GFX.DrawString("0", Main.Arial_12_Bold, Brushes.Black, 210, 670)

            Main.GFX.DrawLine(New Pen(Brushes.Black, 3), 230, 680, 880, 680)
            Main.GFX.DrawString("Test Number", Main.Arial_15_Bold, Brushes.Black, 470, 680)
            ' Gridlines at 680 minus 59 times w fall at y 621, 562, 503, 444 and 385, one for each
            ' 20% step, next to the axis labels drawn above.
            For w As Integer = 1 To 5
                Main.GFX.DrawLine(Pens.Black, 230, 680 - (w * 59), 880, 680 - (w * 59))
            Next

            ' Graphics.DrawLines needs at least two points, so a single test shows only its dot.
            If GraphPoints.Length > 1 Then Main.GFX.DrawLines(New Pen(Brushes.Red, 3), GraphPoints)
            For Each Point In GraphPoints
                ' The large bold full stop is shifted left by 12 and up by 33 pixels so the dot
                ' glyph sits over the data point.
                Main.GFX.DrawString(".", Main.Arial_30_Bold, Brushes.Blue, Point.X - 12, Point.Y - 33)
            Next

        Else
            ' With no reports, only this notice is drawn below the title and buttons, centred on x
            ' 480.
            Main.GFX.DrawString("You have not yet completed any tests.", Main.Arial_30_Bold, New SolidBrush(Color.FromArgb(0, 128, 0)), 480 - Main.GFX.MeasureString("You have not yet completed any tests.", Main.Arial_30_Bold).Width \ 2, 360)
        End If
    End Sub

End Class
