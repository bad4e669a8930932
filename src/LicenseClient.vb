Imports Microsoft.Win32

''' <summary>
''' What each licensing scheme module (SoftwareKey, eSellerate, SoftwarePassport) keeps: the trial
''' that starts on the first check and runs TRIAL_PERIOD_DAYS days from the start date stored in
''' the registry, and the licence code of an activation that the licence server accepted.
''' A code is only ever taken from the licence server's answer; nothing here makes or checks one.
''' The licence server is an outside service; its stand-in (stubs/LicenseServer.vb) always refuses,
''' so the program stays in its trial.
''' </summary>
Friend Class LicenseClient

    Private Const LICENSING_SUBKEY As String = "Software\DPS\DupliDisk-4\Licensing"
    Private Const TRIAL_START_DATE As String = ".Trial.Start.Date"
    Private Const TRIAL_PERIOD_DAYS As Integer = 30

    Private ReadOnly _Scheme As String
    Private _LicenseCode As String = ""
    Private _ActivationDate As Date

    Public Sub New(ByVal scheme As String)
        _Scheme = scheme
    End Sub

    ''' <summary>
    ''' Starts the trial when it has not started yet.
    ''' </summary>
    Public Sub Initialize()
        WriteToLog(_Scheme & " licensing: " & IIf(IsInTrialMode, "trial, " & TrialPeriodDaysLeft & " day(s) left", "activated").ToString)
    End Sub

    Public ReadOnly Property IsInTrialMode() As Boolean
        Get
            Return _LicenseCode = ""
        End Get
    End Property

    Public ReadOnly Property IsTrialPeriodExpired() As Boolean
        Get
            Return IsInTrialMode AndAlso TrialPeriodDaysLeft <= 0
        End Get
    End Property

    ''' <summary>
    ''' Whole days from today to the end of the trial, 0 once it has ended.
    ''' </summary>
    Public ReadOnly Property TrialPeriodDaysLeft() As Integer
        Get
            Dim daysUsed As Integer = CInt(Today.Subtract(TrialStartDate.Date).TotalDays)
            Return Math.Max(0, Math.Min(TRIAL_PERIOD_DAYS, TRIAL_PERIOD_DAYS - daysUsed))
        End Get
    End Property

    Public ReadOnly Property ActivationDate() As Date
        Get
            Return _ActivationDate
        End Get
    End Property

    Public ReadOnly Property LicenseCode() As String
        Get
            Return _LicenseCode
        End Get
    End Property

    ''' <summary>
    ''' The stored start date, written (as now) on the first read. A start that cannot be read
    ''' back or stored is taken as Date.MinValue, that is a trial that has ended.
    ''' </summary>
    Private ReadOnly Property TrialStartDate() As Date
        Get
            Dim valueName As String = _Scheme & TRIAL_START_DATE
            Dim startDate As Date
            Dim key As RegistryKey = Nothing
            Try
                key = Registry.LocalMachine.CreateSubKey(LICENSING_SUBKEY)
                Dim stored As Object = key.GetValue(valueName)
                If stored Is Nothing Then
                    startDate = Now
                    key.SetValue(valueName, startDate.ToString("o", Globalization.CultureInfo.InvariantCulture))
                    Return startDate
                End If
                If Date.TryParse(CStr(stored), Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.RoundtripKind, startDate) Then
                    Return startDate
                End If
                WriteToLog(_Scheme & " licensing: unreadable trial start date '" & CStr(stored) & "'")
            Catch ex As Exception
                WriteToLog(_Scheme & " licensing: error reading the trial start date: " & ex.Message)
            Finally
                If key IsNot Nothing Then key.Close()
            End Try
            Return Date.MinValue
        End Get
    End Property

    ''' <summary>
    ''' Purchasing is done at the licence server's store, which then activates the bought code.
    ''' </summary>
    Public Function ShowPurchaseLicenseDlg(ByVal parentWnd As IWin32Window) As ReturnCodes
        Dim licenseCode As String = InputBox("Enter the license code you purchased for " & FeatureSets.AppName & ":", "Purchase License")
        If licenseCode.Trim = "" Then Return ReturnCodes.FAILURE
        Return Activate(licenseCode.Trim)
    End Function

    Public Function ShowEnterLicenseDlg(ByVal parentWnd As IWin32Window) As ReturnCodes
        Dim licenseCode As String = InputBox("Enter your license code:", "License Activation")
        If licenseCode.Trim = "" Then Return ReturnCodes.FAILURE
        Return Activate(licenseCode.Trim)
    End Function

    ''' <summary>
    ''' Activation without a connection: the licence server gives an unlock code for the licence
    ''' code, which is typed in here.
    ''' </summary>
    Public Function ShowManualActivationDlg(ByVal parentWnd As IWin32Window) As ReturnCodes
        Dim licenseCode As String = InputBox("Enter your license code:", "Manual Activation")
        If licenseCode.Trim = "" Then Return ReturnCodes.FAILURE
        Dim unlockCode As String = InputBox("Enter the unlock code you were given for this license code:", "Manual Activation")
        If unlockCode.Trim = "" Then Return ReturnCodes.FAILURE

        If Not LicenseServer.RequestUnlock(licenseCode.Trim, unlockCode.Trim) Then
            WriteToLog(_Scheme & " licensing: unlock code refused at " & Now)
            EzbMsgBox(AppResources.Messages.LicenseCouldNotVerify, frmEzbMsgBox.EzbMsgBoxButtons.OK, "Manual Activation")
            Return ReturnCodes.FAILURE
        End If
        Return Accept(licenseCode.Trim)
    End Function

    Private Function Activate(ByVal licenseCode As String) As ReturnCodes
        If Not LicenseServer.RequestActivation(licenseCode) Then
            WriteToLog(_Scheme & " licensing: activation refused at " & Now)
            EzbMsgBox(AppResources.Messages.LicenseCouldNotVerify, frmEzbMsgBox.EzbMsgBoxButtons.OK, "License Activation")
            Return ReturnCodes.FAILURE
        End If
        Return Accept(licenseCode)
    End Function

    Private Function Accept(ByVal licenseCode As String) As ReturnCodes
        _LicenseCode = licenseCode
        _ActivationDate = Now
        WriteToLog(_Scheme & " licensing: activated at " & _ActivationDate)
        EzbMsgBox(AppResources.Messages.LicenseActivated, frmEzbMsgBox.EzbMsgBoxButtons.OK, "License Activation")
        Return ReturnCodes.SUCCESS
    End Function

End Class
