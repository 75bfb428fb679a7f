''' <summary>
''' A button drawn as a filled rectangle with a border and a line of text, using a separate back,
''' text and border colour for each of the default, hover and pressed states. The three draw
''' overrides differ only in the colour set they use. Text is placed at Location plus Margin and is
''' not centred, so each caller picks a margin to suit its text and size.
''' </summary>
Public Class TextButton
    Inherits BaseButton

    Public Text As String
    Public DefaultBackColour As Color
    Public HoverBackColour As Color
    Public MouseDownBackColour As Color
    Public DefaultTextColour As Color
    Public HoverTextColour As Color
    Public MouseDownTextColour As Color
    Public DefaultBorderColour As Color
    Public HoverBorderColour As Color
    Public MouseDownBorderColour As Color

    Private TextFont As Font
    Private Margin As Point
    Private BorderThickness As Integer

    ''' <summary>
    ''' Colour parameters come grouped by state (back, text, border for default, then hover, then
    ''' mouse-down), while the fields are grouped by role, so the argument order must follow the
    ''' parameters.
    ''' </summary>
    Sub New(ByVal InputLocation As Point, ByVal InputSize As Size, ByVal InputText As String, ByVal InputTextFont As Font, ByVal InputMargin As Point, ByVal InputBorderThickness As Integer, ByVal InputDefaultBackColour As Color, ByVal InputDefaultTextColour As Color, ByVal InputDefaultBorderColour As Color, ByVal InputHoverBackColour As Color, ByVal InputHoverTextColour As Color, ByVal InputHoverBorderColour As Color, ByVal InputMouseDownBackColour As Color, ByVal InputMouseDownTextColour As Color, ByVal InputMouseDownBorderColour As Color)
        Location = InputLocation
        Size = InputSize
        Text = InputText
        TextFont = InputTextFont
        Margin = InputMargin
        BorderThickness = InputBorderThickness
        DefaultBackColour = InputDefaultBackColour
        DefaultTextColour = InputDefaultTextColour
        DefaultBorderColour = InputDefaultBorderColour
        HoverBackColour = InputHoverBackColour
        HoverTextColour = InputHoverTextColour
        HoverBorderColour = InputHoverBorderColour
        MouseDownBackColour = InputMouseDownBackColour
        MouseDownTextColour = InputMouseDownTextColour
        MouseDownBorderColour = InputMouseDownBorderColour
    End Sub

    Overrides Sub DrawDefault()
        Main.GFX.FillRectangle(New SolidBrush(DefaultBackColour), Location.X, Location.Y, Size.Width, Size.Height)
        ' A pen strokes along the centre of its path. Moving the rectangle in by half the
        ' thickness and shrinking it by the full thickness puts the border roughly inside the
        ' filled area. Example: thickness 3 at (20,640) with size 150x50 strokes a 147x47
        ' rectangle at (21,641).
        Main.GFX.DrawRectangle(New Pen(New SolidBrush(DefaultBorderColour), BorderThickness), Location.X + (BorderThickness \ 2), Location.Y + (BorderThickness \ 2), Size.Width - BorderThickness, Size.Height - BorderThickness)
        ' The text is not clipped to the button, so a long Text or a large Margin can run past the
        ' border.
        Main.GFX.DrawString(Text, TextFont, New SolidBrush(DefaultTextColour), Location.X + Margin.X, Location.Y + Margin.Y)
    End Sub
    Overrides Sub DrawMouseHover()
        Main.GFX.FillRectangle(New SolidBrush(HoverBackColour), Location.X, Location.Y, Size.Width, Size.Height)
        Main.GFX.DrawRectangle(New Pen(New SolidBrush(HoverBorderColour), BorderThickness), Location.X + (BorderThickness \ 2), Location.Y + (BorderThickness \ 2), Size.Width - BorderThickness, Size.Height - BorderThickness)
        Main.GFX.DrawString(Text, TextFont, New SolidBrush(HoverTextColour), Location.X + Margin.X, Location.Y + Margin.Y)
    End Sub
    Overrides Sub DrawMouseDown()
        Main.GFX.FillRectangle(New SolidBrush(MouseDownBackColour), Location.X, Location.Y, Size.Width, Size.Height)
        Main.GFX.DrawRectangle(New Pen(New SolidBrush(MouseDownBorderColour), BorderThickness), Location.X + (BorderThickness \ 2), Location.Y + (BorderThickness \ 2), Size.Width - BorderThickness, Size.Height - BorderThickness)
        Main.GFX.DrawString(Text, TextFont, New SolidBrush(MouseDownTextColour), Location.X + Margin.X, Location.Y + Margin.Y)
    End Sub
End Class
