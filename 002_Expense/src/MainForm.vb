' Main window of an expense tracker that keeps one current XML data file path and shows its
' records in a list view with a balance label beneath. Each handler that reads or changes data
' creates a new ApplicationData on that path, then mirrors the change into the list instead of
' reloading it, so the list and the file must be kept in step by hand. Every list item carries six
' columns in a fixed order (date, description, amount, type index, record key, notes), and many
' methods read them by position. Font size, sort order, three column widths and the data path are
' read from the registry on Load and written back on Closing. CSV import and export run with a
' Progress window.
Imports System.IO

Public Class MainForm

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Const TRIAL_VERSION As Boolean = False
    ''' <summary>
    ''' Path used by every ApplicationData created here. New, Open, Save As and the registry value
    ''' read on Load replace it, and Closing stores it back to the registry.
    ''' </summary>
    Dim msCurrentDataFile As String = "\Application Data\New Expense.xml"
    ''' <summary>
    ''' Stored to the registry as its integer value, where 1 is Small, 2 is Medium and 3 is Large.
    ''' SetFont keeps it current.
    ''' </summary>
    Dim miFontSize As FontSize = FontSize.Medium
    ''' <summary>
    ''' Besides being saved on Closing, this decides where AddListItem places a new item and which
    ''' end of the list SelectListItem focuses.
    ''' </summary>
    Dim miSortType As SortType = SortType.Asc
    ''' <summary>
    ''' Index that SelectListItem last focused, or -1 when the list is empty.
    ''' </summary>
    Dim miLastSelected As Integer
    ''' <summary>
    ''' Holds the ValidateKey result: "Valid", or some other text that Load may read as a number of
    ''' days. It is passed to and taken back from the About form.
    ''' </summary>
    Dim msLicenseInfo As String = String.Empty


    'Registry Settings - # Sections
    'Font Size - 1 = Small, 2 = Medium, 3 = Large
    'Sort Type - 1 = Asc, 2 = Desc
    'Colummn Widths - Col 1 width : Col2 width : Col3 width

    Shared Sub Main()
        ' Entry point that runs the message loop on a new main window.
        Application.Run(New MainForm())
    End Sub

#Region "Menu Operations"

    Private Sub mnuMenuExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuMenuExit.Click
        ' Close raises Closing first, so the registry settings are saved before the application
        ' exits.
        Me.Close()
        Application.Exit()
    End Sub

    ''' <summary>
    ''' Adds one expense: EditForm collects the values, ApplicationData stores them and returns a
    ''' key, and the list and balance are updated without a reload.
    ''' </summary>
    Private Sub mnuAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAdd.Click
        'Add Expense
        Dim oAddForm As New EditForm(Me)
        Dim objData As New ApplicationData(msCurrentDataFile)
        Cursor.Current = Cursors.WaitCursor
        oAddForm.Text = "Add"
        Try
            ' Only DialogResult.Yes counts as confirmation. CDate and CDec on the text boxes can
            ' throw on bad input; the Catch below shows the message and nothing is added.
            If oAddForm.ShowDialog() = DialogResult.Yes Then
                ' Key returned by Add; AddListItem stores it in column 4 so later edits and
                ' deletes can find the record.
                Dim liKeyValue As Integer = 0
                'Add values to dataset
                liKeyValue = objData.Add(CDate(oAddForm.TxtDate.Text), oAddForm.TxtDesc.Text, CDec(oAddForm.TxtAmount.Text), oAddForm.CboType.SelectedIndex, oAddForm.TxtNotes.Text)
                'Add the new record to the listview
                AddListItem(oAddForm, liKeyValue)
                'Calculate the Balance
                CalculateBalance()
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
        End Try
        ' Runs after the Try/Catch, so the dialog form is closed whether or not the add succeeded.
        oAddForm.Close()
        EnableMenus()
        Cursor.Current = Cursors.Default
    End Sub

    Private Sub mnuMenuDeleteAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuMenuDeleteAll.Click
        Dim objData As New ApplicationData(msCurrentDataFile)
        Dim lResult As Integer
        If lvwNotes.Items.Count > 0 Then
            lResult = MsgBox("All expenses will be deleted! Are you sure you want to delete all?", MsgBoxStyle.YesNo + MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2, "Confirm")
            ' Two separate Yes answers are needed before everything is deleted.
            If lResult = MsgBoxResult.Yes Then
                lResult = MsgBox("Please take a backup using Expense/Export if you wish! Please re-confirm to delete all!", MsgBoxStyle.YesNo + MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2, "Confirm")
                If lResult = MsgBoxResult.Yes Then
                    ' The list is cleared only when ClearAll reports success, so the view still
                    ' matches the file after a failed clear.
                    If objData.ClearAll() Then
                        'Delete from the List
                        lvwNotes.Items.Clear()
                        ' Set directly rather than through CalculateBalance, since the list is now
                        ' empty.
                        LblBalance.Text = "0.00"
                        miLastSelected = -1
                    End If
                End If
            End If
        Else
            MsgBox("None available to delete!", MsgBoxStyle.Exclamation)
        End If
        EnableMenus()
    End Sub

    ''' <summary>
    ''' Works on the focused item, not the selected one, and reads the record key from column 4 of
    ''' that item.
    ''' </summary>
    Private Sub mnuMenuDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDeleteSelected.Click
        Dim objData As New ApplicationData(msCurrentDataFile)
        Dim lResult As Integer
        'If empty, don't show dialog
        If lvwNotes.Items.Count > 0 Then
            If Not IsNothing(lvwNotes.FocusedItem) Then
                lResult = MsgBox("The selected expense will be deleted! Are you sure?", MsgBoxStyle.YesNo + MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2, "Confirm")
                If lResult = MsgBoxResult.Yes Then
                    'Try deleting from dataset
                    If objData.Delete(CInt(lvwNotes.FocusedItem.SubItems(4).Text)) Then
                        'Delete from the List
                        lvwNotes.Items.Remove(lvwNotes.FocusedItem)
                        'Calculate the Balance
                        CalculateBalance()
                        ' After the removal, focus moves to the newest end of the list: the first
                        ' item when sorting descending, the last when ascending.
                        SelectListItem()
                    End If
                End If
            Else
                MsgBox("Select an item to delete!", MsgBoxStyle.Exclamation)
            End If
        End If
        EnableMenus()
    End Sub

    Private Sub mnuMenuEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuMenuEdit.Click
        EditExpense()
    End Sub

    ''' <summary>
    ''' Rebuilds the whole list and the balance from the current file, in the date order given by
    ''' miSortType. It is the only place where list order comes from the data rather than from
    ''' insert position.
    ''' </summary>
    Private Sub PopulateListView()
        Dim objData As New ApplicationData(msCurrentDataFile)
        Dim oCurrentRow As DataRow
        Dim dsExpenses As New DataSet
        Dim oLstItem As ListViewItem

        Cursor.Current = Cursors.WaitCursor
        dsExpenses = objData.GetAll
        lvwNotes.Items.Clear()

        Dim amount As Decimal = 0
        ' With no table in the data set, the list stays empty and the balance is 0.
        If dsExpenses.Tables.Count > 0 Then
            ' The filter keeps rows whose id is zero or more, and the sort expression is the date
            ' column followed by the direction GetSortType supplies for miSortType.
            For Each oCurrentRow In dsExpenses.Tables(0).Select("id >= 0", "date " & GetSortType(miSortType))
                oLstItem = New ListViewItem(FormatDateTime(CType(oCurrentRow.Item("date"), Date), DateFormat.ShortDate))
                oLstItem.SubItems.Add(oCurrentRow.Item("desc").ToString())
                ' The amount text is formatted with two decimals and the culture's grouping, for
                ' example 1234.5 becomes "1,234.50" in en-US. CalculateBalance later parses this
                ' text back.
                oLstItem.SubItems.Add(FormatNumber(oCurrentRow.Item("amount").ToString(), 2))
                oLstItem.SubItems.Add(oCurrentRow.Item("type").ToString())
                oLstItem.SubItems.Add(oCurrentRow.Item("id").ToString())
                oLstItem.SubItems.Add(oCurrentRow.Item("notes").ToString())
                lvwNotes.Items.Add(oLstItem)
                ' The balance sums the raw stored amounts, not the formatted text.
                amount += oCurrentRow.Item("amount")
            Next
        End If
        LblBalance.Text = FormatNumber(amount, 2)
        EnableMenus()
        ' Focuses the newest end of the freshly built list, or sets miLastSelected to -1 when it
        ' is empty.
        SelectListItem()
        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' Saves the settings that Load reads back. Any error is swallowed so that closing is never
    ''' blocked.
    ''' </summary>
    Private Sub MainForm_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Dim lResult As Object
        Try
            Dim iSettings As Integer = RegistryOpenKey(RegSettingsPath)
            lResult = RegistrySetValue(iSettings, "DataFilePath", msCurrentDataFile)
            lResult = RegistrySetValue(iSettings, "FontSize", CStr(miFontSize))
            lResult = RegistrySetValue(iSettings, "SortType", CStr(miSortType))
            ' Each width is padded to three digits, for example widths 55, 92 and 80 are stored as
            ' "055:092:080". Load splits this on ":" and converts each part with CInt.
            lResult = RegistrySetValue(iSettings, "ColWidth", String.Format("{0:000}:{1:000}:{2:000}", lvwNotes.Columns.Item(0).Width, lvwNotes.Columns.Item(1).Width, lvwNotes.Columns.Item(2).Width))
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Order matters here: the license check can end the program before anything else runs, then
    ''' the layout is sized to the screen, then the registry settings override widths, data path,
    ''' font and sort.
    ''' </summary>
    Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim iLostDays As Integer
        Dim ScreenHeight, ScreenWidth As Object
        Cursor.Current = Cursors.WaitCursor

        msLicenseInfo = ValidateKey()
        If msLicenseInfo <> "Valid" Then
            ' iLostDays stays 0 when the license text is not numeric. For example "12" shows About
            ' and a Cancel continues, "45" skips the dialog, and any non-numeric text shows About
            ' where Cancel ends the program.
            If IsNumeric(msLicenseInfo) Then iLostDays = CInt(Val(msLicenseInfo))
            If iLostDays < 30 Then
                Dim about As New About(Me)
                about.LicenseInfo = msLicenseInfo
                Dim DlgResult As DialogResult = about.ShowDialog()
                If DlgResult = Windows.Forms.DialogResult.Cancel And iLostDays <= 0 Then
                    ' The program ends at once: Application.Exit here would dispose the form while it
                    ' is still being shown, and Mono then fails on it.
                    Environment.Exit(0)
                    Exit Sub
                ElseIf DlgResult = Windows.Forms.DialogResult.OK Then
                    ' An OK from About marks the license valid for this session only; the registry
                    ' is not touched here.
                    msLicenseInfo = "Valid"
                End If
                about.Close()
                about.Dispose()
            End If
        End If
        'Setting the Column header for the Notes
        ScreenHeight = Screen.PrimaryScreen.WorkingArea.Height
        ScreenWidth = Screen.PrimaryScreen.WorkingArea.Width
        lvwNotes.Width = ScreenWidth
        ' The list fills the working area of the screen except for the height of the balance row,
        ' and both labels sit directly under it.
        lvwNotes.Height = ScreenHeight - LblBalance.Height


        LblBalance.Top = lvwNotes.Height
        LblLabel.Top = LblBalance.Top

        ' Ten pixels are kept free. With a working width of 240, iWidth is 230, each label is 115
        ' wide and LblBalance starts at 115.
        Dim iWidth As Integer = lvwNotes.Width - 10
        LblLabel.Width = CType(iWidth / 2, Integer)
        LblBalance.Width = CType(iWidth / 2, Integer)
        LblBalance.Left = iWidth - LblBalance.Width

        'Set the column widths
        lvwNotes.Columns.Item(0).Width = CInt(iWidth * 24 / 100)
        lvwNotes.Columns.Item(1).Width = CInt(iWidth * 40 / 100)
        ' Only the first three columns are sized here and saved on Closing. With iWidth 230 they
        ' become 55, 92 and 80, because CInt rounds 80.5 to the even number.
        lvwNotes.Columns.Item(2).Width = CInt(iWidth * 35 / 100)

        ' Processes pending window messages so the resized layout is drawn before the registry is
        ' read.
        Application.DoEvents()
        'Read from the registry
        Dim iSettings As Integer
        Dim sFilePath As String = String.Empty
        Dim sFontSize As String = String.Empty
        Dim sSortType As String = String.Empty
        Dim sColumnWidths As String = String.Empty
        ' Stays Nothing when reading fails before Split, which the Finally block checks.
        Dim sArr As String()
        Try
            iSettings = RegistryOpenKey(RegSettingsPath)
            sFilePath = RegistryGetValue(iSettings, "DataFilePath")
            sFontSize = RegistryGetValue(iSettings, "FontSize")
            sSortType = RegistryGetValue(iSettings, "SortType")
            sColumnWidths = RegistryGetValue(iSettings, "ColWidth")
            sArr = sColumnWidths.Split(":"c)
        Catch ex As Exception
        Finally
            ' The Finally block runs even when a registry read threw, using whatever values were
            ' read before the failure. Strings that were never filled stay empty and fall back to
            ' defaults below.
            If Not IsNothing(sArr) Then
                ' Fewer than three stored widths leave the computed widths in place.
                If sArr.Length >= 3 Then
                    For iLoop As Integer = 0 To 2
                        lvwNotes.Columns.Item(iLoop).Width = CInt(sArr(iLoop))
                    Next
                End If
            End If

            ' An empty stored path keeps the default in msCurrentDataFile.
            If sFilePath.Trim = String.Empty Then
                'Use default file path
            ElseIf Not Directory.Exists(sFilePath.Substring(0, sFilePath.LastIndexOf("\"c))) Then
                ' Only the folder part is checked, which is the text before the last backslash.
                ' For example "\My Documents\Home.xml" tests "\My Documents". When that folder is
                ' missing the user is warned and the default file is kept.
                MessageBox.Show("The expense file path '" & sFilePath & "' can't be found! If the file was moved to a different folder, use 'Export/Open' menu to open the file!", "File not found", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                'Use default file path, since the path can't be found!
            Else
                ' The folder exists, but the file itself is not checked here.
                msCurrentDataFile = sFilePath
            End If

            'Font Size - 1 = Small, 2 = Medium, 3 = Large
            If sFontSize = String.Empty Then
                sFontSize = CStr(FontSize.Medium)
            End If
            ' Values above 3 skip SetFont, leaving the designer font while miFontSize stays
            ' Medium.
            If Val(sFontSize) <= 3 Then
                SetFont(CType(CInt(sFontSize), FontSize))
            End If

            If sSortType = String.Empty Then
                sSortType = CStr(SortType.Asc)
            End If
            ' SetSorting also calls PopulateListView, so this is where the list is first loaded at
            ' startup. It uses the data path settled above, so that path must be decided before
            ' this call.
            If CDbl(sSortType) <= 2 Then
                SetSorting(CType(CInt(sSortType), SortType))
            End If
        End Try
        SetFormCaption()
        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' Enter opens the Add dialog when no item has focus and the read-only view otherwise. Up on
    ''' the first item wraps to the last, and Down on the last item clears that item's focus flag.
    ''' </summary>
    Private Sub lvwNotes_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lvwNotes.KeyDown
        If e.KeyCode = Keys.Enter Then
            If IsNothing(lvwNotes.FocusedItem) Then
                mnuAdd_Click(sender, e)
            Else
                ViewExpense()
            End If
        End If

        Dim iLastIndex As Integer = lvwNotes.Items.Count - 1
        ' The arrow handling below indexes items, so an empty list stops here.
        If iLastIndex < 0 Then Exit Sub

        If e.KeyCode = Keys.Up Then
            ' The event is marked handled so the control does not also move the focus on this key.
            If lvwNotes.Items.Item(0).Focused Then
                lvwNotes.Items.Item(iLastIndex).Focused = True
                e.Handled = True
            End If
        End If

        If e.KeyCode = Keys.Down Then
            If lvwNotes.Items.Item(iLastIndex).Focused Then
                lvwNotes.Items.Item(iLastIndex).Focused = False
            End If
        End If
    End Sub

    Private Sub MainForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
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

    ''' <summary>
    ''' Opens EditForm prefilled with the focused expense. On Yes the values, possibly edited, are
    ''' stored as a new record with a new key, and the original is left unchanged.
    ''' </summary>
    Private Sub mnuMenuDuplicate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuMenuDuplicate.Click
        'Add Expense
        Dim oAddForm As New EditForm(Me)
        Dim objData As New ApplicationData(msCurrentDataFile)
        Cursor.Current = Cursors.WaitCursor
        ' Without a focused item nothing happens, and the form created above is never shown.
        If Not IsNothing(lvwNotes.FocusedItem) Then
            oAddForm.Text = "Add"
            AssignValues(oAddForm)
            If oAddForm.ShowDialog() = DialogResult.Yes Then
                Dim liKeyValue As Integer = 0
                'Add values to dataset
                liKeyValue = objData.Add(CDate(oAddForm.TxtDate.Text), oAddForm.TxtDesc.Text, CDec(oAddForm.TxtAmount.Text), oAddForm.CboType.SelectedIndex, oAddForm.TxtNotes.Text)
                'Add the new record to the listview
                AddListItem(oAddForm, liKeyValue)
                'Calculate the Balance
                CalculateBalance()
            End If
            oAddForm.Close()
        End If
        Cursor.Current = Cursors.Default
        lvwNotes.Focus()
    End Sub

    ''' <summary>
    ''' Reads the focused item's columns by position, so it depends on the layout built in
    ''' PopulateListView and AddListItem. The amount is shown as its absolute value, for example
    ''' "-12.50" becomes 12.5.
    ''' </summary>
    Private Sub AssignValues(ByVal myForm As EditForm)
        myForm.TxtDate.Text = lvwNotes.FocusedItem.Text
        myForm.TxtDesc.Text = lvwNotes.FocusedItem.SubItems(1).Text
        myForm.TxtAmount.Text = Math.Abs(CType(lvwNotes.FocusedItem.SubItems(2).Text, Decimal))
        ' Column 3 holds the type as a combo index, as written by AddListItem and EditListItem.
        myForm.CboType.SelectedIndex = CType(lvwNotes.FocusedItem.SubItems(3).Text, Integer)
        myForm.TxtNotes.Text = lvwNotes.FocusedItem.SubItems(5).Text
    End Sub

    ''' <summary>
    ''' Builds an item with the same six columns as PopulateListView. It is placed by position, not
    ''' by date: descending inserts at the top and ascending appends, so an older date added in
    ''' ascending mode stays last until the next full reload.
    ''' </summary>
    Private Sub AddListItem(ByVal myForm As EditForm, ByVal iKeyValue As Integer)
        'Add data to the listview
        Dim oLstItem As ListViewItem
        'Adding the new record to the Listview
        oLstItem = New ListViewItem(FormatDateTime(CType(myForm.TxtDate.Text, Date), DateFormat.ShortDate))
        oLstItem.SubItems.Add(myForm.TxtDesc.Text)
        oLstItem.SubItems.Add(FormatNumber(myForm.TxtAmount.Text, 2))
        oLstItem.SubItems.Add(myForm.CboType.SelectedIndex.ToString)
        oLstItem.SubItems.Add(iKeyValue.ToString)
        oLstItem.SubItems.Add(myForm.TxtNotes.Text)
        If miSortType = SortType.Desc Then
            lvwNotes.Items.Insert(0, oLstItem)
        Else
            lvwNotes.Items.Add(oLstItem)
        End If
        ' Focuses the end where the item was just placed, which is the new item.
        SelectListItem()
    End Sub

    ''' <summary>
    ''' Focuses the newest end of the list. For example, with five items the index is 4 when
    ''' ascending and 0 when descending.
    ''' </summary>
    Private Sub SelectListItem()
        If (lvwNotes.Items.Count > 0) Then
            If miSortType = SortType.Desc Then
                miLastSelected = 0
            Else
                miLastSelected = lvwNotes.Items.Count - 1
            End If
            lvwNotes.EnsureVisible(miLastSelected)
            lvwNotes.Items.Item(miLastSelected).Focused = True
        Else
            miLastSelected = -1
        End If
    End Sub

    ''' <summary>
    ''' Rewrites every column of the focused item in place. The item keeps its position even when
    ''' its date changed.
    ''' </summary>
    Private Sub EditListItem(ByVal myForm As EditForm, ByVal iKeyValue As Integer)
        'Edit the Listview
        With lvwNotes.FocusedItem
            .Text = FormatDateTime(CType(myForm.TxtDate.Text, Date), DateFormat.ShortDate)
            .SubItems.Item(1).Text = myForm.TxtDesc.Text
            .SubItems.Item(2).Text = FormatNumber(myForm.TxtAmount.Text, 2)
            .SubItems.Item(3).Text = myForm.CboType.SelectedIndex.ToString
            .SubItems.Item(4).Text = iKeyValue.ToString
            .SubItems.Item(5).Text = myForm.TxtNotes.Text
        End With
        lvwNotes.EnsureVisible(lvwNotes.FocusedItem.Index)
    End Sub

    Private Sub mnuAbout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAbout.Click
        Dim oAboutForm As New About(Me)
        oAboutForm.LicenseInfo = msLicenseInfo
        ' License text is taken back only on OK, so a cancelled About keeps the previous state.
        If oAboutForm.ShowDialog() = DialogResult.OK Then
            msLicenseInfo = oAboutForm.LicenseInfo
        End If
        oAboutForm.Close()
        oAboutForm.Dispose()
    End Sub

    ''' <summary>
    ''' Reads a quoted CSV file in the column order ExportToFile writes (date, description, type,
    ''' amount, notes), adds each record through ApplicationData, then reloads the list from the
    ''' file.
    ''' </summary>
    Private Sub ImportFile(ByVal sFilePath As String)
        Dim liKeyValue As Integer
        Dim liImportCount As Integer = 0
        Dim liRecCount As Integer = lvwNotes.Items.Count
        Dim objData As New ApplicationData(msCurrentDataFile)
        If File.Exists(sFilePath) Then
            Dim objProgressForm As New Progress
            objProgressForm.LblMessage.Text = "Importing records from " & sFilePath
            objProgressForm.Text = "Import Progress"
            objProgressForm.LblResult.Text = ""
            objProgressForm.Show()
            Try
                Dim sr As New StreamReader(sFilePath)
                Dim sLine As String = ""
                Dim sLastLine As String
                Dim fields As String()
                Do
                    sLastLine = sr.ReadLine()
                    If Not (sLastLine Is Nothing) Then
                        ' Each "," boundary between quoted fields becomes "|". Physical lines
                        ' accumulate in sLine until it ends with a quote, so a quoted value
                        ' containing line breaks is joined back into one record.
                        sLine &= sLastLine.Replace("""," & """", "|")
                        If sLine.EndsWith("""") Then
                            ' The outer quotes are removed. For example
                            ' "d","Lunch","Paid","12.50","x" becomes d|Lunch|Paid|12.50|x and
                            ' splits into five fields.
                            sLine = sLine.Remove(sLine.IndexOf(""""c), 1)
                            sLine = sLine.Remove(sLine.LastIndexOf(""""c), 1)
                            fields = sLine.Split("|"c)

                            ' Defaults used for any missing or unreadable field: today's date,
                            ' empty texts, amount 0 and type 0. Fields after the fifth are
                            ' ignored.
                            Dim lDate As Date = Now.Date
                            Dim sDesc As String = String.Empty
                            Dim lAmt As Decimal = 0
                            Dim liType As Short = 0
                            Dim sNotes As String = String.Empty
                            Try
                                Dim iLoop As Integer
                                For iLoop = 0 To fields.Length - 1
                                    Select Case iLoop
                                        Case 0
                                            ' A date field that is not recognized as a date keeps
                                            ' today's date; in the example above, "d" gives today.
                                            If IsDate(fields(iLoop)) Then
                                                lDate = CDate(fields(iLoop))
                                            End If
                                        Case 1
                                            sDesc = fields(iLoop)
                                        Case 2
                                            'type -Paid/Recieved
                                            If IsNumeric(fields(iLoop)) Then
                                                ' A numeric type must be exactly 0 or 1, otherwise
                                                ' it stays 0.
                                                If CDbl(fields(iLoop)) = 0 Or CDbl(fields(iLoop)) = 1 Then
                                                    liType = CShort(fields(iLoop))
                                                End If
                                            Else
                                                ' Text containing "paid" or "pay" in any case means
                                                ' 0. Any other text, including "Recieved" as written
                                                ' by ExportToFile and an empty field, means 1.
                                                If InStr(fields(iLoop), "paid", CompareMethod.Text) > 0 Or InStr(fields(iLoop), "pay", CompareMethod.Text) > 0 Then
                                                    liType = 0
                                                Else
                                                    liType = 1
                                                End If
                                            End If
                                        Case 3
                                            If IsNumeric(fields(iLoop)) Then lAmt = CDec(fields(iLoop))
                                        Case 4
                                            sNotes = fields(iLoop)
                                    End Select
                                Next
                            Catch ex As Exception
                            End Try

                            'Adding to the data
                            Try
                                ' Parse errors above were swallowed, so the record is still added
                                ' with the values read before the error. A failed Add gives -1 and
                                ' is not counted.
                                liKeyValue = objData.Add(lDate, sDesc, lAmt, liType, sNotes)
                            Catch ex As Exception
                                liKeyValue = -1
                            End Try
                            If liKeyValue >= 0 Then liImportCount += 1
                            sLine = ""
                        Else
                            ' The record is not complete yet, so a line break is kept between the
                            ' joined lines. A blank line when nothing is pending adds nothing.
                            If sLine <> "" Then sLine &= vbCrLf
                        End If
                        With objProgressForm.ProgressBar1
                            ' The total number of records is unknown while reading, so the bar
                            ' climbs in steps of 10 and wraps to 0 at the maximum.
                            If .Value >= .Maximum Then
                                .Value = 0
                            Else
                                .Value += 10
                            End If
                        End With
                        ' Lets the Progress window repaint during the loop.
                        System.Windows.Forms.Application.DoEvents()
                    End If
                Loop Until sLastLine Is Nothing
                sr.Close()
                objProgressForm.ProgressBar1.Value = objProgressForm.ProgressBar1.Maximum
                objProgressForm.LblResult.Text = liImportCount & " records imported successfully!"
                objProgressForm.LblMessage.Text = "Populating the new records now...."
                ' A full reload shows the imported rows in the current sort order and recalculates
                ' the balance.
                PopulateListView()
                objProgressForm.LblMessage.Text = "New records populated in the list!"
                ' Enabled only after a successful import; the error paths below close the Progress
                ' window instead.
                objProgressForm.MenuItem1.Enabled = True
            Catch ecp As IOException
                objProgressForm.Close()
                MessageBox.Show("Error in opening/reading the file! Please make sure the file is not corrupt!" & ecp.Message, "Error")
            Catch ex As Exception
                objProgressForm.Close()
                MessageBox.Show("Error in importing the CSV file! " & ex.Message, "Error")
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Writes every stored row to a new CSV file in table order, which is not necessarily the
    ''' list's sort order. Each field is quoted, an empty field is written as "", and the type is
    ''' written as text.
    ''' </summary>
    Private Sub ExportToFile(ByVal sFilePath As String)
        Dim objData As New ApplicationData(msCurrentDataFile)
        Dim dsExpenses As New DataSet
        ' The list count is the denominator for the progress percentage, for example the first of
        ' 4 rows sets the bar to 25.
        Dim iRecCount As Integer = lvwNotes.Items.Count
        If File.Exists(sFilePath) Then
            MessageBox.Show("File already exists! Please try with a different name!")
        Else
            dsExpenses = objData.GetAll
            If dsExpenses.Tables.Count = 0 Then
                MessageBox.Show("No data available to export!")
            Else
                Dim objProgressForm As New Progress
                objProgressForm.LblMessage.Text = "Exporting records to " & sFilePath
                objProgressForm.Text = "Export Progress"
                objProgressForm.LblResult.Text = ""
                objProgressForm.Show()
                Dim iCount As Integer
                Dim sr As StreamWriter = Nothing
                Try
                    'Create a new CSV file and write the datarows to file
                    sr = New StreamWriter(sFilePath)
                    Dim oCurrentRow As DataRow
                    For Each oCurrentRow In dsExpenses.Tables(0).Rows
                        Dim strLine As String = String.Empty
                        If Not IsDBNull(oCurrentRow.Item("date")) Then
                            strLine = CStr(""""c & oCurrentRow.Item("date") & """"c)
                        Else
                            strLine = """"""
                        End If
                        strLine &= ","
                        If Not IsDBNull(oCurrentRow.Item("desc")) Then
                            strLine &= CStr(""""c & oCurrentRow.Item("desc") & """"c)
                        Else
                            strLine &= """"""
                        End If
                        strLine &= ","
                        If Not IsDBNull(oCurrentRow.Item("type")) Then
                            ' Type 0 is written as "Paid" and any other value as "Recieved";
                            ' ImportFile reads both back to 0 and 1.
                            strLine &= CStr(""""c & IIf(oCurrentRow.Item("type") = 0, "Paid", "Recieved") & """"c)
                        Else
                            strLine &= """"""
                        End If
                        strLine &= ","
                        If Not IsDBNull(oCurrentRow.Item("amount")) Then
                            strLine &= CStr(""""c & oCurrentRow.Item("amount") & """"c)
                        Else
                            strLine &= """"""
                        End If
                        strLine &= ","
                        If Not IsDBNull(oCurrentRow.Item("notes")) Then
                            strLine &= CStr(""""c & oCurrentRow.Item("notes") & """"c)
                        Else
                            strLine &= """"""
                        End If
                        sr.WriteLine(strLine)
                        iCount += 1
                        objProgressForm.ProgressBar1.Value = CInt(iCount / iRecCount * 100)
                        System.Windows.Forms.Application.DoEvents()
                    Next
                    sr.Close()
                    objProgressForm.LblResult.Text = iCount & " records exported sucessfully!"
                    objProgressForm.MenuItem1.Enabled = True
                Catch ex As Exception
                    ' The writer may be Nothing if creating it threw, hence the check before
                    ' closing.
                    If Not IsNothing(sr) Then sr.Close()
                    objProgressForm.Close()
                    MessageBox.Show("Error in exporting to CSV file! " & ex.Message, "Error")
                End Try
            End If
        End If

    End Sub

    Private Sub mnuImport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuImport.Click
        Dim oOpenFile As New FrmFileDialog(Me)

        Cursor.Current = Cursors.WaitCursor
        oOpenFile.Text = "Import from"
        oOpenFile.DialogType = DialogType.Open
        oOpenFile.FileType = FileType.CSV
        ' Only DialogResult.Yes with a non-empty path starts the import.
        If oOpenFile.ShowDialog() = DialogResult.Yes Then
            If oOpenFile.FilePath <> String.Empty Then
                ImportFile(oOpenFile.FilePath)
            End If
        End If
    End Sub

    Private Sub mnuExport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuExport.Click
        Dim oSaveFile As New FrmFileDialog(Me)

        Cursor.Current = Cursors.WaitCursor
        oSaveFile.Text = "Enter a name to Export"
        oSaveFile.DialogType = DialogType.Save
        oSaveFile.FileType = FileType.CSV
        ' Only DialogResult.Yes with a non-empty path starts the export.
        If oSaveFile.ShowDialog() = DialogResult.Yes Then
            If oSaveFile.FilePath <> String.Empty Then
                ExportToFile(oSaveFile.FilePath)
            End If
        End If
    End Sub

    Private Sub lvwNotes_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles lvwNotes.KeyPress
    End Sub

    Private Sub lvwNotes_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lvwNotes.KeyUp
    End Sub

    ''' <summary>
    ''' Parses the formatted amount text of column 2 under the current culture and sums it. For
    ''' example "1,200.00" and "35.50" give 1235.5, shown as "1,235.50". A parse error shows a
    ''' message and leaves the label as it was.
    ''' </summary>
    Private Sub CalculateBalance()
        Dim oLstItem As ListViewItem
        Try
            Dim iTotal As Decimal
            For Each oLstItem In lvwNotes.Items
                iTotal += CType(oLstItem.SubItems.Item(2).Text, Decimal)
            Next
            If iTotal = 0 Then
                ' A zero total is shown as the literal "0.00".
                LblBalance.Text = "0.00"
                Exit Sub
            End If
            LblBalance.Text = FormatNumber(iTotal, 2)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    Private Sub mnuFontMedium_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFontMedium.Click
        SetFont(FontSize.Medium)
    End Sub

    Private Sub SetFont(ByVal size As FontSize)
        ' Switch maps Small to 9, Medium to 11 and Large to 13 points. The list's current font
        ' family is kept.
        Dim sngSize As Single = CType(Switch(size = FontSize.Small, 9, size = FontSize.Medium, 11, size = FontSize.Large, 13), Single)
        Dim myFont As New Font(lvwNotes.Font.Name, sngSize, FontStyle.Regular)
        lvwNotes.Font = myFont
        mnuFontMedium.Checked = (size = FontSize.Medium)
        mnuFontSmall.Checked = (size = FontSize.Small)
        mnuFontLarge.Checked = (size = FontSize.Large)
        ' Stored so Closing writes the current size to the registry.
        miFontSize = size
    End Sub

    Private Sub mnuFontSmall_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFontSmall.Click
        SetFont(FontSize.Small)
    End Sub

    Private Sub mnuFontLarge_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFontLarge.Click
        SetFont(FontSize.Large)
    End Sub

    ''' <summary>
    ''' Switches to a new file name and clears the view. No file is created here; the path is used
    ''' by the next ApplicationData that is made.
    ''' </summary>
    Private Sub mnuNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuNew.Click
        Dim oNewFile As New FrmFileDialog(Me)
        Cursor.Current = Cursors.WaitCursor
        oNewFile.Text = "Enter a Name"
        oNewFile.DialogType = DialogType.Save
        oNewFile.FileType = FileType.XML
        If oNewFile.ShowDialog() = DialogResult.Yes Then
            Try
                If oNewFile.FilePath <> String.Empty Then
                    msCurrentDataFile = oNewFile.FilePath
                    lvwNotes.Items.Clear()
                    LblBalance.Text = FormatNumber(0, 2)
                    SetFormCaption()
                End If
            Catch ex As Exception
                MessageBox.Show("Error opening file!" & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            End Try
        End If
        EnableMenus()
        lvwNotes.Focus()
    End Sub

    Private Sub mnuSaveAs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSaveAs.Click
        Dim oSaveAs As New FrmFileDialog(Me)
        Cursor.Current = Cursors.WaitCursor
        oSaveAs.Text = "Save As..."
        oSaveAs.DialogType = DialogType.Save
        oSaveAs.FileType = FileType.XML
        If oSaveAs.ShowDialog() = DialogResult.Yes Then
            If oSaveAs.FilePath <> String.Empty Then
                ' File.Copy without the overwrite flag throws when the target exists. The current
                ' path changes only after the copy succeeds; a failed copy is reported.
                Try
                    File.Copy(msCurrentDataFile, oSaveAs.FilePath)
                    ' From here on the copy is the current file, so later changes go to it and the
                    ' original stays as it was at the time of the copy.
                    msCurrentDataFile = oSaveAs.FilePath
                    SetFormCaption()
                Catch ex As Exception
                    MessageBox.Show("Error saving file!" & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                End Try
            End If
        End If
        lvwNotes.Focus()
    End Sub

    Private Sub SetFormCaption()
        ' Caption is the application name followed by the file name part of the current path.
        Me.Text = AppName + " - " + Common.ExtractFileName(msCurrentDataFile)
    End Sub

    Private Sub mnuSortAsc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSortAsc.Click
        SetSorting(SortType.Asc)
    End Sub

    Private Sub mnuSortDesc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSortDesc.Click
        SetSorting(SortType.Desc)
    End Sub

    Private Sub SetSorting(ByVal iSortType As SortType)
        ' Set before PopulateListView because that method reads it for the sort direction.
        miSortType = iSortType
        PopulateListView()
        mnuSortAsc.Checked = (miSortType = SortType.Asc)
        mnuSortDesc.Checked = (miSortType = SortType.Desc)
    End Sub

    Private Sub lvwNotes_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvwNotes.SelectedIndexChanged
    End Sub

#End Region

    ''' <summary>
    ''' Edits the focused record in place. The key is read from column 4 after the modal dialog
    ''' closes, and the list is updated only when Edit reports success.
    ''' </summary>
    Private Sub EditExpense()
        If IsNothing(lvwNotes.FocusedItem) Then Exit Sub
        Dim oEditForm As New EditForm(Me)
        oEditForm.Text = "Edit"
        Cursor.Current = Cursors.WaitCursor
        Try
            AssignValues(oEditForm)
            If oEditForm.ShowDialog() = DialogResult.Yes Then
                Dim liKeyValue As Integer = CInt(lvwNotes.FocusedItem.SubItems(4).Text)
                Dim objData As New ApplicationData(msCurrentDataFile)
                If objData.Edit(liKeyValue, CDate(oEditForm.TxtDate.Text), oEditForm.TxtDesc.Text, CDec(oEditForm.TxtAmount.Text), oEditForm.CboType.SelectedIndex, oEditForm.TxtNotes.Text) Then
                    EditListItem(oEditForm, liKeyValue)
                    'Recalculate the Balance
                    CalculateBalance()
                Else
                    MessageBox.Show("Expense record was not saved correctly!", "Save", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
        End Try
        oEditForm.Close()
    End Sub

    ''' <summary>
    ''' Shows the focused expense read-only, with the amount as its absolute value and type "0" as
    ''' Paid and any other value as Received. A Yes from ViewForm closes it and opens EditExpense
    ''' for the same item.
    ''' </summary>
    Private Sub ViewExpense()
        Dim oForm As New ViewForm(Me)
        Cursor.Current = Cursors.WaitCursor
        If Not IsNothing(lvwNotes.FocusedItem) Then
            oForm.LblDate.Text = FormatDateTime(CType(lvwNotes.FocusedItem.Text, Date), DateFormat.ShortDate)
            oForm.LblDesc.Text = lvwNotes.FocusedItem.SubItems(1).Text
            oForm.LblAmount.Text = FormatNumber(Math.Abs(CType(lvwNotes.FocusedItem.SubItems(2).Text, Decimal)), 2)
            oForm.LblType.Text = IIf(lvwNotes.FocusedItem.SubItems(3).Text = "0", "Paid", "Received")
            'Notes
            oForm.TxtNotes.Text = lvwNotes.FocusedItem.SubItems(5).Text
            If oForm.ShowDialog() = DialogResult.Yes Then
                oForm.Close()
                EditExpense()
            End If
        End If
        Cursor.Current = Cursors.Default
        lvwNotes.Focus()
    End Sub

    Private Sub mnuOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuOpen.Click
        Dim oOpenFile As New FrmFileDialog(Me)
        Cursor.Current = Cursors.WaitCursor
        oOpenFile.Text = "Open"
        oOpenFile.DialogType = DialogType.Open
        oOpenFile.FileType = FileType.XML
        If oOpenFile.ShowDialog() = DialogResult.Yes Then
            Try
                If oOpenFile.FilePath <> String.Empty Then
                    ' The path is changed before the reload, and PopulateListView then reads the
                    ' list and balance from the chosen file.
                    msCurrentDataFile = oOpenFile.FilePath
                    PopulateListView()
                    SetFormCaption()
                End If
            Catch ex As Exception
                MessageBox.Show("Error opening file!" & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            End Try
        End If
        lvwNotes.Focus()
    End Sub

    ''' <summary>
    ''' The five commands that need at least one expense are enabled only when the list has items.
    ''' Add, New, Open and Import stay available.
    ''' </summary>
    Private Sub EnableMenus()
        Dim bEnable As Boolean = False
        If lvwNotes.Items.Count > 0 Then bEnable = True
        mnuMenuEdit.Enabled = bEnable
        mnuMenuDuplicate.Enabled = bEnable
        mnuMenuDelete.Enabled = bEnable
        mnuExport.Enabled = bEnable
        mnuSaveAs.Enabled = bEnable
    End Sub

End Class
