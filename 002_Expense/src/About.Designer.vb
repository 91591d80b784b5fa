Partial Class About
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents mnuRegister As System.Windows.Forms.MenuItem
    Friend WithEvents mnuClose As System.Windows.Forms.MenuItem
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents LblApp As System.Windows.Forms.Label
    Friend WithEvents LblLicense As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TxtKey As System.Windows.Forms.TextBox
    Private Sub InitializeComponent()
        Me.MainMenu1 = New System.Windows.Forms.MainMenu
        Me.mnuRegister = New System.Windows.Forms.MenuItem
        Me.mnuClose = New System.Windows.Forms.MenuItem
        Me.LblApp = New System.Windows.Forms.Label
        Me.LblLicense = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.TxtKey = New System.Windows.Forms.TextBox
        '
        'MainMenu1
        '
        Me.MainMenu1.MenuItems.Add(Me.mnuRegister)
        Me.MainMenu1.MenuItems.Add(Me.mnuClose)
        '
        'mnuRegister
        '
        Me.mnuRegister.Text = "Register"
        '
        'mnuClose
        '
        Me.mnuClose.Text = "Close"
        '
        'LblApp
        '
        Me.LblApp.Font = New System.Drawing.Font("Segoe Condensed", 11.0!, System.Drawing.FontStyle.Bold)
        Me.LblApp.Location = New System.Drawing.Point(2, 3)
        Me.LblApp.Size = New System.Drawing.Size(234, 24)
        Me.LblApp.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'LblLicense
        '
        Me.LblLicense.Location = New System.Drawing.Point(2, 38)
        Me.LblLicense.Size = New System.Drawing.Size(234, 48)
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(2, 96)
        Me.Label1.Size = New System.Drawing.Size(234, 24)
        Me.Label1.Text = "Licence Key:"
        '
        'TxtKey
        '
        Me.TxtKey.Location = New System.Drawing.Point(2, 124)
        Me.TxtKey.Size = New System.Drawing.Size(234, 24)
        '
        'About
        '
        Me.ClientSize = New System.Drawing.Size(240, 266)
        Me.Controls.Add(Me.LblApp)
        Me.Controls.Add(Me.LblLicense)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.TxtKey)
        Me.Menu = Me.MainMenu1
        Me.Text = "About"

    End Sub
End Class
