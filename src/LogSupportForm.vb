''' <summary>
''' Collects the user's contact details and problem description and sends the logs to support
''' through a LogSupportManager. The details are kept in the registry (SaveUserDataInTheRegistry)
''' and filled in next time (GetUserData).
''' </summary>
Public Class LogSupportForm

    Private m_Manager As LogSupportManager

    Private Sub btnSend_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSend.Click
        m_Manager = New LogSupportManager
        m_Manager.UserInformation.FirstName = txtFirstName.Text.Trim
        m_Manager.UserInformation.LastName = txtLastName.Text.Trim
        m_Manager.UserInformation.EmailAddress = txtEmailAddress.Text.Trim
        m_Manager.UserInformation.PhoneNumber = txtPhoneNumber.Text.Trim
        m_Manager.ProblemDescription = txtProblemDescription.Text

        btnSend.Enabled = False
        btnClose.Enabled = False
        tmrProgress.Start()
        Try
            SaveUserDataInTheRegistry(m_Manager)

            ' Blocks until the upload and the service call have finished; the timer shows the
            ' manager's progress meanwhile.
            m_Manager.SendLogsToSupport()
            ShowProgress()
            btnClose.Text = "Close"
        Catch ex As ArgumentException
            lblStatus.Text = ""
            EzbMsgBox(ex.Message, MessageBoxButtons.OK, "Send Logs to Support")
            btnSend.Enabled = True
        Catch ex As Exception
            WriteToLog("Error sending logs to support: " & ex.ToString)
            lblStatus.Text = "Sending failed."
            EzbMsgBox("The logs could not be sent: " & ex.Message, MessageBoxButtons.OK, "Send Logs to Support")
            btnSend.Enabled = True
        Finally
            tmrProgress.Stop()
            btnClose.Enabled = True
        End Try
    End Sub

    Private Sub tmrProgress_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrProgress.Tick
        ShowProgress()
    End Sub

    Private Sub ShowProgress()
        lblStatus.Text = m_Manager.Status
        If m_Manager.ProgressUntrackable Then
            pbProgress.Style = ProgressBarStyle.Marquee
        Else
            pbProgress.Style = ProgressBarStyle.Blocks
            pbProgress.Value = Math.Max(0, Math.Min(100, m_Manager.Progress))
        End If
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

End Class
