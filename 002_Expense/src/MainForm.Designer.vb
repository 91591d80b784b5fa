Partial Class MainForm
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents mnuMenuEdit As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuMenuExit As System.Windows.Forms.MenuItem
    Friend WithEvents mnuMenuDelete As System.Windows.Forms.MenuItem
    Friend WithEvents MnuMenu As System.Windows.Forms.MenuItem
    Friend WithEvents mnuAdd As System.Windows.Forms.MenuItem
    Friend WithEvents mnuMenuDeleteAll As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem3 As System.Windows.Forms.MenuItem
    Friend WithEvents colDesc As System.Windows.Forms.ColumnHeader
    Friend WithEvents colAmt As System.Windows.Forms.ColumnHeader
    Friend WithEvents colType As System.Windows.Forms.ColumnHeader
    Friend WithEvents mnuMenuDuplicate As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem4 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuAbout As System.Windows.Forms.MenuItem
    Friend WithEvents mnuOptions As System.Windows.Forms.MenuItem
    Friend WithEvents mnuImport As System.Windows.Forms.MenuItem
    Friend WithEvents mnuExport As System.Windows.Forms.MenuItem
    Friend WithEvents LblLabel As System.Windows.Forms.Label
    Friend WithEvents LblBalance As System.Windows.Forms.Label
    Friend WithEvents colId As System.Windows.Forms.ColumnHeader
    Friend WithEvents colDate As System.Windows.Forms.ColumnHeader
    Friend WithEvents colNotes As System.Windows.Forms.ColumnHeader
    Friend WithEvents MenuItem5 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFontSmall As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFontMedium As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFontLarge As System.Windows.Forms.MenuItem
    Friend WithEvents MnuFile As System.Windows.Forms.MenuItem
    Friend WithEvents mnuDeleteSelected As System.Windows.Forms.MenuItem
    Friend WithEvents mnuNew As System.Windows.Forms.MenuItem
    Friend WithEvents mnuOpen As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSaveAs As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem7 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSortAsc As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSortDesc As System.Windows.Forms.MenuItem
    Friend WithEvents lvwNotes As System.Windows.Forms.ListView
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Private Sub InitializeComponent()
        Me.MainMenu1 = New System.Windows.Forms.MainMenu
        Me.mnuAdd = New System.Windows.Forms.MenuItem
        Me.MnuMenu = New System.Windows.Forms.MenuItem
        Me.mnuMenuEdit = New System.Windows.Forms.MenuItem
        Me.mnuMenuDuplicate = New System.Windows.Forms.MenuItem
        Me.MenuItem1 = New System.Windows.Forms.MenuItem
        Me.mnuMenuDelete = New System.Windows.Forms.MenuItem
        Me.mnuDeleteSelected = New System.Windows.Forms.MenuItem
        Me.mnuMenuDeleteAll = New System.Windows.Forms.MenuItem
        Me.MenuItem3 = New System.Windows.Forms.MenuItem
        Me.mnuOptions = New System.Windows.Forms.MenuItem
        Me.MenuItem5 = New System.Windows.Forms.MenuItem
        Me.mnuFontSmall = New System.Windows.Forms.MenuItem
        Me.mnuFontMedium = New System.Windows.Forms.MenuItem
        Me.mnuFontLarge = New System.Windows.Forms.MenuItem
        Me.MenuItem7 = New System.Windows.Forms.MenuItem
        Me.mnuSortAsc = New System.Windows.Forms.MenuItem
        Me.mnuSortDesc = New System.Windows.Forms.MenuItem
        Me.MnuFile = New System.Windows.Forms.MenuItem
        Me.mnuNew = New System.Windows.Forms.MenuItem
        Me.mnuOpen = New System.Windows.Forms.MenuItem
        Me.mnuSaveAs = New System.Windows.Forms.MenuItem
        Me.MenuItem2 = New System.Windows.Forms.MenuItem
        Me.mnuImport = New System.Windows.Forms.MenuItem
        Me.mnuExport = New System.Windows.Forms.MenuItem
        Me.MenuItem4 = New System.Windows.Forms.MenuItem
        Me.mnuMenuExit = New System.Windows.Forms.MenuItem
        Me.mnuAbout = New System.Windows.Forms.MenuItem
        Me.lvwNotes = New System.Windows.Forms.ListView
        Me.colDate = New System.Windows.Forms.ColumnHeader
        Me.colDesc = New System.Windows.Forms.ColumnHeader
        Me.colAmt = New System.Windows.Forms.ColumnHeader
        Me.colType = New System.Windows.Forms.ColumnHeader
        Me.colId = New System.Windows.Forms.ColumnHeader
        Me.colNotes = New System.Windows.Forms.ColumnHeader
        Me.LblLabel = New System.Windows.Forms.Label
        Me.LblBalance = New System.Windows.Forms.Label
        '
        'MainMenu1
        '
        Me.MainMenu1.MenuItems.Add(Me.mnuAdd)
        Me.MainMenu1.MenuItems.Add(Me.MnuMenu)
        '
        'mnuAdd
        '
        Me.mnuAdd.Text = "Add"
        '
        'MnuMenu
        '
        Me.MnuMenu.MenuItems.Add(Me.mnuMenuEdit)
        Me.MnuMenu.MenuItems.Add(Me.mnuMenuDuplicate)
        Me.MnuMenu.MenuItems.Add(Me.MenuItem1)
        Me.MnuMenu.MenuItems.Add(Me.mnuMenuDelete)
        Me.MnuMenu.MenuItems.Add(Me.MenuItem3)
        Me.MnuMenu.MenuItems.Add(Me.mnuOptions)
        Me.MnuMenu.MenuItems.Add(Me.MnuFile)
        Me.MnuMenu.MenuItems.Add(Me.MenuItem4)
        Me.MnuMenu.MenuItems.Add(Me.mnuAbout)
        Me.MnuMenu.MenuItems.Add(Me.mnuMenuExit)
        Me.MnuMenu.Text = "Menu"
        '
        'mnuMenuEdit
        '
        Me.mnuMenuEdit.Text = "Edit"
        '
        'mnuMenuDuplicate
        '
        Me.mnuMenuDuplicate.Text = "Duplicate"
        '
        'MenuItem1
        '
        Me.MenuItem1.Text = "-"
        '
        'mnuMenuDelete
        '
        Me.mnuMenuDelete.MenuItems.Add(Me.mnuDeleteSelected)
        Me.mnuMenuDelete.MenuItems.Add(Me.mnuMenuDeleteAll)
        Me.mnuMenuDelete.Text = "Delete"
        '
        'mnuDeleteSelected
        '
        Me.mnuDeleteSelected.Text = "Delete Selected"
        '
        'mnuMenuDeleteAll
        '
        Me.mnuMenuDeleteAll.Text = "Delete All"
        '
        'MenuItem3
        '
        Me.MenuItem3.Text = "-"
        '
        'mnuOptions
        '
        Me.mnuOptions.MenuItems.Add(Me.MenuItem5)
        Me.mnuOptions.MenuItems.Add(Me.MenuItem7)
        Me.mnuOptions.Text = "Options"
        '
        'MenuItem5
        '
        Me.MenuItem5.MenuItems.Add(Me.mnuFontSmall)
        Me.MenuItem5.MenuItems.Add(Me.mnuFontMedium)
        Me.MenuItem5.MenuItems.Add(Me.mnuFontLarge)
        Me.MenuItem5.Text = "Font"
        '
        'mnuFontSmall
        '
        Me.mnuFontSmall.Text = "Small"
        '
        'mnuFontMedium
        '
        Me.mnuFontMedium.Checked = True
        Me.mnuFontMedium.Text = "Medium"
        '
        'mnuFontLarge
        '
        Me.mnuFontLarge.Text = "Large"
        '
        'MenuItem7
        '
        Me.MenuItem7.MenuItems.Add(Me.mnuSortAsc)
        Me.MenuItem7.MenuItems.Add(Me.mnuSortDesc)
        Me.MenuItem7.Text = "Sort"
        '
        'mnuSortAsc
        '
        Me.mnuSortAsc.Checked = True
        Me.mnuSortAsc.Text = "Asc"
        '
        'mnuSortDesc
        '
        Me.mnuSortDesc.Text = "Desc"
        '
        'MnuFile
        '
        Me.MnuFile.MenuItems.Add(Me.mnuNew)
        Me.MnuFile.MenuItems.Add(Me.mnuOpen)
        Me.MnuFile.MenuItems.Add(Me.mnuSaveAs)
        Me.MnuFile.MenuItems.Add(Me.MenuItem2)
        Me.MnuFile.MenuItems.Add(Me.mnuImport)
        Me.MnuFile.MenuItems.Add(Me.mnuExport)
        Me.MnuFile.Text = "Expense"
        '
        'mnuNew
        '
        Me.mnuNew.Text = "New..."
        '
        'mnuOpen
        '
        Me.mnuOpen.Text = "Open..."
        '
        'mnuSaveAs
        '
        Me.mnuSaveAs.Text = "Save As..."
        '
        'MenuItem2
        '
        Me.MenuItem2.Text = "-"
        '
        'mnuImport
        '
        Me.mnuImport.Text = "Import..."
        '
        'mnuExport
        '
        Me.mnuExport.Text = "Export..."
        '
        'MenuItem4
        '
        Me.MenuItem4.Text = "-"
        '
        'mnuMenuExit
        '
        Me.mnuMenuExit.Text = "Exit"
        '
        'mnuAbout
        '
        Me.mnuAbout.Text = "About"
        '
        'lvwNotes
        '
        Me.lvwNotes.Columns.Add(Me.colDate)
        Me.lvwNotes.Columns.Add(Me.colDesc)
        Me.lvwNotes.Columns.Add(Me.colAmt)
        Me.lvwNotes.Columns.Add(Me.colType)
        Me.lvwNotes.Columns.Add(Me.colId)
        Me.lvwNotes.Columns.Add(Me.colNotes)
        Me.lvwNotes.Font = New System.Drawing.Font("Segoe Condensed", 11.0!, System.Drawing.FontStyle.Regular)
        Me.lvwNotes.FullRowSelect = True
        Me.lvwNotes.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.lvwNotes.Location = New System.Drawing.Point(0, 0)
        Me.lvwNotes.Size = New System.Drawing.Size(239, 238)
        Me.lvwNotes.View = System.Windows.Forms.View.Details
        '
        'colDate
        '
        Me.colDate.Text = "Date"
        Me.colDate.Width = 40
        '
        'colDesc
        '
        Me.colDesc.Text = "Description"
        Me.colDesc.Width = 125
        '
        'colAmt
        '
        Me.colAmt.Text = "Amt"
        Me.colAmt.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.colAmt.Width = 70
        '
        'colType
        '
        Me.colType.Text = "Type"
        Me.colType.Width = 0
        '
        'colId
        '
        Me.colId.Text = "Id"
        Me.colId.Width = 0
        '
        'colNotes
        '
        Me.colNotes.Text = "ColumnHeader"
        Me.colNotes.Width = 0
        '
        'LblLabel
        '
        Me.LblLabel.BackColor = System.Drawing.SystemColors.Info
        Me.LblLabel.Location = New System.Drawing.Point(3, 238)
        Me.LblLabel.Size = New System.Drawing.Size(108, 28)
        Me.LblLabel.Text = "Balance"
        '
        'LblBalance
        '
        Me.LblBalance.BackColor = System.Drawing.SystemColors.Info
        Me.LblBalance.Location = New System.Drawing.Point(106, 238)
        Me.LblBalance.Size = New System.Drawing.Size(131, 28)
        Me.LblBalance.Text = "0.00"
        Me.LblBalance.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'MainForm
        '
        Me.BackColor = System.Drawing.SystemColors.Info
        Me.ClientSize = New System.Drawing.Size(240, 266)
        Me.Controls.Add(Me.lvwNotes)
        Me.Controls.Add(Me.LblLabel)
        Me.Controls.Add(Me.LblBalance)
        Me.Menu = Me.MainMenu1
        Me.Text = "Expense"

    End Sub

#End Region

End Class
