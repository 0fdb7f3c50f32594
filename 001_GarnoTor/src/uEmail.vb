' Sends plain-text email for a client over SMTP and records it in the client's contact history.
' GetEMailSettings loads server and sender details into instance properties. GetEmailAddress finds
' a client's address and stores that client's GUID. SendEmail builds and sends the message, then
' calls AddToContactHistory, which saves the body against that GUID through an XPO unit of work.
' GetEMailSettings must run before SendEmail, and ClientGUID must be set before any send that
' writes history. CheckMailServer is a shared connectivity probe.
Imports System.IO
Imports System.Net.Mail
Imports DevExpress.Xpo
Imports System.Windows.Forms

Namespace GarnoTor
Public Class uEmail


    ''' <summary>
    ''' Reminder settings kept by GetEMailSettings; SendEmail reads PracticeName from here for
    ''' Notification subjects, so a Notification send before GetEMailSettings has no settings to
    ''' read.
    ''' </summary>
    Private _aRS As TaldaRo.AutoReminderSettings
    Private _Attachment As System.Net.Mail.Attachment
    Private _AdhocEmailSubjectLine As String
    Private _ClientGUID As Guid

    Private _ComputerName As String
    Private _EmailAddress As String
    Private _MessageBody As String
    Private _Sendername As String
    Private _SMTPConfirmationSubjectLine As String
    Private _SMTPServer As String
    Private _SMTPJobEmailSubjectLine As String
    ''' <summary>
    ''' Default SMTP port, kept until GetEMailSettings overwrites it; a stored 0 is also replaced by
    ''' 25 there.
    ''' </summary>
    Private _SMTPPort As Int32 = 25
    Private _SMTPSendFromAddress As String
    Private _SMTPSendFromName As String
    ''' <summary>
    ''' Timeout in seconds; SendEmail multiplies it by 1000 because SmtpClient.Timeout takes
    ''' milliseconds.
    ''' </summary>
    Private _SMTPTimeout As Int32 = 10
    Private _SMTPPassword As String = ""
    Private _SMTPUsername As String = ""
    Private _SessionID As String
    Private _UseSSL As Boolean

    ''' <summary>
    ''' Chooses the subject in SendEmail and whether the send is logged: Job, Confirmation, Adhoc
    ''' and Appointments are logged, while Notification and Tasks are not.
    ''' </summary>
    Public Enum EmailMessageType
        Job
        Confirmation
        Adhoc
        Notification
        Tasks
        Appointments

    End Enum

    ''' <summary>
    ''' Server details come from application settings, and the sender name and address come from the
    ''' practice's reminder settings. A zero port or timeout falls back to 25 or 10 seconds. Returns
    ''' False when the server, sender name or from address is empty or Nothing, although the values
    ''' are still stored.
    ''' </summary>
    Public Function GetEMailSettings(ByVal ARS As TaldaRo.AutoReminderSettings) As Boolean
        _aRS = ARS
        SMTPServer = My.Settings.SMTPServer
        SMTPSendFromName = ARS.PracticeName
        SMTPSendFromAddress = ARS.AutoReminderFromEmail
        SMTPUsername = My.Settings.SMTPUsername
        SMTPPassword = My.Settings.SMTPPassword
        SMTPPort = My.Settings.SMTPPort
        If SMTPPort = 0 Then
            SMTPPort = 25
        End If
        SMTPTimeout = My.Settings.SMTPTimeout
        If SMTPTimeout = 0 Then
            SMTPTimeout = 10
        End If
        UseSSL = My.Settings.SMTPUseSSL
        If SMTPServer = String.Empty OrElse
           SMTPSendFromName = String.Empty OrElse
           SMTPSendFromAddress = String.Empty Then Return False
        Return True
    End Function

    Public Property Attachment() As System.Net.Mail.Attachment
        Get
            Return _Attachment
        End Get
        Set(ByVal Value As System.Net.Mail.Attachment)
            _Attachment = Value
        End Set
    End Property

    Public Property AdhocEmailSubjectLine() As String
        Get
            Return _AdhocEmailSubjectLine
        End Get
        Set(ByVal Value As String)
            _AdhocEmailSubjectLine = Value
        End Set
    End Property


    Public Property ClientGUID() As Guid
        Get
            Return _ClientGUID
        End Get
        Set(ByVal Value As Guid)
            _ClientGUID = Value
        End Set
    End Property

    Public Property ComputerName() As String
        Get
            Return _ComputerName
        End Get
        Set(ByVal Value As String)
            _ComputerName = Value
        End Set
    End Property

    Public Property EmailAddress() As String
        Get
            Return _EmailAddress
        End Get
        Set(ByVal Value As String)
            _EmailAddress = Value
        End Set
    End Property

    Public Property MessageBody() As String
        Get
            Return _MessageBody
        End Get
        Set(ByVal Value As String)
            _MessageBody = Value
        End Set
    End Property

    Public Property Sendername() As String
        Get
            Return _Sendername
        End Get
        Set(ByVal Value As String)
            _Sendername = Value
        End Set
    End Property

    Public Property SMTPConfirmationSubjectLine() As String
        Get
            Return _SMTPConfirmationSubjectLine
        End Get
        Set(ByVal Value As String)
            _SMTPConfirmationSubjectLine = Value
        End Set
    End Property

    Public Property SMTPServer() As String
        Get
            Return _SMTPServer
        End Get
        Set(ByVal Value As String)
            _SMTPServer = Value
        End Set
    End Property

    Public Property SMTPJobEmailSubjectLine() As String
        Get
            Return _SMTPJobEmailSubjectLine
        End Get
        Set(ByVal Value As String)
            _SMTPJobEmailSubjectLine = Value
        End Set
    End Property

    Public Property SMTPPort() As Int32
        Get
            Return _SMTPPort
        End Get
        Set(ByVal Value As Int32)
            _SMTPPort = Value
        End Set
    End Property

    Public Property SMTPSendFromAddress() As String
        Get
            Return _SMTPSendFromAddress
        End Get
        Set(ByVal Value As String)
            _SMTPSendFromAddress = Value
        End Set
    End Property

    Public Property SMTPSendFromName() As String
        Get
            Return _SMTPSendFromName
        End Get
        Set(ByVal Value As String)
            _SMTPSendFromName = Value
        End Set
    End Property

    Public Property SMTPTimeout() As Int32
        Get
            Return _SMTPTimeout
        End Get
        Set(ByVal Value As Int32)
            _SMTPTimeout = Value
        End Set
    End Property

    Public Property SMTPPassword() As String
        Get
            Return _SMTPPassword
        End Get
        Set(ByVal value As String)
            _SMTPPassword = value
        End Set
    End Property

    Public Property SMTPUsername() As String
        Get
            Return _SMTPUsername
        End Get
        Set(ByVal value As String)
            _SMTPUsername = value
        End Set
    End Property

    Public Property SessionID() As String
        Get
            Return _SessionID
        End Get
        Set(ByVal Value As String)
            _SessionID = Value
        End Set
    End Property

    Public Property UseSSL() As Boolean
        Get
            Return _UseSSL
        End Get
        Set(ByVal Value As Boolean)
            _UseSSL = Value
        End Set
    End Property

    ''' <summary>
    ''' Checks general internet reachability, not the configured SMTP server, by fetching a public
    ''' web page; any exception, such as no network or an HTTP error status, gives False.
    ''' </summary>
    Public Shared Function CheckMailServer() As Boolean

        Dim objrequest As Net.WebRequest

        objrequest = Net.WebRequest.Create(New Uri("http://www.google.com"))

        Try
            objrequest.GetResponse().Close()
            objrequest = Nothing
            Return True
        Catch ex As Exception
            objrequest = Nothing
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Writes one Email contact record in its own unit of work, using the MessageBody last set by
    ''' SendEmail and the client looked up by ClientGUID, so both must be set first. The record gets
    ''' today's date, the current time and a fixed user ID of -1.
    ''' </summary>
    Public Sub AddToContactHistory()

        Using uow = New UnitOfWork()
            Dim Contact = New TaldaRo.Contacts(uow)

            Contact.MessageDetail = MessageBody
            Contact.ContactDate = DateTime.Today
            Contact.ContactTime = DateTime.Now
            Contact.ContactTypeID = ContactType.Email
            Contact.AddedByUserID = -1
            Contact.Client = uow.GetObjectByKey(Of TaldaRo.Client)(ClientGUID)
            uow.CommitChanges()
        End Using

    End Sub

    ''' <summary>
    ''' Returns the first address flagged PrimaryEmail; if none is primary, it returns the last one
    ''' iterated, or an empty string when the client has none. For addresses A, B and C with none
    ''' primary it returns C; with B primary it returns B at once. It also stores the GUID in
    ''' ClientGUID, which AddToContactHistory later uses.
    ''' </summary>
    Public Function GetEmailAddress(ByVal _ClientGUID As Guid) As String
        ClientGUID = _ClientGUID
        Dim ea As String = String.Empty
        Using uow = New UnitOfWork()
            ' The GUID is formatted into the criteria string as a quoted literal and compared with
            ' the related client's Oid.
            Dim criteria As DevExpress.Data.Filtering.CriteriaOperator = DevExpress.Data.Filtering.CriteriaOperator.Parse(String.Format("Client.Oid = '{0}'", _ClientGUID))
            Dim emails As New XPCollection(Of TaldaRo.Email)(uow, criteria)
            For Each email As TaldaRo.Email In emails
                If email.PrimaryEmail Then
                    ea = email.EmailAddress
                    Return ea
                Else
                    ea = email.EmailAddress
                End If
            Next
        End Using
        Return ea
    End Function

    ''' <summary>
    ''' Sends one message to every address in the list and returns True on success; send failures
    ''' are rethrown rather than returned as False. Settings must already have been loaded by
    ''' GetEMailSettings.
    ''' </summary>
    Public Function SendEmail(ByVal _EmailAddress As List(Of String), ByVal _Message As String, ByVal _EmailMessageType As EmailMessageType, Optional ByVal _attachments As List(Of String) = Nothing, Optional ByVal TestMessage As Boolean = False, Optional ByVal IsEmail2SMS As Boolean = False) As Boolean
        Dim result As Boolean = False
        MessageBody = _Message

        Dim Subject As String

        ' Example: a Confirmation sent as email-to-SMS gets an empty subject, while an ordinary
        ' Confirmation uses SMTPConfirmationSubjectLine; Notification builds its subject from the
        ' current time and the practice name.
        Select Case _EmailMessageType
            Case EmailMessageType.Job
                Subject = SMTPJobEmailSubjectLine
            Case EmailMessageType.Confirmation
                If IsEmail2SMS = True Then
                    Subject = ""
                Else
                    Subject = SMTPConfirmationSubjectLine
                End If
            Case EmailMessageType.Adhoc, EmailMessageType.Tasks, EmailMessageType.Appointments
                Subject = AdhocEmailSubjectLine
            Case EmailMessageType.Notification
                Subject = ($"Lanririo Notification - {DateTime.Now}: {_aRS.PracticeName}")
            Case Else
                Subject = String.Empty
        End Select

        Dim objMessage As New System.Net.Mail.MailMessage

        Try
            Dim defaultEmailFromAddress As String
            Dim defaultEmailFromName As String

            If _EmailMessageType = EmailMessageType.Notification Then
                defaultEmailFromAddress = SMTPSendFromAddress
            Else
                If IsEmail2SMS = False Then
                    defaultEmailFromName = SMTPSendFromName
                End If
                defaultEmailFromAddress = SMTPSendFromAddress
            End If

            For Each emailAddress As String In _EmailAddress
                objMessage.[To].Add(emailAddress)
            Next

            ' The From header always uses the stored address and name, whatever message type or
            ' email-to-SMS flag is passed.
            objMessage.From = New MailAddress(SMTPSendFromAddress, SMTPSendFromName)

            If String.IsNullOrWhiteSpace(SMTPSendFromAddress) = False Then objMessage.ReplyToList.Add(SMTPSendFromAddress)

            objMessage.Subject = Subject
            objMessage.Body = _Message
            objMessage.IsBodyHtml = False
            Dim attachmentsAdded As String = ""

            ' Each path becomes a file attachment, and attachmentsAdded collects the bare file
            ' names, each followed by a semicolon, for example "a.pdf;b.txt;". Nothing or an empty
            ' list adds none.
            If Not IsNothing(_attachments) Then
                If _attachments.Count > 0 Then
                    For Each _attach As String In _attachments
                        objMessage.Attachments.Add(New Attachment(_attach))
                        attachmentsAdded &= My.Computer.FileSystem.GetFileInfo(_attach).Name & ";"
                    Next
                End If
            End If

            Dim objSmtp As New System.Net.Mail.SmtpClient

            objSmtp.Host = SMTPServer

            ' The one relay host matched here is compared in lower case and forced to port 587
            ' with SSL, ignoring SMTPPort and UseSSL; any other host uses the stored settings.
            If SMTPServer.ToLower.Equals("smtp-relay.sendinblue.com") Then
                objSmtp.Port = 587
                objSmtp.EnableSsl = True
            Else
                objSmtp.Port = SMTPPort
                objSmtp.EnableSsl = UseSSL
            End If

            ' Credentials are sent only when a username is set; an empty username means an
            ' anonymous connection even if a password is stored.
            If Not String.IsNullOrEmpty(SMTPUsername) Then
                objSmtp.Credentials = New System.Net.NetworkCredential(SMTPUsername, SMTPPassword)
            Else
                objSmtp.Credentials = Nothing
            End If

            ' Converts seconds to milliseconds, so the default 10 becomes 10000.
            objSmtp.Timeout = SMTPTimeout * 1000

            objSmtp.Send(objMessage)
            result = True

        Catch ex As Exception
            ' Rethrowing leaves the method before the history step, so a failed send writes no
            ' contact record.
            Throw ex
        Finally
            ' Disposing the message also releases the attachment file handles, whether the send
            ' succeeded or failed.
            objMessage.Dispose()
        End Try
        ' History is written only for real sends that are neither tests nor email-to-SMS, and
        ' never for Notification or Tasks messages; it relies on ClientGUID having been set
        ' beforehand.
        If TestMessage = False AndAlso IsEmail2SMS = False AndAlso _EmailMessageType <> EmailMessageType.Notification AndAlso _EmailMessageType <> EmailMessageType.Tasks Then AddToContactHistory()

        ' Reaching this line means Send completed, so result is True here.
        Return result
    End Function

End Class
End Namespace
