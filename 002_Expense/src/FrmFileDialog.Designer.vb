Partial Class FrmFileDialog
    Inherits System.Windows.Forms.Form

    Friend WithEvents MnuCancel As System.Windows.Forms.MenuItem
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents CboFolder As System.Windows.Forms.ComboBox
    Friend WithEvents LstFile As System.Windows.Forms.ListView
    Friend WithEvents LblFile As System.Windows.Forms.Label
    Friend WithEvents TxtFile As System.Windows.Forms.TextBox
    Friend WithEvents MnuDone As System.Windows.Forms.MenuItem
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    Private Sub InitializeComponent()
        Me.MainMenu1 = New System.Windows.Forms.MainMenu
        Me.MnuDone = New System.Windows.Forms.MenuItem
        Me.MnuCancel = New System.Windows.Forms.MenuItem
        Me.Label1 = New System.Windows.Forms.Label
        Me.CboFolder = New System.Windows.Forms.ComboBox
        Me.LstFile = New System.Windows.Forms.ListView
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader
        Me.LblFile = New System.Windows.Forms.Label
        Me.TxtFile = New System.Windows.Forms.TextBox
        '
        'MainMenu1
        '
        Me.MainMenu1.MenuItems.Add(Me.MnuDone)
        Me.MainMenu1.MenuItems.Add(Me.MnuCancel)
        '
        'MnuDone
        '
        Me.MnuDone.Text = "Done"
        '
        'MnuCancel
        '
        Me.MnuCancel.Text = "Cancel"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(2, 0)
        Me.Label1.Size = New System.Drawing.Size(234, 24)
        Me.Label1.Text = "Select Folder:"
        '
        'CboFolder
        '
        Me.CboFolder.Location = New System.Drawing.Point(2, 31)
        Me.CboFolder.Size = New System.Drawing.Size(234, 25)
        '
        'LstFile
        '
        Me.LstFile.Columns.Add(Me.ColumnHeader1)
        Me.LstFile.Font = New System.Drawing.Font("Segoe Condensed", 11.0!, System.Drawing.FontStyle.Regular)
        Me.LstFile.FullRowSelect = True
        Me.LstFile.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.LstFile.Location = New System.Drawing.Point(2, 89)
        Me.LstFile.Size = New System.Drawing.Size(234, 136)
        Me.LstFile.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "ColumnHeader"
        Me.ColumnHeader1.Width = 100
        '
        'LblFile
        '
        Me.LblFile.Location = New System.Drawing.Point(2, 62)
        Me.LblFile.Size = New System.Drawing.Size(234, 24)
        Me.LblFile.Text = "Select File:"
        '
        'TxtFile
        '
        Me.TxtFile.Location = New System.Drawing.Point(2, 231)
        Me.TxtFile.Size = New System.Drawing.Size(234, 32)
        '
        'FrmFileDialog
        '
        Me.ClientSize = New System.Drawing.Size(240, 266)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.CboFolder)
        Me.Controls.Add(Me.LstFile)
        Me.Controls.Add(Me.LblFile)
        Me.Controls.Add(Me.TxtFile)
        Me.Menu = Me.MainMenu1
        Me.Text = "File Open"

    End Sub

End Class
