''' <summary>
''' Shows a screen for choosing an existing user or creating a new one, where each user is a ".sv"
''' file in the current directory. RefreshExistingUserLists rebuilds Users and the one or two
''' AlignLeftMenu columns from those files. It runs at construction and again after each new user is
''' created. HandleInput routes clicks to the menu button, the user lists and the create controls,
''' and Draw paints them together with the labels and the timed duplicate-name message. Advance is
''' overridable and protected, so subclasses decide what choosing a user leads to.
''' </summary>
Public Class UserSelection
    Inherits BaseScreen

    Protected MenuButton As TextButton
    Protected NewUserBox As WritingBox
    Protected CreateUserButton As TextButton
    Protected UserLists As New List(Of AlignLeftMenu)
    Protected Users As New List(Of String)
    Protected UserAlreadyExistsError As DateTime
    Protected SectionColour As Color

    Protected Sub New(ByVal InputName As String, ByVal InputSectionColour As Color)
        Name = InputName
        SectionColour = InputSectionColour
        MenuButton = New TextButton(New Point(20, 640), New Size(150, 50), "Main Menu", Main.Arial_15_Bold, New Point(22, 13), 3, Color.White, SectionColour, SectionColour, SectionColour, Color.White, SectionColour, SectionColour, Color.White, Color.Black)
        NewUserBox = New WritingBox(New Point(505, 125), New Size(250, 35), 2, 10, Main.Arial_15, Color.Black, SectionColour)
        CreateUserButton = New TextButton(New Point(770, 122), New Size(120, 40), "Create", Main.Arial_15_Bold, New Point(28, 9), 3, Color.White, SectionColour, SectionColour, SectionColour, Color.White, SectionColour, SectionColour, Color.White, Color.Black)
        RefreshExistingUserLists()
    End Sub

    Protected Sub RefreshExistingUserLists()
        Users.Clear()
        UserLists.Clear()

        Dim Files As String() = IO.Directory.GetFiles(Environment.CurrentDirectory)

        For Each FilePath As String In Files
            If IO.Path.GetExtension(FilePath) <> ".sv" Then
                Continue For 'Not a profile, so it is left alone.
            Else
                ' The directory prefix is removed, then the last three characters, which are ".sv"
                ' since the extension check above matched exactly. For example, "Sam.sv" becomes
                ' "Sam". GetExtension compares case-sensitively, so a ".SV" file is skipped.
                FilePath = FilePath.Replace(Environment.CurrentDirectory + IO.Path.DirectorySeparatorChar, "")
                FilePath = FilePath.Substring(0, FilePath.Length - 3)
                Users.Add(FilePath)
            End If
        Next

        UserLists.Add(New AlignLeftMenu(New Point(20, 120), Main.Arial_15_Bold, Color.FromArgb(204, SectionColour), SectionColour))
        ' The first 21 names go in the left column at x 20. Every later name goes in one second
        ' column at x 240, which is built only when there are more than 21 names and uses a
        ' lighter alpha (178 against 204).
        If Users.Count > 21 Then
            UserLists.Add(New AlignLeftMenu(New Point(240, 120), Main.Arial_15_Bold, Color.FromArgb(178, SectionColour), SectionColour))
        End If

        Dim I As Integer = 1
        For Each User As String In Users
            If I <= 21 Then
                UserLists(0).AddOption(User)
            Else
                UserLists(1).AddOption(User)
            End If
            I += 1
        Next
    End Sub
    Overrides Sub HandleInput()
        ' The menu button unloads this screen and queues the title screen and its three buttons,
        ' but the method carries on through the rest of its checks this frame.
        If MenuButton.Clicked = "Clicked" Then
            ScreenManager.UnloadScreen(Name)
            ScreenManager.AddScreen(New Title)
            ScreenManager.AddScreen(New SimulationButton)
            ScreenManager.AddScreen(New TestButton)
            ScreenManager.AddScreen(New MyProgressButton)
        End If

        ' Each column is polled separately. A click on a name passes that name to Advance, which
        ' the subclass can override.
        For Each UserList As AlignLeftMenu In UserLists
            Dim ChosenOption As String = UserList.Update

            If ChosenOption <> "" Then
                Advance(ChosenOption)
            End If
        Next

        ' VB's Or and And do not short-circuit, so NewUserBox.HandleInput and
        ' CreateUserButton.Clicked both run on every frame, which keeps their input and hover
        ' state up to date. The non-empty check applies only to the Create button.
        If (NewUserBox.HandleInput = "Entered") Or (CreateUserButton.Clicked = "Clicked" And NewUserBox.Text <> "") Then
            ' A match in any letter case counts as a duplicate, as the names are file names. The
            ' time is stamped so Draw shows the message for about two seconds, and the typed name
            ' stays in the box.
            For Each User As String In Users
                If String.Equals(NewUserBox.Text, User, StringComparison.OrdinalIgnoreCase) Then
                    UserAlreadyExistsError = Now
                    Exit Sub
                End If
            Next

            ' The new profile is an empty file named after the typed text, in the current
            ' directory. The lists are rebuilt from disk at once so the new name can be selected,
            ' and then the box is cleared.
            IO.File.WriteAllText(NewUserBox.Text + ".sv", "")
            RefreshExistingUserLists()
            NewUserBox.Text = ""
        End If
    End Sub
    ''' <summary>
    ''' The base behaviour only records the chosen name in Main.CurrentUser and unloads this screen.
    ''' </summary>
    Protected Overridable Sub Advance(ByVal ChosenOption As String)
        Main.CurrentUser = ChosenOption
        ScreenManager.UnloadScreen(Name)
    End Sub
    Overrides Sub Draw()
        Main.GFX.DrawString("Already used this program?", Main.Arial_20_Bold, Brushes.Black, 20, 50)
        Main.GFX.DrawString("Select your user name from the list:", Main.Arial_15, Brushes.Black, 20, 90)
        For Each UserList As AlignLeftMenu In UserLists
            UserList.Draw()
        Next
        Main.GFX.DrawLine(New Pen(New SolidBrush(SectionColour), 5), 480, 50, 480, 280)
        Main.GFX.DrawString("OR", Main.Arial_20_Bold, New SolidBrush(SectionColour), 455, 290)
        Main.GFX.DrawLine(New Pen(New SolidBrush(SectionColour), 5), 480, 330, 480, 580)
        MenuButton.Draw()

        Main.GFX.DrawString("New User?", Main.Arial_20_Bold, Brushes.Black, 505, 50)
        Main.GFX.DrawString("Create a new user name:", Main.Arial_15, Brushes.Black, 505, 90)
        NewUserBox.Draw()
        CreateUserButton.Draw()

        Main.GFX.DrawString("Only letters and numbers can be used.", Main.Arial_10, Brushes.Black, 505, 180)
        If NewUserBox.ReachedMaxChars = True Then
            Main.GFX.DrawString("User names cannot be longer than 10 characters.", Main.Arial_10, Brushes.Red, 505, 195)
        Else
            Main.GFX.DrawString("User names cannot be longer than 10 characters.", Main.Arial_10, Brushes.Black, 505, 195)
        End If

        ' Nothing for a DateTime is its minimum value, which means no pending error. Once more
        ' than 2000 ms have passed the stamp is reset, but the message is still drawn in that
        ' final frame.
        If UserAlreadyExistsError <> Nothing Then
            Dim ErrorDuration As TimeSpan = Now - UserAlreadyExistsError
            If ErrorDuration.TotalMilliseconds > 2000 Then
                UserAlreadyExistsError = Nothing
            End If
            Main.GFX.DrawString("That user name already exists.", Main.Arial_10, Brushes.Red, 505, 210)
        End If
    End Sub
End Class
