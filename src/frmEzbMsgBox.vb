Public Class frmEzbMsgBox
  Private WithEvents _FormRefreshWorker As New System.ComponentModel.BackgroundWorker
  Public Enum EzbMsgBoxButtons
    OK = 0
    OKCancel = 1
    AbortRetryIgnore = 2
    YesNoCancel = 3
    ''' <summary>
    ''' Has the same value 3 as YesNoCancel, so the two cannot be told apart once passed in, and
    ''' Select Case always takes the YesNoCancel branch.
    ''' </summary>
    YesNoPause = 3
    YesNo = 4
    RetryCancel = 5
    NeverLaterNow = 200
    ConfirmOverwrite = 201
  End Enum

  Public Enum EzbMsgBoxResult
    None = 0
    OK = MsgBoxResult.Ok
    Cancel = MsgBoxResult.Cancel
    Abort = MsgBoxResult.Abort
    Retry = MsgBoxResult.Retry
    Ignore = MsgBoxResult.Ignore
    Yes = MsgBoxResult.Yes
    No = MsgBoxResult.No
    ''' <summary>
    ''' Custom results start at 200 so they cannot collide with the standard values 0 to 7. The rest
    ''' count up from there, Later = 201 through NoToAll = 204.
    ''' </summary>
    Never = frmEzbMsgBox.EzbMsgBoxButtons.NeverLaterNow
    Later
    Now
    YesToAll
    NoToAll
  End Enum
  Protected Delegate Function ShowDialogDlgt(ByVal owner As System.Windows.Forms.IWin32Window) As System.Windows.Forms.DialogResult
  Protected Delegate Sub RestoreWindowStateDlgt(ByVal owner As Form)

  Const BeginEzbMsgBoxEnumValues As Integer = frmEzbMsgBox.EzbMsgBoxButtons.NeverLaterNow

  Protected Shared loc_1_of_1 As Point
  Protected Shared loc_1_of_2 As Point, loc_2_of_2 As Point
  Protected Shared loc_1_of_3 As Point, loc_2_of_3 As Point, loc_3_of_3 As Point
  Protected Shared loc_1_of_4 As Point, loc_2_of_4 As Point, loc_3_of_4 As Point, loc_4_of_4 As Point
  Private Declare Function RegisterWindowMessage Lib "user32" Alias "RegisterWindowMessageA" (ByVal lpString As String) As Integer
  Private qcapMsgId As Integer

  Friend WithEvents msgBoxTimer As System.Windows.Forms.Timer
  Private mouse_offset As Point
  Private countdown_msg As String
  Private countdown_remaining_secs As Integer
  Private countdown_default_result As EzbMsgBoxResult
  Private m_EzbMsgBoxResult As EzbMsgBoxResult = EzbMsgBoxResult.None

  Public Sub New()
    ' This call is required by the Windows Form Designer.
    InitializeComponent()

    ' Add any initialization after the InitializeComponent() call.
    qcapMsgId = RegisterWindowMessage("QueryCancelAutoPlay")
  End Sub

  Public Property EzbMsgBoxDlgResult() As EzbMsgBoxResult
    Get
      Return m_EzbMsgBoxResult
    End Get
    Set(ByVal Value As EzbMsgBoxResult)
      ' The base form's result is set first, and on a modal form a non-None value ends ShowDialog.
      ' The private field keeps the full value, which the base result cannot hold.
      Me.DialogResult = Value
      m_EzbMsgBoxResult = Value
    End Set
  End Property

  Public Shadows Property DialogResult() As EzbMsgBoxResult
    Get
      ' Reads the base form's value, so Never, Later and Now read back as Abort, Retry and Ignore.
      ' EzbMsgBoxDlgResult keeps the unmapped choice.
      DialogResult = MyBase.DialogResult
    End Get
    Set(ByVal Value As EzbMsgBoxResult)
      Try
        ' Standard results pass straight through, e.g. Yes = 6 becomes DialogResult.Yes. Values
        ' 200 and up are not defined there and fall to the Select below.
        If [Enum].IsDefined(MyBase.DialogResult.GetType, CInt(Value)) Then
          MyBase.DialogResult = CType([Enum].Parse(MyBase.DialogResult.GetType, CStr(CInt(Value))), System.Windows.Forms.DialogResult)
          Return
        End If

        Select Case Value
          Case EzbMsgBoxResult.Never
            MyBase.DialogResult = System.Windows.Forms.DialogResult.Abort
          Case EzbMsgBoxResult.Later
            MyBase.DialogResult = System.Windows.Forms.DialogResult.Retry
          Case EzbMsgBoxResult.Now
            MyBase.DialogResult = System.Windows.Forms.DialogResult.Ignore
          Case EzbMsgBoxResult.YesToAll
            MyBase.DialogResult = System.Windows.Forms.DialogResult.Yes
            m_RestoreAll = True
          Case EzbMsgBoxResult.NoToAll
            MyBase.DialogResult = System.Windows.Forms.DialogResult.Cancel
          Case Else
            MyBase.DialogResult = System.Windows.Forms.DialogResult.None
        End Select
      Catch ex As Exception
        ' A failed mapping leaves None, which keeps a modal dialog open.
        MyBase.DialogResult = System.Windows.Forms.DialogResult.None
      End Try
    End Set
  End Property

  Public Shared Function ShowEzbMsgBox(ByVal Prompt As String, Optional ByVal Buttons As EzbMsgBoxButtons = EzbMsgBoxButtons.OK, Optional ByVal Title As String = Nothing) As EzbMsgBoxResult
    Dim msgBox As New frmEzbMsgBox
    Dim retVal As EzbMsgBoxResult

    msgBox.UpdateTitle(Title)
    msgBox.UpdateMessage(Prompt)
    msgBox.UpdateButtons(Buttons)
    retVal = msgBox.ShowDialog()
    ' The button's own result, custom choices included (Never, NoToAll, ...); the base form's
    ' result only when the box closed without one.
    If retVal = EzbMsgBoxResult.None Then retVal = msgBox.DialogResult
    msgBox.Close()
    Return retVal
  End Function

  'The Title line of the message box should always show the application name, except in the case where the Title arg has 
  'been provided.
  Protected Sub UpdateTitle(ByVal Title As String)
    lblTitle.Text = FeatureSets.AppName
    ' VB treats Nothing and an empty string as equal here, so an empty title also keeps the
    ' application name.
    If Title <> Nothing Then lblTitle.Text = Title
  End Sub

  'The message box should resize itself according to the message length.  Up to two lines of message text can be handled
  'without changing the size.  Additional lines increase the size of the message box.  A simple assumption is used that
  'all characters are the same width, resulting in 48 chars per line (see loop) in the default font.

  Protected Sub UpdateMessage(ByVal Prompt As String)

    Dim i As Integer
    Dim aryLines() As String
    Dim numLines As Integer, longestline As Integer
    Dim XcessLines As Integer, XcessLineCount As Integer, AddtlHeight As Integer

    ' Passing vbNewLine where a character is expected splits on the carriage return only. Each
    ' later line keeps a leading line feed, which is counted in its length. A Nothing prompt
    ' throws here.
    aryLines = Prompt.Split(vbNewLine) : numLines = aryLines.Length

    For Each line As String In aryLines
      i = line.Length
      ' The division is floating point and rounds to even on assignment. So 60 chars adds 1, 72
      ' adds 2 (1.5) and 100 adds 2 (2.08). Both statements after Then run only for long lines.
      If i > 48 Then XcessLines += 1 : XcessLineCount += (i / 48)
      If i > longestline Then longestline = i
    Next

    If longestline > 48 Then numLines += XcessLineCount

    ' Each line beyond two adds 14 pixels to both the label and the form, so 4 lines give 28
    ' pixels.
    If numLines > 2 Then AddtlHeight = 14 * (numLines - 2) : lblMessage.Height += AddtlHeight : IncreaseSize(AddtlHeight)

    lblMessage.Text = Prompt

  End Sub

  'Instances will always be one or more buttons, possibly with titles or messages.  The message box can be made taller
  'or wider, depending on the message and/or the buttons.  When the message box element is made larger or wider, other
  'controls on it must be moved and adjusted.  This routine accepts arguments specifying how much the message box should
  'be tall or wide, and then adjusts the size and positioning of the controls on the form appropriately.

  Protected Sub IncreaseSize(Optional ByVal addtlHeight As Integer = 0, Optional ByVal addtlWidth As Integer = 0)

    If addtlHeight = 0 And addtlWidth = 0 Then Return 'no work to do

    Me.Height += addtlHeight
    pnlMsgBoxBg.Height += addtlHeight
    picMsgBoxBg.Height += addtlHeight

    Me.Width += addtlWidth
    pnlMsgBoxBg.Width += addtlWidth
    picMsgBoxBg.Width += addtlWidth
    lblMessage.Width += addtlWidth

    pnlMsgBoxTitle.Width += addtlWidth
    picMsgBoxTitle.Width += addtlWidth
    lblTitle.Width += addtlWidth
    ' The close button moves rather than stretches so it stays at the right edge.
    picCloseButton.Left += addtlWidth

  End Sub

  'All button pictures are laid out on the form and hidden.  The procedure below collects the pictures of the
  'buttons for the selected layout and passes them on to be shown.

  Protected Sub UpdateButtons(ByVal Buttons As EzbMsgBoxButtons)
    Dim ButtonList As New ArrayList

    Select Case Buttons
      Case EzbMsgBoxButtons.OK
        ButtonList.Add(btnOK_Off)
      Case EzbMsgBoxButtons.OKCancel
        ButtonList.Add(btnOK_Off)
        ButtonList.Add(btnCancel_Off)
      Case EzbMsgBoxButtons.AbortRetryIgnore
      Case EzbMsgBoxButtons.YesNoCancel
        ButtonList.Add(btnYes_Off)
        ButtonList.Add(btnNo_Off)
        ButtonList.Add(btnCancel_Off)
      Case EzbMsgBoxButtons.YesNoPause
        ButtonList.Add(btnYes_Off)
        ButtonList.Add(btnNo_Off)
        ButtonList.Add(btnCancel_Off)
      Case EzbMsgBoxButtons.YesNo
        ButtonList.Add(btnYes_Off)
        ButtonList.Add(btnNo_Off)
      Case EzbMsgBoxButtons.RetryCancel
      Case EzbMsgBoxButtons.NeverLaterNow
        ButtonList.Add(btnNever_Off)
        ButtonList.Add(btnLater_Off)
        ButtonList.Add(btnNow_Off)
      Case EzbMsgBoxButtons.ConfirmOverwrite
        ButtonList.Add(btnYesToAll_Off)
        ButtonList.Add(btnYes_Off)
        ButtonList.Add(btnNo_Off)
        ButtonList.Add(btnNoToAll_Off)
    End Select

    AddButtons(ButtonList)

  End Sub

  'The message box should horizontally center as many buttons as it takes, per the messagebox def.  Pass in an ArrayList containing
  'the default "_Off" pictures of the buttons to be visible, and center them on the form.

  Protected Shared LocationTable()() As Point 'table of tables, giving the button location for each row position and total rows of buttons

  'buttons are 92 wide on a 370 wide form: each row is centered
  Shared Sub New()
    loc_1_of_1 = New Point(139, 32)
    loc_1_of_2 = New Point(91, 32) : loc_2_of_2 = New Point(187, 32)
    loc_1_of_3 = New Point(43, 32) : loc_2_of_3 = New Point(139, 32) : loc_3_of_3 = New Point(235, 32)
    loc_1_of_4 = New Point(1, 32) : loc_2_of_4 = New Point(93, 32) : loc_3_of_4 = New Point(185, 32) : loc_4_of_4 = New Point(277, 32)
    LocationTable = New Point()() {New Point() {loc_1_of_1}, New Point() {loc_1_of_2, loc_2_of_2}, _
                                   New Point() {loc_1_of_3, loc_2_of_3, loc_3_of_3}, New Point() {loc_1_of_4, loc_2_of_4, loc_3_of_4, loc_4_of_4}}
  End Sub

  Protected Sub AddButtons(ByVal ButtonList As IList)

    Dim btnPic As PictureBox
    Dim NumButtons As Integer, RowPos As Integer, MaxRowPos As Integer
    With ButtonList
      NumButtons = .Count
      MaxRowPos = NumButtons - 1
      For i As Integer = 1 To NumButtons
        RowPos = i - 1
        btnPic = .Item(RowPos)
        btnPic.Visible = True
        ' The outer index is the button count minus one and the inner one is the button's place in
        ' the row. An empty list, as for AbortRetryIgnore and RetryCancel, shows no buttons.
        btnPic.Location = LocationTable(MaxRowPos)(RowPos)
        ' Overrides the table's Y so buttons sit 40 pixels above the bottom of the background.
        ' This must run after any IncreaseSize call to use the grown height.
        btnPic.Top = pnlMsgBoxBg.Height - 40
      Next
    End With

  End Sub

  Protected Sub SetLocationRelativeToMainWnd()

    'center the msgbox in the main content frame/center of the MainForm
    StartPosition = FormStartPosition.Manual
    Dim ctlCenter As Point = MainForm.PicContentFrame.Location
    ctlCenter.Offset(MainForm.Left, MainForm.Top)
    ' Uses integer division. A 600-wide content frame and a 370-wide box give 300 - 185 = 115.
    ctlCenter.Offset((MainForm.PicContentFrame.Width \ 2) - (Width \ 2), _
                     (MainForm.PicContentFrame.Height \ 2) - (Height \ 2))
    'offset the center point by 34 pixels to the left and shift the window down 8 pixels
    ctlCenter.Offset(-34, 8)

    Me.Location = ctlCenter

  End Sub

  'Lets us control execution flow within msgbox logic so we can handle in-position msgboxes right here instead of from the calling routine
  Protected Shadows Function ShowDialog(Optional ByVal CenterOnMainForm As Boolean = True) As EzbMsgBoxResult
    'when the mainform is unavailable we know that the user would prefer that the
    'message box be centered on the screen they really are, so center it on the screen.

    If My.Forms.m_MainForm Is Nothing Then StartPosition = FormStartPosition.CenterScreen : MyBase.ShowDialog() : Return EzbMsgBoxDlgResult

    If CenterOnMainForm Then
      'when the mainwindow is visible though, the user would likely be better served by centering
      'the message box window on the main app window so it's more obvious when working on multiple screens
      If MainForm.InvokeRequired Then
        ' Restores a minimized main window on the main form's thread before positioning, so
        ' centring uses its restored bounds.
        MainForm.Invoke(New RestoreWindowStateDlgt(AddressOf RestoreWindowState), New Object() {MainForm})
      Else
        RestoreWindowState(MainForm)
      End If
      SetLocationRelativeToMainWnd()
    End If

    If MainForm.InvokeRequired Then
      ' The result is read from EzbMsgBoxDlgResult, which the button handlers set, not from
      ' Invoke's return value.
      MainForm.Invoke(New ShowDialogDlgt(AddressOf MyBase.ShowDialog), New Object() {MainForm})
      Return EzbMsgBoxDlgResult
    Else
      MyBase.ShowDialog(MainForm)
      Return EzbMsgBoxDlgResult
    End If

  End Function

  Protected Sub RestoreWindowState(ByVal wnd As Form)
    If wnd.WindowState = FormWindowState.Minimized Then wnd.WindowState = FormWindowState.Normal
  End Sub

  'Add one line of text to the ctor functionality with a msg that contains a variable that has the C# style {x} value.
  'This C# style bit will be populated by the message box at runtime before it is
  'displayed, and will be the # of seconds remaining until the countdown fires.

  Public Shared Function ShowEzbMsgBox_Countdown(ByVal Prompt As String, ByVal Countdown_Prompt As String, ByVal Time_Till_Close As Integer, _
    Optional ByVal Default_Return_Value As EzbMsgBoxResult = EzbMsgBoxResult.Cancel, Optional ByVal Buttons As EzbMsgBoxButtons = EzbMsgBoxButtons.OK, Optional ByVal Title As String = Nothing) As EzbMsgBoxResult

    Dim msgBox As New frmEzbMsgBox
    Dim retVal As EzbMsgBoxResult

    msgBox.UpdateTitle(Title)
    msgBox.UpdateMessage(Prompt)
    msgBox.SetCountdown(Countdown_Prompt, Time_Till_Close, Default_Return_Value)
    ' Buttons are placed after SetCountdown has grown the form, so they land below the countdown
    ' line.
    msgBox.UpdateButtons(Buttons)

    'This form must be placed on the default screen since it is a child of the main form.
    msgBox.SetLocationRelativeToMainWnd()
    msgBox.StartCountdown()
    ' False skips restoring the main window and re-centring, as the box was placed above. With no
    ' main form it is still centred on the screen.
    retVal = msgBox.ShowDialog(False)
    msgBox.msgBoxTimer.Dispose()
    If retVal = EzbMsgBoxResult.None Then retVal = msgBox.DialogResult
    msgBox.Close()
    Return retVal
  End Function

  Protected Sub SetCountdown(ByVal msg As String, ByVal secs_till_close As Integer, ByVal return_value As frmEzbMsgBox.EzbMsgBoxResult)

    countdown_msg = msg
    countdown_remaining_secs = secs_till_close
    countdown_default_result = return_value

    ' The countdown text is a composite format string. {0} receives the remaining seconds, and any
    ' higher index throws FormatException.
    lblCountdown.Text = String.Format(countdown_msg, countdown_remaining_secs)
    lblCountdown.Visible = True
    ' Adds to the label's design top, so message top 8 and height 28 give 4 + 36 = 40.
    lblCountdown.Top += lblMessage.Top + lblMessage.Height

    IncreaseSize(lblCountdown.Height + 4)

  End Sub

  Protected Sub StartCountdown()

    'start the timer
    msgBoxTimer = New Timer
    msgBoxTimer.Interval = 1000
    ' A negative count never starts the timer, so the box stays until a button is pressed. A count
    ' of 0 closes at the first tick.
    If countdown_remaining_secs >= 0 Then msgBoxTimer.Start()

  End Sub

  Protected Sub msgBoxTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles msgBoxTimer.Tick

    ' Decrementing before the check shows N down to 0 and closes on the next tick, so a 5 second
    ' countdown closes after about 6 seconds.
    countdown_remaining_secs -= 1
    If countdown_remaining_secs < 0 Then
      Me.Hide() : EzbMsgBoxDlgResult = countdown_default_result : Me.Close()
    End If
    lblCountdown.Text = String.Format(countdown_msg, countdown_remaining_secs)

  End Sub

  ''' <summary>
  ''' Off pictures also reach this from Button_Off_MouseUp, so the five pairs listed here may run
  ''' twice per press. Both calls set the same result.
  ''' </summary>
  Private Sub Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
  btnCancel_Off.Click, btnCancel_On.Click, btnNo_Off.Click, btnNo_On.Click, btnOK_Off.Click, btnOK_On.Click, _
  btnYesToAll_Off.Click, btnYesToAll_On.Click, btnNoToAll_Off.Click, btnNoToAll_On.Click

    If (sender Is btnCancel_Off) Or (sender Is btnCancel_On) Then : EzbMsgBoxDlgResult = EzbMsgBoxResult.Cancel
    ElseIf (sender Is btnNo_Off) Or (sender Is btnNo_On) Then : EzbMsgBoxDlgResult = EzbMsgBoxResult.No
    ElseIf (sender Is btnOK_Off) Or (sender Is btnOK_On) Then : EzbMsgBoxDlgResult = EzbMsgBoxResult.OK
    ElseIf (sender Is btnYes_Off) Or (sender Is btnYes_On) Then : EzbMsgBoxDlgResult = EzbMsgBoxResult.Yes
    ElseIf (sender Is btnNever_Off) Or (sender Is btnNever_On) Then : EzbMsgBoxDlgResult = EzbMsgBoxResult.Never
    ElseIf (sender Is btnLater_Off) Or (sender Is btnLater_On) Then : EzbMsgBoxDlgResult = EzbMsgBoxResult.Later
    ElseIf (sender Is btnNow_Off) Or (sender Is btnNow_On) Then : EzbMsgBoxDlgResult = EzbMsgBoxResult.Now
    ElseIf (sender Is btnYesToAll_Off) Or (sender Is btnYesToAll_On) Then : EzbMsgBoxDlgResult = EzbMsgBoxResult.YesToAll
    ElseIf (sender Is btnNoToAll_Off) Or (sender Is btnNoToAll_On) Then : EzbMsgBoxDlgResult = EzbMsgBoxResult.NoToAll
    End If

  End Sub

  Private Sub Button_Off_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles _
  btnCancel_Off.MouseDown, btnNo_Off.MouseDown, btnOK_Off.MouseDown, btnYes_Off.MouseDown, _
  btnNever_Off.MouseDown, btnLater_Off.MouseDown, btnNow_Off.MouseDown, btnYesToAll_Off.MouseDown, _
  btnNoToAll_Off.MouseDown

    Dim current_btn_off, current_btn_on As PictureBox

    current_btn_off = sender

    If sender Is btnCancel_Off Then : current_btn_on = btnCancel_On
    ElseIf sender Is btnNo_Off Then : current_btn_on = btnNo_On
    ElseIf sender Is btnOK_Off Then : current_btn_on = btnOK_On
    ElseIf sender Is btnYes_Off Then : current_btn_on = btnYes_On
    ElseIf sender Is btnNever_Off Then : current_btn_on = btnNever_On
    ElseIf sender Is btnLater_Off Then : current_btn_on = btnLater_On
    ElseIf sender Is btnNow_Off Then : current_btn_on = btnNow_On
    ElseIf sender Is btnYesToAll_Off Then : current_btn_on = btnYesToAll_On
    ElseIf sender Is btnNoToAll_Off Then : current_btn_on = btnNoToAll_On
    End If

    ' Pressed pictures have their own design positions, and copying the location keeps the pressed
    ' image in the same spot.
    current_btn_on.Location = current_btn_off.Location
    current_btn_on.Visible = True
    current_btn_off.Visible = False

  End Sub

  Private Sub Button_Off_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles _
  btnCancel_Off.MouseUp, btnNo_Off.MouseUp, btnOK_Off.MouseUp, btnYes_Off.MouseUp, _
  btnNever_Off.MouseUp, btnLater_Off.MouseUp, btnNow_Off.MouseUp, btnYesToAll_Off.MouseUp, _
  btnNoToAll_Off.MouseUp

    Dim current_btn_off, current_btn_on As PictureBox

    current_btn_off = sender

    If sender Is btnCancel_Off Then : current_btn_on = btnCancel_On
    ElseIf sender Is btnNo_Off Then : current_btn_on = btnNo_On
    ElseIf sender Is btnOK_Off Then : current_btn_on = btnOK_On
    ElseIf sender Is btnYes_Off Then : current_btn_on = btnYes_On
    ElseIf sender Is btnNever_Off Then : current_btn_on = btnNever_On
    ElseIf sender Is btnLater_Off Then : current_btn_on = btnLater_On
    ElseIf sender Is btnNow_Off Then : current_btn_on = btnNow_On
    ElseIf sender Is btnYesToAll_Off Then : current_btn_on = btnYesToAll_On
    ElseIf sender Is btnNoToAll_Off Then : current_btn_on = btnNoToAll_On
    End If

    current_btn_off.Visible = True
    current_btn_on.Visible = False

    ' Repaints the released image before the result is set and the dialog ends.
    Me.Refresh()
    Button_Click(sender, e)

  End Sub

  Private Sub ButtonAccept_Click(ByVal sender As Object, ByVal e As System.EventArgs)
    Me.Hide() : EzbMsgBoxDlgResult = EzbMsgBoxResult.OK : Me.Close()
  End Sub

  Private Sub ButtonCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs)
    Me.Hide() : EzbMsgBoxDlgResult = EzbMsgBoxResult.Cancel : Me.Close()

  End Sub

  Private Sub picCloseButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles picCloseButton.Click
    Me.ButtonCancel_Click(sender, e)
  End Sub

  Private Sub Title_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picMsgBoxTitle.MouseDown, lblTitle.MouseDown
    If e.Button = Windows.Forms.MouseButtons.Left Then
      Dim p As New Point(e.X, e.Y)
      Dim ctl As Windows.Forms.Control = CType(sender, System.Windows.Forms.Control)
      ' Stores the press point in form client coordinates so the drag keeps that point under the
      ' cursor.
      mouse_offset = Me.PointToClient(ctl.PointToScreen(p))
    End If
  End Sub

  Private Sub Title_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picMsgBoxTitle.MouseMove, lblTitle.MouseMove
    If e.Button = Windows.Forms.MouseButtons.Left Then
      Dim p As Point = MousePosition
      p.Offset(-mouse_offset.X, -mouse_offset.Y)
      Me.Location = p
    End If
  End Sub

  'space bar in edit control causes an autoplay dialog to popup on Windows XP systems (only the 1st time);
  'handle the QueryCancelAutoPlay message by returning TRUE so AutoPlay is cancelled.
  <Security.Permissions.PermissionSet(Security.Permissions.SecurityAction.Demand, Name:="FullTrust")> _
  Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)

    Select Case m.Msg
      ' The id is registered at run time, so it is compared as a value. The same name gives the
      ' same id in every process.
      Case qcapMsgId
        m.Result = New System.IntPtr(1) ' return TRUE to stop the message from being acted on.
      Case Else
        MyBase.WndProc(m)
    End Select

  End Sub

  Private Sub _FormRefreshWorker_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles _FormRefreshWorker.DoWork

    ' This event is raised, when you call the RunWorkerAsync() method.

    Do
      ' The Try sits inside the loop so a failed refresh does not end the worker.
      Try
        System.Threading.Thread.Sleep(1000)
        Me.Invalidate()

        If Me.InvokeRequired Then
          Me.Invoke(New MethodInvoker(AddressOf Me.Refresh))
        Else
          Me.Refresh()
        End If

      Catch ex As Exception
        'eat it
      End Try
    Loop

  End Sub

End Class
