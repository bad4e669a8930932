' E-mail notification: what Edit > Email Notification saves is read back by the program,
' the unit timer's check mails a local SMTP server once per interval; the due-time rule and the
' address checks.
Public Class EmailNotificationTests

    Private Const NOTIFICATION_KEY As String = "Software\DPS\DupliDisk-4\Email.Notification"

    Public Sub New()
        TestApp.Start()
    End Sub

    ' Debian's python3 (3.11, with smtpd) as an SMTP server on the port that the program's mailer
    ' uses (25), on a loopback address of this run's own; it prints each message that it receives.
    Private Shared ReadOnly SmtpHost As String = "127.0.0." & (2 + Process.GetCurrentProcess.Id Mod 250)

    ' Opens the dialog as Edit > Email Notification does (the menu also shows the help text, which
    ' is read from beside the test runner here) and, once it is up, does what the user does in it
    ' and presses OK. Shown again (the values were refused), it is cancelled.
    Private Shared Sub ConfigureEmail(ByVal user As Action(Of frmSetupEmailNotification))
        Dim fill As New System.Windows.Forms.Timer With {.Interval = 200}
        Dim answered As Boolean = False
        AddHandler fill.Tick, Sub()
                                  Dim dlg = System.Windows.Forms.Application.OpenForms.OfType(Of frmSetupEmailNotification).FirstOrDefault()
                                  If dlg Is Nothing OrElse Not dlg.Visible Then Return
                                  If answered Then
                                      dlg.btnCancel.PerformClick()
                                  Else
                                      answered = True
                                      user(dlg)
                                      dlg.btnOK.PerformClick()
                                  End If
                              End Sub
        fill.Start()
        ShowConfigureEmailDialog()
        fill.Dispose()
    End Sub

    <Fact>
    Public Sub SavedSettingsAreReadBackAndSingleModeIsMailedOncePerInterval()
        Dim raid As Integer = Units.Of("Raid-1")
        Dim received As New System.Text.StringBuilder
        Dim sink As Process = TestApp.StartServer("/usr/bin/python3", "-u -m smtpd -n -c DebuggingServer " & SmtpHost & ":25", SmtpHost, 25, 5, received)
        Dim shown As String = Nothing
        Try
            ConfigureEmail(Sub(dlg)
                               dlg.txtToAddress.Text = "admin@example.com"
                               dlg.txtFromAddress.Text = "raid@example.com"
                               dlg.txtSmtpMailHost.Text = SmtpHost
                               dlg.txtEmailSubject.Text = "Unit alert"
                               dlg.chkDisableDisableNotification.Checked = False
                               dlg.chkNotifyAfterDriveFailure.Checked = False
                               dlg.chkNotifyIfRunningInSingleMode.Checked = True
                               dlg.RBNotifyIntervel.Checked = True
                               dlg.CBIntervals.SelectedIndex = 0
                           End Sub)

            ' The unit runs in single mode for two timer checks: one mail.
            mySysInfo.Devices(raid).DupliInfo.RaidArray.Mirror = False
            TestApp.Main.ShouldWeSendAnyEmailNotification(raid)
            TestApp.Main.ShouldWeSendAnyEmailNotification(raid)
        Finally
            mySysInfo.Devices(raid).DupliInfo.RaidArray.Mirror = True
            If Not sink.HasExited Then sink.Kill()
            sink.WaitForExit()
            ' Reopened, the dialog shows what was saved; notification is switched off again.
            ConfigureEmail(Sub(dlg)
                               shown = dlg.txtSmtpMailHost.Text & " " & dlg.CBIntervals.Text
                               dlg.chkDisableDisableNotification.Checked = True
                           End Sub)
        End Try

        Dim mails As String = received.ToString()
        Assert.Contains("To: <admin@example.com>", mails)
        Assert.Contains("Subject: Unit alert", mails)
        Assert.Single(System.Text.RegularExpressions.Regex.Matches(mails, mySysInfo.Devices(raid).DupliInfo.Serial_Number & "\(" & raid & "\) is running in single mode"))
        Assert.Equal(SmtpHost & " Every 1 Hour", shown)
    End Sub

    <Theory>
    <InlineData("Any Time", True)>
    <InlineData("Done", False)>
    <InlineData("-90", True)>
    <InlineData("+60", False)>
    Public Sub NextNotifyTimeDecidesWhetherAMailIsDue(ByVal stored As String, ByVal due As Boolean)
        ' A number is a next time that many minutes from now: one that passed while no timer check
        ' came is due, one still ahead is not.
        If IsNumeric(stored) Then stored = FormatDateTime(Now.AddMinutes(CDbl(stored)))
        Microsoft.Win32.Registry.LocalMachine.CreateSubKey(NOTIFICATION_KEY).SetValue("Next.Notify.After.Drive.Failure", stored)
        mySysInfo.Email.ReportFailure = "YES"

        Assert.Equal(due, TestApp.Main.IsThatTimeToSendEmail("Failure"))
    End Sub

    ' Weekly: once a mail has gone, the next one is due a week on, with no box shown.
    <Fact>
    Public Sub AWeeklyNotificationIsNextDueAWeekOnWithoutABox()
        Microsoft.Win32.Registry.LocalMachine.CreateSubKey(NOTIFICATION_KEY).SetValue("Next.Notify.After.Drive.Failure", "Any Time")
        mySysInfo.Email.Frequency = "Weekly"

        Dim shown As String = TestApp.AnswerMessageBox(System.Windows.Forms.DialogResult.OK, Sub() TestApp.Main.RegisterNextEmailTime("Failure"))

        Assert.Null(shown)
        Assert.True(CDate(Microsoft.Win32.Registry.LocalMachine.OpenSubKey(NOTIFICATION_KEY).GetValue("Next.Notify.After.Drive.Failure")) > Now.AddDays(6))
    End Sub

    <Fact>
    Public Sub NoMailIsDueForANotificationTheUserDidNotChoose()
        Microsoft.Win32.Registry.LocalMachine.CreateSubKey(NOTIFICATION_KEY).SetValue("Next.Notify.If.Running.Single.Mode", "Any Time")
        mySysInfo.Email.ReportSingleMode = "NO"

        Assert.False(TestApp.Main.IsThatTimeToSendEmail("Single"))
    End Sub

    <Theory>
    <InlineData("", "raid@example.com", "Missing recipient address.")>
    <InlineData("admin@example.com", "raid-example.com", "Invalid sender address.")>
    Public Sub EmptyOrMalformedAddressIsRefused(ByVal toAddress As String, ByVal fromAddress As String, ByVal refusal As String)
        Dim msg As New System.Web.Mail.MailMessage
        msg.To = toAddress
        msg.From = fromAddress
        msg.Subject = ""
        Dim title As String = Nothing
        Dim detail As String = Nothing

        Assert.False(ValidateFields(msg, "127.0.0.1", title, detail))
        Assert.Equal(refusal, title)
    End Sub

End Class
