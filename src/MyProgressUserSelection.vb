Public Class MyProgressUserSelection
    Inherits UserSelection

    Protected Overrides Sub Advance(ChosenOption As String)
        ' The base handling of the chosen user runs before MyProgressReport is added.
        MyBase.Advance(ChosenOption)

        ScreenManager.AddScreen(New MyProgressReport)
    End Sub
End Class
