''' <summary>
''' The data file's rules that the list, add, edit and delete rest on.
''' </summary>
Public Class ApplicationDataTests
    Implements IDisposable

    ''' <summary>
    ''' NewTempFolder gives the folder with backslashes and also points COREDLL_REGISTRY at a fresh
    ''' registry file; the slashes are turned back so that File and Directory calls here reach the
    ''' real folder.
    ''' </summary>
    Private ReadOnly msFolder As String = NewTempFolder().Replace("\", "/")
    ''' <summary>
    ''' The file doesn't exist yet, so GetAll gives no tables until the first Add writes it.
    ''' </summary>
    Private ReadOnly moData As New ApplicationData(msFolder & "/data.xml")

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(msFolder, True)
    End Sub

    <Fact>
    Public Sub RecordsKeepTheirTypesAndNewIdsFollowTheHighest()
        Assert.Equal(0, moData.Add(#1/2/2026#, "Lunch", -12.5D, 0, "with soup"))
        Assert.Equal(1, moData.Add(#1/3/2026#, "Refund", 20D, 1, ""))
        Assert.Equal(2, moData.Add(#1/4/2026#, "Taxi", -7D, 0, ""))
        Assert.True(moData.Delete(0))
        Assert.True(moData.Delete(2))
        ' After ids 0 and 2 are deleted only id 1 is left, so MAX(id) + 1 gives 2 again: a deleted
        ' highest id is reused.
        Assert.Equal(2, moData.Add(#1/5/2026#, "Bus", -2D, 0, ""))
        Assert.True(moData.Edit(1, #1/6/2026#, "Rent", 300D, 1, "June"))

        ' A second instance reads the file afresh, so what follows checks what was written, schema
        ' included.
        Dim tblExpenses As DataTable = New ApplicationData(msFolder & "/data.xml").GetAll().Tables(0)
        Assert.Equal({GetType(Integer), GetType(Date), GetType(String), GetType(Decimal), GetType(Integer), GetType(String)},
                     tblExpenses.Columns.Cast(Of DataColumn)().Select(Function(c) c.DataType).ToArray())
        Assert.Equal({1, #1/6/2026#, "Rent", 300D, 1, "June"}, tblExpenses.Rows.Find(1).ItemArray)
        ' The rows left are Rent 300 and Bus -2, so the sum is 298.
        Assert.Equal(298D, tblExpenses.Compute("SUM(amount)", ""))
    End Sub

    <Fact>
    Public Sub MissingRecordsAndFilesAreReported()
        Assert.Equal(0, moData.GetAll().Tables.Count)
        ' With no file, FindRow sees no tables, so Edit and Delete report False without writing.
        Assert.False(moData.Edit(0, Today, "", 0D, 0, ""))
        Assert.False(moData.Delete(0))
        moData.Add(Today, "Lunch", -1D, 0, "")
        Assert.False(moData.Edit(5, Today, "", 0D, 0, ""))
        Assert.False(moData.Delete(5))
        ' ClearAll writes an empty table, so Tables(0) exists with no rows, unlike the missing
        ' file above.
        Assert.True(moData.ClearAll())
        Assert.Equal(0, moData.GetAll().Tables(0).Rows.Count)
        ' The folder doesn't exist, so WriteXml throws, Save returns False and Add gives -1.
        Assert.Equal(-1, New ApplicationData(msFolder & "/no folder/data.xml").Add(Today, "Lunch", -1D, 0, ""))
    End Sub

End Class
