''' <summary>
''' A button drawn from one of three images, chosen by the state that BaseButton.Clicked records.
''' The images are drawn at Location and are not scaled to Size, so Size sets only the clickable
''' area.
''' </summary>
Public Class PictureButton
    Inherits BaseButton

    Private DefaultImage As Image
    Private MouseHoverImage As Image
    Private MouseDownImage As Image

    Sub New(ByVal InputLocation As Point, ByVal InputDefaultImage As Image, ByVal InputMouseHoverImage As Image, ByVal InputMouseDownImage As Image, ByVal InputWidth As Integer, ByVal InputHeight As Integer)
        Location = InputLocation
        DefaultImage = InputDefaultImage
        MouseHoverImage = InputMouseHoverImage
        MouseDownImage = InputMouseDownImage

        ' A width or height of -1 takes that dimension from the default image. Any other value,
        ' including 0, is used as given.
        If InputWidth = -1 Then
            Size.Width = DefaultImage.Width
        Else
            Size.Width = InputWidth
        End If

        If InputHeight = -1 Then
            Size.Height = DefaultImage.Height
        Else
            Size.Height = InputHeight
        End If
    End Sub
    Overrides Sub DrawDefault()
        Main.GFX.DrawImage(DefaultImage, Location)
    End Sub
    Overrides Sub DrawMouseHover()
        Main.GFX.DrawImage(MouseHoverImage, Location)
    End Sub
    Overrides Sub DrawMouseDown()
        Main.GFX.DrawImage(MouseDownImage, Location)
    End Sub
End Class
