' Sends mail through System.Net.Mail and keeps a saved list of SMTP settings records. EmailManager
' builds a private Email wrapper for each send and fills it with the subject, body and optional
' attachment. The second overload also copies host, port, credentials and SSL from an
' EmailConfiguration. Its constructor creates an EmailConfigurationManager and loads the record
' list from a binary file. That manager rewrites the whole file after every add or remove, and a
' binder limits which types reading the file may create.
Imports System
Imports System.Net.Mail
Imports System.Collections
Imports System.Runtime.Serialization
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.IO
Imports System.Text.RegularExpressions


Public Class EmailManager

    Private _EmailConfigurationManager As EmailConfigurationManager
    ''' <summary>
    ''' The file name is appended to APPDATAPATH as is, with no separator added, so the path is
    ''' exactly what that concatenation gives.
    ''' </summary>
    Private ReadOnly EMAIL_CONFIGURATION_PATH As String = APPDATAPATH & "EmailConfigurations.dat"

    Public ReadOnly Property EmailConfigurations() As EmailConfigurationManager
        Get
            Return _EmailConfigurationManager
        End Get
    End Property


    Public Sub New()
        ' Instantiate configuration manager and populate data from file.
        _EmailConfigurationManager = New EmailConfigurationManager()
        ' Load also records this path as the manager's active file, which every later Add and
        ' Remove writes to, so it must run before any change to the list.
        _EmailConfigurationManager.Load(EMAIL_CONFIGURATION_PATH)
    End Sub

    ''' <summary>
    ''' No SMTP settings are applied here, so the message goes through the Email default of
    ''' localhost on port 25.
    ''' </summary>
    Public Sub SendEmail(ByVal fromAddress As String, ByVal toAddress As String, ByVal subject As String, ByVal emailBody As String, Optional ByVal fileAttachment As String = "")
        ' Create the instance of Email to send.
        Dim email As New Email(fromAddress, toAddress)
        email.Subject = subject
        email.Body = emailBody

        ' A Nothing argument also compares equal to String.Empty under Visual Basic string
        ' comparison, so it skips the attachment as well.
        If fileAttachment <> String.Empty Then
            ' Add the attachment (if any).
            email.AddAttachment(fileAttachment)
        End If

        ' Send email.
        email.Send()
    End Sub

    ''' <summary>
    ''' The configuration is a structure passed by value, so this overload reads a copy and cannot
    ''' change the stored record.
    ''' </summary>
    Public Sub SendEmail(ByVal subject As String, ByVal emailBody As String, ByVal configuration As EmailConfiguration, Optional ByVal fileAttachment As String = "")
        Dim email As New Email(configuration.FromEmailAddress, configuration.ToEmailAddress)
        email.Subject = subject
        email.Body = emailBody

        ' Update SMTP settings.
        email.Host = configuration.SmtpMailHost
        email.Port = configuration.SmtpPort
        ' Assigning Username and Password always turns off default credentials, even when both
        ' values are empty.
        email.Username = configuration.SmtpUsername
        email.Password = configuration.SmtpPassword
        email.EnableSSL = configuration.EnableSSL

        If fileAttachment <> String.Empty Then
            ' Add the attachment (if any).
            email.AddAttachment(fileAttachment)
        End If

        ' Send email.
        email.Send()
    End Sub

    ''' <summary>
    ''' One Email serves one message, because Send disposes both the MailMessage and the SmtpClient,
    ''' so a new instance is needed for each send.
    ''' </summary>
    Private Class Email
        Private _Message As MailMessage
        Private _SmtpClient As SmtpClient
        Private _TextView As AlternateView
        Private _SmtpUsername As String
        Private _SmtpPassword As String
        ''' <summary>
        ''' The lazy match ends at the first closing bracket, and the newline alternative lets a tag
        ''' span lines; "&lt;p&gt;Hi &lt;b&gt;there&lt;/b&gt;&lt;/p&gt;" becomes "Hi there".
        ''' </summary>
        Private Const HTML_REGEX As String = "<(.|\n)*?>"

        Public Property Subject() As String
            Get
                Return _Message.Subject
            End Get
            Set(ByVal value As String)
                _Message.Subject = value
            End Set
        End Property

        Public Property Body() As String
            Get
                Return _Message.Body
            End Get
            Set(ByVal value As String)
                _Message.Body = value

                ' Only a message flagged as HTML gets the extra view: existing views are cleared
                ' and one plain-text view built by StripHTML is added, so repeated Body
                ' assignments never stack views.
                If _Message.IsBodyHtml Then
                    ' Clear current alternate view(s) so that we can insert the text view.
                    _Message.AlternateViews.Clear()

                    ' Insert text view from HTML body.
                    _TextView = AlternateView.CreateAlternateViewFromString(StripHTML(value), New System.Net.Mime.ContentType(System.Net.Mime.MediaTypeNames.Text.Plain))
                    _Message.AlternateViews.Add(_TextView)
                End If
            End Set
        End Property

        Public Property Host() As String
            Get
                Return _SmtpClient.Host
            End Get
            Set(ByVal value As String)
                _SmtpClient.Host = value
            End Set
        End Property

        Public Property Port() As Integer
            Get
                Return _SmtpClient.Port
            End Get
            Set(ByVal value As Integer)
                _SmtpClient.Port = value
            End Set
        End Property

        Public Property Username() As String
            Get
                Return _SmtpUsername
            End Get
            Set(ByVal value As String)
                ' The credential is rebuilt from the new name and the stored password, so the
                ' order of the two setters does not matter. Setting Username "u" gives (u,
                ' Nothing), then Password "p" gives (u, p).
                _SmtpClient.Credentials = New System.Net.NetworkCredential(value, _SmtpPassword)
                _SmtpUsername = value
                _SmtpClient.UseDefaultCredentials = False
            End Set
        End Property

        Public Property Password() As String
            Get
                Return _SmtpPassword
            End Get
            Set(ByVal value As String)
                _SmtpClient.Credentials = New System.Net.NetworkCredential(_SmtpUsername, value)
                _SmtpPassword = value
                _SmtpClient.UseDefaultCredentials = False
            End Set
        End Property

        Public Property EnableSSL() As Boolean
            Get
                Return _SmtpClient.EnableSsl
            End Get
            Set(ByVal value As Boolean)
                _SmtpClient.EnableSsl = value
            End Set
        End Property

        Public Sub New(ByVal from As String, ByVal sendTo As String)
            _Message = New MailMessage()
            _Message = New MailMessage(from, sendTo)

            ' These defaults stay in effect unless Host and Port are assigned before Send.
            _SmtpClient = New SmtpClient("localhost", 25)
        End Sub

        Public Sub AddAttachment(ByVal filePath As String)
            _Message.Attachments.Add(New Attachment(filePath))
        End Sub

        Public Sub Send()
            Try
                ' An empty host raises InvalidOperationException before sending, and the Finally
                ' block still disposes the message and client.
                If String.IsNullOrEmpty(_SmtpClient.Host) Then
                    Throw New InvalidOperationException("SMTP hostname not specified.")
                End If

                _SmtpClient.Send(_Message)
            Finally
                ' Releases the attachments' files, which stay open until the message is disposed.
                _Message.Dispose()
                _SmtpClient.Dispose()
            End Try
        End Sub

        ' Strips HTML markup from string.
        Private Function StripHTML(ByVal body As String) As String
            Return Regex.Replace(body, HTML_REGEX, String.Empty)
        End Function

        Private Function IsMessageValid(ByVal message As MailMessage) As Boolean
            If String.IsNullOrEmpty(message.From.Address) OrElse message.To.Count = 0 OrElse String.IsNullOrEmpty(message.Subject) Then
                Return False
            End If

            Return True
        End Function


    End Class

    ''' <summary>
    ''' Holds EmailConfiguration values in an ArrayList and mirrors every change to the active file
    ''' by serializing the entire list again.
    ''' </summary>
    Public Class EmailConfigurationManager
        Private _EmailConfigurationRecords As ArrayList
        Private _ActiveFile As String


        Public ReadOnly Property Count() As Integer
            Get
                Return _EmailConfigurationRecords.Count
            End Get
        End Property

        ''' <summary>
        ''' This default property lets callers write manager(i); like Item, it throws
        ''' ArgumentOutOfRangeException when i is below zero or not below Count.
        ''' </summary>
        Default Public ReadOnly Property Index(ByVal arrayIndex As Integer) As EmailConfiguration
            Get
                Return Item(arrayIndex)
            End Get
        End Property

        Public Sub New()
            _EmailConfigurationRecords = New ArrayList()
        End Sub

        Public Sub Add(ByVal configuration As EmailConfiguration)
            ' Contains compares structures by field values, so a record equal in every field to a
            ' stored one is ignored and the file is not rewritten.
            If Not ItemExistsInRecord(configuration) Then
                _EmailConfigurationRecords.Add(configuration)
                Save(_ActiveFile)
            End If
        End Sub

        Public Sub Remove(ByVal configuration As EmailConfiguration)
            If ItemExistsInRecord(configuration) Then
                ' ArrayList.Remove drops only the first equal record.
                _EmailConfigurationRecords.Remove(configuration)
                Save(_ActiveFile)
            End If
        End Sub

        Public Sub RemoveAt(ByVal index As Integer)
            ' An index out of range throws before Save runs, so the file stays unchanged.
            _EmailConfigurationRecords.RemoveAt(index)
            Save(_ActiveFile)
        End Sub

        Public Function Item(ByVal index As Integer) As EmailConfiguration
            Return _EmailConfigurationRecords(index)
        End Function

        ' Deserialize array from disk.
        Public Sub Load(ByVal filePath As String)
            ' Initialize serialization classes.
            Dim serialFormatter As New BinaryFormatter
            serialFormatter.Binder = New ConfigurationBinder()

            ' When the file is missing, the list stays empty and the path is still recorded, so
            ' the first Save creates the file.
            If System.IO.File.Exists(filePath) Then
                ' Preced to deserialize previous records.
                Using fs As New FileStream(filePath, FileMode.Open, FileAccess.ReadWrite)

                    ' Deserialize data.
                    _EmailConfigurationRecords = serialFormatter.Deserialize(fs)

                    ' Close file stream.
                    fs.Close()
                End Using
            End If

            ' Save this as the active file.
            _ActiveFile = filePath
        End Sub

        ''' <summary>
        ''' FileMode.Create truncates any existing file, so the write always replaces the previous
        ''' contents with the current list.
        ''' </summary>
        Private Sub Save(ByVal filePath As String)
            ' Initialize serialization classes.
            Dim serialFormatter As New BinaryFormatter

            ' Write to file.
            Dim fs As New FileStream(filePath, FileMode.Create, FileAccess.Write)

            ' Serialize data.
            serialFormatter.Serialize(fs, _EmailConfigurationRecords)

            ' Close file stream.
            fs.Close()
        End Sub

        Private Function ItemExistsInRecord(ByVal item As EmailConfiguration) As Boolean
            Return _EmailConfigurationRecords.Contains(item)
        End Function

        ' Allows only the record list and the program's own types to be read back.
        Private NotInheritable Class ConfigurationBinder
            Inherits SerializationBinder

            Public Overrides Function BindToType(ByVal assemblyName As String, ByVal typeName As String) As Type
                ' Type.GetType returns Nothing for a name it cannot resolve, which fails both
                ' tests below and leads to the exception.
                Dim resolved As Type = Type.GetType(typeName & ", " & assemblyName)
                ' Only ArrayList or types from this program's assembly are returned; any other
                ' type throws and aborts Deserialize in Load.
                If resolved Is GetType(ArrayList) OrElse (resolved IsNot Nothing AndAlso resolved.Assembly Is GetType(EmailConfigurationManager).Assembly) Then
                    Return resolved
                End If
                Throw New SerializationException("Unexpected type in configuration file.")
            End Function
        End Class
    End Class

End Class

''' <summary>
''' Serializable is required for BinaryFormatter to write these values inside the ArrayList. Being a
''' structure, each record is copied on read, and its value equality is what ItemExistsInRecord
''' relies on.
''' </summary>
<Serializable()> _
Public Structure EmailConfiguration
    Public FromEmailAddress As String
    Public ToEmailAddress As String
    Public SmtpMailHost As String
    Public SmtpPort As Integer
    Public SmtpUsername As String
    Public SmtpPassword As String
    Public EnableSSL As Boolean
End Structure
