''' <summary>
''' SoftSearch, the enterprise edition of SwP Tracking, is built on the software key scheme; only
''' its purchase dialog is its own entry point.
''' </summary>
Module SoftSearch

    Public Function ShowPurchaseLicenseDlg_SS(ByVal parentWnd As IWin32Window) As ReturnCodes
        Return SoftwareKey.ShowPurchaseLicenseDlg_SK(parentWnd)
    End Function

End Module
