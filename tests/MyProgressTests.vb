''' <summary>
''' Checks the progress report built from a user's saved results. ReportFor opens the My Progress
''' user page, types a new name and sets CurrentUser, then creates one TestReport per category and
''' score before it opens the report, so the results exist before the report reads them. The tests
''' trace the figures through the report: scores 40, 50 and 100 average 63.33, shown as 63, and
''' Forces On Slopes is best at 70. One test writes the user's file itself, encrypted with
''' App.EncryptString and out of date order, so the 80 dated first plots first at (446, 444) and the
''' 20 at (663, 621).
''' </summary>
Public Class MyProgressTests

    ''' <summary>
    ''' Creates the user Name on the My Progress user page, saves a result a score for them as the
    ''' tests do, and chooses them.
    ''' </summary>
    Private Function ReportFor(ByVal Name As String, ByVal ParamArray Results() As Tuple(Of String, Integer)) As MyProgressReport
        StartAtMainMenu()
        Click(480, 590)
        Assert.Equal({"MyProgressUserSelection"}, ActiveNames())
        Click(515, 135)
        TypeKeys(Name & vbLf)
        App.CurrentUser = Name
        For Each Result In Results
            Dim Parts As New List(Of TestQuestionPart) From {New TestQuestionPart With {.ScoreAchieved = Result.Item2, .ScoreOutOf = 100}}
            Dim Report As New TestReport(Result.Item1, Parts)
        Next
        Click(30, 131)
        Assert.Equal({"MyProgressReport"}, ActiveNames())
        Return Screen(Of MyProgressReport)()
    End Function

    <Fact>
    Public Sub MyProgressShowsAUsersSavedResults()
        Dim Report As MyProgressReport = ReportFor("bob", Tuple.Create("Forces On Slopes", 40), Tuple.Create("Resolving Forces", 50), Tuple.Create("Forces On Slopes", 100))
        Assert.Equal("bob", App.CurrentUser)
        Assert.Equal(3, Field(Of IList)(Report, "TestReports").Count)
        ' (40 + 50 + 100) / 3 = 63.3; Forces On Slopes averages 70 and Resolving Forces 50.
        Assert.Equal(63, Field(Of Integer)(Report, "AverageScore"))
        Assert.Equal({"Forces On Slopes", "Resolving Forces"}, {Field(Of String)(Report, "BestCategoryName"), Field(Of String)(Report, "WorstCategoryName")})
        Assert.Equal(Now.Date, Field(Of Date)(Report, "FirstTestDate").Date)
        Assert.Equal({"Forces On Slopes", "Resolving Forces"}, Field(Of List(Of TextButton))(Report, "GraphButtons").Select(Function(Button) Button.Text))
        Assert.Equal("Forces On Slopes", Field(Of String)(Report, "CurrentCategory"))
        ' Scores 40 and 100 at a third and two thirds of the axis from 230 to 880.
        Assert.Equal({New Point(446, 562), New Point(663, 385)}, Field(Of Point())(Report, "GraphPoints"))
    End Sub

    <Fact>
    Public Sub EachCategoryButtonDrawsThatCategorysGraph()
        Dim Report As MyProgressReport = ReportFor("bob", Tuple.Create("Forces On Slopes", 40), Tuple.Create("Resolving Forces", 50))
        ClickOn(Field(Of List(Of TextButton))(Report, "GraphButtons")(1))
        Assert.Equal("Resolving Forces", Field(Of String)(Report, "CurrentCategory"))
        Assert.Equal({New Point(555, 532)}, Field(Of Point())(Report, "GraphPoints"))
    End Sub

    <Fact>
    Public Sub TheGraphFollowsTheDatesAndTheDatesSpanTheResults()
        StartAtMainMenu()
        App.CurrentUser = "cy"
        IO.File.WriteAllText("cy.sv", App.EncryptString("Projectile Motion,20,2026-03-02T10:00:00.0000000" & vbLf & "Projectile Motion,80,2026-03-01T10:00:00.0000000"))
        Dim Report As New MyProgressReport
        Assert.Equal({New Point(446, 444), New Point(663, 621)}, Field(Of Point())(Report, "GraphPoints"))
        Assert.Equal({New Date(2026, 3, 1, 10, 0, 0), New Date(2026, 3, 2, 10, 0, 0)}, {Field(Of Date)(Report, "FirstTestDate"), Field(Of Date)(Report, "RecentTestDate")})
        Assert.Equal(50, Field(Of Integer)(Report, "AverageScore"))
    End Sub

    <Fact>
    Public Sub AUserWithNoResultsIsToldSo()
        Dim Report As MyProgressReport = ReportFor("dee")
        Assert.Equal(0, Field(Of IList)(Report, "TestReports").Count)
        Assert.Empty(Field(Of List(Of TextButton))(Report, "GraphButtons"))
        ClickOn(Field(Of TextButton)(Report, "MainMenuButton"))
        Assert.Equal({"TitleScreenTitle", "SimulationButton", "TestButton", "MyProgressButton"}, ActiveNames())
    End Sub

End Class
