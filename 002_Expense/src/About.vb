''' <summary>
''' Shows the licence state and takes a licence key. It closes with OK once a key is registered,
''' or Cancel.
''' </summary>
Public Class About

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

    ''' <summary>
    ''' "Valid" when registered, else the trial days left as text.
    ''' </summary>
    Public Property LicenseInfo() As String = String.Empty

    Private Sub About_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ParentForm.Hide()
        LblApp.Text = AppName
        If LicenseInfo = "Valid" Then
            LblLicense.Text = "Registered"
        ElseIf Val(LicenseInfo) > 0 Then
            LblLicense.Text = "Trial: " & CInt(Val(LicenseInfo)) & " days left"
        Else
            LblLicense.Text = "The trial has ended! Please enter a licence key."
        End If
        System.Windows.Forms.Cursor.Current = Cursors.Default
    End Sub

    Private Sub About_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ParentForm.Show()
    End Sub

    Private Sub mnuRegister_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuRegister.Click
        If LicenseCheck.IsValidKey(TxtKey.Text.Trim) Then
            RegistrySetValue(RegistryOpenKey(RegSettingsPath), "LicenseKey", TxtKey.Text.Trim)
            LicenseInfo = "Valid"
            Me.DialogResult = Windows.Forms.DialogResult.OK
        Else
            MessageBox.Show("The licence key is not valid!", "Register", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            TxtKey.Focus()
        End If
    End Sub

    Private Sub mnuClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuClose.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

End Class
