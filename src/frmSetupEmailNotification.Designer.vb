<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSetupEmailNotification
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents txtToAddress As System.Windows.Forms.TextBox
    Friend WithEvents lblToAddress As System.Windows.Forms.Label
    Friend WithEvents lblFromAddress As System.Windows.Forms.Label
    Friend WithEvents txtFromAddress As System.Windows.Forms.TextBox
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Me.btnOK = New System.Windows.Forms.Button
		Me.btnCancel = New System.Windows.Forms.Button
		Me.txtToAddress = New System.Windows.Forms.TextBox
		Me.lblToAddress = New System.Windows.Forms.Label
		Me.lblFromAddress = New System.Windows.Forms.Label
		Me.txtFromAddress = New System.Windows.Forms.TextBox
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me.txtSmtpMailHost = New System.Windows.Forms.TextBox
		Me.txtEmailSubject = New System.Windows.Forms.TextBox
		Me.btnTestEmail = New System.Windows.Forms.Button
		Me.lblSmtpMailHost = New System.Windows.Forms.Label
		Me.lblSubject = New System.Windows.Forms.Label
		Me.grpSettings = New System.Windows.Forms.GroupBox
		Me.CBIntervals = New System.Windows.Forms.ComboBox
		Me.RBNotifyIntervel = New System.Windows.Forms.RadioButton
		Me.RBNotifiyOnce = New System.Windows.Forms.RadioButton
		Me.chkNotifyIfRunningInSingleMode = New System.Windows.Forms.CheckBox
		Me.chkNotifyAfterDriveFailure = New System.Windows.Forms.CheckBox
		Me.chkDisableDisableNotification = New System.Windows.Forms.CheckBox
		Me.grpSettings.SuspendLayout()
		Me.SuspendLayout()
		'
		'btnOK
		'
		Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
		Me.btnOK.Location = New System.Drawing.Point(168, 365)
		Me.btnOK.Name = "btnOK"
		Me.btnOK.Size = New System.Drawing.Size(80, 24)
		Me.btnOK.TabIndex = 0
		Me.btnOK.Text = "OK"
		'
		'btnCancel
		'
		Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.btnCancel.Location = New System.Drawing.Point(256, 365)
		Me.btnCancel.Name = "btnCancel"
		Me.btnCancel.Size = New System.Drawing.Size(80, 24)
		Me.btnCancel.TabIndex = 1
		Me.btnCancel.Text = "Cancel"
		'
		'txtToAddress
		'
		Me.txtToAddress.Location = New System.Drawing.Point(88, 24)
		Me.txtToAddress.Name = "txtToAddress"
		Me.txtToAddress.Size = New System.Drawing.Size(200, 20)
		Me.txtToAddress.TabIndex = 3
		Me.ToolTip1.SetToolTip(Me.txtToAddress, "E-mail address(es) to send the notification to. Multiple addresses should be sepa" & _
				"rated by semi-colons [;] e.g. backup_admin@mail.example")
		'
		'lblToAddress
		'
		Me.lblToAddress.Location = New System.Drawing.Point(16, 24)
		Me.lblToAddress.Name = "lblToAddress"
		Me.lblToAddress.Size = New System.Drawing.Size(32, 24)
		Me.lblToAddress.TabIndex = 2
		Me.lblToAddress.Text = "To:"
		Me.lblToAddress.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'lblFromAddress
		'
		Me.lblFromAddress.Location = New System.Drawing.Point(16, 56)
		Me.lblFromAddress.Name = "lblFromAddress"
		Me.lblFromAddress.Size = New System.Drawing.Size(40, 24)
		Me.lblFromAddress.TabIndex = 4
		Me.lblFromAddress.Text = "From:"
		Me.lblFromAddress.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'txtFromAddress
		'
		Me.txtFromAddress.Location = New System.Drawing.Point(88, 56)
		Me.txtFromAddress.Name = "txtFromAddress"
		Me.txtFromAddress.Size = New System.Drawing.Size(200, 20)
		Me.txtFromAddress.TabIndex = 5
		Me.ToolTip1.SetToolTip(Me.txtFromAddress, "E-mail address the notification appears to be sent from e.g. notifier@mail" & _
				".example")
		'
		'txtSmtpMailHost
		'
		Me.txtSmtpMailHost.Location = New System.Drawing.Point(88, 88)
		Me.txtSmtpMailHost.Name = "txtSmtpMailHost"
		Me.txtSmtpMailHost.Size = New System.Drawing.Size(160, 20)
		Me.txtSmtpMailHost.TabIndex = 7
		Me.ToolTip1.SetToolTip(Me.txtSmtpMailHost, "The name of the SMTP mail server that will send out the notifications e.g. smtp.ma" & _
				"il.example")
		'
		'txtEmailSubject
		'
		Me.txtEmailSubject.Location = New System.Drawing.Point(88, 120)
		Me.txtEmailSubject.Name = "txtEmailSubject"
		Me.txtEmailSubject.Size = New System.Drawing.Size(240, 20)
		Me.txtEmailSubject.TabIndex = 9
		Me.ToolTip1.SetToolTip(Me.txtEmailSubject, "An optional e-mail subject line for the notifications e.g Message from PC1")
		'
		'btnTestEmail
		'
		Me.btnTestEmail.Location = New System.Drawing.Point(88, 160)
		Me.btnTestEmail.Name = "btnTestEmail"
		Me.btnTestEmail.Size = New System.Drawing.Size(152, 32)
		Me.btnTestEmail.TabIndex = 10
		Me.btnTestEmail.Text = "Send a Test Message"
		Me.ToolTip1.SetToolTip(Me.btnTestEmail, "Sends a test message using the provided information")
		'
		'lblSmtpMailHost
		'
		Me.lblSmtpMailHost.Location = New System.Drawing.Point(16, 88)
		Me.lblSmtpMailHost.Name = "lblSmtpMailHost"
		Me.lblSmtpMailHost.Size = New System.Drawing.Size(72, 24)
		Me.lblSmtpMailHost.TabIndex = 6
		Me.lblSmtpMailHost.Text = "SMTP Host:"
		Me.lblSmtpMailHost.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'lblSubject
		'
		Me.lblSubject.Location = New System.Drawing.Point(16, 120)
		Me.lblSubject.Name = "lblSubject"
		Me.lblSubject.Size = New System.Drawing.Size(48, 24)
		Me.lblSubject.TabIndex = 8
		Me.lblSubject.Text = "Subject:"
		Me.lblSubject.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'grpSettings
		'
		Me.grpSettings.Controls.Add(Me.CBIntervals)
		Me.grpSettings.Controls.Add(Me.RBNotifyIntervel)
		Me.grpSettings.Controls.Add(Me.RBNotifiyOnce)
		Me.grpSettings.Controls.Add(Me.chkNotifyIfRunningInSingleMode)
		Me.grpSettings.Controls.Add(Me.chkNotifyAfterDriveFailure)
		Me.grpSettings.Controls.Add(Me.chkDisableDisableNotification)
		Me.grpSettings.Location = New System.Drawing.Point(16, 208)
		Me.grpSettings.Name = "grpSettings"
		Me.grpSettings.Size = New System.Drawing.Size(300, 151)
		Me.grpSettings.TabIndex = 11
		Me.grpSettings.TabStop = False
		Me.grpSettings.Text = "Notification Settings"
		'
		'CBIntervals
		'
		Me.CBIntervals.FormattingEnabled = True
		Me.CBIntervals.Location = New System.Drawing.Point(130, 121)
		Me.CBIntervals.Name = "CBIntervals"
		Me.CBIntervals.Size = New System.Drawing.Size(106, 21)
		Me.CBIntervals.TabIndex = 8
		'
		'RBNotifyIntervel
		'
		Me.RBNotifyIntervel.AutoSize = True
		Me.RBNotifyIntervel.Location = New System.Drawing.Point(17, 122)
		Me.RBNotifyIntervel.Name = "RBNotifyIntervel"
		Me.RBNotifyIntervel.Size = New System.Drawing.Size(107, 17)
		Me.RBNotifyIntervel.TabIndex = 7
		Me.RBNotifyIntervel.TabStop = True
		Me.RBNotifyIntervel.Text = "Notify at Intervals"
		Me.RBNotifyIntervel.UseVisualStyleBackColor = True
		'
		'RBNotifiyOnce
		'
		Me.RBNotifiyOnce.AutoSize = True
		Me.RBNotifiyOnce.Location = New System.Drawing.Point(17, 99)
		Me.RBNotifiyOnce.Name = "RBNotifiyOnce"
		Me.RBNotifiyOnce.Size = New System.Drawing.Size(125, 17)
		Me.RBNotifiyOnce.TabIndex = 6
		Me.RBNotifiyOnce.TabStop = True
		Me.RBNotifiyOnce.Text = "Send Only One Email"
		Me.RBNotifiyOnce.UseVisualStyleBackColor = True
		'
		'chkNotifyIfRunningInSingleMode
		'
		Me.chkNotifyIfRunningInSingleMode.AutoSize = True
		Me.chkNotifyIfRunningInSingleMode.Location = New System.Drawing.Point(39, 69)
		Me.chkNotifyIfRunningInSingleMode.Name = "chkNotifyIfRunningInSingleMode"
		Me.chkNotifyIfRunningInSingleMode.Size = New System.Drawing.Size(139, 17)
		Me.chkNotifyIfRunningInSingleMode.TabIndex = 2
		Me.chkNotifyIfRunningInSingleMode.Text = "Running in Single Mode"
		Me.chkNotifyIfRunningInSingleMode.UseVisualStyleBackColor = True
		'
		'chkNotifyAfterDriveFailure
		'
		Me.chkNotifyAfterDriveFailure.AutoSize = True
		Me.chkNotifyAfterDriveFailure.Location = New System.Drawing.Point(39, 51)
		Me.chkNotifyAfterDriveFailure.Name = "chkNotifyAfterDriveFailure"
		Me.chkNotifyAfterDriveFailure.Size = New System.Drawing.Size(110, 17)
		Me.chkNotifyAfterDriveFailure.TabIndex = 1
		Me.chkNotifyAfterDriveFailure.Text = "After Drive Failure"
		Me.chkNotifyAfterDriveFailure.UseVisualStyleBackColor = True
		'
		'chkDisableDisableNotification
		'
		Me.chkDisableDisableNotification.AutoSize = True
		Me.chkDisableDisableNotification.Location = New System.Drawing.Point(17, 28)
		Me.chkDisableDisableNotification.Name = "chkDisableDisableNotification"
		Me.chkDisableDisableNotification.Size = New System.Drawing.Size(117, 17)
		Me.chkDisableDisableNotification.TabIndex = 0
		Me.chkDisableDisableNotification.Text = "Disable Notification"
		Me.chkDisableDisableNotification.UseVisualStyleBackColor = True
		'
		'frmSetupEmailNotification
		'
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
		Me.ClientSize = New System.Drawing.Size(346, 403)
		Me.Controls.Add(Me.btnTestEmail)
		Me.Controls.Add(Me.grpSettings)
		Me.Controls.Add(Me.lblSubject)
		Me.Controls.Add(Me.txtEmailSubject)
		Me.Controls.Add(Me.txtSmtpMailHost)
		Me.Controls.Add(Me.txtFromAddress)
		Me.Controls.Add(Me.txtToAddress)
		Me.Controls.Add(Me.lblSmtpMailHost)
		Me.Controls.Add(Me.lblFromAddress)
		Me.Controls.Add(Me.lblToAddress)
		Me.Controls.Add(Me.btnCancel)
		Me.Controls.Add(Me.btnOK)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.HelpButton = True
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmSetupEmailNotification"
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
		Me.Text = "Email Notification"
		Me.grpSettings.ResumeLayout(False)
		Me.grpSettings.PerformLayout()
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
	Friend WithEvents txtSmtpMailHost As System.Windows.Forms.TextBox
    Friend WithEvents lblSmtpMailHost As System.Windows.Forms.Label
    Friend WithEvents lblSubject As System.Windows.Forms.Label
    Friend WithEvents grpSettings As System.Windows.Forms.GroupBox
    Friend WithEvents btnTestEmail As System.Windows.Forms.Button
    Friend WithEvents chkNotifyIfRunningInSingleMode As System.Windows.Forms.CheckBox
    Friend WithEvents chkNotifyAfterDriveFailure As System.Windows.Forms.CheckBox
    Friend WithEvents chkDisableDisableNotification As System.Windows.Forms.CheckBox
    Friend WithEvents RBNotifyIntervel As System.Windows.Forms.RadioButton
    Friend WithEvents RBNotifiyOnce As System.Windows.Forms.RadioButton
    Friend WithEvents CBIntervals As System.Windows.Forms.ComboBox
    Friend WithEvents txtEmailSubject As System.Windows.Forms.TextBox

End Class
