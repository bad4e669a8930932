' Manages e-mail notifications: configuring them through a dialog, validating addresses and
' sending messages. ShowConfigureEmailDialog fills the setup dialog from the "Email.Notification"
' registry values and repeats until validation passes or the user cancels. On success it writes
' the values under HKLM and then calls MainForm.GetDeviceEmailProperties. SendNotificationEmail
' sends through System.Web.Mail using the addresses in mySysInfo.Email and logs each attempt with
' a running count. A separate path loads module fields from the settings file and uses
' EmailManager to report low free space as a percentage.
#Region "Imported Types"
Imports System.Net.Mail
Imports System.IO


#End Region

Module Notification

#Region "Structures"
    ''' <summary>
    ''' Flags lets values combine bitwise, so AfterFailedBackups Or IfLowFreeSpace is 10, and Never
    ''' (0) means no flags are set.
    ''' </summary>
    <Flags()> _
    Public Enum NotificationSettings
        Never = 0
        AfterEveryBackup = 1
        AfterFailedBackups = 2
        AfterSkippedBackups = 4
        IfLowFreeSpace = 8
    End Enum

    ''' <summary>
    ''' These Private fields are assigned only in LoadNotificationSettings. They feed the free-space
    ''' check and the free-space e-mail.
    ''' </summary>
    Private m_FromEmailAddress As String
    Private m_ToEmailAddress As String
    Private m_SmtpMailHost As String
    Private m_EmailSubject As String
    Private m_NotificationSettings As NotificationSettings
    Private m_LowFreeSpaceThreshold As Integer

#End Region


#Region "Constants"
    ''' <summary>
    ''' Key names for the settings file read by LoadNotificationSettings. They differ from the
    ''' registry value names that the dialog reads and writes.
    ''' </summary>
    Private Const FROM_EMAIL_ADDRESS As String = "NotificationSenderEmailAddress"
    Private Const TO_EMAIL_ADDRESS As String = "NotificationRecipientEmailAddress"
    Private Const SMTP_MAIL_HOST As String = "NotificationSmtpMailHost"
    Private Const EMAIL_SUBJECT As String = "NotificationEmailSubject"
    Private Const NOTIFICATION_SETTINGS As String = "NotificationSettings"
    Private Const LOW_FREE_SPACE_THRESHOLD As String = "NotificationLowFreeSpace"
#End Region

#Region "Properties"
    ''' <summary>
    ''' Set to True by LoadNotificationSettings.
    ''' </summary>
    Private NotificationSettingsLoaded As Boolean = False
#End Region

#Region "Methods"

#Region "Configuration Helper"
    ''' <summary>
    ''' Missing string keys load as "". The notification flags are stored as integer text, so "3"
    ''' becomes AfterEveryBackup Or AfterFailedBackups, and non-numeric text makes CInt throw. The
    ''' threshold defaults to 10 and is compared against a whole-number percentage of free space.
    ''' </summary>
    Private Sub LoadNotificationSettings()
        m_FromEmailAddress = GetSettingFile(FROM_EMAIL_ADDRESS, "")
        m_ToEmailAddress = GetSettingFile(TO_EMAIL_ADDRESS, "")
        m_SmtpMailHost = GetSettingFile(SMTP_MAIL_HOST, "")
        m_EmailSubject = GetSettingFile(EMAIL_SUBJECT, "")
        m_NotificationSettings = CInt(GetSettingFile(NOTIFICATION_SETTINGS, CStr(NotificationSettings.Never)))
        m_LowFreeSpaceThreshold = GetSettingFile(LOW_FREE_SPACE_THRESHOLD, 10)

        NotificationSettingsLoaded = True
    End Sub
#End Region

#Region "Setup"
    Public Sub ShowConfigureEmailDialog()
        Dim setupEmailDialog As New frmSetupEmailNotification

        ' The text boxes are prefilled only when the registry key exists. Otherwise they keep the
        ' dialog's initial text.
        If IsSwapRegistryValueExist("Email.Notification") Then
            setupEmailDialog.txtFromAddress.Text = GetSwapRegistryValue("Email.Notification", "From.Email.Address")
            setupEmailDialog.txtToAddress.Text = GetSwapRegistryValue("Email.Notification", "To.Email.Address")
            setupEmailDialog.txtSmtpMailHost.Text = GetSwapRegistryValue("Email.Notification", "SMPT.Mail.Host")
            setupEmailDialog.txtEmailSubject.Text = GetSwapRegistryValue("Email.Notification", "Email.Subject")
        End If

        ' The order of these items sets the indexes used below, from 0 for "Every 1 Hour" to 6 for
        ' "Weekly".
        setupEmailDialog.CBIntervals.Items.Clear()
        setupEmailDialog.CBIntervals.Items.Add("Every 1 Hour")
        setupEmailDialog.CBIntervals.Items.Add("Every 2 Hour")
        setupEmailDialog.CBIntervals.Items.Add("Every 4 Hour")
        setupEmailDialog.CBIntervals.Items.Add("Every 6 Hour")
        setupEmailDialog.CBIntervals.Items.Add("Every 12 Hour")
        setupEmailDialog.CBIntervals.Items.Add("Daily")
        setupEmailDialog.CBIntervals.Items.Add("Weekly")

        ' Stays 0 for "Once" or any unrecognised frequency, so the combo box then shows "Every 1
        ' Hour".
        Dim defineInterval As Integer

        If GetSwapRegistryValue("Email.Notification", "Email.Frequency") = "Once" Then

            setupEmailDialog.RBNotifiyOnce.Checked = True
        Else
            setupEmailDialog.RBNotifyIntervel.Checked = True
            Select Case GetSwapRegistryValue("Email.Notification", "Email.Frequency")
                Case "Every 1 Hour"
                    defineInterval = 0
                Case "Every 2 Hour"
                    defineInterval = 1
                Case "Every 4 Hour"
                    defineInterval = 2
                Case "Every 6 Hour"
                    defineInterval = 3
                Case "Every 12 Hour"
                    defineInterval = 4
                Case "Daily"
                    defineInterval = 5
                Case "Weekly"
                    defineInterval = 6
            End Select
        End If

        setupEmailDialog.CBIntervals.SelectedIndex = defineInterval

        ' Defaults to notifications disabled with both triggers off. Only an exact "NO" under
        ' Notify.Disabled enables them, and only an exact "YES" turns each trigger on.
        setupEmailDialog.chkDisableDisableNotification.Checked = True
        setupEmailDialog.chkNotifyAfterDriveFailure.Checked = False
        setupEmailDialog.chkNotifyIfRunningInSingleMode.Checked = False

        If GetSwapRegistryValue("Email.Notification", "Notify.Disabled") = "NO" Then
            setupEmailDialog.chkDisableDisableNotification.Checked = False
            If GetSwapRegistryValue("Email.Notification", "Notify.After.Drive.Failure") = "YES" Then
                setupEmailDialog.chkNotifyAfterDriveFailure.Checked = True
            End If

            If GetSwapRegistryValue("Email.Notification", "Notify.If.Running.Single.Mode") = "YES" Then
                setupEmailDialog.chkNotifyIfRunningInSingleMode.Checked = True
            End If

        End If

' Retry target: after a validation failure the same dialog instance is shown again, keeping what
' the user typed.
ShowDialog:
        Dim result As DialogResult = setupEmailDialog.ShowDialog(MainForm)

        If result = System.Windows.Forms.DialogResult.OK Then
            ' This message only carries the fields for validation and is never sent.
            Dim mailMsg As New System.Web.Mail.MailMessage
            Dim msgTitle As String
            Dim msgDetail As String

            mailMsg.To = setupEmailDialog.txtToAddress.Text
            mailMsg.From = setupEmailDialog.txtFromAddress.Text
            mailMsg.Subject = setupEmailDialog.txtEmailSubject.Text

            ' On failure, ValidateFields fills msgTitle and msgDetail through ByRef, and the user
            ' is asked to correct the fields.
            If (ValidateFields(mailMsg, setupEmailDialog.txtSmtpMailHost.Text, msgTitle, msgDetail) = False) Then
                EzbMsgBox(msgTitle + ControlChars.CrLf + msgDetail + ControlChars.CrLf, MessageBoxButtons.OK, _
                                "Field Validation Error")
                GoTo ShowDialog
            End If

            ' Settings are written only after validation passes, and the main form is called only
            ' after the write.
            SaveEmailSettingInTheRegistry(setupEmailDialog)

            MainForm.GetDeviceEmailProperties()

        End If

    End Sub

    ''' <summary>
    ''' The application's parent key must already exist. If it does not, OpenSubKey returns Nothing
    ''' and the CreateSubKey call throws NullReferenceException. Both writable opens need write
    ''' access to HKLM.
    ''' </summary>
    Private Sub SaveEmailSettingInTheRegistry(ByVal setupEmailForm As frmSetupEmailNotification)
        Dim hklmRegKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine
        Dim emailRegistryKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine

        If hklmRegKey.OpenSubKey("Software\DPS\DupliDisk-4\Email.Notification", False) Is Nothing Then
            hklmRegKey = hklmRegKey.OpenSubKey("Software\DPS\DupliDisk-4\", True)
            ' CreateSubKey returns an open key that is closed at once, since only the key's
            ' existence is needed here.
            hklmRegKey.CreateSubKey("Email.Notification").Close()
            hklmRegKey.Close()
        End If

        emailRegistryKey = emailRegistryKey.OpenSubKey("Software\DPS\DupliDisk-4\Email.Notification", True)

        emailRegistryKey.SetValue("From.Email.Address", setupEmailForm.txtFromAddress.Text)
        emailRegistryKey.SetValue("To.Email.Address", setupEmailForm.txtToAddress.Text)
        emailRegistryKey.SetValue("SMPT.Mail.Host", setupEmailForm.txtSmtpMailHost.Text)
        emailRegistryKey.SetValue("Email.Subject", setupEmailForm.txtEmailSubject.Text)
        emailRegistryKey.SetValue("Email.Configuration", "Valid")
        ' Every save resets both "Next.Notify" values to "Any Time".
        emailRegistryKey.SetValue("Next.Notify.After.Drive.Failure", "Any Time")
        emailRegistryKey.SetValue("Next.Notify.If.Running.Single.Mode", "Any Time")

        If setupEmailForm.RBNotifiyOnce.Checked = True Then
            emailRegistryKey.SetValue("Email.Frequency", "Once")
        Else
            ' Saves the combo text, which matches the strings in ShowConfigureEmailDialog's Select
            ' Case, so reopening the dialog restores the same index.
            emailRegistryKey.SetValue("Email.Frequency", setupEmailForm.CBIntervals.Text)
        End If

        If setupEmailForm.chkDisableDisableNotification.Checked = True Then
            emailRegistryKey.SetValue("Notify.Disabled", "YES")
        Else
            emailRegistryKey.SetValue("Notify.Disabled", "NO")
        End If

        If setupEmailForm.chkNotifyAfterDriveFailure.Checked = True Then
            emailRegistryKey.SetValue("Notify.After.Drive.Failure", "YES")
        Else
            emailRegistryKey.SetValue("Notify.After.Drive.Failure", "NO")
        End If

        If setupEmailForm.chkNotifyIfRunningInSingleMode.Checked = True Then
            emailRegistryKey.SetValue("Notify.If.Running.Single.Mode", "YES")
        Else
            emailRegistryKey.SetValue("Notify.If.Running.Single.Mode", "NO")
        End If
        emailRegistryKey.Close()


    End Sub

    ''' <summary>
    ''' The Static counter keeps its value across calls and numbers every attempt, including those
    ''' rejected by validation. For example, the third call logs "#3".
    ''' </summary>
    Public Sub SendNotificationEmail(ByVal Messege As String)
        Static countSendMail As Integer
        Dim mailMsg As New System.Web.Mail.MailMessage
        Dim strErrorTitle As String
        Dim strErrorMsg As String
        countSendMail = countSendMail + 1


        mailMsg.To = mySysInfo.Email.Toaddress
        mailMsg.From = mySysInfo.Email.FromAddress
        mailMsg.Subject = mySysInfo.Email.Subject
        mailMsg.Body = Messege
        mailMsg.BodyFormat = Web.Mail.MailFormat.Text

        ' SmtpServer is a shared property of SmtpMail, so it is set before validation and
        ' ValidateFields reads it back.
        Web.Mail.SmtpMail.SmtpServer = mySysInfo.Email.SmtpHost

        If ValidateFields(mailMsg, Web.Mail.SmtpMail.SmtpServer, strErrorTitle, strErrorMsg) = False Then
            WriteToLog("An error occurred while sending a notification e-mail message (#" & countSendMail & ") at " & Now() & ": " & strErrorTitle & ": " & strErrorMsg)
            Exit Sub
        End If

        ' Only HttpException is caught. The log records the message of the innermost exception in
        ' its InnerException chain.
        Try
            Web.Mail.SmtpMail.Send(mailMsg)
            WriteToLog("Sent a notification e-mail message (#" & countSendMail & ") to " & mySysInfo.Email.Toaddress & " at " & Now())
        Catch ex As Web.HttpException
            Dim lastError As System.Exception = ex
            While lastError.InnerException IsNot Nothing
                lastError = lastError.InnerException
            End While

            WriteToLog("An error occurred while sending a notification e-mail message (#" & countSendMail & ") to " & mySysInfo.Email.Toaddress & " at " & Now() & ": " & lastError.Message)

        End Try


    End Sub
    ''' <summary>
    ''' Checks the fields in a fixed order and returns False at the first failure: null objects,
    ''' then To, then From, then the host. The output messages are assigned only on failure. Subject
    ''' is checked only for Nothing, so an empty subject passes, and the host is checked only for
    ''' being non-empty.
    ''' </summary>
    Public Function ValidateFields(ByVal mailMsg As Web.Mail.MailMessage, ByVal smtpMailHost As String, ByRef out_errorMsg1 As String, ByRef out_errorMsg2 As String) As Boolean

        ' Validate the input string objects.
        If (mailMsg.To Is Nothing _
          OrElse mailMsg.From Is Nothing _
          OrElse mailMsg.Subject Is Nothing _
          OrElse smtpMailHost Is Nothing) Then
            out_errorMsg1 = "Invalid field objects!"
            out_errorMsg2 = ""
            Return False
        End If

        ' Validate To: field (must contain a string which roughly vaguely resembles an e-mail address)
        If (mailMsg.To = String.Empty) Then
            out_errorMsg1 = "Missing recipient address."
            out_errorMsg2 = "You must enter an e-mail address to send the message to."
            Return False

        ElseIf Not ValidateEmail(mailMsg.To) Then
            out_errorMsg1 = "Invalid recipient address."
            out_errorMsg2 = "Make sure you have entered a valid e-mail address in the 'To:' field."
            Return False

        End If


        ' Validate From: field (must contain a string which roughly vaguely resembles your e-mail address)
        If (mailMsg.From = String.Empty) Then
            out_errorMsg1 = "Missing sender address."
            out_errorMsg2 = "You must enter an e-mail address in the 'From' field."
            Return False

        ElseIf Not ValidateEmail(mailMsg.From) Then
            out_errorMsg1 = "Invalid sender address."
            out_errorMsg2 = "Make sure you have entered a valid e-mail address in the 'From:' field."
            Return False

        End If


        ' Validate Smtp Mail Host field (must contain a valid server name or IP hostname address)
        If (smtpMailHost = String.Empty) Then
            out_errorMsg1 = "Missing SMTP server."
            out_errorMsg2 = "You must enter the URL or IP address of the SMTP mail host which will deliver the message."

            Return False
        End If

        Return True

    End Function

    Private Function ValidateEmail(ByVal email_string As String) As Boolean
        Dim atPos As Integer
        Dim dotPos As Integer

        ' Make sure there is at least one at (@) sign, and one dot (.) after the at (@) sign.
        atPos = email_string.IndexOf("@")
        If atPos > -1 Then
            dotPos = email_string.IndexOf(".", atPos)
            If dotPos > -1 Then
                Return True
            End If
        End If

        Return False
    End Function
#End Region

#Region "Checking Methods"

    ''' <summary>
    ''' Written by IsFreeSpaceBelowThreshold only when it returns True, and read when the free-space
    ''' message is built.
    ''' </summary>
    Private SavedFreeSpacePercent As Integer

    ''' <summary>
    ''' Returns True when the whole-number percentage of free space is at or below
    ''' m_LowFreeSpaceThreshold. Any exception returns False, and reaching the end with no Return
    ''' also yields the default False.
    ''' </summary>
    Private Function IsFreeSpaceBelowThreshold() As Boolean
        Dim DriveToCheck As String
        Dim disk As DriveInfo
        Dim bytesFree As Long
        Dim percentageFree As Long
        Dim bytesTotal As Long

        Try
            If DriveToCheck <> "" Then
                disk = New DriveInfo(DriveToCheck)

                bytesFree = disk.AvailableFreeSpace
                bytesTotal = disk.TotalSize

                ' "/" produces a Double, which is rounded when stored in a Long. For example, 8 GB
                ' free of 100 GB gives 8, which is at or below the default 10 and so returns True.
                percentageFree = (bytesFree * 100) / bytesTotal
                If percentageFree <= m_LowFreeSpaceThreshold Then
                    SavedFreeSpacePercent = percentageFree
                    Return True
                Else
                    Return False
                End If
            End If

        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Sends through EmailManager on port 25 with a fixed prefix on the subject. Only SmtpException
    ''' is caught and logged, so other exceptions reach the caller.
    ''' </summary>
    Private Sub SendFreeSpaceBelowThresholdNotification()

        Dim config As EmailConfiguration

        Dim messageFormat As String
        Dim emailMessage As String
        Dim emailBackup As EmailManager

        messageFormat = "Drive {0} has only {1}% free space remaining."

        emailBackup = New EmailManager

        config.FromEmailAddress = m_FromEmailAddress
        config.ToEmailAddress = m_ToEmailAddress
        config.SmtpMailHost = m_SmtpMailHost
        config.SmtpPort = 25

        Dim emailSubject As String = "[EzBackup Notification] - " & m_EmailSubject
        Dim driveName As String
        ' Uses the percentage saved by the last check that returned True.
        Dim percentageFreeSpace As String = SavedFreeSpacePercent.ToString
        ' With SavedFreeSpacePercent at 7, the text ends "has only 7% free space remaining."
        emailMessage = String.Format(messageFormat, driveName, percentageFreeSpace)

        Try
            emailBackup.SendEmail(emailSubject, emailMessage, config, "")
            WriteToLog("Sent a notification e-mail (""" & emailMessage & """) to " & m_ToEmailAddress & " at " & DateAndTime.Now)
        Catch ex As Net.Mail.SmtpException
            WriteToLog("Error sending a notification e-mail to " & m_ToEmailAddress & " at " & DateAndTime.Now & ": " & ex.Message)
        End Try
    End Sub
#End Region

#End Region

End Module
