Imports System.Reflection

''' <summary>
''' Tests of the title screen, the settings, window dragging, how ScreenManager treats each screen
''' state, and the number and writing boxes. Each test starts again with StartAtMainMenu, and the
''' ones that change the shared window put it back at the end.
''' </summary>
Public Class MainMenuTests

    <Fact>
    Public Sub SettingsOpensFromTheTitleAndBackBringsTheMainMenuBack()
        StartAtMainMenu()
        ' The click at (30, 20) opens Settings alone, as the assertion checks.
        Click(30, 20)
        Assert.Equal({"Settings"}, ActiveNames())

        ClickOn(Field(Of TextButton)(Screen(Of Settings)(), "BackButton"))
        ' The names are compared in the order that ScreenList holds them.
        Assert.Equal({"TitleScreenTitle", "TestButton", "SimulationButton", "MyProgressButton"}, ActiveNames())
    End Sub

    <Fact>
    Public Sub DebugTogglingLetsF1ShowAndHideTheOverlay()
        StartAtMainMenu()
        ' StartAtMainMenu turns debug toggling off, so F1 leaves the overlay hidden.
        Press(Keys.F1)
        Assert.Equal(ScreenState.Hidden, Screen(Of Debug)().State)

        Click(30, 20)
        Dim Toggle As TextButton = Field(Of TextButton)(Screen(Of Settings)(), "EnableDebugToggling")
        Assert.Equal("OFF", Toggle.Text)
        ClickOn(Toggle)
        Assert.True(App.DebugToggling)
        Assert.Equal("ON", Toggle.Text)

        Press(Keys.F1)
        Assert.Equal(ScreenState.Active, Screen(Of Debug)().State)
        ' Each active name is followed by ", ", so even a single screen ends in a separator.
        Assert.Equal("Active Screens: Settings, ", Screen(Of Debug)().ActiveScreens)
        Press(Keys.F1)
        Assert.Equal(ScreenState.Hidden, Screen(Of Debug)().State)

        ' F1 shows the overlay again, and turning toggling off then hides it.
        Press(Keys.F1)
        ClickOn(Toggle)
        Assert.False(App.DebugToggling)
        Assert.Equal(ScreenState.Hidden, Screen(Of Debug)().State)
    End Sub

    <Fact>
    Public Sub TheColourChosenInTheDialogBecomesTheBorder()
        StartAtMainMenu()
        Click(30, 20)
        Dim Selector As TextButton = Field(Of TextButton)(Screen(Of Settings)(), "BorderColourSelector")
        Assert.Equal(Color.Black, Selector.DefaultBackColour)
        ' The dialog keeps the colour set here and DialogsDuring closes it with OK, so this is the
        ' colour chosen; exactly one dialog must open.
        App.ColourSelect.Color = Color.Teal
        Assert.Equal(1, DialogsDuring(Sub() ClickOn(Selector)))
        Assert.Equal(Color.Teal, App.BackColor)
        Assert.Equal(Color.Teal, Selector.DefaultBackColour)
        ' Every test shares this window, so its colour goes back to black.
        App.BackColor = Color.Black
    End Sub

    <Fact>
    Public Sub DraggingTheBorderMovesTheWindow()
        StartAtMainMenu()
        Dim Start As Point = App.Location
        ' MoveMouse puts the display 15 px in from the window's corner, so x 5 is on the border,
        ' outside the display.
        Cursor.Position = New Point(App.Left + 5, App.Top + 300)
        Raise("OnMouseDown")
        ' Moving the cursor 100 right and 50 down must move the window by the same amount.
        Cursor.Position = New Point(App.Left + 105, App.Top + 350)
        Raise("OnMouseMove")
        Assert.Equal(New Point(Start.X + 100, Start.Y + 50), App.Location)

        ' Once the button comes up, moving the cursor no longer moves the window.
        Raise("OnMouseUp")
        Cursor.Position = New Point(App.Left + 5, App.Top + 5)
        Raise("OnMouseMove")
        Assert.Equal(New Point(Start.X + 100, Start.Y + 50), App.Location)
        App.Location = Start
    End Sub

    Private Sub Raise(ByVal Handler As String)
        ' Calls the form's protected handler by reflection. The event arguments carry location 0,
        ' 0, so the move the test expects comes only from Cursor.Position.
        GetType(Control).GetMethod(Handler, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(App, {New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0)})
    End Sub

    <Fact>
    Public Sub ClicksOnTheDisplayAreRecordedForTheScreens()
        StartAtMainMenu()
        ' Raising the display's own handlers stands in for real clicks; releases and presses go to
        ' separate lists, each entry with its button and location.
        GetType(Control).GetMethod("OnMouseUp", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(App.Display, {New MouseEventArgs(MouseButtons.Left, 1, 40, 50, 0)})
        GetType(Control).GetMethod("OnMouseDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(App.Display, {New MouseEventArgs(MouseButtons.Right, 1, 60, 70, 0)})
        Assert.Equal(New Point(40, 50), App.MouseButtonsUp.Single().Location)
        Assert.Equal(MouseButtons.Right, App.MouseButtonsDown.Single().Button)
        ' One frame empties MouseButtonsUp, so the screens see a release in one frame only.
        Frame()
        Assert.Empty(App.MouseButtonsUp)
    End Sub

    ''' <summary>
    ''' Counts the calls that ScreenManager makes on it.
    ''' </summary>
    Private Class CountingScreen : Inherits BaseScreen
        ''' <summary>
        ''' Each counter goes up once per call, so a test can read what a frame gave the screen.
        ''' </summary>
        Public Inputs, Updates, Draws As Integer
        Public Sub New(ByVal InputName As String)
            Name = InputName
        End Sub
        Public Overrides Sub HandleInput()
            Inputs += 1
        End Sub
        Public Overrides Sub Update()
            Updates += 1
        End Sub
        Public Overrides Sub Draw()
            Draws += 1
        End Sub
    End Class

    <Fact>
    Public Sub ScreensJoinAndLeaveOnlyAtTheNextUpdate()
        StartAtMainMenu()
        Dim Probe As New CountingScreen("Probe")
        ' AddScreen keeps the screen out of ScreenList until the next update. The Sleep request
        ' does not hold: the probe joins as Active and is updated in that same frame.
        ScreenManager.AddScreen(Probe)
        ScreenManager.SetScreenState("Probe", ScreenState.Sleep)
        Assert.DoesNotContain(Probe, ScreenList())
        Frame()
        Assert.Equal(ScreenState.Active, Probe.State)
        Assert.Equal(1, Probe.Updates)

        ' Unloading only marks the screen ShutDown, and it stays in the list until the next
        ' update. That update drops it without updating it, so Updates stays at 1.
        ScreenManager.UnloadScreen("Probe")
        Assert.Equal(ScreenState.ShutDown, Probe.State)
        Assert.Contains(Probe, ScreenList())
        Frame()
        Assert.DoesNotContain(Probe, ScreenList())
        Assert.Equal(1, Probe.Updates)
    End Sub

    <Fact>
    Public Sub EachStateChoosesWhatAScreenIsGiven()
        StartAtMainMenu()
        Dim Probes As New List(Of CountingScreen)
        ' Each probe is named after its state, so that Enum.Parse below turns the name back into
        ' that state.
        For Each State As ScreenState In {ScreenState.Active, ScreenState.Hidden, ScreenState.NoInput, ScreenState.Sleep}
            Probes.Add(New CountingScreen(State.ToString()))
            ScreenManager.AddScreen(Probes.Last())
        Next
        Frame()
        For Each Probe As CountingScreen In Probes
            ScreenManager.SetScreenState(Probe.Name, CType([Enum].Parse(GetType(ScreenState), Probe.Name), ScreenState))
            ' The counters are zeroed after the states are set, so only the next frame is counted.
            Probe.Inputs = 0 : Probe.Updates = 0 : Probe.Draws = 0
        Next
        Frame()
        ' Active gets all three calls, Hidden gets input and update but no draw, NoInput gets only
        ' update and draw, and Sleep gets none.
        Assert.Equal({1, 1, 1}, {Probes(0).Inputs, Probes(0).Updates, Probes(0).Draws})
        Assert.Equal({1, 1, 0}, {Probes(1).Inputs, Probes(1).Updates, Probes(1).Draws})
        Assert.Equal({0, 1, 1}, {Probes(2).Inputs, Probes(2).Updates, Probes(2).Draws})
        Assert.Equal({0, 0, 0}, {Probes(3).Inputs, Probes(3).Updates, Probes(3).Draws})
    End Sub

    <Fact>
    Public Sub StateAndUnloadReachOnlyTheFirstScreenOfAName()
        StartAtMainMenu()
        Dim First As New CountingScreen("Twin"), Second As New CountingScreen("Twin")
        ScreenManager.AddScreen(First)
        ScreenManager.AddScreen(Second)
        Frame()
        ' Only the first screen named Twin goes to Sleep, and a name that no screen has is ignored
        ' without error. Over the two frames First is updated once and Second twice.
        ScreenManager.SetScreenState("Twin", ScreenState.Sleep)
        ScreenManager.UnloadScreen("Nobody")
        Frame()
        Assert.Equal({1, 2}, {First.Updates, Second.Updates})
        ' Unloading also reaches only the first screen with that name.
        ScreenManager.UnloadScreen("Twin")
        Frame()
        Assert.DoesNotContain(First, ScreenList())
        Assert.Contains(Second, ScreenList())
    End Sub

    ''' <summary>
    ''' Feeds the keys straight to the box without a frame and returns its HandleInput result as a
    ''' string. The keys are cleared afterwards so they don't reach the next frame.
    ''' </summary>
    Private Function KeysTo(ByVal Box As NumberBox, ByVal ParamArray Codes() As Integer) As String
        App.KeysDown.AddRange(Codes)
        KeysTo = CStr(Box.HandleInput())
        App.KeysDown.Clear()
    End Function

    ''' <summary>
    ''' Queues a left release at X, Y; the tests call HandleInput themselves and then clear the
    ''' queue.
    ''' </summary>
    Private Sub ReleaseAt(ByVal X As Integer, ByVal Y As Integer)
        App.MouseButtonsUp.Add(New Main.MouseButtonInfo With {.Button = MouseButtons.Left, .Location = New Point(X, Y)})
    End Sub

    <Fact>
    Public Sub NumberBoxTakesDigitsAndOneDecimalPointWhileFocused()
        StartAtMainMenu()
        Dim Box As New NumberBox(New Point(100, 100), New Size(80, 28), 2, 5, Main.Arial_15, Color.Black, Color.Blue)
        ' An unfocused box ignores the keys and returns an empty string.
        Assert.Equal("", KeysTo(Box, Keys.D1))
        Assert.Equal("", Box.Text)

        ' A release inside the box, 10 px in from its corner, gives it the focus.
        ReleaseAt(110, 110)
        Box.HandleInput()
        App.MouseButtonsUp.Clear()
        Assert.True(Box.Focused)
        ' Traced through the box: the leading point is dropped, then 1 and the Decimal key make
        ' "1." and NumPad2 adds 2. The second point and A are ignored, 3 and 4 fill the
        ' five-character limit, and 5 is refused.
        KeysTo(Box, Keys.OemPeriod, Keys.D1, Keys.Decimal, Keys.NumPad2, Keys.OemPeriod, Keys.A, Keys.D3, Keys.D4, Keys.D5)
        Assert.Equal("1.234", Box.Text)
        Assert.True(Box.ReachedMaxChars)

        ' Two Backs leave "1.2", which is below the limit again.
        KeysTo(Box, Keys.Back, Keys.Back)
        Assert.Equal("1.2", Box.Text)
        Assert.False(Box.ReachedMaxChars)
        ' Enter returns "Entered" and drops the focus, so the 9 that follows it in the same batch
        ' is not added.
        Assert.Equal("Entered", KeysTo(Box, Keys.Enter, Keys.D9))
        Assert.Equal("1.2", Box.Text)
        Assert.False(Box.Focused)
    End Sub

    <Fact>
    Public Sub NumberBoxEscapeEmptyEnterAndClicksElsewhereTakeTheFocus()
        StartAtMainMenu()
        Dim Box As New NumberBox(New Point(100, 100), New Size(80, 28), 2, 5, Main.Arial_15, Color.Black, Color.Blue)
        Box.Focused = True
        ' Escape clears the text as well as dropping the focus.
        KeysTo(Box, Keys.D7, Keys.Escape)
        Assert.Equal("", Box.Text)
        Assert.False(Box.Focused)

        Box.Focused = True
        ' Enter on an empty box drops the focus but returns "" rather than "Entered".
        Assert.Equal("", KeysTo(Box, Keys.Enter))
        Assert.False(Box.Focused)

        Box.Focused = True
        ' x 180 is the box's right edge (100 + 80), which counts as outside, so the focus goes.
        ReleaseAt(180, 110)
        Box.HandleInput()
        App.MouseButtonsUp.Clear()
        Assert.False(Box.Focused)
    End Sub

    <Fact>
    Public Sub CheckFilledWantsTwoDecimalPlacesAndWarnsUntilTheBoxIsClicked()
        StartAtMainMenu()
        Dim Box As New NumberBox(New Point(100, 100), New Size(80, 28), 2, 7, Main.Arial_15, Color.Black, Color.Blue)
        ' An empty box fails without setting the warning, while text with fewer than two decimal
        ' places fails and sets it.
        Assert.False(Box.CheckFilled())
        Assert.False(Field(Of Boolean)(Box, "twoDPWarning"))
        For Each Text As String In {"3", "3.", "3.1"}
            Box.Text = Text
            Assert.False(Box.CheckFilled())
        Next
        Assert.True(Field(Of Boolean)(Box, "twoDPWarning"))
        Box.Text = "3.14"
        Assert.True(Box.CheckFilled())

        ' A click inside the box clears the warning.
        ReleaseAt(110, 110)
        Box.HandleInput()
        App.MouseButtonsUp.Clear()
        Assert.False(Field(Of Boolean)(Box, "twoDPWarning"))
    End Sub

    <Fact>
    Public Sub WritingBoxTakesLettersAndDigitsUpToItsLimit()
        StartAtMainMenu()
        ' Here the limit is four characters.
        Dim Box As New WritingBox(New Point(100, 100), New Size(250, 35), 2, 4, Main.Arial_15, Color.Black, Color.Blue)
        ReleaseAt(110, 110)
        Box.HandleInput()
        App.MouseButtonsUp.Clear()
        ' Letters come out in lower case, the point is ignored and NumPad1 gives 1. D is refused
        ' once "a1bc" fills the limit.
        App.KeysDown.AddRange({Keys.A, Keys.OemPeriod, Keys.NumPad1, Keys.B, Keys.C, Keys.D})
        Box.HandleInput()
        App.KeysDown.Clear()
        Assert.Equal("a1bc", Box.Text)
        Assert.True(Box.ReachedMaxChars)

        ' Back and Enter arrive in one batch: the last letter goes and "Entered" is returned.
        App.KeysDown.AddRange({Keys.Back, Keys.Enter})
        Assert.Equal("Entered", Box.HandleInput())
        App.KeysDown.Clear()
        Assert.Equal("a1b", Box.Text)
    End Sub

End Class
