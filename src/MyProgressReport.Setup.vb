Partial Public Class MyProgressReport

    ''' <summary>
    ''' Loads the saved reports, works out the summary figures and one graph button per category,
    ''' then plots the first category. With no reports it stops after setting empty buttons and
    ''' points, and the figures keep their defaults.
    ''' </summary>
    Public Sub New()
        Dim Green As Color = Color.FromArgb(0, 128, 0)
        Dim Categories As New List(Of String)

        Name = "MyProgressReport"
        MainMenuButton = New TextButton(New Point(20, 20), New Size(150, 50), "Main Menu", Main.Arial_15_Bold, New Point(22, 13), 3, Color.White, Green, Green, Green, Color.White, Green, Green, Color.White, Color.Black)
        SettingsButton = New TextButton(New Point(790, 20), New Size(150, 50), "Settings", Main.Arial_15_Bold, New Point(35, 13), 3, Color.White, Green, Green, Green, Color.White, Green, Green, Color.White, Color.Black)

        TestReports = TestReport.ReadTestReports()
        GraphButtons = New List(Of TextButton)
        GraphPoints = {}
        ' Average, Min, Max and Categories(0) below would all throw on an empty list.
        If TestReports.Count = 0 Then Exit Sub

        ' Math.Round rounds halves to even, so 62.5 gives 62, and 190 / 3 = 63.33 gives 63.
        AverageScore = CInt(Math.Round(TestReports.Average(Function(Report) Report.Score)))
        FirstTestDate = TestReports.Min(Function(Report) Report.CompletionDate)
        RecentTestDate = TestReports.Max(Function(Report) Report.CompletionDate)

        ' Categories in the order that their first results were saved; each gets a graph button
        ' under CATEGORY.
        For Each Report In TestReports
            If Not Categories.Contains(Report.Category) Then Categories.Add(Report.Category)
        Next
        BestCategoryName = Categories(0)
        WorstCategoryName = Categories(0)
        For Each Category As String In Categories
            ' The strict comparisons keep the earlier category on a tie; averages 70 then 50 make
            ' the first best and the second worst.
            If GetAverageScore(Category) > GetAverageScore(BestCategoryName) Then BestCategoryName = Category
            If GetAverageScore(Category) < GetAverageScore(WorstCategoryName) Then WorstCategoryName = Category
            ' Count is read before the add, so the buttons sit at y 405, 455, 505 and so on.
            GraphButtons.Add(New TextButton(New Point(40, 405 + 50 * GraphButtons.Count), New Size(150, 40), Category, Main.Arial_10, New Point(8, 11), 3, Color.White, Green, Green, Green, Color.White, Green, Green, Color.White, Color.Black))
        Next

        CurrentCategory = Categories(0)
        SetGraphPoints(CurrentCategory)
    End Sub

    ''' <summary>
    ''' One point a result of Category in date order, spread evenly along the x axis (230 to 880)
    ''' at the height of its score: y 680 is 0 % and y 385 is 100 %.
    ''' </summary>
    Private Sub SetGraphPoints(ByVal Category As String)
        Dim Scores As List(Of Integer) = TestReports.Where(Function(Report) Report.Category = Category).OrderBy(Function(Report) Report.CompletionDate).Select(Function(Report) Report.Score).ToList()
        ReDim GraphPoints(Scores.Count - 1)
        For I As Integer = 0 To Scores.Count - 1
            ' The product 650 * (I + 1) is divided as a whole with \, while y uses / and then
            ' CInt, which rounds halves to even. Scores 40 and 100 give x 446 and 663 with y 562
            ' and 385. A lone score of 50 gives (555, 532).
            GraphPoints(I) = New Point(230 + 650 * (I + 1) \ (Scores.Count + 1), CInt(680 - 295 * Scores(I) / 100))
        Next
    End Sub
End Class
