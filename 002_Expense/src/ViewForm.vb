''' <summary>
''' Shows a record on its own screen while the form that opened it is hidden: Load hides the parent
''' and Closing shows it again, so the two forms take turns on screen. The user's choice goes back
''' to the caller through DialogResult, with Yes for edit and Cancel for done. A blank notes box is
''' hidden.
''' </summary>
Public Class ViewForm

    Public Sub New(ByVal ParentForm As Form)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

        Me.ParentForm = ParentForm
    End Sub

    ''' <summary>
    ''' Leaves ParentForm unset, while Load and Closing both use it, so showing this form needs the
    ''' constructor that takes a parent.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Public iKeyValue As Integer
    Private ParentForm As Form
    Private Sub mnuDone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDone.Click
        ' Setting DialogResult closes a modally shown form, which raises Closing and so brings the
        ' parent back.
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub ViewForm_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ParentForm.Show()
    End Sub

    Private Sub ViewForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ParentForm.Hide()
        ' Checked only once at load, so the notes text must be filled in before the form is shown.
        If TxtNotes.Text.Trim = String.Empty Then
            TxtNotes.Visible = False
            TxtNotes.Enabled = False
        End If

        'Nov 8, 2007
        System.Windows.Forms.Cursor.Current = Cursors.Default
    End Sub

    Private Sub mnuEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEdit.Click
        ' Yes is the signal to edit the record rather than just close.
        Me.DialogResult = Windows.Forms.DialogResult.Yes
    End Sub

    Private Sub ViewForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.F1 Then
        End If

        If e.KeyCode = Keys.F2 Then
        End If

        If e.KeyCode = Keys.Up Then
        End If

        If e.KeyCode = Keys.Down Then
        End If

        If e.KeyCode = Keys.Left Then
        End If

        If e.KeyCode = Keys.Right Then
        End If

        If e.KeyCode = Keys.Enter Then
        End If

        If e.KeyCode = Keys.D1 Then
        End If

        If e.KeyCode = Keys.D2 Then
        End If

        If e.KeyCode = Keys.D3 Then
        End If

        If e.KeyCode = Keys.D4 Then
        End If

        If e.KeyCode = Keys.D5 Then
        End If

        If e.KeyCode = Keys.D6 Then
        End If

        If e.KeyCode = Keys.D7 Then
        End If

        If e.KeyCode = Keys.D8 Then
        End If

        If e.KeyCode = Keys.D9 Then
        End If

        If e.KeyCode = Keys.F8 Then
        End If

        If e.KeyCode = Keys.D0 Then
        End If

        If e.KeyCode = Keys.F9 Then
        End If

    End Sub
End Class
