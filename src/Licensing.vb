''' <summary>
''' Routes every licensing status query and dialog request from the rest of the app to one vendor
''' module, chosen through the Scheme and Type properties. Scheme is the fixed choice. Type folds
''' SoftSearch and SwPTracking back onto SoftwareKey because both are built on the software key
''' scheme. Status queries and most dialogs dispatch on Type, while the purchase dialog and the
''' scheme abbreviation dispatch on Scheme. Most status properties first check
''' CurrentFeatureSet.Licensing.IsEnabled and return a fixed answer when licensing is off.
''' InitializeLicensing starts the chosen vendor module, and BackupComplete calls it again.
''' </summary>
Module Licensing
    ''' <summary>
    ''' When True, DisplayPurchaseLicenseCodeDlg reports FAILURE no matter what the purchase dialog
    ''' returned.
    ''' </summary>
    Public UserMustEnterPurchasedLicenseManually As Boolean


    ''' <summary>
    ''' Fixed at SoftwareKey, so this single value decides which branch every dispatch in the module
    ''' takes.
    ''' </summary>
    Private ReadOnly Property Scheme() As LicensingScheme
        Get
            Return LicensingScheme.SoftwareKey
        End Get
    End Property

    ''' <summary>
    ''' Maps a scheme to the module that implements it: for example, Scheme = SwPTracking gives
    ''' SoftwareKey, while eSellerate maps to itself.
    ''' </summary>
    Private ReadOnly Property Type() As LicensingScheme
        Get
            'SoftSearch/SwpTracking are built on top of the software key scheme...too confusing to use Type property
            'must use Scheme property
            If Scheme = LicensingScheme.SoftSearch OrElse Scheme = LicensingScheme.SwPTracking Then Return LicensingScheme.SoftwareKey

            Return Scheme
        End Get
    End Property


    ''' <summary>
    ''' SwPTracking and SoftSearch only differ from SoftwareKey in the purchase dialog and the
    ''' abbreviation. Every other member here is dispatched through Type.
    ''' </summary>
    Public Enum LicensingScheme
        SoftwareKey
        eSellerate
        SoftwarePassport
        SwPTracking
        SoftSearch 'Built using the SoftwareKey licensing('enterprise version of Swp Tracking)
    End Enum


    ''' <summary>
    ''' Selecting on Type means SoftSearch and SwPTracking also start the SoftwareKey module, and a
    ''' scheme with no Case starts nothing.
    ''' </summary>
    Public Sub InitializeLicensing()
        Select Case Type
            Case LicensingScheme.SoftwareKey
                SoftwareKey.InitializeSoftwareKey()
            Case LicensingScheme.eSellerate
                eSellerate.Initialize_eSellerate()
            Case LicensingScheme.SoftwarePassport
                SoftwarePassport.InitializeSoftwarePassport()
        End Select
    End Sub


    Public ReadOnly Property IsAppInTrialPeriod() As Boolean
        Get
            'Prohibits trial period abuse (e.g. deleting the user's .ini file and starting a new trial)
            If mySysInfo.SwapDevice = "YES" Then Return False
            ' The swap-device check above runs first, so it overrides whatever trial state the
            ' scheme module would report.
            If Type = LicensingScheme.SoftwareKey Then Return SoftwareKey.IsInTrialMode_SK()
            If Type = LicensingScheme.eSellerate Then Return eSellerate.IsInTrialMode_eSlr8()
            If Type = LicensingScheme.SoftwarePassport Then Return SoftwarePassport.IsInTrialMode_Arma()
        End Get
    End Property


    ''' <summary>
    ''' Alias of IsAppInTrialPeriod, so LicenseCode and StartApplication share the same swap-device
    ''' override.
    ''' </summary>
    Public ReadOnly Property IsInTrialMode() As Boolean
        Get
            Return IsAppInTrialPeriod
        End Get
    End Property


    Public ReadOnly Property IsActivatedSoftwareKeyLicense() As Boolean
        Get
            ' True only when licensing is on, the scheme resolves to SoftwareKey, and that module
            ' reports no trial. A non-trial eSellerate or Passport license still gives False.
            If (CurrentFeatureSet.Licensing.IsEnabled AndAlso _
                Type = LicensingScheme.SoftwareKey AndAlso _
                Not SoftwareKey.IsInTrialMode_SK()) Then Return True

            Return False
        End Get
    End Property

    Public ReadOnly Property IsTrialPeriodExpired() As Boolean
        Get
            'NOTE: if trial period has expired and does not
            'really do much good to check for stolen key, because
            'user could just rename key file (input box), enter
            'something like 0-0-0-0, and he would pass the stolen key check.
            'He could also enter an invalid key and still not have to exit the application.
            If Not CurrentFeatureSet.Licensing.IsEnabled Then Return True

            ' Reached only with licensing enabled, because a disabled licensing feature has
            ' already returned True and so counts as expired.
            If Type = LicensingScheme.SoftwareKey Then Return SoftwareKey.IsTrialPeriodExpired_SK()
            If Type = LicensingScheme.eSellerate Then Return eSellerate.IsTrialPeriodExpired_eSlr8()
            If Type = LicensingScheme.SoftwarePassport Then Return SoftwarePassport.IsTrialPeriodExpired_Arma()
        End Get
    End Property


    Public ReadOnly Property TrialPeriodDaysLeft() As Integer
        Get
            ' Unlike the neighbouring status properties, there is no IsEnabled check here, so the
            ' vendor module is asked even when licensing is off.
            If Type = LicensingScheme.SoftwareKey Then Return SoftwareKey.TrialPeriodDaysLeft_SK()
            If Type = LicensingScheme.eSellerate Then Return eSellerate.TrialPeriodDaysLeft_eSlr8()
            If Type = LicensingScheme.SoftwarePassport Then Return SoftwarePassport.TrialPeriodDaysLeft_Arma()
        End Get
    End Property


    'Activation Date is exact time of 
    'license code activation.
    Public ReadOnly Property ActivationDate() As Date
        Get
            ' Returning Nothing from a Date property yields Date's default value (midnight on 1
            ' January of year 1), not a null, and callers receive that value.
            If Not CurrentFeatureSet.Licensing.IsEnabled Then Return Nothing

            If Type = LicensingScheme.SoftwareKey Then
                Return SoftwareKey.GetActivationDate_SK()

            ElseIf Type = LicensingScheme.eSellerate Then
                Return eSellerate.GetActivationDate_eSlr8()

            ElseIf Type = LicensingScheme.SoftwarePassport Then
                Return SoftwarePassport.GetActivationDate_Arma()
            End If

        End Get
    End Property


    Public ReadOnly Property LicenseCode() As String
        Get
            ' A disabled feature and trial mode both yield the same text, so the string alone
            ' cannot tell the two cases apart.
            If Not CurrentFeatureSet.Licensing.IsEnabled Then Return "No License Code"
            If Not IsInTrialMode Then
                If Type = LicensingScheme.SoftwareKey Then
                    Return SoftwareKey.GetLicenseCode_SK()

                ElseIf Type = LicensingScheme.eSellerate Then
                    Return eSellerate.GetLicenseCode_eSlr8()

                ElseIf Type = LicensingScheme.SoftwarePassport Then
                    Return SoftwarePassport.GetLicenseCode_Arma()
                End If
            Else
                Return "No License Code"
            End If
        End Get
    End Property


    'Returns an abbreviated name for the type
    'of licensing scheme used, to be posted
    'with tech support request(b/c often the user
    'does not know what scheme is active in situations
    'where this could be relevant)
    Public ReadOnly Property LicenseType() As String
        Get
            Return LicensingSchemeAbbrev
        End Get
    End Property

    ''' <summary>
    ''' Dispatches on Scheme rather than Type, so SoftSearch and SwPTracking report SS and ST
    ''' instead of SK.
    ''' </summary>
    Private ReadOnly Property LicensingSchemeAbbrev() As String
        Get

            If Not CurrentFeatureSet.Licensing.IsEnabled Then Return "NA"
            If Scheme = LicensingScheme.SoftwareKey Then Return "SK"
            If Scheme = LicensingScheme.eSellerate Then Return "S8"
            If Scheme = LicensingScheme.SoftwarePassport Then Return "SP"
            If Scheme = LicensingScheme.SoftSearch Then Return "SS"
            If Scheme = LicensingScheme.SwPTracking Then Return "ST"
        End Get
    End Property


    Public Function DisplayPurchaseLicenseCodeDlg(Optional ByVal parentWnd As IWin32Window = Nothing) As ReturnCodes
        ' Starts as FAILURE, so a scheme with no branch below reports failure.
        Dim retVal As ReturnCodes = ReturnCodes.FAILURE

        ' Uses Scheme, so SoftSearch and SwPTracking get their own purchase dialogs. The
        ' eSellerate call passes Nothing instead of parentWnd.
        If Scheme = LicensingScheme.SoftwareKey Then
            retVal = SoftwareKey.ShowPurchaseLicenseDlg_SK(parentWnd)
        ElseIf Scheme = LicensingScheme.eSellerate Then
            retVal = eSellerate.ShowPurchaseLicenseDlg_eSlr8(Nothing)
        ElseIf Scheme = LicensingScheme.SoftwarePassport Then
            retVal = SoftwarePassport.ShowPurchaseLicenseDlg_Arma(parentWnd)
        ElseIf Scheme = LicensingScheme.SoftSearch Then
            retVal = SoftSearch.ShowPurchaseLicenseDlg_SS(parentWnd)
        ElseIf Scheme = LicensingScheme.SwPTracking Then
            retVal = SoftwarePassport.ShowPurchaseLicenseDlg_ST(parentWnd)
        End If

        ' Applied after the dialog has already been shown, so the dialog still runs but its result
        ' is replaced.
        If UserMustEnterPurchasedLicenseManually = True Then
            retVal = ReturnCodes.FAILURE
        End If

        Return retVal
    End Function


    Public Function DisplayEnterLicenseCodeDlg(Optional ByVal parentWnd As IWin32Window = Nothing) As ReturnCodes
        Dim retVal As ReturnCodes = ReturnCodes.FAILURE

        Dim customMessage As String = "Entering your license code will activate " & FeatureSets.AppName & _
                                      vbNewLine & "for use on this computer. This usually means that," & _
                                      vbNewLine & "once you do so, the license code will be locked" & _
                                      vbNewLine & "to this computer and will no longer be valid for" & _
                                      vbNewLine & "activating " & FeatureSets.AppName & " on any other computers." & _
                                      vbNewLine & vbNewLine & _
                                      "Click OK to acknowledge that you understand" & vbNewLine & _
                                      "these terms and still want to continue."

        ' The user must confirm the single-machine terms first. Cancel returns FAILURE before any
        ' vendor dialog opens, and OK is logged with the current time.
        If DD4.EzbMsgBox(customMessage, frmEzbMsgBox.EzbMsgBoxButtons.OKCancel, "License Activation") = frmEzbMsgBox.EzbMsgBoxResult.OK Then
            WriteToLog("User acknowledged license activation terms (license is valid for single-machine activation only) at " & Now)
        Else
            Return ReturnCodes.FAILURE
        End If


        ' Dispatches on Type, unlike the purchase dialog, so SoftSearch and SwPTracking open the
        ' SoftwareKey entry dialog.
        If Type = LicensingScheme.SoftwareKey Then
            retVal = SoftwareKey.ShowEnterLicenseDlg_SK(parentWnd)
        ElseIf Type = LicensingScheme.eSellerate Then
            retVal = eSellerate.ShowEnterLicenseDlg_eSlr8(Nothing)
        ElseIf Type = LicensingScheme.SoftwarePassport Then
            retVal = SoftwarePassport.ShowEnterLicenseDlg_Arma(parentWnd)
        End If

        Return retVal
    End Function

    ''' <summary>
    ''' Same Type dispatch as the entry dialog, but without the acknowledgment prompt, and the
    ''' eSellerate call again gets Nothing as its parent.
    ''' </summary>
    Public Function DisplayManualUnlockCodeDlg(Optional ByVal parentWnd As IWin32Window = Nothing) As ReturnCodes
        Dim retVal As ReturnCodes = ReturnCodes.FAILURE

        If Type = LicensingScheme.SoftwareKey Then
            retVal = SoftwareKey.ShowManualActivationDlg_SK(parentWnd)

        ElseIf Type = LicensingScheme.eSellerate Then
            retVal = eSellerate.ShowManualActivationDlg_eSlr8(Nothing)

        ElseIf Type = LicensingScheme.SoftwarePassport Then
            retVal = SoftwarePassport.ShowManualActivationDlg_Arma(parentWnd)
        End If

        Return retVal
    End Function


    Public Sub StartApplication()
        ' The eSellerate start step runs before the main-form checks and whether or not MainForm
        ' exists.
        If Type = LicensingScheme.eSellerate Then
            eSellerate.StartApplication_eSlr8()
        End If

        ' Without a main form, only the app-starting cursor is set, and the menu and update steps
        ' below are skipped.
        If MainForm Is Nothing Then
            Windows.Forms.Cursor.Current = Windows.Forms.Cursors.AppStarting
        Else
            ' Outside the trial, the purchase menu item is hidden, and update checks run for every
            ' app type except ImageOnly.
            If Not IsAppInTrialPeriod Then
                MainForm.mnuPurchaseLicense.Visible = False
                If CurrentFeatureSet.AppType <> EzbAppType.ImageOnly Then CheckForUpdates()
            End If
        End If
    End Sub


    Public Sub ExitApplication()

        ' Application.Exit asks the message loops to close, and the End statement that follows
        ' stops the process at once, so no code after this call runs.
        Application.Exit()
        End

    End Sub

    ''' <summary>
    ''' Re-runs InitializeLicensing, which again dispatches on Type to the chosen vendor module's
    ''' start routine.
    ''' </summary>
    Public Sub BackupComplete()
        'This function triggers registration code validation for certain schemes
        'to prevent tampering/unauthorized usage.
        InitializeLicensing()
    End Sub

End Module
