''' <summary>
''' Shared enums and a structure sit beside two click-to-focus text boxes, NumberBox and WritingBox,
''' which are polled once per call and then drawn. HandleInput reads the key codes in Main.KeysDown
''' and the released buttons in Main.MouseButtonsUp, updating the box's text and focus. Draw paints
''' the box onto Main.GFX from that state, with the cursor and warning border blinking on
''' Now.Millisecond. NumberBox also offers CheckFilled, which demands two decimal places and flags a
''' warning that Draw shows and a click inside the box clears.
''' </summary>
Public Enum ScreenState
    Active
    Hidden
    NoInput
    Sleep
    ShutDown
End Enum

''' <summary>
''' Backed by Integer and numbered from 0 in declaration order, so Simulation is 0, Test 1,
''' MyProgress 2 and Other 3.
''' </summary>
Public Enum ProgramSection As Integer
    Simulation
    Test
    MyProgress
    Other
End Enum

Public Enum SimulationMode
    Simulation
    Test
End Enum

''' <summary>
''' As a value type, assigning it copies all three fields; nothing here keeps ScoreAchieved within
''' ScoreOutOf.
''' </summary>
Public Structure TestQuestionPart
    Public ScoreAchieved As Integer
    Public ScoreOutOf As Integer
    Public CorrectAnswer As String
End Structure

''' <summary>
''' A numeric entry box that accepts digits, one decimal point and backspace, up to MaxChars
''' characters.
''' </summary>
Public Class NumberBox

    Public Text As String
    Public Location As Point
    Private Size As Size
    Private BorderThickness As Integer
    Private MaxChars As Integer
    Private Font As Font
    ''' <summary>
    ''' Focused is public, so code outside the box can give or remove focus; ReachedMaxChars is
    ''' raised whenever a typed character is refused.
    ''' </summary>
    Public Focused As Boolean
    Public ReachedMaxChars As Boolean
    Private DefaultBorderColour As Color
    Private FocusedBorderColour As Color
    ''' <summary>
    ''' Set by CheckFilled when the text lacks two decimal places and cleared by clicking inside the
    ''' box; Draw uses it to flash the border.
    ''' </summary>
    Private twoDPWarning As Boolean

    Sub New(ByVal InputLocation As Point, ByVal InputSize As Size, ByVal InputBorderThickness As Integer, ByVal InputMaxChars As Integer, ByVal InputFont As Font, ByVal InputDefaultBorderColour As Color, ByVal InputFocusedBorderColour As Color)
        Text = ""
        Location = InputLocation
        Size = InputSize
        BorderThickness = InputBorderThickness
        MaxChars = InputMaxChars
        Font = InputFont
        DefaultBorderColour = InputDefaultBorderColour
        FocusedBorderColour = InputFocusedBorderColour
    End Sub

    'Handles the input to this
    Public Function HandleInput()
        ' Keys are read only while focused; with no declared return type the function returns
        ' Object, either "Entered" or "".
        If Focused = True Then
            For Each KeyCode As Integer In Main.KeysDown
                If KeyCode >= Keys.NumPad0 And KeyCode <= Keys.NumPad9 Then 'numeric key
                    ' NumPad0 to NumPad9 are codes 96 to 105, and subtracting 48 gives 48 to 57,
                    ' the D0 to D9 codes, so keypad 7 (103) becomes 55 and is appended as "7".
                    KeyCode -= 48
                End If
                ' The main period key is remapped to Keys.Decimal so it shares the keypad
                ' decimal-point case below.
                If KeyCode = Keys.OemPeriod Then 'decimal point
                    KeyCode = Keys.Decimal
                End If
                Select Case KeyCode
                    ' Returning here skips any later keys in KeysDown and the mouse loop for this
                    ' call; with empty text Enter only unfocuses and carries on.
                    Case Keys.Enter
                        Focused = False
                        If Text.Length > 0 Then
                            Return "Entered"
                        End If

                    Case Keys.Escape
                        Text = ""
                        Focused = False

                    Case Keys.D0 To Keys.D9 'numbers 0-9
                        If Text.Length < MaxChars Then
                            Text = Text & Chr(KeyCode)
                        Else
                            ReachedMaxChars = True
                        End If

                    Case Keys.Decimal 'decimal point
                        ' A point is taken only after at least one digit and only once, so "12"
                        ' becomes "12." but a second point is refused; any refusal sets
                        ' ReachedMaxChars, even when the length is not the cause.
                        If Text.Length < MaxChars And InStr(Text, ".") = 0 And Text.Length > 0 Then
                            Text = Text & "."
                        Else
                            ReachedMaxChars = True
                        End If

                    Case Keys.Back
                        If Text.Length > 0 Then
                            Text = Text.Substring(0, Text.Length - 1)
                        End If

                End Select
            Next
        End If

        ' The flag clears once the text is below the limit again, for example after a backspace,
        ' and stays set while the text is at MaxChars.
        If Text.Length < MaxChars Then
            ReachedMaxChars = False
        End If

        For Each MouseButton As Main.MouseButtonInfo In Main.MouseButtonsUp
            If MouseButton.Button = MouseButtons.Left Then
                ' The hit test is inclusive on the left and top edges and exclusive on the right
                ' and bottom; any left release outside the box unfocuses it.
                If MouseButton.Location.X >= Location.X And MouseButton.Location.X < Location.X + Size.Width And MouseButton.Location.Y >= Location.Y And MouseButton.Location.Y < Location.Y + Size.Height Then
                    Focused = True
                    twoDPWarning = False
                Else
                    Focused = False
                End If
            End If
        Next

        Return ""
    End Function

    ''' <summary>
    ''' True only when the text has a point followed by at least two digits: "3.14" passes, while
    ''' "3.1" and "3" fail and set the warning; empty text fails without a warning.
    ''' </summary>
    Public Function CheckFilled() As Boolean
        If Text <> "" Then
            If InStr(Text, ".") <> 0 Then
                If Split(Text, ".")(1).Length >= 2 Then
                    Return True
                Else
                    twoDPWarning = True
                End If
            Else
                twoDPWarning = True
            End If
        End If

        Return False
    End Function

    Public Sub Draw()
        'draw the textbox
        If twoDPWarning = True And Now.Millisecond < 500 Then
            Main.GFX.DrawRectangle(New Pen(New SolidBrush(FocusedBorderColour), BorderThickness), Location.X, Location.Y, Size.Width, Size.Height)
        ElseIf Focused = True Then
            Main.GFX.DrawRectangle(New Pen(New SolidBrush(FocusedBorderColour), BorderThickness), Location.X, Location.Y, Size.Width, Size.Height)
        Else
            Main.GFX.DrawRectangle(New Pen(New SolidBrush(DefaultBorderColour), BorderThickness), Location.X, Location.Y, Size.Width, Size.Height)
        End If

        'draw the text
        If Focused = True And Now.Millisecond < 500 Then
            Main.GFX.DrawString(Text & "|", Font, Brushes.Black, New Point(Location.X + BorderThickness, Location.Y + BorderThickness))
        Else
            Main.GFX.DrawString(Text, Font, Brushes.Black, New Point(Location.X + BorderThickness, Location.Y + BorderThickness))
        End If
    End Sub

End Class

''' <summary>
''' A text box with the same focus, Enter, Escape and backspace handling as NumberBox, but accepting
''' letters and digits with no decimal point or two-place check; Focused is private, so only a click
''' can focus it.
''' </summary>
Public Class WritingBox

    Public Text As String
    Private Location As Point
    Private Size As Size
    Private BorderThickness As Integer
    Private MaxChars As Integer
    Private Font As Font
    Private Focused As Boolean
    Public ReachedMaxChars As Boolean
    Private DefaultBorderColour As Color
    Private FocusedBorderColour As Color

    Sub New(ByVal InputLocation As Point, ByVal InputSize As Size, ByVal InputBorderThickness As Integer, ByVal InputMaxChars As Integer, ByVal InputFont As Font, ByVal InputDefaultBorderColour As Color, ByVal InputFocusedBorderColour As Color)
        Text = ""
        Location = InputLocation
        Size = InputSize
        BorderThickness = InputBorderThickness
        MaxChars = InputMaxChars
        Font = InputFont
        DefaultBorderColour = InputDefaultBorderColour
        FocusedBorderColour = InputFocusedBorderColour
    End Sub

    Public Function HandleInput()
        If Focused = True Then
            For Each KeyCode As Integer In Main.KeysDown
                If KeyCode >= Keys.NumPad0 And KeyCode <= Keys.NumPad9 Then 'numeric key
                    KeyCode -= 48
                End If
                Select Case KeyCode
                    Case Keys.Enter
                        Focused = False
                        If Text.Length > 0 Then
                            Return "Entered"
                        End If

                    Case Keys.Escape
                        Text = ""
                        Focused = False

                    Case Keys.D0 To Keys.D9 'numbers 0-9
                        If Text.Length < MaxChars Then
                            Text = Text & Chr(KeyCode)
                        Else
                            ReachedMaxChars = True
                        End If

                    Case Keys.A To Keys.Z 'letters A-Z
                        If Text.Length < MaxChars Then
                            ' ModifierKeys must equal Shift exactly, so Shift held with Ctrl or
                            ' Alt gives lowercase; Chr of codes 65 to 90 already yields capitals,
                            ' which is why LCase is needed for the unshifted case.
                            If Control.ModifierKeys = Keys.Shift Then 'if the shift key is pressed down then make capital
                                Text = Text & UCase(Chr(KeyCode))
                            Else
                                Text = Text & LCase(Chr(KeyCode))
                            End If
                        Else
                            ReachedMaxChars = True
                        End If

                    Case Keys.Back
                        If Text.Length > 0 Then
                            Text = Text.Substring(0, Text.Length - 1)
                        End If

                End Select
            Next
        End If

        ' As in NumberBox, the limit flag drops once the text is shorter than MaxChars.
        If Text.Length < MaxChars Then
            ReachedMaxChars = False
        End If

        For Each MouseButtonInfo As Main.MouseButtonInfo In Main.MouseButtonsUp
            If MouseButtonInfo.Button = MouseButtons.Left Then
                If MouseButtonInfo.Location.X >= Location.X And MouseButtonInfo.Location.X < Location.X + Size.Width And MouseButtonInfo.Location.Y >= Location.Y And MouseButtonInfo.Location.Y < Location.Y + Size.Height Then
                    Focused = True
                Else
                    Focused = False
                End If
            End If
        Next

        Return ""
    End Function

    Public Sub Draw()

        'draw the textbox
        If Focused = True Then
            Main.GFX.DrawRectangle(New Pen(New SolidBrush(FocusedBorderColour), BorderThickness), Location.X, Location.Y, Size.Width, Size.Height)
        Else
            Main.GFX.DrawRectangle(New Pen(New SolidBrush(DefaultBorderColour), BorderThickness), Location.X, Location.Y, Size.Width, Size.Height)
        End If

        'draw the text
        If Focused = True And Now.Millisecond < 500 Then
            Main.GFX.DrawString(Text & "|", Font, Brushes.Black, New Point(Location.X + BorderThickness, Location.Y + BorderThickness))
        Else
            Main.GFX.DrawString(Text, Font, Brushes.Black, New Point(Location.X + BorderThickness, Location.Y + BorderThickness))
        End If
    End Sub

End Class
