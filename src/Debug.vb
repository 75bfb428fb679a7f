''' <summary>
''' Semi-transparent debug overlay that shows the screen lists ScreenManager writes into its public
''' string fields each frame, the latest output message, a frames-per-second count and the mouse
''' position. It starts hidden, and HandleInput flips it between Active and Hidden on F1 while
''' Main.DebugToggling is set. Draw stacks seven text lines inside one box.
''' </summary>
Public Class Debug : Inherits BaseScreen

    Public ActiveScreens As String
    Public HiddenScreens As String
    Public NoInputScreens As String
    Public SleepScreens As String
    Public Output As String
    Public MouseLocation As Point

    Private fpsCounter As Integer
    Private fpsTimer As Date
    Private fpsText As String
    Private BGRect As Rectangle

    ' Hidden until F1 is pressed with debug toggling on.
    Public Sub New()
        Name = "Debug"
        State = ScreenState.Hidden
        fpsTimer = Now
        fpsText = "FPS: 0"
        BGRect = New Rectangle(0, 0, 560, 120)
    End Sub

    Public Overrides Sub HandleInput()
        ' ScreenManager clears Main.KeysDown after every update, so one F1 press toggles once, and
        ' screens in other states are left unchanged.
        If Main.KeysDown.Contains(Keys.F1) And Main.DebugToggling Then 'toggle debug screen visibility
            If State = ScreenState.Active Then
                State = ScreenState.Hidden
            ElseIf State = ScreenState.Hidden Then
                State = ScreenState.Active
            End If
        ElseIf Not Main.DebugToggling Then 'keep debug screen hidden while toggling is disabled
            State = ScreenState.Hidden
        End If
    End Sub

    Public Overrides Sub Update()
        fpsCounter += 1
        ' Counts Update calls, not draws: 60 calls within one second give "FPS: 60", and then the
        ' count restarts from zero.
        If (Now - fpsTimer).TotalMilliseconds >= 1000 Then
            fpsText = "FPS: " & fpsCounter
            fpsCounter = 0
            fpsTimer = Now
        End If
        MouseLocation = New Point(Control.MousePosition.X - Main.Left - 15, Control.MousePosition.Y - Main.Top - 15)
    End Sub

    Public Overrides Sub Draw()
        Main.GFX.FillRectangle(New SolidBrush(Color.FromArgb(191, 0, 0, 0)), BGRect)
        Dim Lines() As String = {ActiveScreens, HiddenScreens, NoInputScreens, SleepScreens, Output, fpsText, "Mouse: " & MouseLocation.X & ", " & MouseLocation.Y}
        For I As Integer = 0 To Lines.Length - 1
            ' Lines sit 16 pixels apart, so the seventh starts at y 101 inside the 120-high box.
            Main.GFX.DrawString(Lines(I), Main.Arial_10, Brushes.White, BGRect.X + 5, BGRect.Y + 5 + I * 16)
        Next
    End Sub

End Class
