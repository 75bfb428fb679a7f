''' <summary>
''' Starts Active; Name is the key ScreenManager uses to find, set state on and unload it.
''' </summary>
Public Class BaseScreen

    Public Name As String = "" 'screen title used by screen manager
    Public State As ScreenState = ScreenState.Active 'current screen state
    Public Location As Point

    Public Overridable Sub HandleInput()
    End Sub

    Public Overridable Sub Update()
    End Sub

    Public Overridable Sub Draw()
    End Sub

    Public Overridable Sub Unload()
        ' Removal is deferred until ScreenManager's next Update.
        State = ScreenState.ShutDown 'mark screen for removal by screen manager
    End Sub

End Class
