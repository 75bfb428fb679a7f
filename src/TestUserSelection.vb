''' <summary>
''' Red UserSelection that, after the base handling of a chosen option, adds the TestMenu screen.
''' </summary>
Public Class TestUserSelection
    Inherits UserSelection

    Public Sub New()
        MyBase.New("TestUserSelection", Color.FromArgb(199, 0, 0))
    End Sub

    Protected Overrides Sub Advance(ChosenOption As String)
        MyBase.Advance(ChosenOption)

        ScreenManager.AddScreen(New TestMenu)
    End Sub
End Class
