Partial Class EditForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents mnuSave As System.Windows.Forms.MenuItem
    Friend WithEvents mnuCancel As System.Windows.Forms.MenuItem
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents TxtDate As System.Windows.Forms.TextBox
    Friend WithEvents TxtDesc As System.Windows.Forms.TextBox
    Friend WithEvents CboType As System.Windows.Forms.ComboBox
    Friend WithEvents TxtAmount As System.Windows.Forms.TextBox
    Friend WithEvents TxtNotes As System.Windows.Forms.TextBox
    Private Sub InitializeComponent()
        Me.MainMenu1 = New System.Windows.Forms.MainMenu
        Me.mnuSave = New System.Windows.Forms.MenuItem
        Me.mnuCancel = New System.Windows.Forms.MenuItem
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.TxtDate = New System.Windows.Forms.TextBox
        Me.TxtDesc = New System.Windows.Forms.TextBox
        Me.CboType = New System.Windows.Forms.ComboBox
        Me.TxtAmount = New System.Windows.Forms.TextBox
        Me.TxtNotes = New System.Windows.Forms.TextBox
        '
        'MainMenu1
        '
        Me.MainMenu1.MenuItems.Add(Me.mnuSave)
        Me.MainMenu1.MenuItems.Add(Me.mnuCancel)
        '
        'mnuSave
        '
        Me.mnuSave.Text = "Save"
        '
        'mnuCancel
        '
        Me.mnuCancel.Text = "Cancel"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(2, 3)
        Me.Label1.Size = New System.Drawing.Size(56, 24)
        Me.Label1.Text = "Date:"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(2, 38)
        Me.Label2.Size = New System.Drawing.Size(56, 24)
        Me.Label2.Text = "Desc:"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(2, 73)
        Me.Label3.Size = New System.Drawing.Size(56, 24)
        Me.Label3.Text = "Type:"
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(2, 112)
        Me.Label4.Size = New System.Drawing.Size(56, 24)
        Me.Label4.Text = "Amt:"
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(2, 145)
        Me.Label5.Size = New System.Drawing.Size(56, 24)
        Me.Label5.Text = "Notes:"
        '
        'TxtDate
        '
        Me.TxtDate.Location = New System.Drawing.Point(69, 3)
        Me.TxtDate.Size = New System.Drawing.Size(167, 24)
        '
        'TxtDesc
        '
        Me.TxtDesc.Location = New System.Drawing.Point(69, 38)
        Me.TxtDesc.Size = New System.Drawing.Size(167, 24)
        '
        'CboType
        '
        Me.CboType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboType.Items.Add("Paid")
        Me.CboType.Items.Add("Received")
        Me.CboType.Location = New System.Drawing.Point(69, 73)
        Me.CboType.Size = New System.Drawing.Size(167, 24)
        '
        'TxtAmount
        '
        Me.TxtAmount.Location = New System.Drawing.Point(69, 112)
        Me.TxtAmount.Size = New System.Drawing.Size(167, 24)
        '
        'TxtNotes
        '
        Me.TxtNotes.AcceptsReturn = True
        Me.TxtNotes.Location = New System.Drawing.Point(69, 145)
        Me.TxtNotes.Multiline = True
        Me.TxtNotes.Size = New System.Drawing.Size(167, 80)
        '
        'EditForm
        '
        Me.ClientSize = New System.Drawing.Size(240, 266)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.TxtDate)
        Me.Controls.Add(Me.TxtDesc)
        Me.Controls.Add(Me.CboType)
        Me.Controls.Add(Me.TxtAmount)
        Me.Controls.Add(Me.TxtNotes)
        Me.Menu = Me.MainMenu1
        Me.Text = "Edit"

    End Sub
End Class
