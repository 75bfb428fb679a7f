'Note: Along with global variables, there are also a number of global procedures that can be carried out anywhere in code.
Imports System.IO

Public Class Main
    Public BMP As New Bitmap(960, 720)
    Public GFX As Graphics = Graphics.FromImage(BMP)
    Public Rand As New Random()
    Public ScreenManager As New ScreenManager
    Public KeysDown As New List(Of Integer)
    Public KeysUp As New List(Of Integer)
    Public MouseButtonsDown As New List(Of MouseButtonInfo)
    Public MouseButtonsUp As New List(Of MouseButtonInfo)
    Public ProgramPause As Boolean = False 'If true, program will not execute main code e.g. if message box pops up and needs to be closed before continuing.
    Public DebugToggling As Boolean = False
    Structure MouseButtonInfo
        Dim Button As MouseButtons
        Dim Location As Point
    End Structure

    Public Sub New()
        InitializeComponent()
        AddHandler Me.MouseDown, AddressOf Form_MouseDown
        AddHandler Display.MouseUp, AddressOf Main_MouseUp
        AddHandler Display.MouseDown, AddressOf Main_MouseDown
    End Sub

    'Important fonts to define as global constants.
    Public Shared Georgia_32 As New Font("Georgia", 32)
    Public Shared Georgia_20 As New Font("Georgia", 20)
    Public Shared Georgia_20_Bold As New Font("Georgia", 20, FontStyle.Bold)
    Public Shared Arial_8 As New Font("Arial", 8)
    Public Shared Arial_10 As New Font("Arial", 10)
    Public Shared Arial_12_Bold As New Font("Arial", 12, FontStyle.Bold)
    Public Shared Arial_15 As New Font("Arial", 15)
    Public Shared Arial_15_Bold As New Font("Arial", 15, FontStyle.Bold)
    Public Shared Arial_20 As New Font("Arial", 20)
    Public Shared Arial_20_Bold As New Font("Arial", 20, FontStyle.Bold)
    Public Shared Arial_30_Bold As New Font("Arial", 30, FontStyle.Bold)
    Public Shared Arial_50_Bold As New Font("Arial", 50, FontStyle.Bold)
    Public Shared Impact_18 As New Font("Impact", 18)
    Public Shared Impact_32 As New Font("Impact", 32)

    'Calls the color select dialogue and sets colour.
    Public Sub SelectColour(ByRef Button As TextButton)
        ProgramPause = True 'Pause main program so that color window doesn't flicker.
        Dim Result As DialogResult = ColourSelect.ShowDialog()
        ProgramPause = False
        If Result <> DialogResult.OK Then Exit Sub 'Cancel keeps the colours as they were.
        Button.DefaultBackColour = ColourSelect.Color
        Button.HoverBackColour = ColourSelect.Color
        Button.MouseDownBackColour = ColourSelect.Color
        Button.MouseDownBorderColour = ColourSelect.Color
        Button.HoverBorderColour = ColourSelect.Color
    End Sub

    'Takes input string, splits it to fit within a given width using white
    'spaces only, and returns the Y value of the next line.
    Public Function AutoFitText(ByVal X As Integer, ByVal Y As Integer, ByVal MaxWidth As Integer, ByVal Font As Font, ByVal Text As String, Optional Display As Boolean = True)
        Dim WordsList, LinesList As New List(Of String)
        Dim CurrentLine As String = ""
        Dim FontHeight As Integer = GFX.MeasureString("W", Font).Height
        For I = 0 To Text.Length - 1
            If Text(I) = " " Then
                WordsList.add(CurrentLine)
                CurrentLine = ""
            ElseIf I = Text.Length - 1 Then
                CurrentLine &= Text(I)
                WordsList.add(CurrentLine)
                CurrentLine = ""
            Else
                CurrentLine &= Text(I)
            End If
        Next
        CurrentLine = "" 'Now have list of all words.
        For Each Word In WordsList
            If GFX.MeasureString(CurrentLine & Word, Font).Width <= MaxWidth Then
                CurrentLine &= Word & " "
            Else
                LinesList.Add(CurrentLine)
                CurrentLine = Word & " "
            End If
        Next
        LinesList.Add(CurrentLine) 'Add last line remaining.
        If Display Then
            For I = 0 To LinesList.Count - 1
                GFX.DrawString(LinesList(I), Font, Brushes.Black, X, Y + (I * FontHeight))
            Next
        End If
        Return Y + (FontHeight * (LinesList.Count + 0.5)) 'Return Y of next available line.
    End Function

    'A more transparent message box.
    Public Sub MessageBox(ByVal Text As String)
        ProgramPause = True
        MsgBox(Text)
        ProgramPause = False
    End Sub

    'Simple password encryption for file saving, including moderately simple shuffling of the string with 9
    'passes each time to modify it.
    'I cannot be bothered to add random character string generation to increase the size with a
    'number tacked onto the beginning to do substrings, so just do a moderate level of encryption.
    Public Function EncryptString(ByVal PlainText As String) As String
        Try
            Dim A, B, C, D As String
            Dim PassNum As Integer = Rand.Next(1, 5)
            If PlainText = "" Then
                Return ""
            End If
            For CurrentPass = 1 To PassNum
                A = "" : B = "" : C = "" : D = ""
                For I = 1 To Len(PlainText)
                    A = A & Chr(Asc(Mid(PlainText, I, 1)) + 2)
                Next
                B = StrReverse(A)
                For J = 2 To Len(B) Step 2
                    C = C & Mid(B, J, 1)
                Next
                For J = 1 To Len(B) Step 2
                    C = C & Mid(B, J, 1)
                Next
                D = StrReverse(C)
                PlainText = D
            Next
            PlainText = (2 * PassNum) & D
            A = "" : B = "" : C = "" : D = ""
            For I = 1 To Len(PlainText)
                A = A & Chr(Asc(Mid(PlainText, I, 1)) + 2)
            Next
            B = StrReverse(A)
            For J = 2 To Len(B) Step 2
                C = C & Mid(B, J, 1)
            Next
            For J = 1 To Len(B) Step 2
                C = C & Mid(B, J, 1)
            Next
            D = StrReverse(C)
            Return D
        Catch ex As Exception
            MessageBox("File Writing Error: Error with encryption.") 'Error occurs if input file data is too large or contains some weird characters that can't be perfectly replicated.
            Return ""
        End Try
    End Function

    'Decrypts string that was encrypted with the above encryption function.
    Public Function DecryptString(ByVal CipherText As String) As String
        Try
            If CipherText = "" Then
                Return ""
            End If
            Dim A, B, C, D, E, Filler As String
            Dim Break, PassNum As Integer
            Filler = ""
            A = "" : B = "" : C = "" : D = "" : E = ""
            Filler = StrReverse(CipherText)
            For Break = 1 To Int(Len(Filler) / 2)
                A = A & Mid(Filler, Break, 1)
            Next
            For Break = Int(Len(Filler) / 2) + 1 To Len(Filler)
                B = B & Mid(Filler, Break, 1)
            Next
            For Break = 1 To Len(A) + Len(B)
                C = C & Mid(B, Break, 1) & Mid(A, Break, 1)
            Next
            D = StrReverse(C)
            For Break = 1 To Len(D)
                E = E & Chr(Asc(Mid(D, Break, 1)) - 2)
            Next
            CipherText = E
            PassNum = Mid(CipherText, 1, 1)
            PassNum /= 2
            CipherText = CipherText.Substring(1, Len(CipherText) - 1)
            For CurrentPass = 1 To (PassNum)
                Filler = ""
                A = "" : B = "" : C = "" : D = "" : E = ""
                Filler = StrReverse(CipherText)
                For Break = 1 To Int(Len(Filler) / 2)
                    A = A & Mid(Filler, Break, 1)
                Next
                For Break = Int(Len(Filler) / 2) + 1 To Len(Filler)
                    B = B & Mid(Filler, Break, 1)
                Next
                For Break = 1 To Len(A) + Len(B)
                    C = C & Mid(B, Break, 1) & Mid(A, Break, 1)
                Next
                D = StrReverse(C)
                For Break = 1 To Len(D)
                    E = E & Chr(Asc(Mid(D, Break, 1)) - 2)
                Next
                CipherText = E
            Next
            Return E
        Catch ex As Exception 'Occurs if file is tampered with and changed, e.g. character added in which cannot be read.
            MessageBox("File Reading Error: Error with decryption.")
            Return ""
        End Try
    End Function

    'Bunch of general functions for conversions.
    '(Degree = Rad) * (180 / Math.PI)
    Function Deg(ByVal Rad As Single) As Single
        Deg = Rad
        Deg *= 180
        Deg /= Math.PI
    End Function
    '(Radian = Deg) * (Math.PI / 180)
    Function Rad(ByVal Deg As Single) As Single
        Rad = Deg
        Rad *= Math.PI
        Rad /= 180
    End Function

    'Keys and mouse clicks cannot be read with simple booleans, lest in the case of just wanting to store when a key is pressed
    'but all other stuff about it is minor. Therefore keep a list of pressed keys so a key can be added when it is pressed, then
    'can be viewed and deleted later. In order to prevent there being two events for the keys triggered off of the MainTimer_Tick
    'method, the lists of keys down and up are implemented with an argument whether or not to reset the list or not on the first access
    'of a tick cycle, then will not remove keys during other accesses during that same cycle. This allows keys that have been
    'pressed to just be removed at the end of every main form update.

    'Adds key to keys down list when key is down.
    Private Sub Main_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        KeysDown.Add(e.KeyCode) 'KeyCode, as Mono adds the modifier keys to KeyValue.
    End Sub

    'Adds key to keys up list when key is released.
    Private Sub Main_KeyUp(sender As Object, e As KeyEventArgs) Handles Me.KeyUp
        KeysUp.Add(e.KeyValue)
        Me.ScreenManager.SetDebugOutputMessage(e.KeyValue) 'Pass key value onto screen to print info to screen about last key pressed.
    End Sub

    'When form is loaded, go through main scene of the game screen manager.
    Private Sub Main_Load(sender As Object, e As EventArgs) Handles Me.Load
        If Not IO.Directory.Exists(My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\Mechanics Simulation\Users") Then
            IO.Directory.CreateDirectory(My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\Mechanics Simulation\Users")
        End If
        Environment.CurrentDirectory = My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\Mechanics Simulation\Users"
        DragFormPos = New Point
        ScreenManager.AddScreen(New Title)
        ScreenManager.AddScreen(New SimulationButton)
        ScreenManager.AddScreen(New TestButton)
        ScreenManager.AddScreen(New MyProgressButton)
    End Sub

    'Clear the screen and draw things each tick.
    Private Sub MainTimer_Tick(sender As Object, e As EventArgs) Handles MainTimer.Tick
        If Not ProgramPause Then
            ScreenManager.Update()
            GFX.Clear(Color.White)
            ScreenManager.Draw()
            Display.Image = BMP
        End If
    End Sub

    'Non-fixed window vars.
    Dim DragFormPos As New Point
    Public CurrentUser As String = ""

    'These scripts are just to move the window manually as the borders have been removed and don't seem
    'to have respective windows messages. For MoveForm scripts, also use ControlBox on the form along with
    'FormBorderStyle set as None in the order of code.
    Private Sub Form_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseMove
        If DragFormPos <> New Point Then
            With Me
                .SetDesktopLocation(MousePosition.X - DragFormPos.X, MousePosition.Y - DragFormPos.Y)
            End With
        End If
    End Sub
    Private Sub Form_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseUp
        DragFormPos = New Point
    End Sub
    Private Sub Form_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        DragFormPos = New Point(MousePosition.X - Left, MousePosition.Y - Top)
    End Sub

    'Record presses and releases on the display for the screens to read during the next tick.
    Private Sub Main_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        MouseButtonsDown.Add(New MouseButtonInfo With {.Button = e.Button, .Location = e.Location})
    End Sub
    Private Sub Main_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        MouseButtonsUp.Add(New MouseButtonInfo With {.Button = e.Button, .Location = e.Location})
    End Sub
End Class
