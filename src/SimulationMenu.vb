' Shows the simulation menu. Three launch buttons run down the left half, and the right side shows
' a half-size preview of whichever simulation the mouse is over, with its description. Update
' finds the hovered button and steps only that simulation's preview instance, restarting it when
' it finishes so the preview loops. Draw renders that same instance into a reused bitmap. Titles
' act as keys: the same strings pick the preview in Update and Draw and the screen to open in
' HandleInput, so renaming one means changing all three places.
Imports System.Drawing.Drawing2D

Public Class SimulationMenu
    Inherits BaseScreen

    Const SimulationInfoWidth As Integer = 480
    ''' <summary>
    ''' Rows are 7200 / 35 ≈ 205.7 px, and the dividers sit at 0.5, 1.5 and 2.5 rows, at y ≈ 102.9,
    ''' 308.6 and 514.3.
    ''' </summary>
    Const SimulationInfoHeight As Double = 7200 / 35

    ''' <summary>
    ''' One menu entry; Enabled gates drawing its button, previewing it on hover and launching it.
    ''' </summary>
    Private Structure SimulationInfo
        Dim Title As String
        Dim Description As String
        Dim LaunchButton As TextButton
        Dim Location As Point
        Dim Enabled As Boolean
    End Structure

    Dim Simulations() As SimulationInfo

    Dim MainMenuButton As TextButton
    Dim SettingsButton As TextButton

    Dim BMP As Bitmap
    Dim FOSSimulation As ForcesOnSlopesSimulation
    Dim RFSimulation As ResolvingForcesSimulation
    Dim PMSimulation As ProjectileMotionSimulation
    ''' <summary>
    ''' Title of the hovered entry, or empty when none; Update sets it and Draw reads it.
    ''' </summary>
    Dim VisibleSimulation As String

    Public Sub New()
        Dim Blue As Color = Color.FromArgb(0, 90, 194)
        Name = "SimulationMenu"

        ' ReDim with upper bound 2 gives three entries, matching the 0 To 2 loops throughout.
        ReDim Simulations(2)
        Simulations(0).Title = "Projectile Motion"
        Simulations(0).Description = "A ball is fired from the ground at a chosen speed and angle towards a wall with a gap in it. Follow its position, velocity and time as it flies, passes through the gap or hits the wall, and lands."
        Simulations(1).Title = "Forces On Slopes"
        Simulations(1).Description = "A block slides from rest down a slope towards a wall. Change its mass, the friction, the angle of the slope and gravity, and follow its acceleration, velocity and time until it reaches the wall."
        Simulations(2).Title = "Resolving Forces"
        Simulations(2).Description = "A mass on a table is pulled towards a pulley by a second mass hanging over it. Change the masses, the friction and the distances, and follow the acceleration, velocity, tension and time until the hanging mass reaches the ground."
        ' Each launch button is centred in its third of the left half, between the dividers.
        For x As Integer = 0 To 2
            Dim TextSize As SizeF = Main.GFX.MeasureString(Simulations(x).Title, Main.Arial_20_Bold)
            Simulations(x).Location = New Point(0, CInt(SimulationInfoHeight * (x + 0.5)))
            ' The first button's top is CInt(102.9) + 63 = 166, so it spans 166 to 246 around the
            ' divider midpoint 205.7. The text offset centres the title inside 400 × 80, so a 260
            ' px wide title starts 70 px in.
            Simulations(x).LaunchButton = New TextButton(New Point(40, Simulations(x).Location.Y + 63), New Size(400, 80), Simulations(x).Title, Main.Arial_20_Bold, New Point(CInt(400 - TextSize.Width) \ 2, CInt(80 - TextSize.Height) \ 2), 3, Color.White, Blue, Blue, Blue, Color.White, Blue, Blue, Color.White, Color.Black)
            Simulations(x).Enabled = True
        Next

        MainMenuButton = New TextButton(New Point(640, 25), New Size(150, 50), "Main Menu", Main.Arial_15_Bold, New Point(22, 13), 3, Color.White, Blue, Blue, Blue, Color.White, Blue, Blue, Color.White, Color.Black)
        SettingsButton = New TextButton(New Point(800, 25), New Size(150, 50), "Settings", Main.Arial_15_Bold, New Point(35, 13), 3, Color.White, Blue, Blue, Blue, Color.White, Blue, Blue, Color.White, Color.Black)

        ' The previews share the simulation area's size and draw at half of it.
        BMP = New Bitmap(686 \ 2, 617 \ 2)
        ' Previews start enabled, but Update steps only the hovered one, so each keeps its
        ' progress when the mouse leaves and resumes from there.
        FOSSimulation = New ForcesOnSlopesSimulation With {.Enabled = True}
        RFSimulation = New ResolvingForcesSimulation With {.Enabled = True}
        PMSimulation = New ProjectileMotionSimulation With {.Enabled = True}
    End Sub

    Public Overrides Sub Update()


        ' Cleared every frame, so with no hover Draw shows the prompt instead of a preview.
        VisibleSimulation = ""

        For Each Simulation In Simulations
            If Simulation.Enabled Then
                If Simulation.LaunchButton.MouseHover = True Then
                    VisibleSimulation = Simulation.Title
                End If
            End If
        Next

        Select Case VisibleSimulation
            Case "Forces On Slopes"
                FOSSimulation.Update()
                ' For the slopes preview, ResetVariables does not clear Finished, so clearing it
                ' here stops the reset repeating on every frame, and re-enabling lets the preview
                ' loop.
                If FOSSimulation.Finished Then
                    FOSSimulation.ResetVariables()
                    FOSSimulation.Finished = False
                    FOSSimulation.Enabled = True
                End If
            Case "Resolving Forces"
                RFSimulation.Update()
                If RFSimulation.Finished Then
                    RFSimulation.ResetVariables()
                    RFSimulation.Finished = False
                    RFSimulation.Enabled = True
                End If
            Case "Projectile Motion"
                PMSimulation.Update()
                If PMSimulation.Finished Then
                    PMSimulation.ResetVariables()
                    PMSimulation.Finished = False
                    PMSimulation.Enabled = True
                End If
        End Select


    End Sub

    Public Overrides Sub HandleInput()

        For x As Integer = 0 To 2
            ' A click on an enabled entry replaces this menu with the screen whose title matches,
            ' so these strings must equal the titles set in New.
            If Simulations(x).LaunchButton.Clicked = "Clicked" And Simulations(x).Enabled Then
                ScreenManager.UnloadScreen("SimulationMenu")
                Select Case Simulations(x).Title
                    Case "Projectile Motion"
                        ScreenManager.AddScreen(New ProjectileMotion)
                    Case "Resolving Forces"
                        ScreenManager.AddScreen(New ResolvingForces)
                    Case "Forces On Slopes"
                        ScreenManager.AddScreen(New ForcesOnSlopes)
                End Select
            End If
        Next

        ' The main menu is rebuilt from four separate screens, added in this order.
        If MainMenuButton.Clicked = "Clicked" Then
            ScreenManager.UnloadScreen(Name)
            ScreenManager.AddScreen(New Title)
            ScreenManager.AddScreen(New SimulationButton)
            ScreenManager.AddScreen(New TestButton)
            ScreenManager.AddScreen(New MyProgressButton)
        End If
        If SettingsButton.Clicked = "Clicked" Then
            ScreenManager.UnloadScreen(Name)
            ' Settings is handed a new SimulationMenu, which comes with fresh preview simulations.
            ScreenManager.AddScreen(New Settings({New SimulationMenu}))
        End If
    End Sub

    Public Overrides Sub Draw()
        With Main.GFX
            .DrawString("SIMULATIONS", Main.Arial_50_Bold, New SolidBrush(Color.FromArgb(0, 90, 194)), New Point(0, 10))
            MainMenuButton.Draw()
            SettingsButton.Draw()
            For x As Integer = 0 To 2
                Main.GFX.DrawLine(New Pen(New SolidBrush(Color.FromArgb(0, 90, 194)), 5), New PointF(0, SimulationInfoHeight * (x + 0.5)), New PointF(SimulationInfoWidth, SimulationInfoHeight * (x + 0.5)))
            Next
            ' Vertical divider at x = 480, the SimulationInfoWidth.
            Main.GFX.DrawLine(New Pen(New SolidBrush(Color.FromArgb(0, 90, 194)), 5), 480.0F, 101.0F, 480.0F, 962.0F)

            For x As Integer = 0 To 2
                If Simulations(x).Enabled Then
                    Simulations(x).LaunchButton.Draw()
                End If
            Next

            Dim BMPGRAPHICS As Graphics = Graphics.FromImage(BMP)
            ' The bitmap is reused, so it is cleared each frame; at zoom 0.5 the slopes scene's
            ' 686 × 617 fill covers all 343 × 308 of it.
            BMPGRAPHICS.Clear(Color.White)

            Select Case VisibleSimulation
                Case "Forces On Slopes"
                    FOSSimulation.DrawToCustomImage(BMP)
                    ' The preview is centred on y = 360, spanning 206 to 514, so the description
                    ' starts 5 px below it at y = 519 and is as wide as the preview.
                    Main.AutoFitText(550, 360 + BMP.Height \ 2 + 5, BMP.Width, Main.Arial_15, Simulations(1).Description, True)
                    BMPGRAPHICS.DrawString(VisibleSimulation, Main.Arial_12_Bold, New SolidBrush(Color.FromArgb(0, 90, 194)), 5, 5)
                Case "Resolving Forces"
                    RFSimulation.DrawToCustomImage(BMP)
                    Main.AutoFitText(550, 360 + BMP.Height \ 2 + 5, BMP.Width, Main.Arial_15, Simulations(2).Description, True)
                    BMPGRAPHICS.DrawString(VisibleSimulation, Main.Arial_12_Bold, New SolidBrush(Color.FromArgb(0, 90, 194)), 5, 5)
                Case "Projectile Motion"
                    PMSimulation.DrawToCustomImage(BMP)
                    Main.AutoFitText(550, 360 + BMP.Height \ 2 + 5, BMP.Width, Main.Arial_15, Simulations(0).Description, True)
                    BMPGRAPHICS.DrawString(VisibleSimulation, Main.Arial_12_Bold, New SolidBrush(Color.FromArgb(0, 90, 194)), 5, 5)
                Case Else
                    BMPGRAPHICS.DrawString("Hover over a Simulation for a preview", Main.Arial_12_Bold, New SolidBrush(Color.FromArgb(0, 90, 194)), 20, BMP.Height \ 2 - 20)
            End Select
            ' The border is drawn last, framing both the preview and its title.
            BMPGRAPHICS.DrawRectangle(New Pen(Brushes.Black, 5), 2, 2, BMP.Width - 5, BMP.Height - 5)
            BMPGRAPHICS.Dispose()
            Main.GFX.DrawImage(BMP, 550, 360 - BMP.Height \ 2)
        End With
    End Sub
End Class
