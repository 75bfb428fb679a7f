Imports MechanicsSimulation.Main

Public Class TestMenu
    Inherits BaseScreen

    Dim MainMenuButton, SettingsButton, RandomTestButton As TextButton
    ''' <summary>
    ''' One entry per menu slot. An AvgScore of -1 means the test has not been completed yet.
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
    ''' <summary>
    ''' The y position of the divider under the header row.
    ''' </summary>
    Const TestInfoHeight As Single = 102.85714285714

    Public Overrides Sub HandleInput()
        ' Empty means nothing was chosen this frame.
        Dim TestSelected As String = ""
        ' Going back rebuilds the main menu from its four screens.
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
            ' Next excludes its upper bound, so the index runs from 0 to NumOfTests − 1.
            ' Enabled is not checked here.
            TestSelected = Tests(Main.Rand.Next(0, NumOfTests)).Title
        End If
        ' The loop bound is fixed, so Tests must hold at least five entries. A list click in
        ' the same frame overrides the random pick.
        For Count As Integer = 0 To 4
            If Tests(Count).TestButton.Clicked = "Clicked" And Tests(Count).Enabled = True Then
                TestSelected = Tests(Count).Title
            End If
        Next
        If TestSelected <> "" Then
            ScreenManager.UnloadScreen(Name)
            ' Titles must match these cases exactly. Any other title unloads the menu and adds
            ' no screen.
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
            If Tests(Count).Enabled = True Then
                Main.GFX.DrawLine(New Pen(New SolidBrush(Color.FromArgb(199, 0, 0)), 5), 205.7142857143, Tests(Count).Location.Y, 754.2857142857, Tests(Count).Location.Y)
                ' Centred on x = 480, halfway across the 960 px width that the divider spans.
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
