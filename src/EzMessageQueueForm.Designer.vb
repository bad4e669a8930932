<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class EzMessageQueueForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(EzMessageQueueForm))
        Me.pnlMsgBoxTitle = New System.Windows.Forms.Panel()
        Me.lblTitle = New System.Windows.Forms.Label()
        Me.picCloseButton = New System.Windows.Forms.PictureBox()
        Me.picMsgBoxTitle = New System.Windows.Forms.PictureBox()
        Me.lblBody = New System.Windows.Forms.Label()
        Me.picHeader = New System.Windows.Forms.PictureBox()
        Me.lblHeader = New System.Windows.Forms.Label()
        Me.lblMoreInformation = New System.Windows.Forms.Label()
        Me.lnkMoreInformation = New System.Windows.Forms.LinkLabel()
        Me.btnClose = New System.Windows.Forms.PictureBox()
        Me.btnClose_On = New System.Windows.Forms.PictureBox()
        Me.tmrFaderUp = New System.Windows.Forms.Timer(Me.components)
        Me.tmrFaderDown = New System.Windows.Forms.Timer(Me.components)
        Me.pnlMsgBoxTitle.SuspendLayout()
        CType(Me.picCloseButton, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picMsgBoxTitle, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picHeader, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnClose, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnClose_On, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pnlMsgBoxTitle
        '
        Me.pnlMsgBoxTitle.BackColor = System.Drawing.Color.Transparent
        Me.pnlMsgBoxTitle.BackgroundImage = CType(resources.GetObject("pnlMsgBoxTitle.BackgroundImage"),System.Drawing.Image)
        Me.pnlMsgBoxTitle.Controls.Add(Me.lblTitle)
        Me.pnlMsgBoxTitle.Controls.Add(Me.picCloseButton)
        Me.pnlMsgBoxTitle.Controls.Add(Me.picMsgBoxTitle)
        Me.pnlMsgBoxTitle.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.pnlMsgBoxTitle.Location = New System.Drawing.Point(0, 0)
        Me.pnlMsgBoxTitle.Name = "pnlMsgBoxTitle"
        Me.pnlMsgBoxTitle.Size = New System.Drawing.Size(415, 25)
        Me.pnlMsgBoxTitle.TabIndex = 15
        '
        'lblTitle
        '
        Me.lblTitle.BackColor = System.Drawing.Color.Transparent
        Me.lblTitle.Font = New System.Drawing.Font("Verdana", 9!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.lblTitle.ForeColor = System.Drawing.Color.White
        Me.lblTitle.Location = New System.Drawing.Point(8, 1)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Size = New System.Drawing.Size(150, 24)
        Me.lblTitle.TabIndex = 7
        Me.lblTitle.Text = "Message From Northwind"
        Me.lblTitle.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'picCloseButton
        '
        Me.picCloseButton.BackColor = System.Drawing.Color.Transparent
        Me.picCloseButton.Cursor = System.Windows.Forms.Cursors.Hand
        Me.picCloseButton.Image = CType(resources.GetObject("picCloseButton.Image"),System.Drawing.Image)
        Me.picCloseButton.Location = New System.Drawing.Point(323, 2)
        Me.picCloseButton.Name = "picCloseButton"
        Me.picCloseButton.Size = New System.Drawing.Size(20, 20)
        Me.picCloseButton.TabIndex = 6
        Me.picCloseButton.TabStop = false
        '
        'picMsgBoxTitle
        '
        Me.picMsgBoxTitle.Image = CType(resources.GetObject("picMsgBoxTitle.Image"),System.Drawing.Image)
        Me.picMsgBoxTitle.Location = New System.Drawing.Point(0, 0)
        Me.picMsgBoxTitle.Name = "picMsgBoxTitle"
        Me.picMsgBoxTitle.Size = New System.Drawing.Size(536, 25)
        Me.picMsgBoxTitle.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.picMsgBoxTitle.TabIndex = 5
        Me.picMsgBoxTitle.TabStop = false
        '
        'lblBody
        '
        Me.lblBody.BackColor = System.Drawing.Color.Transparent
        Me.lblBody.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.lblBody.ForeColor = System.Drawing.Color.MidnightBlue
        Me.lblBody.Location = New System.Drawing.Point(4, 103)
        Me.lblBody.Name = "lblBody"
        Me.lblBody.Size = New System.Drawing.Size(339, 84)
        Me.lblBody.TabIndex = 28
        Me.lblBody.Text = "For one day only, save 50% when you upgrade to the full version of EzBackup! Foll"& _ 
            "ow the link below for more details."
        '
        'picHeader
        '
        Me.picHeader.Image = CType(resources.GetObject("picHeader.Image"),System.Drawing.Image)
        Me.picHeader.Location = New System.Drawing.Point(7, 31)
        Me.picHeader.Name = "picHeader"
        Me.picHeader.Size = New System.Drawing.Size(64, 64)
        Me.picHeader.TabIndex = 29
        Me.picHeader.TabStop = false
        '
        'lblHeader
        '
        Me.lblHeader.BackColor = System.Drawing.Color.Transparent
        Me.lblHeader.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.lblHeader.ForeColor = System.Drawing.Color.MidnightBlue
        Me.lblHeader.Location = New System.Drawing.Point(77, 53)
        Me.lblHeader.Name = "lblHeader"
        Me.lblHeader.Size = New System.Drawing.Size(259, 42)
        Me.lblHeader.TabIndex = 30
        Me.lblHeader.Text = "Upgrade to EzBackup Full Today!"
        '
        'lblMoreInformation
        '
        Me.lblMoreInformation.BackColor = System.Drawing.Color.Transparent
        Me.lblMoreInformation.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.lblMoreInformation.ForeColor = System.Drawing.Color.MidnightBlue
        Me.lblMoreInformation.Location = New System.Drawing.Point(4, 194)
        Me.lblMoreInformation.Name = "lblMoreInformation"
        Me.lblMoreInformation.Size = New System.Drawing.Size(125, 17)
        Me.lblMoreInformation.TabIndex = 31
        Me.lblMoreInformation.Text = "More information:"
        '
        'lnkMoreInformation
        '
        Me.lnkMoreInformation.ActiveLinkColor = System.Drawing.Color.Blue
        Me.lnkMoreInformation.AutoSize = true
        Me.lnkMoreInformation.LinkColor = System.Drawing.Color.Blue
        Me.lnkMoreInformation.Location = New System.Drawing.Point(5, 211)
        Me.lnkMoreInformation.MaximumSize = New System.Drawing.Size(200, 0)
        Me.lnkMoreInformation.MinimumSize = New System.Drawing.Size(200, 0)
        Me.lnkMoreInformation.Name = "lnkMoreInformation"
        Me.lnkMoreInformation.Size = New System.Drawing.Size(200, 13)
        Me.lnkMoreInformation.TabIndex = 32
        Me.lnkMoreInformation.TabStop = true
        Me.lnkMoreInformation.Text = "http://www.vendor.example"
        '
        'btnClose
        '
        Me.btnClose.Image = CType(resources.GetObject("btnClose.Image"),System.Drawing.Image)
        Me.btnClose.Location = New System.Drawing.Point(244, 194)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(92, 34)
        Me.btnClose.TabIndex = 33
        Me.btnClose.TabStop = false
        '
        'btnClose_On
        '
        Me.btnClose_On.Image = CType(resources.GetObject("btnClose_On.Image"),System.Drawing.Image)
        Me.btnClose_On.Location = New System.Drawing.Point(244, 194)
        Me.btnClose_On.Name = "btnClose_On"
        Me.btnClose_On.Size = New System.Drawing.Size(92, 34)
        Me.btnClose_On.TabIndex = 34
        Me.btnClose_On.TabStop = false
        '
        'tmrFaderUp
        '
        Me.tmrFaderUp.Interval = 25
        '
        'tmrFaderDown
        '
        Me.tmrFaderDown.Interval = 25
        '
        'EzMessageQueueForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6!, 13!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(234,Byte),Integer), CType(CType(234,Byte),Integer), CType(CType(234,Byte),Integer))
        Me.ClientSize = New System.Drawing.Size(348, 234)
        Me.ControlBox = false
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.lnkMoreInformation)
        Me.Controls.Add(Me.lblMoreInformation)
        Me.Controls.Add(Me.lblHeader)
        Me.Controls.Add(Me.picHeader)
        Me.Controls.Add(Me.lblBody)
        Me.Controls.Add(Me.pnlMsgBoxTitle)
        Me.Controls.Add(Me.btnClose_On)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Name = "EzMessageQueueForm"
        Me.ShowInTaskbar = false
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.pnlMsgBoxTitle.ResumeLayout(false)
        CType(Me.picCloseButton, System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.picMsgBoxTitle, System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.picHeader, System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.btnClose, System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.btnClose_On, System.ComponentModel.ISupportInitialize).EndInit
        Me.ResumeLayout(false)
        Me.PerformLayout

End Sub
    Friend WithEvents pnlMsgBoxTitle As System.Windows.Forms.Panel
    Friend WithEvents lblTitle As System.Windows.Forms.Label
    Friend WithEvents picCloseButton As System.Windows.Forms.PictureBox
    Friend WithEvents picMsgBoxTitle As System.Windows.Forms.PictureBox
    Friend WithEvents lblBody As System.Windows.Forms.Label
    Friend WithEvents picHeader As System.Windows.Forms.PictureBox
    Friend WithEvents lblHeader As System.Windows.Forms.Label
    Friend WithEvents lblMoreInformation As System.Windows.Forms.Label
    Friend WithEvents lnkMoreInformation As System.Windows.Forms.LinkLabel
    Friend WithEvents btnClose As System.Windows.Forms.PictureBox
    Friend WithEvents btnClose_On As System.Windows.Forms.PictureBox
    Friend WithEvents tmrFaderUp As System.Windows.Forms.Timer
    Friend WithEvents tmrFaderDown As System.Windows.Forms.Timer
End Class
