' Stand-in for the maker's licensing (not to be had here): it always refuses. No key, no setting,
' no way to pass it.
Public Module Licensing

    ''' <summary>The licence level: always 0, no licence.</summary>
    Public Function LicenseLevel(ByRef lastLicense As Boolean) As Integer
        Return 0
    End Function

End Module
