Imports System.Text

Public Module RegEdit
#Region "Win32 Declarations"
    Public Declare Function PlaySound Lib "coredll.dll" _
    (ByVal pszSound As String, ByVal hMod As IntPtr, ByVal fdwSound As Int32) As Int32

    'Return the RegistryOpen pointer
    Public Declare Function RegOpenKeyEx Lib "coredll.dll" _
    (ByVal hKey As Integer, ByVal lpSubKey As String, _
    ByVal ulOptions As Integer, ByVal samDesired As Integer, _
    ByRef phkResult As Integer) As Integer

    Private Declare Function RegCloseKey Lib "coredll.dll" (ByVal hKey As Integer) As Integer

    Private Declare Function RegistryGetString Lib "coredll.dll" _
      (ByVal hKey As Integer, ByVal pszSubKey As String, _
       ByVal pszValueName As String, ByVal pszData As StringBuilder, _
       ByVal size As Integer) As Integer


    'RegQuery
    Private Declare Function RegQueryValueEx Lib "coredll.dll" _
      (ByVal hKey As Integer, ByVal pszValueName As String, ByVal lpReserved As String, ByRef lpType As Integer, ByVal pszData As StringBuilder, ByRef size As Integer) As Integer
    'REG_SZ
    Private Const REG_SZ As Integer = 1
    Private Const REG_DWORD As Integer = 4
    Private Const REG_BINARY As Integer = 3

    'RegSet
    Private Declare Function RegSetValueEx Lib "coredll.dll" _
      (ByVal hKey As Integer, ByVal lpValueName As String, ByVal lpReserved As Integer, ByVal dwType As Integer, ByVal lpData As String, ByVal size As Integer) As Integer


    ''' <summary>
    ''' Root key handles; only HKEY_CURRENT_USER is used by the functions in this module.
    ''' </summary>
    Private Const HKEY_LOCAL_MACHINE As Integer = &H80000002
    Private Const HKEY_CURRENT_USER As Integer = &H80000001
    Private Const HKEY_CLASSES_ROOT As Integer = &H80000000
#End Region

    ''' <summary>
    ''' Opens sSubKey under HKEY_CURRENT_USER only; if the call throws, the returned handle stays 0.
    ''' </summary>
    Public Function RegistryOpenKey(ByVal sSubKey As String) As Integer
        Dim iKey As Integer = 0

        Try
            Dim iRet As Integer = RegOpenKeyEx(HKEY_CURRENT_USER, sSubKey, 0, 0, iKey)
        Catch ex As Exception
            'return 0 which is an invalid pointer
        End Try

        Return iKey
    End Function

    ''' <summary>
    ''' True only when the native close returns 0; an exception also gives False.
    ''' </summary>
    Public Function RegistryCloseKey(ByVal iKey As Integer) As Boolean
        Dim bRet As Boolean = False

        Try
            Dim iRet As Integer = RegCloseKey(iKey)
            If iRet = 0 Then bRet = True
        Catch ex As Exception
            'return false by default
        End Try

        Return bRet
    End Function

    ''' <summary>
    ''' Reads into a 255-character buffer, whose size the native call takes in bytes; a failed
    ''' read and an exception both give an empty string, the same as a stored empty value.
    ''' </summary>
    Public Function RegistryGetValue(ByVal iKey As Integer, ByVal sValueName As String) As String
        Dim sValue As New StringBuilder(255)
        Dim iRet As Integer
        Dim lpRes As Integer = 0
        Dim iLen As Integer = 255 * 2
        Dim sRet As String = String.Empty

        Try
            iRet = RegQueryValueEx(iKey, sValueName, String.Empty, lpRes, sValue, iLen)
            If iRet = 0 Then sRet = sValue.ToString
        Catch ex As Exception
            'return a blank string by default
        End Try

        Return sRet
    End Function

    ''' <summary>
    ''' Writes sValue as REG_SZ and returns True only when the native call returns 0.
    ''' </summary>
    Public Function RegistrySetValue(ByVal iKey As Integer, ByVal sValueName As String, ByVal sValue As String) As Boolean
        Dim bRet As Boolean = False

        Try
            'convert the string to binary for writing
            Dim bText() As Byte = System.Text.Encoding.Unicode.GetBytes(sValue)
            'now pass the value into the function as the data
            Dim iRet As Integer = RegSetValueEx(iKey, sValueName, 0, REG_SZ, sValue, bText.Length)

            If iRet = 0 Then bRet = True
        Catch ex As Exception
            'return false by default
        End Try

        Return bRet
    End Function

End Module
