<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The expense book's jobs, through MainForm's menus with its dialogs answered while open.
''' </summary>
Public Class MainFormTests
    Implements IDisposable

    Private ReadOnly msFolder As String = NewTempFolder()
    Private ReadOnly msDataFile As String = msFolder & "\data.xml"
    Private moForm As MainForm

    Public Sub New()
        SetSetting("InstallDate", Format(Today, "yyyy-MM-dd"))
        SetSetting("DataFilePath", msDataFile)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If moForm IsNot Nothing Then moForm.Dispose()
    End Sub

    Private Function Start() As MainForm
        moForm = New MainForm()
        moForm.Show()
        Application.DoEvents()
        Return moForm
    End Function

    Private Function Records() As DataRow()
        Return New ApplicationData(msDataFile).GetAll().Tables(0).Select("", "id ASC")
    End Function

    <Fact>
    Public Sub AddShowsSignedAmountAndSavesIt()
        Dim oForm As MainForm = Start()
        Answer(Fill("1/2/2026", "Lunch", "12.50", 0))
        oForm.mnuAdd.PerformClick()

        Assert.Equal(FormatNumber(-12.5, 2), oForm.lvwNotes.Items(0).SubItems(2).Text)
        Assert.Equal(FormatNumber(-12.5, 2), oForm.LblBalance.Text)
        Assert.Equal(-12.5D, CDec(Records()(0)("amount")))
        Assert.Equal("Lunch", Records()(0)("desc"))
    End Sub

End Class
