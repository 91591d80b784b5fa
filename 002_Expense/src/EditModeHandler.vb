''' <summary>
''' Switches the keyboard input mode of the control that currently has focus on a Windows CE device.
''' It reads the focused window handle from coredll and sends it an input-mode message carrying
''' either the numbers value or the text value. Each method returns SendMessage's result, or -1
''' after a message box if the native call throws, so call it only once the target control already
''' has focus.
''' </summary>
Public Class EditModeHandler

#Region "Change Keyboard Input Mode"

    Private Const EM_SETINPUTMODE As Integer = &HDE
    Const EIM_NUMBERS As Integer = &H2
    Const EIM_TEXT As Integer = &H3

    Private Declare Function SendMessage Lib "coredll.dll" (ByVal hWnd As Integer, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer

    Private Declare Function GetFocus Lib "coredll.dll" () As Integer

    Public Function SetTextMode() As Integer

        Try

            Dim hwnd As Integer = GetFocus()
            Return SendMessage(hwnd, EM_SETINPUTMODE, 0, EIM_TEXT)

        Catch ex As Exception

            MessageBox.Show("Could not set text mode!")

            Return -1

        End Try

    End Function

    Public Function SetNumberMode() As Integer

        Try

            Dim hwnd As Integer = GetFocus()
            Return SendMessage(hwnd, EM_SETINPUTMODE, 0, EIM_NUMBERS)

        Catch ex As Exception

            MessageBox.Show("Could not set text mode!")

            Return -1

        End Try

    End Function


#End Region

End Class
