Partial Class frmEzbMsgBox
  Inherits System.Windows.Forms.Form

  'Form overrides dispose to clean up the component list.
  Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
    If disposing Then
      If Not (components Is Nothing) Then
        components.Dispose()
      End If
    End If
    MyBase.Dispose(disposing)
  End Sub

  'Required by the Windows Form Designer
  Private components As System.ComponentModel.IContainer

  Friend WithEvents pnlMsgBoxTitle As System.Windows.Forms.Panel
  Friend WithEvents picCloseButton As System.Windows.Forms.PictureBox
  Friend WithEvents picMsgBoxTitle As System.Windows.Forms.PictureBox
  Friend WithEvents lblTitle As System.Windows.Forms.Label
  Friend WithEvents pnlMsgBoxBg As System.Windows.Forms.Panel
  Friend WithEvents lblMessage As System.Windows.Forms.Label
  Friend WithEvents lblCountdown As System.Windows.Forms.Label
  Friend WithEvents picMsgBoxBg As System.Windows.Forms.PictureBox
  Friend WithEvents btnOK_Off As System.Windows.Forms.PictureBox
  Friend WithEvents btnOK_On As System.Windows.Forms.PictureBox
  Friend WithEvents btnCancel_Off As System.Windows.Forms.PictureBox
  Friend WithEvents btnCancel_On As System.Windows.Forms.PictureBox
  Friend WithEvents btnYes_On As System.Windows.Forms.PictureBox
  Friend WithEvents btnYes_Off As System.Windows.Forms.PictureBox
  Friend WithEvents btnNo_Off As System.Windows.Forms.PictureBox
  Friend WithEvents btnNo_On As System.Windows.Forms.PictureBox
  Friend WithEvents btnNever_On As System.Windows.Forms.PictureBox
  Friend WithEvents btnNever_Off As System.Windows.Forms.PictureBox
  Friend WithEvents btnLater_On As System.Windows.Forms.PictureBox
  Friend WithEvents btnLater_Off As System.Windows.Forms.PictureBox
  Friend WithEvents btnNow_On As System.Windows.Forms.PictureBox
  Friend WithEvents btnNow_Off As System.Windows.Forms.PictureBox
  Friend WithEvents btnYesToAll_On As System.Windows.Forms.PictureBox
  Friend WithEvents btnYesToAll_Off As System.Windows.Forms.PictureBox
  Friend WithEvents btnNoToAll_On As System.Windows.Forms.PictureBox
  Friend WithEvents btnNoToAll_Off As System.Windows.Forms.PictureBox

  'NOTE: The following procedure is required by the Windows Form Designer
  'It can be modified using the Windows Form Designer.  
  'Do not modify it using the code editor.
  <System.Diagnostics.DebuggerStepThrough()> _
  Private Sub InitializeComponent()
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmEzbMsgBox))
    Me.pnlMsgBoxTitle = New System.Windows.Forms.Panel()
    Me.lblTitle = New System.Windows.Forms.Label()
    Me.picCloseButton = New System.Windows.Forms.PictureBox()
    Me.picMsgBoxTitle = New System.Windows.Forms.PictureBox()
    Me.pnlMsgBoxBg = New System.Windows.Forms.Panel()
    Me.btnNoToAll_Off = New System.Windows.Forms.PictureBox()
    Me.btnNoToAll_On = New System.Windows.Forms.PictureBox()
    Me.btnYesToAll_Off = New System.Windows.Forms.PictureBox()
    Me.btnYesToAll_On = New System.Windows.Forms.PictureBox()
    Me.btnNow_Off = New System.Windows.Forms.PictureBox()
    Me.btnNow_On = New System.Windows.Forms.PictureBox()
    Me.btnLater_On = New System.Windows.Forms.PictureBox()
    Me.btnLater_Off = New System.Windows.Forms.PictureBox()
    Me.btnNever_Off = New System.Windows.Forms.PictureBox()
    Me.btnNever_On = New System.Windows.Forms.PictureBox()
    Me.btnNo_Off = New System.Windows.Forms.PictureBox()
    Me.btnNo_On = New System.Windows.Forms.PictureBox()
    Me.btnYes_Off = New System.Windows.Forms.PictureBox()
    Me.btnYes_On = New System.Windows.Forms.PictureBox()
    Me.btnCancel_Off = New System.Windows.Forms.PictureBox()
    Me.btnOK_Off = New System.Windows.Forms.PictureBox()
    Me.btnCancel_On = New System.Windows.Forms.PictureBox()
    Me.btnOK_On = New System.Windows.Forms.PictureBox()
    Me.lblMessage = New System.Windows.Forms.Label()
    Me.lblCountdown = New System.Windows.Forms.Label()
    Me.picMsgBoxBg = New System.Windows.Forms.PictureBox()
    Me.pnlMsgBoxTitle.SuspendLayout()
    CType(Me.picCloseButton, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.picMsgBoxTitle, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.pnlMsgBoxBg.SuspendLayout()
    CType(Me.btnNoToAll_Off, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.btnNoToAll_On, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.btnYesToAll_Off, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.btnYesToAll_On, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.btnNow_Off, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.btnNow_On, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.btnLater_On, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.btnLater_Off, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.btnNever_Off, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.btnNever_On, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.btnNo_Off, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.btnNo_On, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.btnYes_Off, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.btnYes_On, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.btnCancel_Off, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.btnOK_Off, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.btnCancel_On, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.btnOK_On, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.picMsgBoxBg, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.SuspendLayout()
    '
    'pnlMsgBoxTitle
    '
    Me.pnlMsgBoxTitle.BackColor = System.Drawing.Color.Transparent
    Me.pnlMsgBoxTitle.BackgroundImage = CType(resources.GetObject("pnlMsgBoxTitle.BackgroundImage"), System.Drawing.Image)
    Me.pnlMsgBoxTitle.Controls.Add(Me.lblTitle)
    Me.pnlMsgBoxTitle.Controls.Add(Me.picCloseButton)
    Me.pnlMsgBoxTitle.Controls.Add(Me.picMsgBoxTitle)
    Me.pnlMsgBoxTitle.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.pnlMsgBoxTitle.Location = New System.Drawing.Point(0, 0)
    Me.pnlMsgBoxTitle.Name = "pnlMsgBoxTitle"
    Me.pnlMsgBoxTitle.Size = New System.Drawing.Size(375, 25)
    Me.pnlMsgBoxTitle.TabIndex = 5
    '
    'lblTitle
    '
    Me.lblTitle.BackColor = System.Drawing.Color.Transparent
    Me.lblTitle.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblTitle.ForeColor = System.Drawing.Color.White
    Me.lblTitle.Location = New System.Drawing.Point(3, 1)
    Me.lblTitle.Name = "lblTitle"
    Me.lblTitle.Size = New System.Drawing.Size(328, 24)
    Me.lblTitle.TabIndex = 7
    Me.lblTitle.Text = "EzBackup Application"
    Me.lblTitle.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'picCloseButton
    '
    Me.picCloseButton.BackColor = System.Drawing.Color.Transparent
    Me.picCloseButton.Image = CType(resources.GetObject("picCloseButton.Image"), System.Drawing.Image)
    Me.picCloseButton.Location = New System.Drawing.Point(345, 2)
    Me.picCloseButton.Name = "picCloseButton"
    Me.picCloseButton.Size = New System.Drawing.Size(20, 20)
    Me.picCloseButton.TabIndex = 6
    Me.picCloseButton.TabStop = False
    '
    'picMsgBoxTitle
    '
    Me.picMsgBoxTitle.Image = CType(resources.GetObject("picMsgBoxTitle.Image"), System.Drawing.Image)
    Me.picMsgBoxTitle.Location = New System.Drawing.Point(0, 0)
    Me.picMsgBoxTitle.Name = "picMsgBoxTitle"
    Me.picMsgBoxTitle.Size = New System.Drawing.Size(370, 25)
    Me.picMsgBoxTitle.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
    Me.picMsgBoxTitle.TabIndex = 5
    Me.picMsgBoxTitle.TabStop = False
    '
    'pnlMsgBoxBg
    '
    Me.pnlMsgBoxBg.BackColor = System.Drawing.Color.Transparent
    Me.pnlMsgBoxBg.BackgroundImage = CType(resources.GetObject("pnlMsgBoxBg.BackgroundImage"), System.Drawing.Image)
    Me.pnlMsgBoxBg.Controls.Add(Me.btnNoToAll_Off)
    Me.pnlMsgBoxBg.Controls.Add(Me.btnNoToAll_On)
    Me.pnlMsgBoxBg.Controls.Add(Me.btnYesToAll_Off)
    Me.pnlMsgBoxBg.Controls.Add(Me.btnYesToAll_On)
    Me.pnlMsgBoxBg.Controls.Add(Me.btnNow_Off)
    Me.pnlMsgBoxBg.Controls.Add(Me.btnNow_On)
    Me.pnlMsgBoxBg.Controls.Add(Me.btnLater_On)
    Me.pnlMsgBoxBg.Controls.Add(Me.btnLater_Off)
    Me.pnlMsgBoxBg.Controls.Add(Me.btnNever_Off)
    Me.pnlMsgBoxBg.Controls.Add(Me.btnNever_On)
    Me.pnlMsgBoxBg.Controls.Add(Me.btnNo_Off)
    Me.pnlMsgBoxBg.Controls.Add(Me.btnNo_On)
    Me.pnlMsgBoxBg.Controls.Add(Me.btnYes_Off)
    Me.pnlMsgBoxBg.Controls.Add(Me.btnYes_On)
    Me.pnlMsgBoxBg.Controls.Add(Me.btnCancel_Off)
    Me.pnlMsgBoxBg.Controls.Add(Me.btnOK_Off)
    Me.pnlMsgBoxBg.Controls.Add(Me.btnCancel_On)
    Me.pnlMsgBoxBg.Controls.Add(Me.btnOK_On)
    Me.pnlMsgBoxBg.Controls.Add(Me.lblMessage)
    Me.pnlMsgBoxBg.Controls.Add(Me.lblCountdown)
    Me.pnlMsgBoxBg.Controls.Add(Me.picMsgBoxBg)
    Me.pnlMsgBoxBg.Location = New System.Drawing.Point(0, 25)
    Me.pnlMsgBoxBg.Name = "pnlMsgBoxBg"
    Me.pnlMsgBoxBg.Size = New System.Drawing.Size(370, 80)
    Me.pnlMsgBoxBg.TabIndex = 6
    '
    'btnNoToAll_Off
    '
    Me.btnNoToAll_Off.Image = CType(resources.GetObject("btnNoToAll_Off.Image"), System.Drawing.Image)
    Me.btnNoToAll_Off.Location = New System.Drawing.Point(280, 16)
    Me.btnNoToAll_Off.Name = "btnNoToAll_Off"
    Me.btnNoToAll_Off.Size = New System.Drawing.Size(92, 34)
    Me.btnNoToAll_Off.TabIndex = 29
    Me.btnNoToAll_Off.TabStop = False
    Me.btnNoToAll_Off.Visible = False
    '
    'btnNoToAll_On
    '
    Me.btnNoToAll_On.Image = CType(resources.GetObject("btnNoToAll_On.Image"), System.Drawing.Image)
    Me.btnNoToAll_On.Location = New System.Drawing.Point(288, 24)
    Me.btnNoToAll_On.Name = "btnNoToAll_On"
    Me.btnNoToAll_On.Size = New System.Drawing.Size(92, 34)
    Me.btnNoToAll_On.TabIndex = 28
    Me.btnNoToAll_On.TabStop = False
    Me.btnNoToAll_On.Visible = False
    '
    'btnYesToAll_Off
    '
    Me.btnYesToAll_Off.Image = CType(resources.GetObject("btnYesToAll_Off.Image"), System.Drawing.Image)
    Me.btnYesToAll_Off.Location = New System.Drawing.Point(184, 16)
    Me.btnYesToAll_Off.Name = "btnYesToAll_Off"
    Me.btnYesToAll_Off.Size = New System.Drawing.Size(92, 34)
    Me.btnYesToAll_Off.TabIndex = 27
    Me.btnYesToAll_Off.TabStop = False
    Me.btnYesToAll_Off.Visible = False
    '
    'btnYesToAll_On
    '
    Me.btnYesToAll_On.Image = CType(resources.GetObject("btnYesToAll_On.Image"), System.Drawing.Image)
    Me.btnYesToAll_On.Location = New System.Drawing.Point(192, 24)
    Me.btnYesToAll_On.Name = "btnYesToAll_On"
    Me.btnYesToAll_On.Size = New System.Drawing.Size(92, 34)
    Me.btnYesToAll_On.TabIndex = 26
    Me.btnYesToAll_On.TabStop = False
    Me.btnYesToAll_On.Visible = False
    '
    'btnNow_Off
    '
    Me.btnNow_Off.Image = CType(resources.GetObject("btnNow_Off.Image"), System.Drawing.Image)
    Me.btnNow_Off.Location = New System.Drawing.Point(424, 24)
    Me.btnNow_Off.Name = "btnNow_Off"
    Me.btnNow_Off.Size = New System.Drawing.Size(92, 34)
    Me.btnNow_Off.TabIndex = 25
    Me.btnNow_Off.TabStop = False
    Me.btnNow_Off.Visible = False
    '
    'btnNow_On
    '
    Me.btnNow_On.Image = CType(resources.GetObject("btnNow_On.Image"), System.Drawing.Image)
    Me.btnNow_On.Location = New System.Drawing.Point(392, 32)
    Me.btnNow_On.Name = "btnNow_On"
    Me.btnNow_On.Size = New System.Drawing.Size(92, 34)
    Me.btnNow_On.TabIndex = 24
    Me.btnNow_On.TabStop = False
    Me.btnNow_On.Visible = False
    '
    'btnLater_On
    '
    Me.btnLater_On.Image = CType(resources.GetObject("btnLater_On.Image"), System.Drawing.Image)
    Me.btnLater_On.Location = New System.Drawing.Point(408, 15)
    Me.btnLater_On.Name = "btnLater_On"
    Me.btnLater_On.Size = New System.Drawing.Size(92, 34)
    Me.btnLater_On.TabIndex = 23
    Me.btnLater_On.TabStop = False
    Me.btnLater_On.Visible = False
    '
    'btnLater_Off
    '
    Me.btnLater_Off.Image = CType(resources.GetObject("btnLater_Off.Image"), System.Drawing.Image)
    Me.btnLater_Off.Location = New System.Drawing.Point(416, 31)
    Me.btnLater_Off.Name = "btnLater_Off"
    Me.btnLater_Off.Size = New System.Drawing.Size(92, 34)
    Me.btnLater_Off.TabIndex = 22
    Me.btnLater_Off.TabStop = False
    Me.btnLater_Off.Visible = False
    '
    'btnNever_Off
    '
    Me.btnNever_Off.Image = CType(resources.GetObject("btnNever_Off.Image"), System.Drawing.Image)
    Me.btnNever_Off.Location = New System.Drawing.Point(392, 16)
    Me.btnNever_Off.Name = "btnNever_Off"
    Me.btnNever_Off.Size = New System.Drawing.Size(92, 34)
    Me.btnNever_Off.TabIndex = 21
    Me.btnNever_Off.TabStop = False
    Me.btnNever_Off.Visible = False
    '
    'btnNever_On
    '
    Me.btnNever_On.BackColor = System.Drawing.Color.Transparent
    Me.btnNever_On.Image = CType(resources.GetObject("btnNever_On.Image"), System.Drawing.Image)
    Me.btnNever_On.Location = New System.Drawing.Point(392, 23)
    Me.btnNever_On.Name = "btnNever_On"
    Me.btnNever_On.Size = New System.Drawing.Size(92, 34)
    Me.btnNever_On.TabIndex = 20
    Me.btnNever_On.TabStop = False
    Me.btnNever_On.Visible = False
    '
    'btnNo_Off
    '
    Me.btnNo_Off.Image = CType(resources.GetObject("btnNo_Off.Image"), System.Drawing.Image)
    Me.btnNo_Off.Location = New System.Drawing.Point(296, 32)
    Me.btnNo_Off.Name = "btnNo_Off"
    Me.btnNo_Off.Size = New System.Drawing.Size(92, 34)
    Me.btnNo_Off.TabIndex = 13
    Me.btnNo_Off.TabStop = False
    Me.btnNo_Off.Visible = False
    '
    'btnNo_On
    '
    Me.btnNo_On.Image = CType(resources.GetObject("btnNo_On.Image"), System.Drawing.Image)
    Me.btnNo_On.Location = New System.Drawing.Point(304, 40)
    Me.btnNo_On.Name = "btnNo_On"
    Me.btnNo_On.Size = New System.Drawing.Size(92, 34)
    Me.btnNo_On.TabIndex = 12
    Me.btnNo_On.TabStop = False
    Me.btnNo_On.Visible = False
    '
    'btnYes_Off
    '
    Me.btnYes_Off.Image = CType(resources.GetObject("btnYes_Off.Image"), System.Drawing.Image)
    Me.btnYes_Off.Location = New System.Drawing.Point(200, 32)
    Me.btnYes_Off.Name = "btnYes_Off"
    Me.btnYes_Off.Size = New System.Drawing.Size(92, 34)
    Me.btnYes_Off.TabIndex = 11
    Me.btnYes_Off.TabStop = False
    Me.btnYes_Off.Visible = False
    '
    'btnYes_On
    '
    Me.btnYes_On.Image = CType(resources.GetObject("btnYes_On.Image"), System.Drawing.Image)
    Me.btnYes_On.Location = New System.Drawing.Point(208, 40)
    Me.btnYes_On.Name = "btnYes_On"
    Me.btnYes_On.Size = New System.Drawing.Size(92, 34)
    Me.btnYes_On.TabIndex = 10
    Me.btnYes_On.TabStop = False
    Me.btnYes_On.Visible = False
    '
    'btnCancel_Off
    '
    Me.btnCancel_Off.Image = CType(resources.GetObject("btnCancel_Off.Image"), System.Drawing.Image)
    Me.btnCancel_Off.Location = New System.Drawing.Point(104, 32)
    Me.btnCancel_Off.Name = "btnCancel_Off"
    Me.btnCancel_Off.Size = New System.Drawing.Size(92, 34)
    Me.btnCancel_Off.TabIndex = 8
    Me.btnCancel_Off.TabStop = False
    Me.btnCancel_Off.Visible = False
    '
    'btnOK_Off
    '
    Me.btnOK_Off.Image = CType(resources.GetObject("btnOK_Off.Image"), System.Drawing.Image)
    Me.btnOK_Off.Location = New System.Drawing.Point(11, 32)
    Me.btnOK_Off.Name = "btnOK_Off"
    Me.btnOK_Off.Size = New System.Drawing.Size(92, 34)
    Me.btnOK_Off.TabIndex = 6
    Me.btnOK_Off.TabStop = False
    Me.btnOK_Off.Visible = False
    '
    'btnCancel_On
    '
    Me.btnCancel_On.Image = CType(resources.GetObject("btnCancel_On.Image"), System.Drawing.Image)
    Me.btnCancel_On.Location = New System.Drawing.Point(112, 40)
    Me.btnCancel_On.Name = "btnCancel_On"
    Me.btnCancel_On.Size = New System.Drawing.Size(92, 34)
    Me.btnCancel_On.TabIndex = 9
    Me.btnCancel_On.TabStop = False
    Me.btnCancel_On.Visible = False
    '
    'btnOK_On
    '
    Me.btnOK_On.Image = CType(resources.GetObject("btnOK_On.Image"), System.Drawing.Image)
    Me.btnOK_On.Location = New System.Drawing.Point(16, 40)
    Me.btnOK_On.Name = "btnOK_On"
    Me.btnOK_On.Size = New System.Drawing.Size(92, 34)
    Me.btnOK_On.TabIndex = 7
    Me.btnOK_On.TabStop = False
    Me.btnOK_On.Visible = False
    '
    'lblMessage
    '
    Me.lblMessage.BackColor = System.Drawing.Color.Transparent
    Me.lblMessage.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblMessage.ForeColor = System.Drawing.Color.MidnightBlue
    Me.lblMessage.Location = New System.Drawing.Point(16, 8)
    Me.lblMessage.Name = "lblMessage"
    Me.lblMessage.Size = New System.Drawing.Size(338, 28)
    Me.lblMessage.TabIndex = 5
    Me.lblMessage.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
    '
    'lblCountdown
    '
    Me.lblCountdown.BackColor = System.Drawing.Color.Transparent
    Me.lblCountdown.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblCountdown.ForeColor = System.Drawing.Color.MidnightBlue
    Me.lblCountdown.Location = New System.Drawing.Point(16, 4)
    Me.lblCountdown.Name = "lblCountdown"
    Me.lblCountdown.Size = New System.Drawing.Size(338, 28)
    Me.lblCountdown.TabIndex = 5
    Me.lblCountdown.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    Me.lblCountdown.Visible = False
    '
    'picMsgBoxBg
    '
    Me.picMsgBoxBg.BackColor = System.Drawing.Color.Transparent
    Me.picMsgBoxBg.Image = CType(resources.GetObject("picMsgBoxBg.Image"), System.Drawing.Image)
    Me.picMsgBoxBg.Location = New System.Drawing.Point(0, 0)
    Me.picMsgBoxBg.Name = "picMsgBoxBg"
    Me.picMsgBoxBg.Size = New System.Drawing.Size(370, 80)
    Me.picMsgBoxBg.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
    Me.picMsgBoxBg.TabIndex = 4
    Me.picMsgBoxBg.TabStop = False
    '
    'frmEzbMsgBox
    '
    Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
    Me.AutoValidate = System.Windows.Forms.AutoValidate.EnablePreventFocusChange
    Me.BackColor = System.Drawing.Color.White
    Me.ClientSize = New System.Drawing.Size(370, 105)
    Me.ControlBox = False
    Me.Controls.Add(Me.pnlMsgBoxTitle)
    Me.Controls.Add(Me.pnlMsgBoxBg)
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
    Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
    Me.MaximizeBox = False
    Me.MinimizeBox = False
    Me.Name = "frmEzbMsgBox"
    Me.ShowInTaskbar = False
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
    Me.pnlMsgBoxTitle.ResumeLayout(False)
    CType(Me.picCloseButton, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.picMsgBoxTitle, System.ComponentModel.ISupportInitialize).EndInit()
    Me.pnlMsgBoxBg.ResumeLayout(False)
    CType(Me.btnNoToAll_Off, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.btnNoToAll_On, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.btnYesToAll_Off, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.btnYesToAll_On, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.btnNow_Off, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.btnNow_On, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.btnLater_On, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.btnLater_Off, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.btnNever_Off, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.btnNever_On, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.btnNo_Off, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.btnNo_On, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.btnYes_Off, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.btnYes_On, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.btnCancel_Off, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.btnOK_Off, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.btnCancel_On, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.btnOK_On, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.picMsgBoxBg, System.ComponentModel.ISupportInitialize).EndInit()
    Me.ResumeLayout(False)

  End Sub

End Class
