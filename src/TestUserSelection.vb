Public Class TestUserSelection
    Inherits UserSelection

    Protected Overrides Sub Advance(ChosenOption As String)
        ' The base handling of the chosen user runs before TestMenu is added.
        MyBase.Advance(ChosenOption)

        ScreenManager.AddScreen(New TestMenu)
    End Sub
End Class
