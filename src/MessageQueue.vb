Imports DD4.WebServices.EzMessageQueue
Imports DD4.Forms
Imports DD4.Helpers
Imports Microsoft.Win32
Imports System.ComponentModel
Imports System.Threading

''' <summary>
''' Contains functions for querying and managing objects 
''' in the EzMessageQueue system
''' </summary>
Friend Module MessageQueue

    'Subkey
    Private Const MESSAGE_QUEUE_SUBKEY As String = "EzMessageQueue"
    'Entry
    Private Const LAST_MESSAGE As String = "LastMessageReceived"
    ''' <summary>
    ''' Milliseconds, because it is passed to Thread.Sleep.
    ''' </summary>
    Private Const ONE_HOUR As Integer = 3600000

    ''' <summary>
    ''' WithEvents lets MessageQueueChecker_DoWork attach to this worker through its Handles clause.
    ''' </summary>
    Private WithEvents _MessageQueueChecker As BackgroundWorker

    'Storing these must persist the lifetime
    Private _MessageForm As EzMessageQueueForm

    ''' <summary>
    ''' Begins to perform periodic check for new messages 
    ''' sent from support to the end user (from the server)
    ''' </summary>
    Public Sub StartCheckingForMessages()

        _MessageQueueChecker = New BackgroundWorker
        _MessageForm = New EzMessageQueueForm

        _MessageQueueChecker.WorkerSupportsCancellation = True
        ' DoWork runs on a thread-pool thread, so the wait in its loop does not block the caller.
        _MessageQueueChecker.RunWorkerAsync()
    End Sub

    ''' <summary>
    ''' Shows at most one message per call: the first of today's messages for this product that has
    ''' not already been recorded as shown. Any exception is only logged.
    ''' </summary>
    Public Sub DisplayLatestMessageFromQueue()
        Dim MessageQueue As New EzMessageQueue()
        Dim ProductName As String = FeatureSets.AppName

        Try
            MessageQueue.Timeout = 2000
            Cursor.Current = Cursors.WaitCursor
            Dim Messages() As Message = MessageQueue.GetProductMessagesForDate(ProductName, Today.ToShortDateString)
            Cursor.Current = Cursors.Default

            ' For example, if the stored ID is 12 and the IDs are 10, 13 and 14, then 13 is shown
            ' and stored. A later call shows 14.
            For Each M As Message In Messages
                If Not HasMessageBeenDisplayed(M) Then
                    _MessageForm = New EzMessageQueueForm
                    _MessageForm.DisplayMessage(M.Title, M.Body, M.URL)

                    MarkMessageAsReceived(M)

                    Return
                End If
            Next
        Catch ex As Exception
            Debug_WriteLine("--> Error displaying EzMessageQueue items: " & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' A message counts as shown when its ID is at or below the stored LastMessageReceived value.
    ''' If the key is missing or the value is empty, this returns False.
    ''' </summary>
    Private Function HasMessageBeenDisplayed(ByVal message As Message) As Boolean
        Dim Key As RegistryKey = Registry.LocalMachine
        Key = Key.OpenSubKey("Software\DPS\EzBackup\" & MESSAGE_QUEUE_SUBKEY)

        If Not Key Is Nothing Then
            If Not Key.GetValue(LAST_MESSAGE, "") = String.Empty Then
                If Convert.ToInt32(Key.GetValue(LAST_MESSAGE, "")) >= message.ID Then
                    Key.Close()
                    Return True
                End If
            End If
            Key.Close()
        End If

        Return False
    End Function

    Private Sub MarkMessageAsReceived(ByVal message As Message)
        Dim Key As RegistryKey = Registry.LocalMachine
        ' The parent key is opened writable so that the subkey can be created under it when it
        ' does not exist yet.
        Key = Key.OpenSubKey("Software\DPS\EzBackup\", True)
        Dim ParentKey As RegistryKey = Key
        Dim ProbeKey As RegistryKey = Key.OpenSubKey(MESSAGE_QUEUE_SUBKEY)

        If ProbeKey Is Nothing Then
            Key = Key.CreateSubKey(MESSAGE_QUEUE_SUBKEY)
        Else
            ProbeKey.Close()
            Key = Key.OpenSubKey(MESSAGE_QUEUE_SUBKEY, True)
        End If

        ' The ID is stored as a string, which HasMessageBeenDisplayed converts back with
        ' Convert.ToInt32. The value is overwritten even if it was higher before.
        Key.SetValue(LAST_MESSAGE, message.ID.ToString)
        Key.Close()
        ParentKey.Close()
    End Sub

    Private Sub MessageQueueChecker_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles _MessageQueueChecker.DoWork
        ' Cancellation is checked only after each eight-hour sleep finishes.
        Do While Not _MessageQueueChecker.CancellationPending
            ' The flag is set right away on the first pass, then once per cycle.
            m_DisplayMessage = True

            ' Sleep for 8 hours
            Thread.Sleep(8 * ONE_HOUR)
        Loop
    End Sub
End Module
