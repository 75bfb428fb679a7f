''' <summary>
''' Drives the program's test section end to end with simulated clicks, key presses and frames,
''' starting each case from the main menu. The private helpers chain together: ChooseNewUser reaches
''' the test menu with a fresh profile, and Open swaps that menu for a test screen. Answer fills
''' number boxes, and Marked runs a test's simulation until a report exists. Private state is read
''' by name through Field. SavedLines reads back the current user's profile after the app decrypts
''' it.
''' </summary>
Public Class TestSectionTests

    ''' <summary>
    ''' From the main menu through the Test button, creating the user Name and choosing it.
    ''' </summary>
    Private Sub ChooseNewUser(ByVal Name As String)
        StartAtMainMenu()
        Click(480, 420)
        Click(515, 135)
        TypeKeys(Name & vbLf)
        Click(30, 131)
    End Sub

    Private Function Open(Of T As BaseScreen)(ByVal NewScreen As T) As T
        ' Unloading the menu first leaves the new test as the only active screen. The single Frame
        ' lets that screen process once before the caller touches it.
        ScreenManager.UnloadScreen("TestMenu")
        ScreenManager.AddScreen(NewScreen)
        Frame()
        Return NewScreen
    End Function

    Private Function Answer(ByVal Test As BaseScreen, ByVal Box As String, ByVal Value As Double) As NumberBox
        Answer = Field(Of NumberBox)(Test, Box)
        ' Values are rounded and always written with exactly two places in invariant culture,
        ' because the tests refuse answers with fewer places. For example, 1 becomes "1.00" and
        ' 9.876 becomes "9.88".
        Enter(Answer, Math.Round(Value, 2).ToString("0.00", Globalization.CultureInfo.InvariantCulture))
    End Function

    ''' <summary>
    ''' Runs the marked test's simulation until its report is made, and returns the report's parts.
    ''' </summary>
    Private Function Marked(ByVal Test As BaseScreen) As List(Of TestQuestionPart)
        Dim Simulation As BaseScreen = Field(Of BaseScreen)(Test, "Simulation")
        ' Marked must be called after the mark button has started the run. Otherwise the
        ' simulation is not enabled and the assertion stops the test here.
        Assert.True(Field(Of Boolean)(Simulation, "Enabled"))
        ' Frames keep running until the test stores a report, so the report's parts are filled in
        ' by the time they are read below.
        RunFrames(Simulation, Function() Field(Of TestReport)(Test, "Report") IsNot Nothing)
        Return Field(Of List(Of TestQuestionPart))(Field(Of TestReport)(Test, "Report"), "Parts")
    End Function

    Private Function SavedLines() As String()
        ' The profile file is named after the current user with ".sv" added. It holds one
        ' encrypted block that decrypts to one result per line-feed-separated line.
        Return App.DecryptString(IO.File.ReadAllText(App.CurrentUser & ".sv")).Split(CChar(vbLf))
    End Function

    <Fact>
    Public Sub CreatingAndChoosingAUserOpensTheTestMenu()
        ChooseNewUser("ann1")
        ' A newly created user starts with an empty profile file.
        Assert.Equal("", IO.File.ReadAllText("ann1.sv"))
        Assert.Equal("ann1", App.CurrentUser)
        Assert.Equal({"TestMenu"}, ActiveNames())
    End Sub

    <Fact>
    Public Sub ATakenOrEmptyNameMakesNoUser()
        StartAtMainMenu()
        IO.File.WriteAllText("Ann1.sv", "x")
        IO.File.WriteAllText("notes.txt", "x")
        Click(480, 420)
        Dim Selection As TestUserSelection = Screen(Of TestUserSelection)()
        ' Only profiles are users, and any other file in the folder is left alone.
        Assert.Equal({"Ann1"}, Field(Of List(Of String))(Selection, "Users"))
        Assert.True(IO.File.Exists("notes.txt"))
        ' A name that differs only in letter case is taken too, and its profile is kept.
        Click(515, 135)
        TypeKeys("ann1" & vbLf)
        ' A later time than Date.MinValue means the "already exists" error was raised.
        Assert.NotEqual(Date.MinValue, Field(Of Date)(Selection, "UserAlreadyExistsError"))
        Assert.Equal("x", IO.File.ReadAllText("Ann1.sv"))

        Click(515, 135)
        Press(Keys.Escape)
        ' After Escape cancels the typed name, pressing create must not write a profile. The
        ' folder therefore still holds only the two files written above.
        ClickOn(Field(Of TextButton)(Selection, "CreateUserButton"))
        Assert.Equal(2, IO.Directory.GetFiles(".").Length)
    End Sub

    <Fact>
    Public Sub TheTestMenuOpensEachTest()
        ChooseNewUser("ann1")
        Dim Expected() As String = {"ProjectileMotionTest", "ForcesOnSlopesTest", "ResolvingForcesTest"}
        For Row As Integer = 0 To 2
            ' Row positions are derived from the row index. Row 0 gives CInt(205.71) + 52 = 258,
            ' row 1 gives 309 + 52 = 361, and row 2 gives 411 + 52 = 463.
            Click(855, CInt(102.85714285714 * (Row + 2)) + 52)
            Assert.Equal({Expected(Row)}, ActiveNames())
            ' The same click returns to the menu from each test.
            Click(775, 45)
            Assert.Equal({"TestMenu"}, ActiveNames())
        Next
        ClickOn(Field(Of TextButton)(Screen(Of TestMenu)(), "RandomTestButton"))
        ' The random button opens exactly one of the three tests.
        Assert.Contains(ActiveNames().Single(), Expected)
    End Sub

    <Fact>
    Public Sub AnAnswerWithFewerThanTwoPlacesDoesNotStartTheRun()
        ChooseNewUser("ann1")
        Dim Test As ForcesOnSlopesTest = Open(New ForcesOnSlopesTest)
        Answer(Test, "AnswerBox1", 1)
        Answer(Test, "AnswerBox2", 1)
        ' "1.5" has one decimal place, so marking should raise the two-place warning instead of
        ' enabling the run.
        Enter(Field(Of NumberBox)(Test, "AnswerBox3"), "1.5")
        ClickOn(Field(Of TextButton)(Test, "MarkButton"))
        Assert.True(Field(Of Boolean)(Test, "twoDPWarning"))
        Assert.False(Field(Of ForcesOnSlopesSimulation)(Test, "Simulation").Enabled)
    End Sub

    <Fact>
    Public Sub AForcesOnSlopesTestIsMarkedPartByPartAndSaved()
        ChooseNewUser("ann1")
        Dim Test As ForcesOnSlopesTest = Open(New ForcesOnSlopesTest)
        Dim Simulation As ForcesOnSlopesSimulation = Field(Of ForcesOnSlopesSimulation)(Test, "Simulation")
        Dim Weight As Double = Simulation.Mass * Simulation.g
        Answer(Test, "AnswerBox1", Weight * Math.Cos(App.Rad(Simulation.SlopeAngle)))
        ' The +1 makes the acceleration answer deliberately wrong, so that part scores 0 while the
        ' others are right.
        Answer(Test, "AnswerBox2", (Weight * Math.Sin(App.Rad(Simulation.SlopeAngle)) - Simulation.Friction) / Simulation.Mass + 1)
        Answer(Test, "AnswerBox3", Math.Sqrt(2 * Simulation.SlopeDistance / Simulation.Acceleration))
        ClickOn(Field(Of TextButton)(Test, "MarkButton"))

        Dim Parts As List(Of TestQuestionPart) = Marked(Test)
        Assert.Equal({1, 0, 2}, Parts.Select(Function(Part) Part.ScoreAchieved))
        Assert.Equal({1, 2, 2}, Parts.Select(Function(Part) Part.ScoreOutOf))
        ' Scores of 1 + 0 + 2 = 3 out of 1 + 2 + 2 = 5 give the saved percentage of 60.
        Assert.StartsWith("Forces On Slopes,60,", SavedLines().Single())

        ClickOn(Field(Of TextButton)(Field(Of TestReport)(Test, "Report"), "AnotherTestButton"))
        ' Choosing another test builds a fresh instance instead of reusing the marked one.
        Assert.NotSame(Test, Screen(Of ForcesOnSlopesTest)())
        Assert.Equal({"ForcesOnSlopesTest"}, ActiveNames())
    End Sub

    <Fact>
    Public Sub AResolvingForcesTestIsMarkedAndSaved()
        ChooseNewUser("ann1")
        ' A fixed draw: about one in a hundred puts the acceleration on a half, such as 7.325,
        ' which the marking's own (T - F) / m1 may round the other way.
        App.Rand = New Random(1)
        Dim Test As ResolvingForcesTest = Open(New ResolvingForcesTest)
        Dim Simulation As ResolvingForcesSimulation = Field(Of ResolvingForcesSimulation)(Test, "Simulation")
        Answer(Test, "AnswerBox1", Simulation.Tension)
        Answer(Test, "AnswerBox2", Simulation.Acceleration)
        Answer(Test, "AnswerBox3", Math.Sqrt(2 * Simulation.yDist / Simulation.Acceleration))
        ClickOn(Field(Of TextButton)(Test, "MarkButton"))

        ' All three parts are full marks, 6 out of 6, which saves as 100.
        Assert.Equal({2, 2, 2}, Marked(Test).Select(Function(Part) Part.ScoreAchieved))
        Assert.StartsWith("Resolving Forces,100,", SavedLines().Single())
    End Sub

    <Fact>
    Public Sub AProjectileMotionTestIsMarkedAndSaved()
        ChooseNewUser("ann1")
        Dim Test As ProjectileMotionTest = Open(New ProjectileMotionTest)
        Dim Simulation As ProjectileMotionSimulation = Field(Of ProjectileMotionSimulation)(Test, "Simulation")
        Answer(Test, "AnswerBox1", Simulation.FiringV.X)
        Answer(Test, "AnswerBox2", Simulation.FiringV.Y)
        ' The time answer is asked only when the ball reaches the wall. It is the horizontal
        ' distance divided by the horizontal firing speed.
        If Field(Of Boolean)(Test, "BallReachesWall") Then Answer(Test, "AnswerBox3", Field(Of Single)(Test, "XDistance") / Simulation.FiringV.X)
        ' Yes is the first button and No the second; choose the wrong one.
        If Field(Of String)(Test, "CorrectFinalAnswer") = "Yes" Then
            ClickOn(Field(Of TextButton)(Test, "AnswerButton2"))
        Else
            ClickOn(Field(Of TextButton)(Test, "AnswerButton1"))
        End If

        Dim Parts As List(Of TestQuestionPart) = Marked(Test)
        Assert.Equal(If(Field(Of Boolean)(Test, "BallReachesWall"), {2, 1, 0}, {2, 0}), Parts.Select(Function(Part) Part.ScoreAchieved))
        Assert.Equal(3, Parts.Last().ScoreOutOf)
        ' The saved percentage depends on whether the third question was asked, so either value is
        ' accepted.
        Assert.Matches("^Projectile Motion,(50|40),", SavedLines().Single())
    End Sub

    <Fact>
    Public Sub ProjectileMotionQuestionsKnowWhatTheirRunWillShow()
        StartAtMainMenu()
        For Seed As Integer = 1 To 40
            App.Rand = New Random(Seed)
            Dim Test As New ProjectileMotionTest
            Dim Simulation As ProjectileMotionSimulation = Field(Of ProjectileMotionSimulation)(Test, "Simulation")
            Dim Farthest As Single = 0
            ' Enabling the simulation directly skips answering and marking. Each seed's run is
            ' then watched frame by frame.
            Simulation.Enabled = True
            RunFrames(Simulation, Function()
                                      Farthest = Math.Max(Farthest, Simulation.BallS.X)
                                      Return Simulation.Finished
                                  End Function, True)
            ' The test must predict the outcomes the simulation actually shows. It reaches the
            ' wall when the farthest x reached is at least 600, and the final answer is "Yes" only
            ' when the ball ends beyond 600.
            Assert.Equal(Farthest >= 600, Field(Of Boolean)(Test, "BallReachesWall"))
            Assert.Equal(If(Simulation.BallS.X > 600, "Yes", "No"), Field(Of String)(Test, "CorrectFinalAnswer"))
        Next
    End Sub

    <Fact>
    Public Sub SavedResultsAreEncryptedAndAveragedOnTheTestMenu()
        ChooseNewUser("ann1")
        For Each Achieved As Integer In {12, 17}
            Dim Parts As New List(Of TestQuestionPart) From {New TestQuestionPart With {.ScoreAchieved = Achieved, .ScoreOutOf = 20}}
            ' Constructing a report is enough to save its result. 12/20 saves 60 and 17/20 saves
            ' 85.
            Dim Report As New TestReport("Forces On Slopes", Parts)
        Next
        ' The plain test name never appears in the raw file, so the contents are stored only in
        ' encrypted form.
        Assert.DoesNotContain("Forces", IO.File.ReadAllText("ann1.sv"))
        ' The first 20 characters cover the name, the score and the following comma.
        Assert.Equal({"Forces On Slopes,60,", "Forces On Slopes,85,"}, SavedLines().Select(Function(Line) Line.Substring(0, 20)))

        ' Each menu row carries an average score, and -1 marks a test with no saved results. Only
        ' the second row, the slopes test, has results here.
        Dim Tests As Array = Field(Of Array)(Open(New TestMenu), "Tests")
        ' (60 + 85) / 2 = 72.5, rounded to even
        Assert.Equal({-1, 72, -1}, Enumerable.Range(0, 3).Select(Function(Row) Field(Of Integer)(Tests.GetValue(Row), "AvgScore")))
    End Sub

End Class
