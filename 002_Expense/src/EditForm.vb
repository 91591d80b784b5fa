''' <summary>
''' Adds or edits one expense; the form closes with Yes to save or Cancel when nothing is to be
''' saved.
''' </summary>
Public Class EditForm

    ''' <summary>
    ''' The parent form is hidden on Load and shown again on Closing, so it has to be set before
    ''' either event runs.
    ''' </summary>
    Public Sub New(ByVal ParentForm As Form)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        Me.ParentForm = ParentForm
    End Sub

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Private ParentForm As Form
    Private moEditMode As New EditModeHandler

    Private Sub EditForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ParentForm.Hide()
        ' A new expense starts on today's date as a payment.
        If TxtDate.Text.Trim = String.Empty Then
            TxtDate.Text = FormatDateTime(Today, DateFormat.ShortDate)
            CboType.SelectedIndex = 0
        End If
        System.Windows.Forms.Cursor.Current = Cursors.Default
    End Sub

    Private Sub EditForm_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ParentForm.Show()
    End Sub

    ''' <summary>
    ''' The list shows signed amounts and the balance is their sum, so the amount is written back
    ''' negative for Paid and positive for Received. The callers report a date or an amount that
    ''' can't be read.
    ''' </summary>
    Private Sub mnuSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSave.Click
        If IsNumeric(TxtAmount.Text) Then
            TxtAmount.Text = CStr(IIf(CboType.SelectedIndex = 0, -1, 1) * Math.Abs(CDec(TxtAmount.Text)))
        End If
        Me.DialogResult = Windows.Forms.DialogResult.Yes
    End Sub

    Private Sub mnuCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    ' The input mode is set for the focused window, so these run once the box has focus.
    Private Sub TxtAmount_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtAmount.GotFocus
        moEditMode.SetNumberMode()
    End Sub

    Private Sub TxtText_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtDesc.GotFocus, TxtNotes.GotFocus
        moEditMode.SetTextMode()
    End Sub

End Class
