' Builds the test selection screen. It has five fixed row slots, and each titled slot shows a
' name, the player's rounded average score from saved test reports and a START button; a RANDOM
' row above picks one of them. HandleInput maps a chosen title to a new test screen and swaps
' itself out for it, or rebuilds the main menu, or opens Settings. Scores are read only when the
' menu is constructed, and the test screens shown here create a new TestMenu when they return to
' it.
Imports MechanicsSimulation.Main

Public Class TestMenu
    Inherits BaseScreen

    Dim MainMenuButton, SettingsButton, RandomTestButton As TextButton
    ''' <summary>
    ''' Only Enabled rows are drawn or clickable. An AvgScore of −1 means there is no saved result
    ''' for that title.
    ''' </summary>
    Private Structure TestInfo
        Dim Title As String
        Dim AvgScore As Integer
        Dim TestButton As TextButton
        Dim Location As Point
        Dim Enabled As Boolean
    End Structure
    Dim Tests As TestInfo()
    Dim NumOfTests As Integer
    Const TestInfoHeight As Single = 102.85714285714

    Public Sub New()
        Dim Red As Color = Color.FromArgb(199, 0, 0)
        Dim Results As List(Of MyProgressReport.TestReportInfo) = TestReport.ReadTestReports()

        Name = "TestMenu"
        MainMenuButton = New TextButton(New Point(640, 25), New Size(150, 50), "Main Menu", Arial_15_Bold, New Point(22, 13), 3, Color.White, Red, Red, Red, Color.White, Red, Red, Color.White, Color.Black)
        SettingsButton = New TextButton(New Point(800, 25), New Size(150, 50), "Settings", Arial_15_Bold, New Point(35, 13), 3, Color.White, Red, Red, Red, Color.White, Red, Red, Color.White, Color.Black)
        RandomTestButton = New TextButton(New Point(660, 127), New Size(130, 55), "START", Arial_15_Bold, New Point(34, 15), 3, Color.White, Red, Red, Red, Color.White, Red, Red, Color.White, Color.Black)

        ' The three tests fill the rows under RANDOM; the last two rows are kept empty.
        NumOfTests = 3
        ' ReDim Tests(4) makes indices 0 to 4, and Enabled is derived from NumOfTests. Adding a
        ' test therefore means raising NumOfTests and giving the next slot a title and a Case in
        ' HandleInput.
        ReDim Tests(4)
        Tests(0).Title = "Projectile Motion"
        Tests(1).Title = "Forces On Slopes"
        Tests(2).Title = "Resolving Forces"
        For Count As Integer = 0 To 4
            ' The title is copied into a local for the lambda to capture. Only report entries
            ' whose Category equals it exactly are averaged.
            Dim Title As String = Tests(Count).Title
            Dim Scores As List(Of Integer) = Results.Where(Function(Result) Result.Category = Title).Select(Function(Result) Result.Score).ToList()
            ' Rows start two heights down, below the header and RANDOM bands: slot 0 at
            ' CInt(205.71) = 206, slot 2 at 411 and slot 4 at 617. Each START button sits 25 below
            ' its row top.
            Tests(Count).Location = New Point(0, CInt(TestInfoHeight * (Count + 2)))
            Tests(Count).TestButton = New TextButton(New Point(790, Tests(Count).Location.Y + 25), New Size(130, 55), "START", Arial_15_Bold, New Point(34, 15), 3, Color.White, Red, Red, Red, Color.White, Red, Red, Color.White, Color.Black)
            Tests(Count).Enabled = Count < NumOfTests
            If Scores.Count = 0 Then
                Tests(Count).AvgScore = -1
            Else
                ' Math.Round rounds halves to even, so saved scores of 70 and 75 average 72.5 and
                ' show as 72.
                Tests(Count).AvgScore = CInt(Math.Round(Scores.Average()))
            End If
        Next
    End Sub

    Public Overrides Sub HandleInput()
        Dim TestSelected As String = ""
        If MainMenuButton.Clicked = "Clicked" Then
            ScreenManager.UnloadScreen(Name)
            ScreenManager.AddScreen(New Title)
            ScreenManager.AddScreen(New SimulationButton)
            ScreenManager.AddScreen(New TestButton)
            ScreenManager.AddScreen(New MyProgressButton)
        End If
        If SettingsButton.Clicked = "Clicked" Then
            ScreenManager.UnloadScreen(Name)
            ScreenManager.AddScreen(New Settings(New TestMenu))
        End If
        If RandomTestButton.Clicked = "Clicked" Then
            ' Rand.Next(0, NumOfTests) gives an index below NumOfTests, so the random pick lands
            ' on a titled, enabled slot.
            TestSelected = Tests(Main.Rand.Next(0, NumOfTests)).Title
        End If
        ' A row button clicked in the same frame overrides the random pick, because it is assigned
        ' later; clicks on disabled slots are ignored.
        For Count As Integer = 0 To 4
            If Tests(Count).TestButton.Clicked = "Clicked" And Tests(Count).Enabled = True Then
                TestSelected = Tests(Count).Title
            End If
        Next
        If TestSelected <> "" Then
            ScreenManager.UnloadScreen(Name)
            ' These names must match the Tests titles exactly. A title with no Case would leave no
            ' screen after the unload.
            Select Case TestSelected
                Case "Projectile Motion"
                    ScreenManager.AddScreen(New ProjectileMotionTest)
                Case "Resolving Forces"
                    ScreenManager.AddScreen(New ResolvingForcesTest)
                Case "Forces On Slopes"
                    ScreenManager.AddScreen(New ForcesOnSlopesTest)
            End Select
        End If
    End Sub

    Public Overrides Sub Draw()
        Dim Score As String = ""
        Main.GFX.DrawString("TEST", Arial_50_Bold, New SolidBrush(Color.FromArgb(199, 0, 0)), New Point(0, 10))
        MainMenuButton.Draw()
        SettingsButton.Draw()
        Main.GFX.DrawLine(New Pen(New SolidBrush(Color.FromArgb(199, 0, 0)), 5), 0, TestInfoHeight, 960, TestInfoHeight)
        Main.GFX.DrawString("RANDOM", Arial_50_Bold, New SolidBrush(Color.FromArgb(199, 0, 0)), New Point(316, 113))
        RandomTestButton.Draw()
        For Count As Integer = 0 To 4
            ' Only enabled rows get a divider, a title centred on x = 480 and a score line; empty
            ' slots draw nothing.
            If Tests(Count).Enabled = True Then
                Main.GFX.DrawLine(New Pen(New SolidBrush(Color.FromArgb(199, 0, 0)), 5), 205.7142857143F, Tests(Count).Location.Y, 754.2857142857F, Tests(Count).Location.Y)
                Main.GFX.DrawString(Tests(Count).Title, Arial_30_Bold, New SolidBrush(Color.FromArgb(199, 0, 0)), New Point(480 - Main.GFX.MeasureString(Tests(Count).Title, Arial_30_Bold).Width \ 2, Tests(Count).Location.Y + 10))
                If Tests(Count).AvgScore = -1 Then
                    Score = "You have not completed a test for " & Tests(Count).Title & " yet."
                Else : Score = "Average Score: " & Tests(Count).AvgScore & "%"
                End If
                Main.GFX.DrawString(Score, Arial_15, Brushes.Black, New Point(480 - Main.GFX.MeasureString(Score, Arial_15).Width \ 2, Tests(Count).Location.Y + 65))
                Tests(Count).TestButton.Draw()
            End If
        Next
        Main.GFX.DrawString("In all tests, give answers to no less than two decimal places.", Arial_20_Bold, New SolidBrush(Color.FromArgb(199, 0, 0)), 480 - Main.GFX.MeasureString("In all tests, give answers to no less than two decimal places.", Arial_20_Bold).Width \ 2, 570)
    End Sub

End Class
