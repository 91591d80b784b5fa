''' <summary>
''' Stand-in for the maker's licence-key check. The maker's key scheme is not part of this
''' source and can't be had, so this stand-in refuses every key.
''' </summary>
Public Module LicenseCheck

    Public Function IsValidKey(ByVal sKey As String) As Boolean
        Return False
    End Function

End Module
