Public Class Progress

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Private Sub MenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem1.Click
        Me.Close()
    End Sub

    Private Sub Progress_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim iWidth As Integer = Screen.PrimaryScreen.WorkingArea.Width
        iWidth -= 10
        ' Stretches the message, bar and result to the working width less 10, so 240 becomes 230.
        LblMessage.Width = iWidth
        ProgressBar1.Width = iWidth
        LblResult.Width = iWidth
    End Sub
End Class
