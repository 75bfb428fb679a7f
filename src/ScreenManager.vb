''' <summary>
''' Runs the screen loop; screens added during a frame join the list only at the start of the next
''' Update.
''' </summary>
Public Class ScreenManager

    Private DebugScreen As New Debug 'create programme debug screen

    ''' <summary>
    ''' Shared, so every ScreenManager instance and the static helpers below work on the same screen
    ''' list.
    ''' </summary>
    Private Shared Screens As New List(Of BaseScreen) 'list screens to update loop over
    ''' <summary>
    ''' AddScreen is called from screens' HandleInput while Screens is being enumerated; adding to
    ''' Screens directly would throw during the For Each.
    ''' </summary>
    Private Shared NewScreens As New List(Of BaseScreen) 'list screens added during current loop to add at end of loop (prevents list modification errors)

    Public Sub New()
        DebugScreen.Output = "Output: " 'set default debug output
        ' Queued like any other screen, so the debug screen exists only after the first Update
        ' merges NewScreens.
        AddScreen(DebugScreen) 'add debug screen to screen list
    End Sub

    Public Sub Update()
        DebugScreen.ActiveScreens = "Active Screens: " 'reset debug output of active, hidden, no input and sleeping screen titles
        DebugScreen.HiddenScreens = "Hidden Screens: "
        DebugScreen.NoInputScreens = "No Input Screens: "
        DebugScreen.SleepScreens = "Sleep Screens: "

        Dim ScreensToRemove As New List(Of BaseScreen) 'list screens to remove upon completion of loop
        ' Screens unloaded during the previous frame are dropped here, in the same step that
        ' merges their replacements, so no frame runs without either.
        For Each Screen As BaseScreen In Screens 'loop through screens to check for screens to shut down and update debug output with screens in particular state
            If Screen.State = ScreenState.ShutDown Then 'screen has been set to shutdown
                ScreensToRemove.Add(Screen) 'add screen to removal list
            Else
                'update debug output with title of screen at its current state
                Select Case Screen.State
                    Case ScreenState.Active
                        DebugScreen.ActiveScreens &= Screen.Name & ", "
                    Case ScreenState.Hidden
                        DebugScreen.HiddenScreens &= Screen.Name & ", "
                    Case ScreenState.NoInput
                        DebugScreen.NoInputScreens &= Screen.Name & ", "
                    Case ScreenState.Sleep
                        DebugScreen.SleepScreens &= Screen.Name & ", "
                End Select
            End If
        Next

        For Each Screen As BaseScreen In ScreensToRemove 'remove screens to be removed
            Screens.Remove(Screen)
        Next

        'add new screens
        For Each Screen As BaseScreen In NewScreens
            Screens.Add(Screen)
        Next
        NewScreens.Clear()

        'move debug screen to end of list (update/draw last)
        Screens.Remove(DebugScreen)
        Screens.Add(DebugScreen)

        For Each Screen As BaseScreen In Screens 'update screens
            If Screen.State <> ScreenState.Sleep Then
                ' Hidden screens still get input (which lets F1 bring the debug screen back),
                ' NoInput screens only Update, and nothing gets input while the form is unfocused.
                If Main.Focused And (Screen.State = ScreenState.Active Or Screen.State = ScreenState.Hidden) Then Screen.HandleInput() 'as screens in these states can leave focus (eg screen waiting for a mouse click in NoInput screen shouldn't cause program freeze)
                Screen.Update()
            End If
        Next

        'cleanup
        Main.KeysDown.Clear()
        Main.KeysUp.Clear()
        Main.MouseButtonsDown.Clear()
        Main.MouseButtonsUp.Clear()
    End Sub

    Public Sub Draw()
        ' Draw order follows list order; Hidden and Sleep screens are skipped.
        For Each Screen As BaseScreen In Screens 'draw active and no input screens
            If Screen.State = ScreenState.Active Or Screen.State = ScreenState.NoInput Then Screen.Draw()
        Next
    End Sub

    Public Sub SetDebugOutputMessage(ByVal message As String)
        DebugScreen.Output = "Output: " & message
    End Sub

    Public Shared Sub AddScreen(ByVal screen As BaseScreen)
        ' Takes effect at the next Update, not immediately.
        NewScreens.Add(screen) 'add newly created screen to temporary list so it can be added next loop
    End Sub

    ''' <summary>
    ''' Only the first screen with a matching name is changed; no match, or a screen still queued in
    ''' NewScreens, is silently ignored.
    ''' </summary>
    Public Shared Sub SetScreenState(ByVal screen As String, ByVal state As ScreenState)
        For Each ExistingScreen As BaseScreen In Screens
            If ExistingScreen.Name = screen Then
                ExistingScreen.State = state 'set to specified state
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Same lookup rules as SetScreenState; the screen is only marked and is removed on the next
    ''' Update.
    ''' </summary>
    Public Shared Sub UnloadScreen(ByVal screen As String)
        For Each ExistingScreen As BaseScreen In Screens
            If ExistingScreen.Name = screen Then
                ExistingScreen.Unload() 'initiate screens own unload sequence
                Exit For
            End If
        Next
    End Sub

End Class
