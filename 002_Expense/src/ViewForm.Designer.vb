Partial Class ViewForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents mnuEdit As System.Windows.Forms.MenuItem
    Friend WithEvents mnuDone As System.Windows.Forms.MenuItem
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents TxtNotes As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents LblDate As System.Windows.Forms.Label
    Friend WithEvents LblDesc As System.Windows.Forms.Label
    Friend WithEvents LblType As System.Windows.Forms.Label
    Friend WithEvents LblAmount As System.Windows.Forms.Label
    Private Sub InitializeComponent()
        Me.MainMenu1 = New System.Windows.Forms.MainMenu
        Me.mnuEdit = New System.Windows.Forms.MenuItem
        Me.mnuDone = New System.Windows.Forms.MenuItem
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.TxtNotes = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.LblDate = New System.Windows.Forms.Label
        Me.LblDesc = New System.Windows.Forms.Label
        Me.LblType = New System.Windows.Forms.Label
        Me.LblAmount = New System.Windows.Forms.Label
        '
        'MainMenu1
        '
        Me.MainMenu1.MenuItems.Add(Me.mnuEdit)
        Me.MainMenu1.MenuItems.Add(Me.mnuDone)
        '
        'mnuEdit
        '
        Me.mnuEdit.Text = "Edit"
        '
        'mnuDone
        '
        Me.mnuDone.Text = "Done"
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(2, 112)
        Me.Label5.Size = New System.Drawing.Size(56, 24)
        Me.Label5.Text = "Amt:"
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(2, 73)
        Me.Label4.Size = New System.Drawing.Size(56, 24)
        Me.Label4.Text = "Type:"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(2, 3)
        Me.Label3.Size = New System.Drawing.Size(56, 24)
        Me.Label3.Text = "Date:"
        '
        'TxtNotes
        '
        Me.TxtNotes.AcceptsReturn = True
        Me.TxtNotes.AcceptsTab = True
        Me.TxtNotes.Location = New System.Drawing.Point(69, 145)
        Me.TxtNotes.Multiline = True
        Me.TxtNotes.ReadOnly = True
        Me.TxtNotes.Size = New System.Drawing.Size(170, 24)
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(2, 38)
        Me.Label1.Size = New System.Drawing.Size(56, 24)
        Me.Label1.Text = "Desc:"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(2, 145)
        Me.Label2.Size = New System.Drawing.Size(56, 24)
        Me.Label2.Text = "Notes:"
        '
        'LblDate
        '
        Me.LblDate.Font = New System.Drawing.Font("Segoe Condensed", 11.0!, System.Drawing.FontStyle.Regular)
        Me.LblDate.Location = New System.Drawing.Point(69, 3)
        Me.LblDate.Size = New System.Drawing.Size(167, 24)
        '
        'LblDesc
        '
        Me.LblDesc.Font = New System.Drawing.Font("Segoe Condensed", 11.0!, System.Drawing.FontStyle.Regular)
        Me.LblDesc.Location = New System.Drawing.Point(69, 38)
        Me.LblDesc.Size = New System.Drawing.Size(167, 24)
        '
        'LblType
        '
        Me.LblType.Font = New System.Drawing.Font("Segoe Condensed", 11.0!, System.Drawing.FontStyle.Regular)
        Me.LblType.Location = New System.Drawing.Point(69, 73)
        Me.LblType.Size = New System.Drawing.Size(167, 24)
        '
        'LblAmount
        '
        Me.LblAmount.Font = New System.Drawing.Font("Segoe Condensed", 11.0!, System.Drawing.FontStyle.Regular)
        Me.LblAmount.Location = New System.Drawing.Point(69, 112)
        Me.LblAmount.Size = New System.Drawing.Size(167, 24)
        '
        'ViewForm
        '
        Me.ClientSize = New System.Drawing.Size(240, 266)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.TxtNotes)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.LblDate)
        Me.Controls.Add(Me.LblDesc)
        Me.Controls.Add(Me.LblType)
        Me.Controls.Add(Me.LblAmount)
        Me.Menu = Me.MainMenu1
        Me.Text = "View"

    End Sub
End Class
