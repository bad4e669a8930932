' Stand-in for the FTPClient library (FTPClient.FTPConnection), which is not available here. It
' hands the work on to the framework's FtpWebRequest. The host may carry a port ("host:port").
' Open logs in (and throws when it cannot); GetFile records a refused transfer in MessageList and
' leaves no local file, which is what its callers check for. Transfers are passive and binary, the
' only mode and type the program asks for.

Imports System.IO
Imports System.Net

Namespace FTPClient

    Public Enum FTPMode
        Passive
    End Enum

    Public Enum FTPFileTransferType
        Binary
    End Enum

    Public Class FTPConnection

        Private m_Host As String
        Private m_Credentials As NetworkCredential

        ''' <summary>
        ''' When True, every command and server reply is kept in MessageList.
        ''' </summary>
        Public Property LogMessages() As Boolean

        Public ReadOnly Property MessageList() As New ArrayList

        ''' <summary>
        ''' Connects and logs in by asking for the working directory.
        ''' </summary>
        Public Sub Open(ByVal remoteHost As String, ByVal user As String, ByVal password As String, ByVal mode As FTPMode)
            m_Host = remoteHost
            m_Credentials = New NetworkCredential(user, password)

            Dim request As FtpWebRequest = CreateRequest("", WebRequestMethods.Ftp.PrintWorkingDirectory)
            Log("OPEN " & remoteHost & " USER " & user)
            Using response As FtpWebResponse = CType(request.GetResponse(), FtpWebResponse)
                Log(response.WelcomeMessage)
                Log(response.StatusDescription)
            End Using
        End Sub

        ''' <summary>
        ''' Copies remoteFile (relative to the login directory) to localFile.
        ''' </summary>
        Public Sub GetFile(ByVal remoteFile As String, ByVal localFile As String, ByVal type As FTPFileTransferType)
            If m_Host Is Nothing Then
                Throw New InvalidOperationException("Open must be called before GetFile.")
            End If

            Dim request As FtpWebRequest = CreateRequest(remoteFile, WebRequestMethods.Ftp.DownloadFile)
            Log("RETR " & remoteFile)
            Try
                Using response As FtpWebResponse = CType(request.GetResponse(), FtpWebResponse)
                    Using input As Stream = response.GetResponseStream()
                        Using output As FileStream = File.Create(localFile)
                            input.CopyTo(output)
                        End Using
                    End Using
                    Log(response.StatusDescription)
                End Using
            Catch ex As WebException When TypeOf ex.Response Is FtpWebResponse
                ' The server refused the transfer (for example 550, no such file).
                Log(CType(ex.Response, FtpWebResponse).StatusDescription)
                If File.Exists(localFile) Then File.Delete(localFile)
            End Try
        End Sub

        Private Function CreateRequest(ByVal remotePath As String, ByVal method As String) As FtpWebRequest
            Dim request As FtpWebRequest = CType(WebRequest.Create("ftp://" & m_Host & "/" & remotePath.TrimStart("/"c)), FtpWebRequest)
            request.Method = method
            request.Credentials = m_Credentials
            request.KeepAlive = False
            Return request
        End Function

        Private Sub Log(ByVal message As String)
            If LogMessages AndAlso Not String.IsNullOrEmpty(message) Then
                MessageList.Add(message.TrimEnd())
            End If
        End Sub

    End Class

End Namespace
