''' <summary>
''' Lists screens by state for the overlay; ScreenManager rebuilds the lists each Update.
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

    Public Overrides Sub HandleInput()
        ' KeysDown holds only this frame's presses, so one F1 press toggles once; only Active and
        ' Hidden swap.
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

End Class
