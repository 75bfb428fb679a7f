''' <summary>
''' Title-screen button whose hover animation moves small drawn shapes, and whose left click opens
''' the simulation menu. HandleInput sets MouseHover from the cursor. Update moves AniCount by 2 per
''' 25 ms step toward 100 or 0 and repositions the shapes from A = AniCount / 100. Draw fills the
''' shapes over the button images.
''' </summary>
Public Class SimulationButton
    Inherits BaseScreen

    Dim MouseHover As Boolean
    Dim AniTimer As Date
    Dim AniCount As Integer

    Dim Size As Point

    Dim LPoints() As Point
    Dim LTriangle() As Point
    Dim IRect As Rectangle
    Dim MassRect As Rectangle
    Dim ProjectileRect As Rectangle

    ' The shapes start where Update puts them at AniCount 0.
    Public Sub New()
        Name = "SimulationButton"
        Location = New Point(180, 180)
        Size = New Point(600, 144)
        LPoints = {New Point(560, 205), New Point(574, 205), New Point(574, 277), New Point(600, 277), New Point(600, 291), New Point(560, 291)}
        LTriangle = {New Point(610, 291), New Point(680, 291), New Point(680, 268)}
        IRect = New Rectangle(740, 245, 14, 46)
        MassRect = New Rectangle(699, 245, 20, 20)
        ProjectileRect = New Rectangle(254, 231, 20, 20)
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

            ' A clamped overshoot returns before recomputing, so the shapes keep the positions
            ' computed at 100 or 0.
            If AniCount >= 101 Then
                AniCount = 100
                Exit Sub
            ElseIf AniCount <= -1 Then
                AniCount = 0
                Exit Sub
            End If

            Dim A As Single = AniCount / 100

            ' The triangle's third vertex drops from 268 to 291; at A = 1 all three vertices share
            ' Y 291, so the triangle flattens to a line.
            LTriangle(2).Y = 268 + 23 * A
            ' The bar rises 35 px while the mass drops 35 px; Draw ends the rope at MassRect.Y +
            ' 5, so the rope lengthens as the mass falls.
            IRect.Y = 245 - 35 * A
            MassRect.Y = 245 + 35 * A
            ' The absolute sine gives two arcs of height 41: Y is 190 at A = 0.25 and 0.75 and
            ' back at 231 at A = 0.5 and 1, while X runs from 254 to 520.
            ProjectileRect.Y = 231 - Math.Abs(Math.Sin(2 * Math.PI * A)) * 41
            ProjectileRect.X = 254 + 266 * A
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

                    ScreenManager.AddScreen(New SimulationMenu)
                End If
            Next

            MouseHover = True
        Else
            MouseHover = False
        End If
    End Sub

    Public Overrides Sub Draw()
        Main.GFX.DrawImage(My.Resources.SimulationButton, Location)

        If MouseHover Then
            Main.GFX.DrawImage(My.Resources.SimulationButtonHoverBorder, Location)
        End If

        Main.GFX.FillPolygon(New SolidBrush(Color.FromArgb(0, 90, 194)), LPoints)
        Main.GFX.FillPolygon(Brushes.Gray, LTriangle)
        Main.GFX.FillRectangle(New SolidBrush(Color.FromArgb(0, 90, 194)), IRect)

        Main.GFX.DrawLine(New Pen(New SolidBrush(Color.FromArgb(92, 50, 3)), 5), 709, 233, 709, MassRect.Y + 5)
        Main.GFX.FillRectangle(Brushes.Gray, MassRect)
        ' The label is offset 2 and 3 px into the mass, so it travels with it.
        Main.GFX.DrawString("4", Main.Arial_8, Brushes.Black, MassRect.X + 2, MassRect.Y + 3)

        Main.GFX.FillEllipse(New SolidBrush(Color.FromArgb(0, 90, 194)), ProjectileRect)
    End Sub
End Class
