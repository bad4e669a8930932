Public Class EzMessageQueueForm


#Region "Private Variables/Public Properties"

    ' When the form fades down it needs a target Y position
    ' to stop at, otherwise it loops forever
    Private _TargetY As Integer

#End Region


#Region "Public Methods"

    ' Helper method to display a message without worrying about 
    ' positioning or non-response of the calling thread
    Public Sub DisplayMessage(ByVal title As String, ByVal body As String, Optional ByVal url As String = "")

        ' Position the window
        PositionWindow()

        ' Show and bring to the front when needed
        ' This is especially needed when receiving multiple messages
        Me.Show()
        Me.BringToFront()


        ' Assign text to controls
        lblHeader.Text = title
        lblBody.Text = body
        lnkMoreInformation.Text = url

        If url = String.Empty Then
            lblMoreInformation.Visible = False
            lnkMoreInformation.Visible = False
        Else
            lblMoreInformation.Visible = True
            lnkMoreInformation.Visible = True
        End If

        ' Fade in
        ' Tricky, but used to avoid non-respondent calling thread
        System.Threading.Thread.Sleep(25)
        FadeUp()
    End Sub

#End Region


#Region "Private Methods"

    ' Slides the window up from the bottom edge of the screen
    Private Sub FadeUp()
        Dim loc As System.Drawing.Point = New System.Drawing.Point
        ' This switch applies to every control in the process, not only this form.
        System.Windows.Forms.Control.CheckForIllegalCrossThreadCalls = False

        ' Moves 10 px every 25 ms and may stop up to 9 px above the target. For a 1080 px screen
        ' and a 260 px form, the target is 770, reached in 31 steps, about 0.8 s.
        While Me.Location.Y > _TargetY
            loc.X = Location.X
            loc.Y = Location.Y - 10
            Me.Location = loc
            Me.BringToFront()
            ' The loop holds the UI thread, so repaint explicitly or the form stays blank while
            ' moving.
            Refresh()
            System.Threading.Thread.Sleep(25)
        End While

    End Sub

    ' Slides the window down below the bottom edge of the screen
    Private Sub FadeDown()
        Dim loc As System.Drawing.Point = New System.Drawing.Point
        System.Windows.Forms.Control.CheckForIllegalCrossThreadCalls = False

        While Me.Location.Y < _TargetY
            loc.X = Location.X
            loc.Y = Location.Y + 10
            Me.Location = loc
            Me.BringToFront()
            System.Threading.Thread.Sleep(25)
        End While
        Me.Close()
    End Sub

    ' Places the form just below the bottom right corner of the screen
    Private Sub PositionWindow()
        Dim loc As System.Drawing.Point = New System.Drawing.Point

        loc.X = (System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width - Me.Width)
        loc.Y = (System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height)
        ' Start fully below the screen and stop 50 px above its bottom edge.
        Me._TargetY = (System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height - Me.Height) - 50
        Me.Location = loc

    End Sub

#End Region


#Region "EVENT HANDLERS"

    ' When the mouse clicks down on the close button
    Private Sub btnClose_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnClose.MouseDown
        Me.btnClose_On.Visible = True
        Me.btnClose.Visible = False
    End Sub

    ' When the mouse clicks up on the close button
    Private Sub btnClose_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnClose.MouseUp
        ' Fade out
        Me._TargetY = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height
        ' Reset the target first. After sliding up, Y is already at or just above the old target,
        ' so FadeDown would close almost at once without sliding.
        FadeDown()
    End Sub

    ' When someone clicks the close X
    Private Sub picCloseButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picCloseButton.Click
        Me._TargetY = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height
        FadeDown()
    End Sub

    ' When the More Info link is clicked
    Private Sub lnkMoreInformation_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkMoreInformation.LinkClicked
        ' Quotes inside the URL become %22 and the whole is wrapped in quotes, so IExplore gets it
        ' as one argument even with spaces.
        System.Diagnostics.Process.Start("IExplore", """" & Me.lnkMoreInformation.Text.Replace("""", "%22") & """")
    End Sub

#End Region

End Class
