''' <summary>
''' The eSellerate licensing scheme (see LicenseClient). Licensing only calls it when its scheme
''' is eSellerate.
''' </summary>
Module eSellerate

    ''' <summary>
    ''' One client serves the whole module and is created with the scheme name when the module is
    ''' first used. Every wrapper below reads or drives this same instance, so trial and license
    ''' state is shared between them.
    ''' </summary>
    Private ReadOnly _License As New LicenseClient("eSellerate")

    Public Sub Initialize_eSellerate()
        _License.Initialize()
    End Sub

    ''' <summary>
    ''' eSellerate's start-up hook: the trial starts with the application.
    ''' </summary>
    Public Sub StartApplication_eSlr8()
        ' This calls the same Initialize as Initialize_eSellerate, so a start-up path that runs
        ' both initializes the client twice.
        _License.Initialize()
    End Sub

    Public Function IsInTrialMode_eSlr8() As Boolean
        Return _License.IsInTrialMode
    End Function

    Public Function IsTrialPeriodExpired_eSlr8() As Boolean
        Return _License.IsTrialPeriodExpired
    End Function

    Public Function TrialPeriodDaysLeft_eSlr8() As Integer
        Return _License.TrialPeriodDaysLeft
    End Function

    Public Function GetActivationDate_eSlr8() As Date
        Return _License.ActivationDate
    End Function

    Public Function GetLicenseCode_eSlr8() As String
        Return _License.LicenseCode
    End Function

    ''' <summary>
    ''' The three dialog wrappers pass parentWnd through unchanged and return LicenseClient's
    ''' ReturnCodes as they are.
    ''' </summary>
    Public Function ShowPurchaseLicenseDlg_eSlr8(ByVal parentWnd As IWin32Window) As ReturnCodes
        Return _License.ShowPurchaseLicenseDlg(parentWnd)
    End Function

    Public Function ShowEnterLicenseDlg_eSlr8(ByVal parentWnd As IWin32Window) As ReturnCodes
        Return _License.ShowEnterLicenseDlg(parentWnd)
    End Function

    Public Function ShowManualActivationDlg_eSlr8(ByVal parentWnd As IWin32Window) As ReturnCodes
        Return _License.ShowManualActivationDlg(parentWnd)
    End Function

End Module
