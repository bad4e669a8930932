''' <summary>
''' Stand-in for the licence server (an outside service the licensing schemes ask to activate a
''' licence code or to check an unlock code): it always refuses.
''' </summary>
Public Module LicenseServer

    Public Function RequestActivation(ByVal licenseCode As String) As Boolean
        Return False
    End Function

    Public Function RequestUnlock(ByVal licenseCode As String, ByVal unlockCode As String) As Boolean
        Return False
    End Function

End Module
