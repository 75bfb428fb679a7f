''' <summary>
''' Tracks one rectangular button's mouse state and has subclasses draw it. Clicked compares the
''' window-relative mouse with Location and Size, stores MouseHover and MouseDown, and returns a
''' state word. Draw then picks one of three overridable draw methods from those flags, so Clicked
''' must run first in each frame for Draw to show the current state.
''' </summary>
Public Class BaseButton

    Public Location As New Point
    Public Size As New Size
    Public MouseHover As Boolean
    Public MouseDown As Boolean

    ''' <summary>
    ''' Edges count as inside here. A queued left release returns "Clicked" ahead of the held-button
    ''' check. Control.MouseButtons must equal Left alone, so holding left and right together reads
    ''' as "Hover". Leaving the box clears MouseHover but leaves MouseDown as it was.
    ''' </summary>
    Function Clicked() As String
        If Control.MousePosition.X - Main.Left - 15 >= Location.X And Control.MousePosition.X - Main.Left - 15 <= Location.X + Size.Width And Control.MousePosition.Y - Main.Top - 15 >= Location.Y And Control.MousePosition.Y - Main.Top - 15 <= Location.Y + Size.Height Then
            MouseHover = True
            For Each Click As Main.MouseButtonInfo In Main.MouseButtonsUp
                If Click.Button = MouseButtons.Left Then
                    Return "Clicked"
                End If
            Next
            If Control.MouseButtons = MouseButtons.Left Then
                MouseDown = True
                Return "MouseDown"
            Else
                MouseDown = False
                Return "Hover"
            End If
        Else
            MouseHover = False
        End If
        Return ""
    End Function

    Overridable Sub DrawDefault()

    End Sub
    Overridable Sub DrawMouseHover()

    End Sub
    Overridable Sub DrawMouseDown()

    End Sub
    Sub Draw()
        If MouseHover Then
            If MouseDown Then
                DrawMouseDown()
            Else
                DrawMouseHover()
            End If
        Else
            DrawDefault()
        End If
    End Sub
End Class
