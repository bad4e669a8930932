''' <summary>
''' Settings form for e-mail notification. Its test button builds a System.Web.Mail message from the
''' text boxes, checks it with ValidateFields and sends it through the typed SMTP host. Progress
''' goes to a nested status window, and every outcome is shown in a message box and written with
''' WriteToLog. On both paths the status window stays open for about three seconds before it closes.
''' The checkbox and radio handlers only enable, disable or show the notification options. The
''' nested frmTestEmailStatus grows a label line by line and pumps messages, so each step appears
''' while this handler still holds the UI thread.
''' </summary>
Public Class frmSetupEmailNotification

    Private Sub btnTestEmail_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTestEmail.Click
        Dim estr, elng As String

        Dim new_mail_msg As New System.Web.Mail.MailMessage
        Dim status_window As New frmTestEmailStatus
        ' Static, so the count lasts across clicks on this form and each log entry gets a running
        ' number: the first test logs #1, the second #2.
        Static MsgCount As Integer
        MsgCount += 1

        ' Setting Owner before Show keeps the status window above this form while the test runs.
        status_window.Owner = Me
        status_window.Show()
        status_window.AppendText("Retrieving mail settings...  ")

        new_mail_msg.To = txtToAddress.Text
        new_mail_msg.From = txtFromAddress.Text
        new_mail_msg.Subject = txtEmailSubject.Text

        ' If ValidateFields returns False, the two strings passed to it are reported, and control
        ' skips the send and falls through to the pause at WaitAndClose.
        If ValidateFields(new_mail_msg, txtSmtpMailHost.Text, estr, elng) = False Then
            EzbMsgBox("An error occurred while sending a test message: " & estr & vbCrLf & elng & vbCrLf, MessageBoxButtons.OK, Nothing)
            status_window.AppendText("Error" & vbCrLf)
            WriteToLog("An error occurred while sending a test message (#" & MsgCount & ") at " & Now & ": " & estr & ": " & elng)
        Else
            ' create the subject line of the message for test mode
            If txtEmailSubject.Text = "" Then
                new_mail_msg.Subject = "[DupliDisk-4 - e-mail notification test message]"
            Else
                ' A blank subject sends the bracketed tag alone; otherwise the typed text follows
                ' " - ", so "Disk" gives the tag, then " - Disk".
                new_mail_msg.Subject = "[DupliDisk-4 - e-mail notification test message] - " & txtEmailSubject.Text
            End If

            new_mail_msg.Body = "This e-mail message was sent from DupliDisk-4 to test the settings for e-mail notification."
            new_mail_msg.BodyFormat = Web.Mail.MailFormat.Text

            status_window.AppendText("Complete" & vbCrLf)

            Try
                ' SmtpServer is a shared property, so this host stays set for any later
                ' SmtpMail.Send in the process.
                System.Web.Mail.SmtpMail.SmtpServer = txtSmtpMailHost.Text
                status_window.AppendText("Connecting to mail server (" & System.Web.Mail.SmtpMail.SmtpServer & ")...  ")
                System.Web.Mail.SmtpMail.Send(new_mail_msg)
            Catch mail_exception As Web.HttpException
                Dim ex As Exception = mail_exception

                ' Walks to the innermost exception so that its message, rather than the outer
                ' wrapper's, is shown and logged.
                Do Until ex.InnerException Is Nothing
                    ex = ex.InnerException
                Loop

                EzbMsgBox("An error occurred while sending a test message: " & ex.Message & vbCrLf, MessageBoxButtons.OK, Nothing)
                status_window.AppendText("Error" & vbCrLf)
                WriteToLog("An error occurred while sending a test message (#" & MsgCount & ") at " & Now & ": " & ex.Message)
                ' Skips the success messages and log entry, but still reaches the pause and the
                ' Close call.
                GoTo WaitAndClose
            End Try
            status_window.AppendText("Complete" & vbCrLf)
            status_window.AppendText("Sending test message...  ")

            status_window.AppendText("Complete" & vbCrLf)

            WriteToLog("Successfully sent test message (#" & MsgCount & ") at " & Now)
        End If

WaitAndClose:
        Dim pause As Integer = 3
        Dim timetowaituntil As DateTime = Now.AddSeconds(pause)
        ' Busy wait with DoEvents keeps both windows responsive and leaves the result visible for
        ' three seconds.
        Do While Now < timetowaituntil

            System.Windows.Forms.Application.DoEvents()

        Loop

        status_window.Close()
    End Sub

    Private Sub frmSetupEmailNotification_HelpButtonClicked(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.HelpButtonClicked

    End Sub

    Private Sub chkDisableDisableNotification_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkDisableDisableNotification.CheckedChanged
        ' Checking forces both notify boxes on and locks every option; unchecking re-enables them
        ' but leaves the boxes checked.
        If chkDisableDisableNotification.Checked = True Then
            chkNotifyAfterDriveFailure.Checked = True
            chkNotifyAfterDriveFailure.Enabled = False
            chkNotifyIfRunningInSingleMode.Checked = True
            chkNotifyIfRunningInSingleMode.Enabled = False
            RBNotifiyOnce.Enabled = False
            RBNotifyIntervel.Enabled = False
            CBIntervals.Enabled = False
        Else
            chkNotifyAfterDriveFailure.Enabled = True
            chkNotifyIfRunningInSingleMode.Enabled = True
            RBNotifiyOnce.Enabled = True
            RBNotifyIntervel.Enabled = True
            CBIntervals.Enabled = True
        End If

    End Sub


    Private Sub RBNotifyIntervel_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RBNotifyIntervel.CheckedChanged
        ' The interval list is visible only while the interval option is selected.
        CBIntervals.Visible = RBNotifyIntervel.Checked
    End Sub

    Public Class frmTestEmailStatus
        Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

        Public Sub New()
            MyBase.New()

            'This call is required by the Windows Form Designer.
            InitializeComponent()
        End Sub

        'Form overrides dispose to clean up the component list.
        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
            MyBase.Dispose(disposing)
        End Sub

        'Required by the Windows Form Designer
        Private components As System.ComponentModel.IContainer

        'NOTE: The following procedure is required by the Windows Form Designer
        'It can be modified using the Windows Form Designer.  
        'Do not modify it using the code editor.
        Friend WithEvents lblStatusMessage As System.Windows.Forms.Label
        <System.Diagnostics.DebuggerStepThrough()> _
        Private Sub InitializeComponent()
            Me.components = New System.ComponentModel.Container
            Me.lblStatusMessage = New System.Windows.Forms.Label
            Me.SuspendLayout()
            '
            'lblStatusMessage
            '
            Me.lblStatusMessage.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
            Me.lblStatusMessage.Location = New System.Drawing.Point(4, 4)
            Me.lblStatusMessage.Name = "lblStatusMessage"
            Me.lblStatusMessage.Size = New System.Drawing.Size(376, 88)
            Me.lblStatusMessage.TabIndex = 1
            Me.lblStatusMessage.TextAlign = System.Drawing.ContentAlignment.TopLeft
            '
            'frmTestEmailStatus
            '
            Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
            Me.ClientSize = New System.Drawing.Size(384, 96)
            Me.Controls.Add(Me.lblStatusMessage)
            Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
            Me.MaximizeBox = False
            Me.MinimizeBox = False
            Me.Name = "frmTestEmailStatus"
            Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
            Me.ShowInTaskbar = False
            Me.Text = "Test Email Notification Settings"
            Me.ResumeLayout(False)

        End Sub

#End Region

        Public Overrides Sub Refresh()
            ' Processing pending messages first lets the label repaint even though the caller
            ' blocks the UI thread during the send.
            System.Windows.Forms.Application.DoEvents()
            MyBase.Refresh()
        End Sub

        ''' <summary>
        ''' Text accumulates on the label; callers add vbCrLf themselves to end a line, as in
        ''' "Error" plus vbCrLf.
        ''' </summary>
        Public Sub AppendText(ByVal new_text As String)
            With lblStatusMessage
                .Text += new_text
            End With
            Me.Refresh()
        End Sub

    End Class

End Class
