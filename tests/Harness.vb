Imports System.Reflection

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Drives the program as its timer and a user do: each Frame is one ScreenManager update and draw,
''' after the clicks and keys that a test gives. Positions are on the 960 × 720 display.
''' </summary>
Public Module Harness

    Private Shown As Boolean

    Public ReadOnly Property App As Main
        Get
            Return Global.MechanicsSimulation.My.MyProject.Forms.Main
        End Get
    End Property

    ''' <summary>
    ''' Shows the window once, with its timer stopped so that only Frame runs the screens, and
    ''' starts each test as Main_Load does, in a new empty users folder, with no user and debug
    ''' toggling off.
    ''' </summary>
    Public Sub StartAtMainMenu()
        If Not Shown Then
            App.MainTimer.Enabled = False
            App.Show()
            Shown = True
        End If
        ScreenList().RemoveAll(Function(Screen) TypeOf Screen IsNot Debug)
        Shared_("NewScreens").Clear()
        GetType(Main).GetMethod("Main_Load", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(App, {App, EventArgs.Empty})
        ' A new folder, named with a backslash as Main_Load names its own.
        Dim Folder As String = IO.Path.Combine(IO.Path.GetTempPath(), IO.Path.GetRandomFileName())
        IO.Directory.CreateDirectory(Folder & "/Users")
        Environment.CurrentDirectory = Folder & "\Users"
        App.CurrentUser = ""
        App.DebugToggling = False
        Frame()
    End Sub

    Private Function Shared_(ByVal Name As String) As List(Of BaseScreen)
        Return CType(GetType(ScreenManager).GetField(Name, BindingFlags.NonPublic Or BindingFlags.Static).GetValue(Nothing), List(Of BaseScreen))
    End Function

    Public Function ScreenList() As List(Of BaseScreen)
        Return Shared_("Screens")
    End Function

    Public Function ActiveNames() As String()
        Return ScreenList().Where(Function(Screen) Screen.State = ScreenState.Active).Select(Function(Screen) Screen.Name).ToArray()
    End Function

    Public Function Screen(Of T As BaseScreen)() As T
        Return ScreenList().OfType(Of T)().First()
    End Function

    Public Sub Frame()
        If Not App.Focused Then
            App.Activate()
            App.Focus()
            Application.DoEvents()
        End If
        Assert.True(App.Focused, "The window must have the focus for screens to take input.")
        App.ScreenManager.Update()
        App.ScreenManager.Draw()
    End Sub

    Public Sub MoveMouse(ByVal X As Integer, ByVal Y As Integer)
        Cursor.Position = New Point(App.Left + 15 + X, App.Top + 15 + Y)
    End Sub

    ''' <summary>
    ''' A left click at X, Y, then one more frame, in which the screens that it adds join in.
    ''' </summary>
    Public Sub Click(ByVal X As Integer, ByVal Y As Integer)
        MoveMouse(X, Y)
        App.MouseButtonsUp.Add(New Main.MouseButtonInfo With {.Button = MouseButtons.Left, .Location = New Point(X, Y)})
        Frame()
        Frame()
    End Sub

    Public Sub ClickOn(ByVal Button As BaseButton)
        Click(Button.Location.X + Button.Size.Width \ 2, Button.Location.Y + Button.Size.Height \ 2)
    End Sub

    Public Sub ClickOn(ByVal Box As NumberBox)
        Click(Box.Location.X + 5, Box.Location.Y + 5)
    End Sub

    ''' <summary>
    ''' The keys of Text pressed in one frame: digits, letters and "." as a user types them, and
    ''' "\n" for Enter.
    ''' </summary>
    Public Sub TypeKeys(ByVal Text As String)
        For Each Character As Char In Text
            Select Case Character
                Case "."c
                    App.KeysDown.Add(Keys.OemPeriod)
                Case vbLf(0)
                    App.KeysDown.Add(Keys.Enter)
                Case Else
                    App.KeysDown.Add(Asc(Char.ToUpper(Character)))
            End Select
        Next
        Frame()
    End Sub

    Public Sub Press(ByVal Key As Keys)
        App.KeysDown.Add(Key)
        Frame()
    End Sub

    ''' <summary>
    ''' Clicks into Box, rubs out what it shows and enters Text there.
    ''' </summary>
    Public Sub Enter(ByVal Box As NumberBox, ByVal Text As String)
        ClickOn(Box)
        App.KeysDown.AddRange(Enumerable.Repeat(CInt(Keys.Back), Box.Text.Length))
        TypeKeys(Text & vbLf)
    End Sub

    ''' <summary>
    ''' Frames with the simulation's tick timer wound back, so that each frame moves it on by
    ''' its 0.01 s step, until Done or a limit of frames. A simulation that no screen holds is
    ''' updated Alone.
    ''' </summary>
    Public Sub RunFrames(ByVal Simulation As BaseScreen, ByVal Done As Func(Of Boolean), Optional ByVal Alone As Boolean = False)
        For Count As Integer = 1 To 3000
            If Done() Then Exit Sub
            Simulation.GetType().GetField("TTimer").SetValue(Simulation, Date.MinValue)
            If Alone Then Simulation.Update() Else Frame()
        Next
        Assert.True(Done(), "The run did not end.")
    End Sub

    ''' <summary>
    ''' Runs Action while closing each message box or dialog that it opens with OK, and returns how
    ''' many it closed.
    ''' </summary>
    Public Function DialogsDuring(ByVal Action As Action) As Integer
        Dim Count As Integer = 0
        Dim Closer As New Timer With {.Interval = 200}
        AddHandler Closer.Tick, Sub()
                                    For Each Dialog As Form In Application.OpenForms.Cast(Of Form)().Where(Function(Form) Form IsNot App).ToList()
                                        Count += 1
                                        Dialog.DialogResult = DialogResult.OK
                                    Next
                                End Sub
        Closer.Start()
        Action()
        Closer.Stop()
        Return Count
    End Function

    ''' <summary>
    ''' A private field of a screen, read as the screen itself holds it.
    ''' </summary>
    Public Function Field(Of T)(ByVal Target As Object, ByVal Name As String) As T
        Dim Owner As Type = Target.GetType()
        Do Until Owner.GetField(Name, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance) IsNot Nothing
            Owner = Owner.BaseType
        Loop
        Return CType(Owner.GetField(Name, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance).GetValue(Target), T)
    End Function

End Module
