''' <summary>
''' Draws a left-aligned vertical option list, picks out the option under the mouse and returns the
''' name of a left-clicked option. Each option starts at MenuLocation.X, and its box ends at that
''' point plus the measured text width. Rows are MenuOptionY tall and are stacked in the order of
''' MenuOptions. Draw repeats the hit test from Update, so the highlight and the click always agree.
''' </summary>
Public Class AlignLeftMenu
    Inherits BaseMenu

    Sub New(ByVal InputMenuLocation As Point, ByVal InputMenuFont As Font, ByVal InputOptionDefaultColor As Color, ByVal InputOptionMouseHoverColor As Color, Optional ByVal InputOptionDropShadow As Boolean = False)
        MyBase.New(InputMenuLocation, InputMenuFont, InputOptionDefaultColor, InputOptionMouseHoverColor, InputOptionDropShadow)
    End Sub
    ''' <summary>
    ''' Gives the first option whose box strictly contains the window-relative mouse when a left
    ''' release is queued, and "" when there is no release, the release is not a left click, or the
    ''' click falls between or beside the options. Example: MenuLocation (20,120), width 90 and
    ''' MenuOptionY 22 make option 0 cover x 21 to 109 and y 121 to 141.
    ''' </summary>
    Function Update()
        Dim OptionCounter As Integer = 0
        If Main.MouseButtonsUp.Count > 0 Then
            For Each Click As Main.MouseButtonInfo In Main.MouseButtonsUp
                If Click.Button = MouseButtons.Left Then
                    For Each MenuOption As String In MenuOptions
                        Dim OptionWidth As Integer = CInt(Main.GFX.MeasureString(MenuOption, MenuFont).Width)
                        If Control.MousePosition.X - Main.Left - 15 > MenuLocation.X And Control.MousePosition.X - Main.Left - 15 < MenuLocation.X + OptionWidth And Control.MousePosition.Y - Main.Top - 15 > MenuLocation.Y + (MenuOptionY * OptionCounter) And Control.MousePosition.Y - Main.Top - 15 < MenuLocation.Y + (MenuOptionY * (OptionCounter + 1)) Then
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
            If Control.MousePosition.X - Main.Left - 15 > MenuLocation.X And Control.MousePosition.X - Main.Left - 15 < MenuLocation.X + OptionWidth And Control.MousePosition.Y - Main.Top - 15 > MenuLocation.Y + (MenuOptionY * OptionCounter) And Control.MousePosition.Y - Main.Top - 15 < MenuLocation.Y + (MenuOptionY * (OptionCounter + 1)) Then
                Main.GFX.DrawString(MenuOption, MenuFont, New SolidBrush(OptionMouseHoverColor), New Point(MenuLocation.X, MenuLocation.Y + (MenuOptionY * OptionCounter)))
            Else
                ' With the shadow on, non-hovered text is drawn three times: black at alpha 153,
                ' offset 2 * DropShadowDepth up and left; the default colour at alpha 153, offset
                ' DropShadowDepth; then the solid text on top.
                If OptionDropShadow = True Then
                    Main.GFX.DrawString(MenuOption, MenuFont, New SolidBrush(Color.FromArgb(153, 0, 0, 0)), New Point(MenuLocation.X - (DropShadowDepth * 2), MenuLocation.Y + (MenuOptionY * OptionCounter) - (DropShadowDepth * 2)))
                    Main.GFX.DrawString(MenuOption, MenuFont, New SolidBrush(Color.FromArgb(153, OptionDefaultColor)), New Point(MenuLocation.X - DropShadowDepth, MenuLocation.Y + (MenuOptionY * OptionCounter) - DropShadowDepth))
                End If
                Main.GFX.DrawString(MenuOption, MenuFont, New SolidBrush(OptionDefaultColor), New Point(MenuLocation.X, MenuLocation.Y + (MenuOptionY * OptionCounter)))
            End If
            OptionCounter += 1
        Next
    End Sub
End Class
