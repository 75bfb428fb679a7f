''' <summary>
''' Title screen showing the logo and a corner menu. Its SETTINGS option hands fresh copies of the
''' four title-screen screens to Settings, and its EXIT option ends the program.
''' </summary>
Public Class Title
    Inherits BaseScreen

    Dim Size As Point
    Dim CornerMenu As AlignLeftMenu

    Public Sub New()
        Name = "TitleScreenTitle"
        Location = New Point(307, 15)
        Size = New Point(346, 150)
        CornerMenu = New AlignLeftMenu(New Point(10, 10), Main.Arial_15_Bold, Color.Black, Color.FromArgb(166, 0, 232))
        CornerMenu.AddOption("SETTINGS")
        CornerMenu.AddOption("EXIT")
    End Sub

    Public Overrides Sub HandleInput()
        ' The value CornerMenu.Update returns is compared as a string, so each Case must match its
        ' AddOption text exactly.
        Select Case CornerMenu.Update
            Case "SETTINGS"
                ScreenManager.UnloadScreen("TitleScreenTitle")
                ScreenManager.UnloadScreen("SimulationButton")
                ScreenManager.UnloadScreen("TestButton")
                ScreenManager.UnloadScreen("MyProgressButton")

                ScreenManager.AddScreen(New Settings({New Title, New TestButton, New SimulationButton, New MyProgressButton}))

            ' End stops the process at once, without unloading any screens.
            Case "EXIT"
                End

        End Select
    End Sub

    Public Overrides Sub Draw()
        Main.GFX.DrawImage(My.Resources.logo, 307, 15)

        CornerMenu.Draw()
    End Sub
End Class
