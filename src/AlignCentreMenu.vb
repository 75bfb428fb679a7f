''' <summary>
''' Shows a vertical list of text options, each centred on MenuLocation.X, highlights the one under
''' the mouse and reports which one was left-clicked. Update and Draw walk MenuOptions in the same
''' order with the same hit box, so the highlighted option is the one a click selects. Row N spans
''' MenuOptionY pixels from MenuLocation.Y + MenuOptionY * N. The screen mouse position is made
''' window-relative by subtracting Main.Left or Main.Top and a further 15.
''' </summary>
Public Class AlignCentreMenu
    Inherits BaseMenu

    Sub New(ByVal InputMenuLocation As Point, ByVal InputMenuFont As Font, ByVal InputOptionDefaultColor As Color, ByVal InputOptionMouseHoverColor As Color, Optional ByVal InputOptionDropShadow As Boolean = False)
        MyBase.New(InputMenuLocation, InputMenuFont, InputOptionDefaultColor, InputOptionMouseHoverColor, InputOptionDropShadow)
    End Sub
    ''' <summary>
    ''' Returns the option under the mouse if Main.MouseButtonsUp holds a left release, otherwise
    ''' "". Only the first left release is examined, because Exit For ends the outer loop, so the
    ''' counter is never reused. Example: MenuLocation (400,100), a 120-pixel option and MenuOptionY
    ''' 22 put option 1 at x 340 to 460 and y 122 to 144. A point exactly on an edge misses, since
    ''' every comparison is strict.
    ''' </summary>
    Function Update()
        Dim OptionCounter As Integer = 0
        If Main.MouseButtonsUp.Count > 0 Then
            For Each Click As Main.MouseButtonInfo In Main.MouseButtonsUp
                If Click.Button = MouseButtons.Left Then
                    For Each MenuOption As String In MenuOptions
                        Dim OptionWidth As Integer = CInt(Main.GFX.MeasureString(MenuOption, MenuFont).Width)
                        If Control.MousePosition.X - Main.Left - 15 > MenuLocation.X - (OptionWidth \ 2) And Control.MousePosition.X - Main.Left - 15 < MenuLocation.X + (OptionWidth \ 2) And Control.MousePosition.Y - Main.Top - 15 > MenuLocation.Y + (MenuOptionY * OptionCounter) And Control.MousePosition.Y - Main.Top - 15 < MenuLocation.Y + (MenuOptionY * (OptionCounter + 1)) Then
                            Return MenuOption
                        End If
                        OptionCounter += 1
                    Next
                    Exit For
                End If
            Next
        End If
        Return ""

    End Function
    Sub Draw()
        Dim OptionCounter As Integer = 0
        For Each MenuOption As String In MenuOptions
            Dim OptionWidth As Integer = CInt(Main.GFX.MeasureString(MenuOption, MenuFont).Width)
            If Control.MousePosition.X - Main.Left - 15 > MenuLocation.X - (OptionWidth \ 2) And Control.MousePosition.X - Main.Left - 15 < MenuLocation.X + (OptionWidth \ 2) And Control.MousePosition.Y - Main.Top - 15 > MenuLocation.Y + (MenuOptionY * OptionCounter) And Control.MousePosition.Y - Main.Top - 15 < MenuLocation.Y + (MenuOptionY * (OptionCounter + 1)) Then
                Main.GFX.DrawString(MenuOption, MenuFont, New SolidBrush(OptionMouseHoverColor), New Point(MenuLocation.X - (OptionWidth \ 2), MenuLocation.Y + (MenuOptionY * OptionCounter)))
            Else
                ' A hovered option gets no shadow. Otherwise two 60%-alpha copies are drawn up and
                ' to the left beneath the opaque text: a black one at twice DropShadowDepth and a
                ' default-colour one at DropShadowDepth.
                If OptionDropShadow = True Then
                    Main.GFX.DrawString(MenuOption, MenuFont, New SolidBrush(Color.FromArgb(153, 0, 0, 0)), New Point(MenuLocation.X - (OptionWidth \ 2) - (DropShadowDepth * 2), MenuLocation.Y + (MenuOptionY * OptionCounter) - (DropShadowDepth * 2)))
                    Main.GFX.DrawString(MenuOption, MenuFont, New SolidBrush(Color.FromArgb(153, OptionDefaultColor)), New Point(MenuLocation.X - (OptionWidth \ 2) - DropShadowDepth, MenuLocation.Y + (MenuOptionY * OptionCounter) - DropShadowDepth))
                End If
                Main.GFX.DrawString(MenuOption, MenuFont, New SolidBrush(OptionDefaultColor), New Point(MenuLocation.X - (OptionWidth \ 2), MenuLocation.Y + (MenuOptionY * OptionCounter)))
            End If
            OptionCounter += 1
        Next
    End Sub
End Class
