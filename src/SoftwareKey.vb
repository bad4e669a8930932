''' <summary>
''' The SoftwareKey licensing scheme, the one Licensing uses (see LicenseClient).
''' </summary>
Module SoftwareKey

    ''' <summary>
    ''' One LicenseClient, created with the name "SoftwareKey", serves the whole module; every
    ''' function below only forwards to it, so all of them read the same instance.
    ''' </summary>
    Private ReadOnly _License As New LicenseClient("SoftwareKey")

    Public Sub InitializeSoftwareKey()
        _License.Initialize()
    End Sub

    Public Function IsInTrialMode_SK() As Boolean
        Return _License.IsInTrialMode
    End Function

    Public Function IsTrialPeriodExpired_SK() As Boolean
        Return _License.IsTrialPeriodExpired
    End Function

    ''' <summary>
    ''' The count is passed through as the client reports it, with no clamping or checks here.
    ''' </summary>
    Public Function TrialPeriodDaysLeft_SK() As Integer
        Return _License.TrialPeriodDaysLeft
    End Function

    Public Function GetActivationDate_SK() As Date
        Return _License.ActivationDate
    End Function

    Public Function GetLicenseCode_SK() As String
        Return _License.LicenseCode
    End Function

    ''' <summary>
    ''' SoftSearch.ShowPurchaseLicenseDlg_SS and SoftwarePassport.ShowPurchaseLicenseDlg_ST also
    ''' call this, so a change here reaches all three purchase entry points.
    ''' </summary>
    Public Function ShowPurchaseLicenseDlg_SK(ByVal parentWnd As IWin32Window) As ReturnCodes
        Return _License.ShowPurchaseLicenseDlg(parentWnd)
    End Function

    Public Function ShowEnterLicenseDlg_SK(ByVal parentWnd As IWin32Window) As ReturnCodes
        Return _License.ShowEnterLicenseDlg(parentWnd)
    End Function

    Public Function ShowManualActivationDlg_SK(ByVal parentWnd As IWin32Window) As ReturnCodes
        Return _License.ShowManualActivationDlg(parentWnd)
    End Function

End Module
