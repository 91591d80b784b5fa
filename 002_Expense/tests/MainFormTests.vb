<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Each test starts with its own registry and data file, and the trial's first day.
''' </summary>
Public MustInherit Class ExpenseFixture
    Implements IDisposable

    ''' <summary>
    ''' Each fixture gets its own folder and, through NewTempFolder, a registry with no settings
    ''' yet.
    ''' </summary>
    Protected ReadOnly msFolder As String = NewTempFolder()
    ''' <summary>
    ''' The title shows this file's name, "data".
    ''' </summary>
    Protected ReadOnly msDataFile As String = msFolder & "\data.xml"
    Protected moForm As MainForm

    Public Sub New()
        ' The guard runs before any form opens, so a dialog left open is cancelled instead of
        ' blocking the test.
        StartAnswering()
        ' Today's date puts the test on the trial's first day, when no About dialog opens at
        ' start, as the other tests rely on.
        SetSetting("InstallDate", Format(Today, "yyyy-MM-dd"))
        ' The program opens this file when it starts.
        SetSetting("DataFilePath", msDataFile)
    End Sub

    Public Overridable Sub Dispose() Implements IDisposable.Dispose
        ' Stopping first keeps a waiting step or a guard tick from running after the test.
        StopAnswering()
        If moForm IsNot Nothing Then moForm.Dispose()
        ' The folder was given with backslashes, so the slash form is needed to delete it.
        Directory.Delete(msFolder.Replace("\", "/"), True)
        ' The guard lists here every dialog that it had to close.
        Assert.Empty(Unanswered)
    End Sub

    Protected Function Start() As MainForm
        moForm = New MainForm()
        moForm.Show()
        ' DoEvents lets Load and the messages it posts run before the test looks at the form.
        Application.DoEvents()
        Return moForm
    End Function

    Protected Sub AddRecord(ByVal sDate As String, ByVal sDesc As String, ByVal dAmount As Decimal, ByVal iType As Integer)
        ' Writes straight to the file, so records added before Start are what it loads.
        Call New ApplicationData(msDataFile).Add(CDate(sDate), sDesc, dAmount, iType, "")
    End Sub

    Protected Function Records(Optional ByVal sFile As String = Nothing) As DataRow()
        Dim dsExpenses As DataSet = New ApplicationData(If(sFile, msDataFile)).GetAll()
        ' A file with no expense table gives an empty array instead of failing.
        If dsExpenses.Tables.Count = 0 Then Return New DataRow() {}
        ' Sorted by id, the rows come back in the order they were added.
        Return dsExpenses.Tables(0).Select("", "id ASC")
    End Function

    Protected Function ListColumn(ByVal iColumn As Integer) As String()
        Return moForm.lvwNotes.Items.Cast(Of ListViewItem)().Select(Function(i) i.SubItems(iColumn).Text).ToArray()
    End Function

End Class

''' <summary>
''' The list's jobs, through MainForm's menus and keys with its dialogs answered while open.
''' </summary>
Public Class MainFormTests
    Inherits ExpenseFixture

    <Fact>
    Public Sub StartShowsTheDataFileWithItsBalance()
        AddRecord("1/2/2026", "Lunch", -12.5D, 0)
        AddRecord("1/3/2026", "Refund", 20D, 1)
        Start()
        Assert.Equal({"Lunch", "Refund"}, ListColumn(1))
        ' -12.5 + 20 gives a balance of 7.5.
        Assert.Equal(FormatNumber(7.5D, 2), moForm.LblBalance.Text)
        Assert.Equal("Expense - data", moForm.Text)
    End Sub

    <Fact>
    Public Sub AddShowsTheSignedAmountAndSavesIt()
        Start()
        ' The amount is typed unsigned with type 0 (Paid), so it is listed and saved as -12.5.
        Answer(Fill("1/2/2026", "Lunch", "12.50", 0))
        moForm.mnuAdd.PerformClick()
        Assert.Equal({FormatNumber(-12.5D, 2)}, ListColumn(2))
        Assert.Equal(FormatNumber(-12.5D, 2), moForm.LblBalance.Text)
        Assert.Equal(-12.5D, CDec(Records()(0)("amount")))
        Assert.Equal("Lunch", Records()(0)("desc"))
    End Sub

    <Fact>
    Public Sub AddWithAnAmountThatIsNoNumberIsReportedAndNotSaved()
        Start()
        ' mnuSave leaves "twelve" as it is, the caller reports an Error, and the second step
        ' answers it with OK.
        Answer(Fill("1/2/2026", "Lunch", "twelve", 0), Click("OK"))
        moForm.mnuAdd.PerformClick()
        Assert.Equal({"Add", "Error"}, Shown)
        Assert.Empty(Records())
        Assert.Equal(0, moForm.lvwNotes.Items.Count)
    End Sub

    <Fact>
    Public Sub EnterViewsTheItemAndEditGoesOnToTheSameRecord()
        AddRecord("1/2/2026", "Lunch", -12.5D, 0)
        Start()
        Dim sViewed As String = ""
        Answer(Sub(f)
                   Dim oView As ViewForm = DirectCast(f, ViewForm)
                   ' The view shows the amount unsigned, with the type as text.
                   sViewed = oView.LblDesc.Text & " " & oView.LblAmount.Text & " " & oView.LblType.Text
                   oView.mnuEdit.PerformClick()
               End Sub, Fill("1/2/2026", "Dinner", "15", 0))
        ' PressKey raises KeyDown on the list without a real key press.
        PressKey(moForm.lvwNotes, Keys.Enter)
        Assert.Equal("Lunch " & FormatNumber(12.5D, 2) & " Paid", sViewed)
        Assert.Equal({"View", "Edit"}, Shown)
        Assert.Single(Records())
        Assert.Equal("Dinner", Records()(0)("desc"))
        ' The view's Edit changes the same record, not a new one: "15" as Paid is saved as -15.
        Assert.Equal(-15D, CDec(Records()(0)("amount")))
    End Sub

    <Fact>
    Public Sub EditToReceivedMakesTheAmountPositive()
        AddRecord("1/2/2026", "Lunch", -12.5D, 0)
        Start()
        Dim sAmount As String = ""
        Answer(Sub(f)
                   ' The edit form shows -12.5 unsigned, and refilling it with type 1 (Received)
                   ' saves +12.5.
                   sAmount = DirectCast(f, EditForm).TxtAmount.Text
                   Fill("1/2/2026", "Lunch", sAmount, 1)(f)
               End Sub)
        moForm.mnuMenuEdit.PerformClick()
        Assert.Equal(12.5D, CDec(sAmount))
        Assert.Equal({FormatNumber(12.5D, 2)}, ListColumn(2))
        Assert.Equal(FormatNumber(12.5D, 2), moForm.LblBalance.Text)
        Assert.Equal(1, Records()(0)("type"))
    End Sub

    <Fact>
    Public Sub DuplicateAddsASecondRecord()
        AddRecord("1/2/2026", "Lunch", -12.5D, 0)
        Start()
        ' Duplicate opens the edit form filled with the focused record; Save adds it as a new
        ' record, so the balance is -25.
        Answer(Click("Save"))
        moForm.mnuMenuDuplicate.PerformClick()
        Assert.Equal({"Lunch", "Lunch"}, Records().Select(Function(r) r("desc")).ToArray())
        Assert.Equal({-12.5D, -12.5D}, Records().Select(Function(r) CDec(r("amount"))).ToArray())
        Assert.Equal(FormatNumber(-25D, 2), moForm.LblBalance.Text)
    End Sub

    <Fact>
    Public Sub DeleteRemovesTheSelectedRecord()
        AddRecord("1/2/2026", "Lunch", -12.5D, 0)
        AddRecord("1/3/2026", "Taxi", -7D, 0)
        Start()
        ' Delete acts on the focused item, and Yes confirms it.
        moForm.lvwNotes.Items(0).Focused = True
        Answer(Click("Yes"))
        moForm.mnuDeleteSelected.PerformClick()
        Assert.Equal({"Taxi"}, ListColumn(1))
        Assert.Equal({"Taxi"}, Records().Select(Function(r) r("desc")).ToArray())
        Assert.Equal(FormatNumber(-7D, 2), moForm.LblBalance.Text)
    End Sub

    <Fact>
    Public Sub DeleteAllNeedsTwoConfirmations()
        AddRecord("1/2/2026", "Lunch", -12.5D, 0)
        Start()
        ' Yes to the first question and No to the second leaves the record.
        Answer(Click("Yes"), Click("No"))
        moForm.mnuMenuDeleteAll.PerformClick()
        Assert.Single(Records())

        ' Two Yes answers clear the file, the list and the balance.
        Answer(Click("Yes"), Click("Yes"))
        moForm.mnuMenuDeleteAll.PerformClick()
        Assert.Empty(Records())
        Assert.Equal(0, moForm.lvwNotes.Items.Count)
        Assert.Equal("0.00", moForm.LblBalance.Text)
    End Sub

    <Fact>
    Public Sub FontMenuSetsTheListFont()
        Start()
        moForm.mnuFontSmall.PerformClick()
        ' Small gives 9 points and Large 13, and only one size stays checked.
        Assert.Equal(9, moForm.lvwNotes.Font.Size)
        moForm.mnuFontLarge.PerformClick()
        Assert.Equal(13, moForm.lvwNotes.Font.Size)
        Assert.True(moForm.mnuFontLarge.Checked And Not moForm.mnuFontSmall.Checked)
    End Sub

    <Fact>
    Public Sub SortMenuOrdersByDate()
        AddRecord("3/1/2026", "March", -1D, 0)
        ' The records are stored March first; the default ascending sort lists January first.
        AddRecord("1/1/2026", "January", -1D, 0)
        Start()
        Assert.Equal({"January", "March"}, ListColumn(1))
        moForm.mnuSortDesc.PerformClick()
        Assert.Equal({"March", "January"}, ListColumn(1))
    End Sub

    <Fact>
    Public Sub EnterWithNothingFocusedOpensAddAndUpWraps()
        Start()
        Answer(Click("Cancel"))
        ' With no item focused, Enter opens Add, which Cancel closes.
        PressKey(moForm.lvwNotes, Keys.Enter)
        Assert.Equal({"Add"}, Shown)

        AddRecord("1/2/2026", "Lunch", -1D, 0)
        AddRecord("1/3/2026", "Taxi", -1D, 0)
        ' The records were added after Start, so the sort click is what brings them into the list.
        moForm.mnuSortAsc.PerformClick()
        moForm.lvwNotes.Items(0).Focused = True
        ' Up from the first item moves the focus to the last one.
        PressKey(moForm.lvwNotes, Keys.Up)
        Assert.True(moForm.lvwNotes.Items(1).Focused)
    End Sub

    <Fact>
    Public Sub AmountAndTextBoxesSetTheKeypadModeWithoutError()
        Start()
        Answer(Sub(f)
                   Dim oEdit As EditForm = DirectCast(f, EditForm)
                   ' Each Focus call runs a GotFocus handler that sets the input mode.
                   oEdit.TxtAmount.Focus()
                   oEdit.TxtDesc.Focus()
                   oEdit.TxtNotes.Focus()
                   oEdit.mnuCancel.PerformClick()
               End Sub, Click("OK"))
        moForm.mnuAdd.PerformClick()
        Assert.Equal({"Add"}, Shown)
    End Sub

    <Fact>
    Public Sub ExitEndsTheProgramAndSavesTheSettings()
        ' Exit ends the program, so it runs in a child, which inherits this test's
        ' COREDLL_REGISTRY and so writes its settings where GetSetting reads them; "2" is Medium.
        Assert.Equal(0, RunChild("Exit"))
        Assert.Equal("2", GetSetting("FontSize"))
        Assert.Equal(msDataFile, GetSetting("DataFilePath"))
    End Sub

    <Fact>
    Public Sub SettingsWrittenOnCloseComeBackAtTheNextStart()
        Start()
        moForm.mnuFontLarge.PerformClick()
        moForm.mnuSortDesc.PerformClick()
        moForm.lvwNotes.Columns(0).Width = 61
        moForm.lvwNotes.Columns(1).Width = 102
        ' These widths, the font and the sort are written when the form closes.
        moForm.lvwNotes.Columns(2).Width = 73
        moForm.Close()
        Assert.Equal(msDataFile, GetSetting("DataFilePath"))

        ' The second start reads them back from the registry.
        Start()
        Assert.True(moForm.mnuFontLarge.Checked And moForm.mnuSortDesc.Checked)
        Assert.Equal(13, moForm.lvwNotes.Font.Size)
        Assert.Equal({61, 102, 73}, moForm.lvwNotes.Columns.Cast(Of ColumnHeader)().Take(3).Select(Function(c) c.Width).ToArray())
        Assert.Equal("Expense - data", moForm.Text)
    End Sub

End Class
