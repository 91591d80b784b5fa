''' <summary>
''' The expense records of one XML data file. The file is written by a DataSet with its schema,
''' so the columns keep their types: id Integer, date Date, desc String, amount Decimal,
''' type Integer (0 paid, 1 received) and notes String.
''' </summary>
Public Class ApplicationData

    Private msFilePath As String

    Public Sub New(ByVal sFilePath As String)
        msFilePath = sFilePath
    End Sub

    ''' <summary>
    ''' The file's records, or a DataSet with no tables when the file doesn't exist yet.
    ''' </summary>
    Public Function GetAll() As DataSet
        Dim dsExpenses As New DataSet
        If File.Exists(msFilePath) Then dsExpenses.ReadXml(msFilePath, XmlReadMode.ReadSchema)
        Return dsExpenses
    End Function

    ''' <summary>
    ''' Stores a new record with the next id (highest plus 1, 0 for the first) and returns that
    ''' id, or -1 when it can't be saved. The first record creates the file.
    ''' </summary>
    Public Function Add(ByVal dDate As Date, ByVal sDesc As String, ByVal dAmount As Decimal, ByVal iType As Integer, ByVal sNotes As String) As Integer
        Dim dsExpenses As DataSet = GetAll()
        If dsExpenses.Tables.Count = 0 Then dsExpenses = NewDataSet()
        Dim tblExpenses As DataTable = dsExpenses.Tables(0)
        Dim iId As Integer = 0
        If tblExpenses.Rows.Count > 0 Then iId = CInt(tblExpenses.Compute("MAX(id)", String.Empty)) + 1
        tblExpenses.Rows.Add(iId, dDate, sDesc, dAmount, iType, sNotes)
        If Not Save(dsExpenses) Then Return -1
        Return iId
    End Function

    ''' <summary>
    ''' True when the record was found and saved.
    ''' </summary>
    Public Function Edit(ByVal iId As Integer, ByVal dDate As Date, ByVal sDesc As String, ByVal dAmount As Decimal, ByVal iType As Integer, ByVal sNotes As String) As Boolean
        Dim dsExpenses As DataSet = GetAll()
        Dim oRow As DataRow = FindRow(dsExpenses, iId)
        If oRow Is Nothing Then Return False
        oRow.ItemArray = New Object() {iId, dDate, sDesc, dAmount, iType, sNotes}
        Return Save(dsExpenses)
    End Function

    ''' <summary>
    ''' True when the record was found and saved.
    ''' </summary>
    Public Function Delete(ByVal iId As Integer) As Boolean
        Dim dsExpenses As DataSet = GetAll()
        Dim oRow As DataRow = FindRow(dsExpenses, iId)
        If oRow Is Nothing Then Return False
        dsExpenses.Tables(0).Rows.Remove(oRow)
        Return Save(dsExpenses)
    End Function

    ''' <summary>
    ''' Leaves the file with no records.
    ''' </summary>
    Public Function ClearAll() As Boolean
        Return Save(NewDataSet())
    End Function

    Private Function FindRow(ByVal dsExpenses As DataSet, ByVal iId As Integer) As DataRow
        If dsExpenses.Tables.Count = 0 Then Return Nothing
        Return dsExpenses.Tables(0).Rows.Find(iId)
    End Function

    Private Function Save(ByVal dsExpenses As DataSet) As Boolean
        Try
            dsExpenses.WriteXml(msFilePath, XmlWriteMode.WriteSchema)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Private Function NewDataSet() As DataSet
        Dim dsExpenses As New DataSet("Expenses")
        Dim tblExpenses As DataTable = dsExpenses.Tables.Add("Expense")
        tblExpenses.Columns.Add("id", GetType(Integer))
        tblExpenses.Columns.Add("date", GetType(Date))
        tblExpenses.Columns.Add("desc", GetType(String))
        tblExpenses.Columns.Add("amount", GetType(Decimal))
        tblExpenses.Columns.Add("type", GetType(Integer))
        tblExpenses.Columns.Add("notes", GetType(String))
        tblExpenses.PrimaryKey = New DataColumn() {tblExpenses.Columns("id")}
        Return dsExpenses
    End Function

End Class
