''' <summary>
''' Title-screen button that animates while hovered and, on a left click, replaces the title screens
''' with the progress user selection. HandleInput sets MouseHover from the cursor. Update reads only
''' that flag to move AniCount, and derives the cover offset and text alphas from it. Draw paints
''' those values over the button images.
''' </summary>
Public Class MyProgressButton
    Inherits BaseScreen

    Dim MouseHover As Boolean
    Dim AniTimer As Date
    Dim AniCount As Integer

    Dim Size As Point

    Dim GraphCoverSrcRect As Rectangle
    Dim GraphCoverX As Integer
    Dim WellDoneAlpha As Integer
    Dim GoodJobAlpha As Integer

    Public Sub New()
        Name = "MyProgressButton"
        Location = New Point(180, 520)
        Size = New Point(600, 144)
        GraphCoverX = 480
        GraphCoverSrcRect = New Rectangle(0, 0, My.Resources.MyProgressButtonGraphCover.Width, My.Resources.MyProgressButtonGraphCover.Height)
    End Sub

    Public Overrides Sub Update()
        Dim AccumulativeTime As TimeSpan = Now - AniTimer

        Dim Leniancy As Byte = 25

        ' Steps at most once per 25 ms and by 2 each time, so a full run from 0 to 100 takes at
        ' least 50 steps.
        If AccumulativeTime.TotalMilliseconds > Leniancy Then
            AniTimer = Now

            If MouseHover Then
                AniCount += 2
            Else
                AniCount -= 2
            End If

            ' On overshoot the count is clamped and the step ends early, so the values last
            ' computed at 100 or 0 stay in place.
            If AniCount >= 101 Then
                AniCount = 100
                Exit Sub
            ElseIf AniCount <= -1 Then
                AniCount = 0
                Exit Sub
            End If

            Dim A As Single = AniCount / 100

            ' Cover and source shift together, so each cover pixel keeps its screen X while the
            ' left edge slides right; at A = 0.5 both move by about 146.
            GraphCoverX = 480 + 291 * A
            GraphCoverSrcRect.X = 291 * A
            GoodJobAlpha = 255 * A
            ' This is the fourth power of A: at A = 0.5 GOOD JOB has an alpha of about 128 but
            ' WELL DONE only 16, so WELL DONE appears last.
            WellDoneAlpha = 255 * A ^ 4
        End If
    End Sub

    Public Overrides Sub HandleInput()
        If Control.MousePosition.X - Main.Left - 15 >= Location.X And Control.MousePosition.X - Main.Left - 15 <= Location.X + Size.X And Control.MousePosition.Y - Main.Top - 15 > Location.Y And Control.MousePosition.Y - Main.Top - 15 <= Location.Y + 144 Then
            For Each MouseButton As Main.MouseButtonInfo In Main.MouseButtonsUp 'In my opinion this is quicker than saying Not MousePressed Then body of code because it prevents buffering
                If MouseButton.Button = MouseButtons.Left Then
                    ' A left release inside the button unloads all four title screens, this one
                    ' included, before the next screen is added.
                    ScreenManager.UnloadScreen("SimulationButton")
                    ScreenManager.UnloadScreen("TestButton")
                    ScreenManager.UnloadScreen("MyProgressButton")
                    ScreenManager.UnloadScreen("TitleScreenTitle")

                    ScreenManager.AddScreen(New MyProgressUserSelection)
                End If
            Next

            MouseHover = True
        Else
            MouseHover = False
        End If
    End Sub

    Public Overrides Sub Draw()
        Main.GFX.DrawImage(My.Resources.MyProgressButton, Location)

        If MouseHover Then
            Main.GFX.DrawImage(My.Resources.MyProgressButtonHoverBorder, Location)
        End If

        Main.GFX.DrawString("WELL DONE", Main.Arial_12_Bold, New SolidBrush(Color.FromArgb(WellDoneAlpha, 0, 128, 0)), 190, 580)
        Main.GFX.DrawString("GOOD JOB", Main.Georgia_20_Bold, New SolidBrush(Color.FromArgb(GoodJobAlpha, 0, 128, 0)), 305, 560)
        Main.GFX.DrawImage(My.Resources.MyProgressButtonGraphCover, GraphCoverX, 553, GraphCoverSrcRect, GraphicsUnit.Pixel)

        Main.GFX.DrawImage(My.Resources.MyProgressButtonText, Location)
    End Sub
End Class
