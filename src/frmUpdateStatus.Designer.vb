<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmUpdateStatus
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso Not components Is Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblTitle = New System.Windows.Forms.Label
        Me.lblStatus = New System.Windows.Forms.Label
        Me.pbProgress = New System.Windows.Forms.ProgressBar
        Me.lblTransferRateCaption = New System.Windows.Forms.Label
        Me.lblTransferRate = New System.Windows.Forms.Label
        Me.lblTimeRemainingCaption = New System.Windows.Forms.Label
        Me.lblTimeRemaining = New System.Windows.Forms.Label
        Me.btnCancel = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'lblTitle
        '
        Me.lblTitle.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold)
        Me.lblTitle.Location = New System.Drawing.Point(12, 9)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Size = New System.Drawing.Size(360, 20)
        Me.lblTitle.TabIndex = 0
        Me.lblTitle.Text = "Downloading Updates"
        '
        'lblStatus
        '
        Me.lblStatus.Location = New System.Drawing.Point(12, 36)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(360, 18)
        Me.lblStatus.TabIndex = 1
        '
        'pbProgress
        '
        Me.pbProgress.Location = New System.Drawing.Point(12, 58)
        Me.pbProgress.Name = "pbProgress"
        Me.pbProgress.Size = New System.Drawing.Size(360, 20)
        Me.pbProgress.TabIndex = 2
        '
        'lblTransferRateCaption
        '
        Me.lblTransferRateCaption.Location = New System.Drawing.Point(12, 86)
        Me.lblTransferRateCaption.Name = "lblTransferRateCaption"
        Me.lblTransferRateCaption.Size = New System.Drawing.Size(100, 18)
        Me.lblTransferRateCaption.TabIndex = 3
        Me.lblTransferRateCaption.Text = "Transfer rate:"
        '
        'lblTransferRate
        '
        Me.lblTransferRate.Location = New System.Drawing.Point(118, 86)
        Me.lblTransferRate.Name = "lblTransferRate"
        Me.lblTransferRate.Size = New System.Drawing.Size(254, 18)
        Me.lblTransferRate.TabIndex = 4
        '
        'lblTimeRemainingCaption
        '
        Me.lblTimeRemainingCaption.Location = New System.Drawing.Point(12, 106)
        Me.lblTimeRemainingCaption.Name = "lblTimeRemainingCaption"
        Me.lblTimeRemainingCaption.Size = New System.Drawing.Size(100, 18)
        Me.lblTimeRemainingCaption.TabIndex = 5
        Me.lblTimeRemainingCaption.Text = "Time remaining:"
        '
        'lblTimeRemaining
        '
        Me.lblTimeRemaining.Location = New System.Drawing.Point(118, 106)
        Me.lblTimeRemaining.Name = "lblTimeRemaining"
        Me.lblTimeRemaining.Size = New System.Drawing.Size(254, 18)
        Me.lblTimeRemaining.TabIndex = 6
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(292, 132)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(80, 24)
        Me.btnCancel.TabIndex = 7
        Me.btnCancel.Text = "Cancel"
        '
        'frmUpdateStatus
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(384, 166)
        Me.ControlBox = False
        Me.Controls.Add(Me.lblTitle)
        Me.Controls.Add(Me.lblStatus)
        Me.Controls.Add(Me.pbProgress)
        Me.Controls.Add(Me.lblTransferRateCaption)
        Me.Controls.Add(Me.lblTransferRate)
        Me.Controls.Add(Me.lblTimeRemainingCaption)
        Me.Controls.Add(Me.lblTimeRemaining)
        Me.Controls.Add(Me.btnCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "frmUpdateStatus"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Updates"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblTitle As System.Windows.Forms.Label
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents pbProgress As System.Windows.Forms.ProgressBar
    Friend WithEvents lblTransferRateCaption As System.Windows.Forms.Label
    Friend WithEvents lblTransferRate As System.Windows.Forms.Label
    Friend WithEvents lblTimeRemainingCaption As System.Windows.Forms.Label
    Friend WithEvents lblTimeRemaining As System.Windows.Forms.Label
    Friend WithEvents btnCancel As System.Windows.Forms.Button
End Class
