''' <summary>
''' Starts the program as its own Sub Main does, in a process of its own, with its forms
''' answered by clicking the menu items or buttons given on the command line, in order.
''' </summary>
Public Module Child

    Public Sub Main(ByVal args() As String)
        AnswerAnyForm = True
        ' The steps start once a message loop waits for the user, so none runs while a form
        ' still loads.
        Dim bStarted As Boolean = False
        AddHandler Application.Idle, Sub()
                                         If Not bStarted Then Answer(args.Select(Function(sCaption) Click(sCaption)).ToArray())
                                         bStarted = True
                                     End Sub
        MainForm.Main()
    End Sub

    ''' <summary>
    ''' Runs the child and gives its exit code, or Nothing when it hasn't ended within a minute.
    ''' </summary>
    Public Function RunChild(ByVal ParamArray captions() As String) As Integer?
        Dim oStart As New Diagnostics.ProcessStartInfo("mono", """" & New Uri(GetType(Child).Assembly.CodeBase).LocalPath & """ " & String.Join(" ", captions))
        oStart.UseShellExecute = False
        Using oProcess As Diagnostics.Process = Diagnostics.Process.Start(oStart)
            If oProcess.WaitForExit(60000) Then Return oProcess.ExitCode
            oProcess.Kill()
            Return Nothing
        End Using
    End Function

End Module
