''' <summary>
''' The Expense menu's jobs, through FrmFileDialog in "\My Documents\", on files with names of
''' their own that are removed afterwards.
''' </summary>
Public Class FileMenuTests
    Inherits ExpenseFixture

    ''' <summary>
    ''' Every file a test makes starts with this name, so Dispose can find them all with one
    ''' pattern, copies, CSV files and the empty XML file included.
    ''' </summary>
    Private ReadOnly msName As String = "test-" & Guid.NewGuid().ToString("N")

    Public Overrides Sub Dispose()
        ' This is the slash form of the folder that the program calls "\My Documents\".
        For Each sFile As String In Directory.GetFiles("/My Documents", msName & "*")
            File.Delete(sFile)
        Next
        ' The base then stops the answering timers, deletes the temporary folder and fails the
        ' test if a dialog went unanswered.
        MyBase.Dispose()
    End Sub

    ''' <summary>
    ''' Gives the path in the program's own backslash form, as ApplicationData and Records take it
    ''' here.
    ''' </summary>
    Private Function MyDocuments(ByVal sFile As String) As String
        Return "\My Documents\" & sFile
    End Function

    <Fact>
    Public Sub NewStartsAnEmptyFileThatTheNextAddCreates()
        AddRecord("1/2/2026", "Lunch", -12.5D, 0)
        Start()
        ' The file dialog is modal and blocks PerformClick, so its answer has to be queued before
        ' the click.
        Answer(PickFile(msName))
        moForm.mnuNew.PerformClick()
        Assert.Equal("Expense - " & msName, moForm.Text)
        Assert.Equal(0, moForm.lvwNotes.Items.Count)

        Answer(Fill("1/2/2026", "Taxi", "7", 0))
        moForm.mnuAdd.PerformClick()
        ' After New the list is empty and no file is written; the Add then creates the new file
        ' with Taxi as its only record.
        Assert.Equal({"Taxi"}, Records(MyDocuments(msName & ".xml")).Select(Function(r) r("desc")).ToArray())
        ' The earlier data file still holds just its own record, so Taxi went only to the new
        ' file.
        Assert.Single(Records())
    End Sub

    <Fact>
    Public Sub OpenShowsTheChosenFile()
        ' Call runs Add on a new instance that isn't kept.
        Call New ApplicationData(MyDocuments(msName & ".xml")).Add(#1/2/2026#, "Hotel", -80D, 0, "")
        Start()
        Answer(PickFile(msName))
        moForm.mnuOpen.PerformClick()
        Assert.Equal("Expense - " & msName, moForm.Text)
        Assert.Equal({"Hotel"}, ListColumn(1))
        ' The balance is the sum of the signed amounts, shown with two decimals.
        Assert.Equal(FormatNumber(-80D, 2), moForm.LblBalance.Text)

        ' an XML file with no expense table opens as an empty list
        File.WriteAllText("/My Documents/" & msName & "-empty.xml", "<Expenses />")
        Answer(PickFile(msName & "-empty"))
        moForm.mnuOpen.PerformClick()
        Assert.Equal("Expense - " & msName & "-empty", moForm.Text)
        Assert.Equal(0, moForm.lvwNotes.Items.Count)
        ' An empty list leaves a zero balance.
        Assert.Equal("0.00", moForm.LblBalance.Text)

        ' the dialog also opens and cancels without a parent form
        Answer(Click("Cancel"))
        Assert.Equal(DialogResult.Cancel, New FrmFileDialog().ShowDialog())
    End Sub

    <Fact>
    Public Sub SaveAsCopiesTheFileAndGoesOnInTheCopy()
        AddRecord("1/2/2026", "Lunch", -12.5D, 0)
        Start()
        Answer(PickFile(msName))
        moForm.mnuSaveAs.PerformClick()
        Assert.Equal("Expense - " & msName, moForm.Text)
        Assert.Single(Records(MyDocuments(msName & ".xml")))

        ' an existing name is refused and the dialog stays open
        Answer(Sub(f)
                   ' PickFile's click opens the "File Exists" message; the next step's timer is
                   ' already running, so it answers that message with OK, and this step then
                   ' cancels the Save As dialog, which stayed open.
                   PickFile(msName)(f)
                   Click("Cancel")(f)
               End Sub, Click("OK"))
        moForm.mnuSaveAs.PerformClick()
        Assert.Equal({"Save As...", "File Exists"}, Shown)

        ' a data file that is gone can't be copied: that is reported and the copy stays current
        File.Delete(MyDocuments(msName & ".xml").Replace("\", "/"))
        Answer(PickFile(msName & "-copy"), Click("OK"))
        moForm.mnuSaveAs.PerformClick()
        ' The copy can't be made, and the Error message is answered with OK.
        Assert.Equal({"Save As...", "Error"}, Shown)
        Assert.Equal("Expense - " & msName, moForm.Text)
    End Sub

    <Fact>
    Public Sub ExportThenImportIntoANewFileGivesTheSameRecords()
        AddRecord("1/2/2026", "Lunch", -12.5D, 0)
        AddRecord("1/3/2026", "Refund, late", 20D, 1)
        Start()
        Answer(PickFile(msName))
        ' Export leaves a Progress form open, which CloseProgress closes before the next dialog.
        moForm.mnuExport.PerformClick()
        CloseProgress()
        Answer(PickFile(msName & "-copy"))
        ' New switches to an empty file named with "-copy", so the Import below fills that file.
        moForm.mnuNew.PerformClick()
        Answer(PickFile(msName))
        moForm.mnuImport.PerformClick()
        CloseProgress()

        Dim oCopy As DataRow() = Records(MyDocuments(msName & "-copy.xml"))
        For Each sColumn As String In {"date", "desc", "amount", "type"}
            ' Records() with no path still reads the original data file, so each column is
            ' compared between the original and the copy in id order.
            Assert.Equal(Records().Select(Function(r) r(sColumn)), oCopy.Select(Function(r) r(sColumn)))
        Next
        ' The list now shows the copy: -12.5 + 20 gives 7.5.
        Assert.Equal(FormatNumber(7.5D, 2), moForm.LblBalance.Text)
    End Sub

    <Fact>
    Public Sub ImportReadsTypeTextMultiLineFieldsAndBadDates()
        ' One row gives its type as text, one has notes with a line break inside the quotes, and
        ' one has a date that can't be read and a type given as "1".
        File.WriteAllText("/My Documents/" & msName & ".csv",
            """1/2/2026"",""Taxi"",""Payment"",""7.5"",""""" & vbCrLf &
            """1/3/2026"",""Gift"",""Cash"",""10"",""line one" & vbCrLf & "line two""" & vbCrLf &
            """31/31/2026"",""Refund"",""1"",""3"",""""" & vbCrLf)
        Start()
        Answer(PickFile(msName))
        moForm.mnuImport.PerformClick()
        CloseProgress()

        Dim oRows As DataRow() = Records()
        Assert.Equal({"Taxi", "Gift", "Refund"}, oRows.Select(Function(r) r("desc")).ToArray())
        ' The test expects "Payment" to give type 0, and both "Cash" and "1" to give type 1.
        Assert.Equal({0, 1, 1}, oRows.Select(Function(r) CInt(r("type"))).ToArray())
        Assert.Equal("line one" & vbCrLf & "line two", oRows(1)("notes"))
        ' The date that can't be read is stored as today.
        Assert.Equal(Today, oRows(2)("date"))
        ' All three rows are listed; none is dropped.
        Assert.Equal(3, moForm.lvwNotes.Items.Count)
    End Sub

    Private Sub CloseProgress()
        ' Progress isn't modal, so the Answer steps don't pick it up; Single also fails the test
        ' when none or several are open.
        Dim oProgress As Progress = Application.OpenForms.OfType(Of Progress)().Single()
        ' The test requires the item to be enabled once the job has returned.
        Assert.True(oProgress.MenuItem1.Enabled)
        oProgress.MenuItem1.PerformClick()
    End Sub

End Class
