''' <summary>
''' Restores the screens given in PreviousScreens when Back is pressed.
''' </summary>
Public Class Settings : Inherits BaseScreen

    Dim PreviousScreens As List(Of BaseScreen)
    Dim BackButton As TextButton
    Dim BorderColourSelector As TextButton
    Dim EnableDebugToggling As TextButton

    Public Sub New(ByVal ParamArray InputPreviousScreens() As BaseScreen)
        Dim Purple As Color = Color.FromArgb(166, 0, 232)
        ' Each option's button stands to the right of the longer label, on its label's row as Draw places it.
        Dim OptionX As Integer = 30 + CInt(Main.GFX.MeasureString("Enable Debug Toggling: ", Main.Arial_20).Width)
        Dim RowHeight As Integer = CInt(Main.GFX.MeasureString("Program Border Colour: ", Main.Arial_20).Height + 10)

        Name = "Settings"
        PreviousScreens = New List(Of BaseScreen)(InputPreviousScreens)
        BackButton = New TextButton(New Point(20, 640), New Size(150, 50), "Back", Main.Arial_20_Bold, New Point(38, 8), 3, Color.White, Purple, Purple, Purple, Color.White, Purple, Purple, Color.White, Color.Black)
        BorderColourSelector = New TextButton(New Point(OptionX, 150), New Size(100, 35), "", Main.Arial_15, New Point(0, 0), 3, Main.BackColor, Color.Black, Color.Black, Main.BackColor, Color.Black, Main.BackColor, Main.BackColor, Color.Black, Main.BackColor)
        EnableDebugToggling = New TextButton(New Point(OptionX, 150 + RowHeight), New Size(100, 35), If(Main.DebugToggling, "ON", "OFF"), Main.Arial_15, New Point(10, 6), 3, Color.White, Purple, Purple, Purple, Color.White, Purple, Purple, Color.White, Color.Black)
    End Sub

    Public Overrides Sub HandleInput()
        If BackButton.Clicked = "Clicked" Then 'if back button has been clicked
            ScreenManager.UnloadScreen(Name) 'shutdown self
            For Each Screen As BaseScreen In PreviousScreens
                ' Added as they are: an instance already in ShutDown state would be dropped again
                ' on the following Update, so pass fresh screens.
                ScreenManager.AddScreen(Screen) 're-add all previous screens
            Next
        End If

        If BorderColourSelector.Clicked = "Clicked" Then 'if border colour has been clicked
            Main.SelectColour(BorderColourSelector) 'prompt for new user specified colour
            ' The form's BackColor is read from the selector after the prompt, so both always hold
            ' the same colour.
            Main.BackColor = BorderColourSelector.DefaultBackColour 'apply new background colour
        End If

        If EnableDebugToggling.Clicked = "Clicked" Then 'if debug toggling button clicked
            ' Turning toggling off makes the debug screen force itself Hidden on its next
            ' HandleInput.
            If Main.DebugToggling = True Then 'if debug already active
                Main.DebugToggling = False 'remove debug toggling ability
                EnableDebugToggling.Text = "OFF"
            Else
                Main.DebugToggling = True 'reimplement debug toggling ability
                EnableDebugToggling.Text = "ON"
            End If
        End If
    End Sub

    Public Overrides Sub Draw()
        ' TempY places only the labels; the buttons draw at their own positions, so moving a label
        ' does not move its button.
        Dim TempY As Integer = 150

        Main.GFX.DrawString("Settings", Main.Arial_50_Bold, New SolidBrush(Color.FromArgb(166, 0, 232)), 480 - Main.GFX.MeasureString("Settings", Main.Arial_50_Bold).Width \ 2, 20) 'draw title
        BackButton.Draw() 'draw buttons

        'draw settings options
        Main.GFX.DrawString("Program Border Colour: ", Main.Arial_20, New SolidBrush(Color.FromArgb(166, 0, 232)), 20, TempY)
        TempY = TempY + (Main.GFX.MeasureString("Program Border Colour: ", Main.Arial_20).Height + 10)
        BorderColourSelector.Draw()

        Main.GFX.DrawString("Enable Debug Toggling: ", Main.Arial_20, New SolidBrush(Color.FromArgb(166, 0, 232)), 20, TempY)
        TempY = TempY + (Main.GFX.MeasureString("Enable Debug Toggling: ", Main.Arial_20).Height + 10)
        EnableDebugToggling.Draw()
    End Sub
End Class
