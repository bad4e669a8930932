''' <summary>
''' The SoftwarePassport (Armadillo) licensing scheme (see LicenseClient). Licensing only calls
''' it when its scheme is SoftwarePassport, or SwPTracking for the purchase dialog.
''' </summary>
Module SoftwarePassport

    Private ReadOnly _License As New LicenseClient("SoftwarePassport")

    Public Sub InitializeSoftwarePassport()
        _License.Initialize()
    End Sub

    Public Function IsInTrialMode_Arma() As Boolean
        Return _License.IsInTrialMode
    End Function

    Public Function IsTrialPeriodExpired_Arma() As Boolean
        Return _License.IsTrialPeriodExpired
    End Function

    Public Function TrialPeriodDaysLeft_Arma() As Integer
        Return _License.TrialPeriodDaysLeft
    End Function

    Public Function GetActivationDate_Arma() As Date
        Return _License.ActivationDate
    End Function

    Public Function GetLicenseCode_Arma() As String
        Return _License.LicenseCode
    End Function

    Public Function ShowPurchaseLicenseDlg_Arma(ByVal parentWnd As IWin32Window) As ReturnCodes
        Return _License.ShowPurchaseLicenseDlg(parentWnd)
    End Function

    ''' <summary>
    ''' SwP Tracking is built on the software key scheme, so its licence is a SoftwareKey one.
    ''' </summary>
    Public Function ShowPurchaseLicenseDlg_ST(ByVal parentWnd As IWin32Window) As ReturnCodes
        Return SoftwareKey.ShowPurchaseLicenseDlg_SK(parentWnd)
    End Function

    Public Function ShowEnterLicenseDlg_Arma(ByVal parentWnd As IWin32Window) As ReturnCodes
        Return _License.ShowEnterLicenseDlg(parentWnd)
    End Function

    Public Function ShowManualActivationDlg_Arma(ByVal parentWnd As IWin32Window) As ReturnCodes
        Return _License.ShowManualActivationDlg(parentWnd)
    End Function

End Module
