''' <summary>
''' Names, enums and helpers shared by the forms, and the licence state.
''' </summary>
Public Module Common

    Public Const AppName As String = "Expense"
    ''' <summary>
    ''' The settings key under HKEY_CURRENT_USER.
    ''' </summary>
    Public Const RegSettingsPath As String = "Software\Expense"
    Private Const TRIAL_DAYS As Integer = 30

    Public Enum DialogType
        Open
        Save
    End Enum

    Public Enum FileType
        XML
        CSV
    End Enum

    Public Enum FontSize
        Small = 1
        Medium = 2
        Large = 3
    End Enum

    Public Enum SortType
        Asc = 1
        Desc = 2
    End Enum

    ''' <summary>
    ''' The extension without its dot, so callers can write "*." or "." before it.
    ''' </summary>
    Public Function GetFileType(ByVal iFileType As FileType) As String
        If iFileType = FileType.CSV Then Return "csv"
        Return "xml"
    End Function

    ''' <summary>
    ''' The file's name without folder and extension: "\My Documents\Trip.xml" gives "Trip".
    ''' Both "\" and "/" separate folders, as Directory.GetFiles gives "/" paths under Mono.
    ''' </summary>
    Public Function ExtractFileName(ByVal sFilePath As String) As String
        Dim sName As String = sFilePath.Substring(sFilePath.LastIndexOfAny(New Char() {"\"c, "/"c}) + 1)
        If sName.LastIndexOf("."c) > 0 Then sName = sName.Substring(0, sName.LastIndexOf("."c))
        Return sName
    End Function

    ''' <summary>
    ''' The sort direction for DataTable.Select.
    ''' </summary>
    Public Function GetSortType(ByVal iSortType As SortType) As String
        If iSortType = SortType.Desc Then Return "DESC"
        Return "ASC"
    End Function

    ''' <summary>
    ''' "Valid" when the stored licence key passes the key check; else the trial days left, as
    ''' text. The first run records its date as the start of the trial. A date that can't be
    ''' recorded or read, or one after today, leaves no days.
    ''' </summary>
    Public Function ValidateKey() As String
        Dim iSettings As Integer = RegistryOpenKey(RegSettingsPath)
        If LicenseCheck.IsValidKey(RegistryGetValue(iSettings, "LicenseKey")) Then Return "Valid"

        Dim sInstallDate As String = RegistryGetValue(iSettings, "InstallDate")
        If sInstallDate = String.Empty Then
            sInstallDate = Format(Today, "yyyy-MM-dd")
            If Not RegistrySetValue(iSettings, "InstallDate", sInstallDate) Then Return "0"
        End If
        If Not IsDate(sInstallDate) OrElse CDate(sInstallDate) > Today Then Return "0"
        Return CStr(TRIAL_DAYS - DateDiff(DateInterval.Day, CDate(sInstallDate), Today))
    End Function

End Module
