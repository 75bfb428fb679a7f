''' <summary>
''' Title-screen button that fades in two ticks and a cross while hovered, and opens the test user
''' selection on a left click. HandleInput sets MouseHover from the cursor. Update steps AniCount by
''' 2 per 25 ms toward 100 or 0 and turns it into three alphas. Draw strokes the marks with those
''' alphas over the button images.
''' </summary>
Public Class TestButton
    Inherits BaseScreen

    Dim MouseHover As Boolean

    Dim AniTimer As Date
    Dim AniCount As Integer

    Dim Size As Point

    Dim Tick1Points() As Point
    Dim Tick2Points() As Point
    Dim Cross1Points() As Point

    Dim Tick1Alpha As Integer
    Dim Tick2Alpha As Integer
    Dim Cross1Alpha As Integer

    Public Sub New()
        Name = "TestButton"
        Location = New Point(180, 350)
        Size = New Point(600, 144)
        ' Each tick is a three-point polyline drawn with DrawLines; the cross is two separate
        ' segments, from point 0 to 1 and from point 2 to 3.
        Tick1Points = {New Point(560, 415), New Point(575, 432), New Point(600, 395)}
        Tick2Points = {New Point(620, 415), New Point(635, 432), New Point(660, 395)}
        Cross1Points = {New Point(690, 397), New Point(725, 432), New Point(725, 397), New Point(690, 432)}
    End Sub

    Public Overrides Sub Update()
        Dim AccumulativeTime As TimeSpan = Now - AniTimer

        Dim Leniancy As Byte = 25

        If AccumulativeTime.TotalMilliseconds > Leniancy Then
            AniTimer = Now

            If MouseHover Then
                AniCount += 2
            Else
                AniCount -= 2
            End If

            ' A clamped overshoot returns early, keeping the alphas computed at 100 or 0.
            If AniCount >= 101 Then
                AniCount = 100
                Exit Sub
            ElseIf AniCount <= -1 Then
                AniCount = 0
                Exit Sub
            End If

            Dim A As Single = AniCount / 100

            ' Rising powers stagger the fade: at A = 0.5 the alphas are about 128, 64 and 16, so
            ' the first tick shows first and the cross last.
            Tick1Alpha = 255 * A ^ 1
            Tick2Alpha = 255 * A ^ 2
            Cross1Alpha = 255 * A ^ 4
        End If
    End Sub

    Public Overrides Sub HandleInput()
        If Control.MousePosition.X - Main.Left - 15 >= Location.X And Control.MousePosition.X - Main.Left - 15 <= Location.X + Size.X And Control.MousePosition.Y - Main.Top - 15 > Location.Y And Control.MousePosition.Y - Main.Top - 15 <= Location.Y + 144 Then
            For Each MouseButton As Main.MouseButtonInfo In Main.MouseButtonsUp 'In my opinion this is quicker than saying Not MousePressed Then body of code because it prevents buffering
                If MouseButton.Button = MouseButtons.Left Then
                    ScreenManager.UnloadScreen("SimulationButton")
                    ScreenManager.UnloadScreen("TestButton")
                    ScreenManager.UnloadScreen("MyProgressButton")
                    ScreenManager.UnloadScreen("TitleScreenTitle")

                    ScreenManager.AddScreen(New TestUserSelection)
                End If
            Next

            MouseHover = True
        Else
            MouseHover = False
        End If
    End Sub

    Public Overrides Sub Draw()
        Main.GFX.DrawImage(My.Resources.TestButton, Location)

        If MouseHover Then
            Main.GFX.DrawImage(My.Resources.TestButtonHoverBorder, Location)
        End If

        ' Color.FromArgb with an alpha and a base colour keeps the base RGB and replaces only the
        ' alpha, so an alpha of 0 hides the mark completely.
        Main.GFX.DrawLines(New Pen(New SolidBrush(Color.FromArgb(Tick1Alpha, Color.ForestGreen)), 3), Tick1Points)
        Main.GFX.DrawLines(New Pen(New SolidBrush(Color.FromArgb(Tick2Alpha, Color.ForestGreen)), 3), Tick2Points)

        Main.GFX.DrawLine(New Pen(New SolidBrush(Color.FromArgb(Cross1Alpha, Color.DarkRed)), 3), Cross1Points(0), Cross1Points(1))
        Main.GFX.DrawLine(New Pen(New SolidBrush(Color.FromArgb(Cross1Alpha, Color.DarkRed)), 3), Cross1Points(2), Cross1Points(3))
    End Sub
End Class
