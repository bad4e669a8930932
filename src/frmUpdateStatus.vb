''' <summary>
''' Shows the progress of an update download. Updates.vb sets Status, Progress, TransferRate and
''' TimeRemaining from the update manager and polls AbortRequested, which Cancel sets.
''' </summary>
Public Class frmUpdateStatus

    Private m_AbortRequested As Boolean

    ''' <summary>
    ''' Resets the window for a new download.
    ''' </summary>
    Public Sub Clear()
        m_AbortRequested = False
        btnCancel.Enabled = True
        lblStatus.Text = ""
        pbProgress.Value = 0
        lblTransferRate.Text = ""
        lblTimeRemaining.Text = ""
    End Sub

    Public ReadOnly Property AbortRequested() As Boolean
        Get
            Return m_AbortRequested
        End Get
    End Property

    Public Property Status() As String
        Get
            Return lblStatus.Text
        End Get
        Set(ByVal value As String)
            lblStatus.Text = value
        End Set
    End Property

    ''' <summary>
    ''' Percent done, 0 to 100.
    ''' </summary>
    Public Property Progress() As Integer
        Get
            Return pbProgress.Value
        End Get
        Set(ByVal value As Integer)
            pbProgress.Value = Math.Max(0, Math.Min(100, value))
        End Set
    End Property

    ''' <summary>
    ''' Bytes per second.
    ''' </summary>
    Public WriteOnly Property TransferRate() As Double
        Set(ByVal value As Double)
            lblTransferRate.Text = (value / 1024).ToString("0.0") & " KB/s"
        End Set
    End Property

    Public WriteOnly Property TimeRemaining() As TimeSpan
        Set(ByVal value As TimeSpan)
            lblTimeRemaining.Text = New DateTime(value.Ticks).ToString("HH:mm:ss")
        End Set
    End Property

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        m_AbortRequested = True
        btnCancel.Enabled = False
    End Sub

End Class
