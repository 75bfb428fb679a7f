''' <summary>
''' Holds the layout and colours that both menu classes share. The constructor derives the shadow
''' depth and row height from the font, and AddOption appends names in display order.
''' </summary>
Public Class BaseMenu

    Public MenuFont As Font
    Public MenuLocation As Point
    Public MenuOptionY As Integer
    Public MenuOptions As New List(Of String)

    Public OptionDefaultColor As Color
    Public OptionMouseHoverColor As Color
    Public OptionDropShadow As Boolean
    Public DropShadowDepth As Integer

    Sub New(ByVal InputMenuLocation As Point, ByVal InputMenuFont As Font, ByVal InputOptionDefaultColor As Color, ByVal InputOptionMouseHoverColor As Color, Optional ByVal InputOptionDropShadow As Boolean = False)
        OptionDefaultColor = InputOptionDefaultColor
        OptionMouseHoverColor = InputOptionMouseHoverColor
        MenuFont = InputMenuFont
        OptionDropShadow = InputOptionDropShadow
        MenuLocation = InputMenuLocation

        ' The shadow is offset 2 pixels for fonts larger than 35 and 1 pixel otherwise. Without a
        ' shadow the depth keeps its default of 0.
        If OptionDropShadow = True Then
            If MenuFont.Size > 35 Then
                DropShadowDepth = 2
            Else
                DropShadowDepth = 1
            End If
        End If

        ' Row height is one and a half font sizes. CInt rounds halves to even, so size 15 gives 22
        ' and size 20 gives 30.
        MenuOptionY = CInt(MenuFont.Size * 1.5)
    End Sub
    Sub AddOption(ByVal OptionName As String)
        MenuOptions.Add(OptionName)
    End Sub
End Class
