''' <summary>
''' Green UserSelection that, after the base handling of a chosen option, adds a MyProgressReport
''' screen.
''' </summary>
Public Class MyProgressUserSelection
    Inherits UserSelection

    Public Sub New()
        MyBase.New("MyProgressUserSelection", Color.FromArgb(0, 128, 0))
    End Sub

    Protected Overrides Sub Advance(ChosenOption As String)
        MyBase.Advance(ChosenOption)

        ScreenManager.AddScreen(New MyProgressReport)
    End Sub
End Class
