' Sends appointment reminders by SMS or email for appointments in a window of days, records each
' attempt as a history row, and flags the reminded appointments in the Appointments table. A
' caller loads the shared settings record aRS through GetAutoReminderSettings or
' CreateAutoReminderSettings first, because every send path and both IReminders getters read it.
' ProcessSMSAppointments or ProcessEmailAppointments then opens a shared UnitOfWork, loads the
' template into Message, queries the due reminders and calls the matching per-reminder sender in a
' loop. Each sender reports through the shared fields _sentTo, _reason and successfullySent, which
' the loop reads to write history and to append HTML table rows to msgToSend. All of this state is
' Shared, so the calls depend on running one at a time.
Option Strict On
Imports DevExpress.Data.Filtering
Imports DevExpress.Xpo
Imports System.Data.SqlClient

Namespace GarnoTor
Public Class SMSProcessor
    Inherits System.ComponentModel.Component
    Implements IReminders

    ''' <summary>
    ''' Chains to the parameterless constructor, then registers with the container so that disposing
    ''' the container also disposes this component.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Public Sub New(ByVal container As System.ComponentModel.IContainer)
        MyClass.New()
        If (container IsNot Nothing) Then
            container.Add(Me)
        End If
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    'Component overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Releases the designer components only when disposing is True; the Finally makes the base
        ' Dispose run even if that release throws.
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Component Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Component Designer
    'It can be modified using the Component Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
    End Sub

#Region "Vars"
    ''' <summary>
    ''' Settings record for the current run, set by GetAutoReminderSettings or
    ''' CreateAutoReminderSettings; it stays Nothing until one of them has run.
    ''' </summary>
    Shared aRS As TaldaRo.AutoReminderSettings
    Private Shared _session As Session
    ''' <summary>
    ''' Creates the Session on XpoDefault.DataLayer the first time it is read, so that data layer
    ''' must be configured before first use; the setter only stores a different instance.
    ''' </summary>
    Public Shared Property session() As Session
        Get
            If _session Is Nothing Then
                _session = New Session(XpoDefault.DataLayer)
            End If
            Return _session
        End Get
        Set(ByVal value As Session)
            If _session IsNot value Then
                _session = value
            End If
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Looks up the settings row whose ARSID is 1 through a criteria parsed from the text ARSID=1.
    ''' When no row exists both the return value and aRS are Nothing and the provider logic is
    ''' skipped.
    ''' </summary>
    Public Shared Function GetAutoReminderSettings() As TaldaRo.AutoReminderSettings
        Dim criteria = CriteriaOperator.Parse(TaldaRo.AutoReminderSettings.Fields.ARSID.PropertyName & "=" & "1")
        aRS = session.FindObject(Of TaldaRo.AutoReminderSettings)(criteria)
        If Not aRS Is Nothing Then
            ' A provider from Main.SMSPROVIDER wins unless it is the built-in default. In that case the stored
            ' provider is used, or ESMS when none is stored. These changes are not saved here.
            If Main.SMSPROVIDER = My.Resources.C1 Then
                If Not String.IsNullOrEmpty(aRS.SMSProvider) Then
                    Main.logCommand("Valid SMS Provider found in Settings. Using SMS Provider " & aRS.SMSProvider, True)
                Else
                    aRS.SMSProvider = "ESMS"
                    Main.logCommand("No SMS Provider found in RenraRio or Ini file. Setting to ESMS as default", True)
                End If
            Else
                aRS.SMSProvider = Main.SMSPROVIDER
            End If
        End If
        Return aRS
    End Function
    ''' <summary>
    ''' Builds the settings row with ARSID 1, so a later GetAutoReminderSettings finds it. Reminders
    ''' are on, contact and account fields are blank, days in advance are 3 on Friday, 0 at the
    ''' weekend and 1 on other days, and the provider is ESMS. It saves the row through the shared
    ''' session and makes it the current aRS.
    ''' </summary>
    Public Shared Function CreateAutoReminderSettings() As TaldaRo.AutoReminderSettings
        aRS = New TaldaRo.AutoReminderSettings(session)
        With aRS
            .ARSID = 1
            .AutoReminder = True
            .AutoReminderFromEmail = ""
            .AutoReminderFromPhone = ""
            .AutoReminderNotifyEmail = ""
            .AutoReminderNotifyPhone = ""
            .AutoReminderSMSAccount = ""
            .AutoReminderSMSPassword = ""
            .DaysInAdvance_Fri = 3
            .DaysInAdvance_Mon = 1
            .DaysInAdvance_Sat = 0
            .DaysInAdvance_Sun = 0
            .DaysInAdvance_Thu = 1
            .DaysInAdvance_Tue = 1
            .DaysInAdvance_Wed = 1
            .ReplyToEmail = True
            .SMSProvider = "ESMS"
        End With
        session.Save(aRS)
        Return aRS
    End Function
    ''' <summary>
    ''' Logs the error and returns False instead of throwing; returns True only when Save completed.
    ''' </summary>
    Public Shared Function SaveAutoReminderSettings(ByVal ars As TaldaRo.AutoReminderSettings) As Boolean
        Try
            session.Save(ars)
        Catch ex As Exception
            Main.logCommand("Unable to save settings to RenraRio DB. " & ex.Message, False)
            Return False
        End Try
        Return True
    End Function
    ''' <summary>
    ''' DAYSTOPROCESS arrives as text and is converted with CInt before the Try, so a non-numeric
    ''' value throws to the caller. msgToSend is ByRef and only gets rows appended. ReplyOption 1
    ''' sends each SMS as an email, and 3 adds a pause between sends.
    ''' </summary>
    Public Shared Sub ProcessSMSAppointments(ByVal DAYSTOPROCESS As String, ByRef msgToSend As String, ByVal TestRun As Boolean, _
                                             ByVal ReplyOption As Integer)

        ' A fresh UnitOfWork per run; GetSMSAppointments queries through it and the history rows
        ' are created in it, so it must be set before either happens.
        _uow = New UnitOfWork(XpoDefault.DataLayer)

        GetDefaultMessage(ReminderType.SMS)
        RemindersToSend = GetSMSAppointments(CInt(DAYSTOPROCESS))

        ' A new list per run, so the Finally flags only this run's appointments.
        successfullySent = New ArrayList
        Dim i As Integer = 0
        Try
            Dim count As Integer = RemindersToSend.Count - 1
            Main.logCommand(String.Format("Attempting to send SMS to {0} appointments", RemindersToSend.Count), True)
            For i = 0 To count
                ' Reset for each reminder so that a path which sets neither value does not carry
                ' the previous reminder's recipient or reason into its history row.
                _sentTo = String.Empty
                _reason = ApplicationEnums.FailureReason.Unknown
                Try
                    Dim Result As Boolean = SendAppointmentSMS(RemindersToSend(i), TestRun, ReplyOption)
                    ' A test run writes no history row and no log line here, but the report row
                    ' below is still added.
                    If Not TestRun Then
                        Dim history As New AutoReminderHistory(_uow)
                        history.ClientGUID = RemindersToSend(i).ClientGUID
                        history.AppointmentGUID = RemindersToSend(i).AppointmentGUID
                        history.AppointmentStartTime = RemindersToSend(i).AppointmentStartTime
                        ' _smsReminder is the sender that SendAppointmentSMS just created. Nothing
                        ' or empty UserInfo stores Guid.Empty, and text that is not a GUID makes
                        ' New Guid throw into the inner Catch, so that reminder then gets no
                        ' report row.
                        If IsNothing(_smsReminder.UserInfo) OrElse String.Empty.Equals(_smsReminder.UserInfo) Then
                            history.InternalSessionID = Guid.Empty
                        Else
                            history.InternalSessionID = New Guid(_smsReminder.UserInfo)
                        End If
                        history.NotificationType = "SMS"
                        history.SendDateTime = Date.Now
                        history.SentTo = _sentTo
                        ' Stores the integer value of the FailureReason enum.
                        history.SMSResultCode = CInt(_reason)
                        history = Nothing
                        ' Commits after each reminder so earlier history rows stay saved when a
                        ' later reminder fails.
                        _uow.CommitChanges()
                        Main.logCommand(String.Format("Sending reminder SMS to {0}", _sentTo), Result, "Reason:" & _reason.ToString)
                    End If
                    Dim reason As String = _reason.ToString
                    ' SendAppointmentSMS does not set _reason on success, so a sent SMS still
                    ' reads Unknown here; the report words it as not indicating a problem.
                    If reason.ToLower = "unknown" Then reason = "would not indicate a problem"
                    ' Six-column row of recipient, result, channel, client name, start time and
                    ' reason; the caller supplies the surrounding table markup.
                    msgToSend = msgToSend & String.Format("<tr><td>{0}</td><td>{1}</td><td>{2}</td><td>{3}</td><td>{4}</td><td>{5}</td></tr>",
                                                          _sentTo, Result, "SMS", RemindersToSend(i).Client.ClientFirstLastName, RemindersToSend(i).AppointmentStartTime.ToString, reason
                      )
                    ' Pauses only under ReplyOption 3 and never after the last reminder. For
                    ' example, four reminders with a 5 second setting give three pauses, 15
                    ' seconds in all.
                    If ReplyOption = 3 Then
                        If i < count Then ThrottleSending()
                    End If
                Catch ex As Exception
                    Main.logCommand(String.Format("Sending reminder SMS to {0}", _sentTo), False, ex.Message)
                End Try
            Next
        Catch ex As Exception
            Main.logCommand("SMS Error", False, ex.Message)
        Finally
            Main.logCommand("Updating database with results", True, "BOX")
            UpdateAppointmentReminderInfo(ReminderType.SMS, TestRun)
            successfullySent = Nothing
            Main.logCommand("Finished updating database with results", True, "BOX")
            _uow.CommitChanges()
        End Try
    End Sub
    ''' <summary>
    ''' Same flow as the SMS run, but the history row is written even in a test run, stores no
    ''' result code, and the pause follows every send but the last whatever the options.
    ''' </summary>
    Public Shared Sub ProcessEmailAppointments(ByVal DAYSTOPROCESS As String, ByRef msgToSend As String, ByVal TestRun As Boolean)
        _uow = New UnitOfWork(XpoDefault.DataLayer)

        GetDefaultMessage(ReminderType.EMail)
        RemindersToSend = GetEmailAppointments(CInt(DAYSTOPROCESS))

        successfullySent = New ArrayList
        Try
            Dim i As Integer = 0
            Dim count As Integer = RemindersToSend.Count - 1
            For i = 0 To count
                _sentTo = String.Empty
                _reason = ApplicationEnums.FailureReason.Unknown
                Try
                    Dim result As Boolean = SendAppointmentEmail(RemindersToSend(i), TestRun)

                    Dim history As New AutoReminderHistory(_uow)
                    history.ClientGUID = RemindersToSend(i).ClientGUID
                    history.AppointmentGUID = RemindersToSend(i).AppointmentGUID
                    history.AppointmentStartTime = RemindersToSend(i).AppointmentStartTime
                    history.NotificationType = "Email"
                    history.SendDateTime = Date.Now
                    history.SentTo = _sentTo
                    _uow.CommitChanges()
                    Main.logCommand(String.Format("Sending reminder email to {0}", _sentTo), result, _reason.ToString)
                    msgToSend = msgToSend & String.Format("<tr><td>{0}</td><td>{1}</td><td>{2}</td><td>{3}</td><td>{4}</td></tr>",
                                                          _sentTo, result, "Email", RemindersToSend(i).Client.ClientFirstLastName, RemindersToSend(i).AppointmentStartTime.ToString
                      )
                    If i < count Then ThrottleSending()
                Catch ex As Exception
                    Main.logCommand(String.Format("Sending reminder email to {0}", _sentTo), False, ex.Message)
                End Try
            Next
        Catch ex As Exception
            Main.logCommand("EMail Error", False, ex.Message)
        Finally
            Main.logCommand("Updating database with results", True, "BOX")
            UpdateAppointmentReminderInfo(ReminderType.EMail, TestRun)
            successfullySent = Nothing
            Main.logCommand("Finished updating database with results", True, "BOX")
            _uow.CommitChanges()
        End Try

    End Sub
    Shared _uow As UnitOfWork
    Private Shared Function GetSMSAppointments(ByVal DAYSTOPROCESS As Integer) As List(Of TaldaRo.RemindersToSend)
        ' DeliveryType 3 selects SMS rows. The bounds run from today to before the day after today
        ' plus DAYSTOPROCESS, compared as yyyy-MM-dd strings. For example, 3 covers today through
        ' the whole day three days ahead.
        Dim q As String = String.Format("SELECT * FROM RemindersToSend WHERE AppointmentStartTime >='{0}' AND AppointmentStartTime <'{1}' AND DeliveryType = 3", Format(Today, "yyyy-MM-dd"), Format(DateAdd(DateInterval.Day, DAYSTOPROCESS + 1, Today), "yyyy-MM-dd"))
        Dim rts As List(Of TaldaRo.RemindersToSend) = CType(_uow.GetObjectsFromQuery(Of TaldaRo.RemindersToSend)(q), List(Of TaldaRo.RemindersToSend))
        ' Each row is logged with its client name; an error reading a row is only logged, and the
        ' row stays in the returned list.
        For Each r As TaldaRo.RemindersToSend In rts
            Try
                Main.logCommand(r.Client.ClientFirstLastName & " " & r.AppointmentStartTime.ToString, True)
                Console.WriteLine(r.AppointmentStartTime)
            Catch ex As Exception
                Main.logCommand("Error obtaining SMS reminder list", False, String.Format("{0} - {1}", ex.Message, ex.StackTrace))
            End Try
        Next
        Return rts
    End Function
    ''' <summary>
    ''' Same day window as GetSMSAppointments, selecting DeliveryType 1 rows.
    ''' </summary>
    Private Shared Function GetEmailAppointments(ByVal DAYSTOPROCESS As Integer) As List(Of TaldaRo.RemindersToSend)
        Dim q As String = String.Format("SELECT * FROM RemindersToSend WHERE AppointmentStartTime >='{0}' AND AppointmentStartTime <'{1}' AND DeliveryType = 1", Format(Today, "yyyy-MM-dd"), Format(DateAdd(DateInterval.Day, DAYSTOPROCESS + 1, Today), "yyyy-MM-dd"))
        Dim rts As List(Of TaldaRo.RemindersToSend) = CType(_uow.GetObjectsFromQuery(Of TaldaRo.RemindersToSend)(q), List(Of TaldaRo.RemindersToSend))
        For Each r As TaldaRo.RemindersToSend In rts
            Try
                Console.WriteLine(r.AppointmentStartTime)
            Catch ex As Exception
                Main.logCommand("Error obtaining email reminder list", False, String.Format("{0} - {1}", ex.Message, ex.StackTrace))
            End Try
        Next
        Return rts
    End Function

    ''' <summary>
    ''' AppointmentGUIDs of reminders counted as sent; UpdateAppointmentReminderInfo passes each
    ''' one's text as RecordSerialNumber.
    ''' </summary>
    Shared successfullySent As ArrayList
    ''' <summary>
    ''' The sender made for the latest SMS; the SMS loop reads its UserInfo after each call.
    ''' </summary>
    Shared _smsReminder As ISMS
    ''' <summary>
    ''' Builds a new uSMS from aRS for each reminder, looks up the client's mobile number, then
    ''' checks the account balance. The balance check comes before the number check, so a credit
    ''' failure is reported even for a client with no number.
    ''' </summary>
    Public Shared Function SendAppointmentSMS(ByVal ReminderToSend As TaldaRo.RemindersToSend, ByVal TestRun As Boolean, _
                                              ByVal ReplyOption As Integer) As Boolean

        _smsReminder = New uSMS(aRS)
        Main.logCommand(ReminderToSend.Client.ClientFirstLastName, True, " appointment processing")

        _sentTo = _smsReminder.GetMobilePhone(ReminderToSend.ClientGUID)
        If Not _smsReminder.CheckBalance() Then
            _reason = ApplicationEnums.FailureReason.LoginFailedOrInsufficientCredit
            Main.logCommand(ReminderToSend.Client.ClientFirstLastName, True, " Login failed or insufficient credit")
            Return False
        End If
        With _smsReminder
            ' A non-empty Main.TestPhone redirects every message to that number, and _sentTo
            ' carries it into the history row.
            If Not Main.TestPhone.Length = 0 Then _sentTo = Main.TestPhone
            If _sentTo = String.Empty AndAlso _sentTo = String.Empty Then
                _reason = ApplicationEnums.FailureReason.NoMobileNumber
                Main.logCommand(ReminderToSend.Client.ClientFirstLastName, False, " no mobile number defined")
                Return False
            End If

            ' The template is reloaded for each reminder because the next lines overwrite the
            ' shared Message with personalised text; without the reload the next client would get
            ' another client's message.
            GetDefaultMessage(ReminderType.SMS)
            .MessageBody = Message
            Message = MessageTransformer.ProcessReminderMessage(Message, ReminderToSend, aRS.UserName)

            ' In a test run nothing is sent, but the GUID is still added so the count is right;
            ' UpdateAppointmentReminderInfo then logs the UPDATE without running it.
            If Not TestRun Then
                Dim Response As String = ""
                ' Any option but 1 goes through the SMS provider. Option 1 emails an address built
                ' from the number and maps the outcome to OK: or ERROR so the same check below
                ' applies; on success it also records contact history.
                If ReplyOption <> 1 Then
                    Response = _smsReminder.SendMessage(Message, _sentTo, aRS.AutoReminderFromPhone, ReminderToSend, TestRun, ReplyOption)
                Else
                    Dim eml As New uEmail
                    Dim email As String = String.Format("{0}@sms-gateway.example", _sentTo)
                    eml.GetEMailSettings(aRS)
                    eml.MessageBody = Message
                    eml.SMTPConfirmationSubjectLine = MessageSubject
                    eml.SMTPSendFromAddress = aRS.AutoReminderFromEmail
                    eml.Sendername = aRS.PracticeName
                    Dim emails As New List(Of String)
                    emails.Add(email)
                    Dim results = eml.SendEmail(emails, Message, uEmail.EmailMessageType.Confirmation, Nothing, False, True)
                    If Not results Then
                        Response = "ERROR"
                    Else
                        Response = "OK:"
                        _smsReminder.MessageBody = Message
                        _smsReminder.AddToContactHistory(ReminderToSend)
                    End If
                End If
                ' Success means the response does not start with ERROR. OK:123 and an empty
                ' response both succeed, while ERROR: no credit fails.
                If Left(Response, 5) <> "ERROR" Then
                    successfullySent.Add(ReminderToSend.AppointmentGUID)
                    Main.logCommand(ReminderToSend.Client.ClientFirstLastName, True, " successfully sent reminder")
                    Return True
                Else
                    Main.logCommand("Error sending reminder", False, String.Format("Error sending SMS Message to {0} Message:" & Response, ReminderToSend.Client.ClientFirstLastName))
                    Return False
                End If
            Else
                ' we must count the successful calls.. 
                successfullySent.Add(ReminderToSend.AppointmentGUID)
                Main.logCommand(ReminderToSend.Client.ClientFirstLastName, True, " successfully sent reminder")
                Return True
            End If
        End With
    End Function
    ''' <summary>
    ''' Recipient of the current reminder, read by the process loops after each send for history,
    ''' log and report.
    ''' </summary>
    Private Shared _sentTo As String
    ''' <summary>
    ''' Outcome of the current reminder, reset to Unknown by the loops before each send and stored
    ''' in the SMS history rows.
    ''' </summary>
    Private Shared _reason As ApplicationEnums.FailureReason = ApplicationEnums.FailureReason.Unknown
    ''' <summary>
    ''' EmailThrottling is in seconds; for example 2 sleeps 2000 ms, and zero or less does not
    ''' pause. Both process loops call this between sends.
    ''' </summary>
    Public Shared Sub ThrottleSending()
        If My.Settings.EmailThrottling > 0 Then
            Threading.Thread.Sleep(My.Settings.EmailThrottling * 1000)
        End If
    End Sub
    ''' <summary>
    ''' Checks the mail server first and fails with MailServerNotResponding before any address
    ''' lookup. A non-empty Main.TestEmail replaces the client's address, and an empty address fails
    ''' with NoEMailAddress.
    ''' </summary>
    Private Shared Function SendAppointmentEmail(ByVal ReminderToSend As TaldaRo.RemindersToSend, ByVal TestRun As Boolean) As Boolean
        Dim eml As New uEmail
        If Not uEmail.CheckMailServer() Then
            _reason = ApplicationEnums.FailureReason.MailServerNotResponding
            Return False
        End If
        With eml
            Dim email As String = If(Main.TestEmail.Length = 0, _
                                     .GetEmailAddress(ReminderToSend.ClientGUID), _
                                     Main.TestEmail)
            If email = String.Empty Then
                _reason = ApplicationEnums.FailureReason.NoEMailAddress
                Return False
            End If
            _sentTo = email
            ' Reloaded for the same reason as in SendAppointmentSMS, because Message is
            ' overwritten with the personalised text below.
            GetDefaultMessage(ReminderType.EMail)
            .MessageBody = Message
            .SMTPConfirmationSubjectLine = MessageSubject
            .SMTPSendFromAddress = aRS.AutoReminderFromEmail
            .SMTPServer = My.Settings.SMTPServer
            .Sendername = aRS.PracticeName
            Message = MessageTransformer.ProcessReminderMessage(Message, ReminderToSend, aRS.UserName)
            Dim emails As New List(Of String)
            emails.Add(email)
            Try
                .GetEMailSettings(aRS)
                ' A test run returns True without adding the GUID to successfullySent, so no
                ' appointment is flagged and _reason stays Unknown.
                If Not TestRun Then
                    If .SendEmail(emails, Message, uEmail.EmailMessageType.Confirmation) Then
                        successfullySent.Add(ReminderToSend.AppointmentGUID)
                        _reason = ApplicationEnums.FailureReason.Success
                        Return True
                    Else
                        _reason = ApplicationEnums.FailureReason.Unknown
                        Return False
                    End If
                Else
                    Return True
                End If
            Catch ex As Exception
                Main.logCommand("Error Sending email to ", False, ex.Message)
            End Try
        End With
        Return False
    End Function
    ''' <summary>
    ''' Builds a connection string from the configured credentials and Main's instance and database
    ''' names. For each GUID in successfullySent it sets RemindLetter for email or RemindPhone for
    ''' SMS to 1 on the matching appointment. An empty list opens no connection, and a test run logs
    ''' each command without running it.
    ''' </summary>
    Private Shared Sub UpdateAppointmentReminderInfo(ByVal TypeOfReminder As ReminderType, ByVal TestRun As Boolean)
        Using cmd As New SqlCommand
            Dim strBuilder As New SqlConnectionStringBuilder
            strBuilder.UserID = My.Settings.RemindersDBUsername
            strBuilder.Password = My.Settings.RemindersDBPassword
            strBuilder.DataSource = Main.SQLINSTANCE
            strBuilder.InitialCatalog = Main.SQLDBNAME
            Dim dbc As New SqlConnection(strBuilder.ConnectionString)
            cmd.Connection = dbc
            For Each AppointmentId In successfullySent
                Try
                    With cmd
                        Select Case TypeOfReminder
                            Case ReminderType.EMail
                                .CommandText = "UPDATE Appointments set RemindLetter = 1 WHERE RecordSerialNumber = @RecordSerialNumber"
                            Case ReminderType.SMS
                                .CommandText = "UPDATE Appointments set RemindPhone = 1 WHERE RecordSerialNumber = @RecordSerialNumber"
                        End Select
                        ' The command is reused for every appointment, so its parameters are
                        ' cleared first; otherwise each pass would add another
                        ' @RecordSerialNumber.
                        .Parameters.Clear()
                        .Parameters.AddWithValue("@RecordSerialNumber", AppointmentId.ToString)
                        .Connection.Open()
                        Main.logCommand(.CommandText, True, "EXEC")
                        If Not TestRun Then .ExecuteNonQuery()
                        Main.logCommand(AppointmentId.ToString, True, "UPDATED")
                    End With
                Catch ex As Exception
                    Main.logCommand("Error updating appointment", False, ex.Message)
                Finally
                    ' Closes after every appointment, even on error, because opening a connection
                    ' that is already open throws and would fail every later update.
                    cmd.Connection.Close()
                End Try
            Next
        End Using
    End Sub
    ''' <summary>
    ''' Both getters read the shared aRS, so they throw NullReferenceException until settings have
    ''' been loaded or created.
    ''' </summary>
    Public ReadOnly Property SendFromEmailAddress() As String Implements IReminders.SendFromEmailAddress
        Get
            Return aRS.AutoReminderFromEmail
        End Get
    End Property
    Public ReadOnly Property SMSHeader() As String Implements IReminders.SMSHeader
        Get
            Return aRS.AutoReminderFromPhone
        End Get
    End Property
    Private Shared _clientList As XPView
    Public WriteOnly Property ClientList() As DevExpress.Xpo.XPView Implements IReminders.ClientList
        Set(ByVal value As DevExpress.Xpo.XPView)
            _clientList = value
        End Set
    End Property
    Public WriteOnly Property PractitionerList() As DevExpress.Xpo.XPCollection(Of TaldaRo.Users) Implements IReminders.PractitionerList
        Set(ByVal value As DevExpress.Xpo.XPCollection(Of TaldaRo.Users))
        End Set
    End Property
#Region "IReminders"
    ''' <summary>
    ''' Reminders for the current run, replaced by each Process call; the loops index into it by
    ''' position.
    ''' </summary>
    Shared _RemindersToSend As List(Of TaldaRo.RemindersToSend)
    Public Shared Property RemindersToSend() As List(Of TaldaRo.RemindersToSend)
        Get
            Return _RemindersToSend
        End Get
        Set(ByVal value As List(Of TaldaRo.RemindersToSend))
            _RemindersToSend = value
        End Set
    End Property
    ''' <summary>
    ''' Holds the template loaded by GetDefaultMessage, which the senders then overwrite with the
    ''' personalised text for each reminder.
    ''' </summary>
    Public Shared Property Message() As String
        Get
            Return _Message
        End Get
        Set(ByVal value As String)
            _Message = value
        End Set
    End Property
    Shared _Message As String
    Shared _MessageSubject As String
    Public Shared Property MessageSubject() As String
        Get
            Return _MessageSubject
        End Get
        Set(ByVal value As String)
            _MessageSubject = value
        End Set
    End Property
    ''' <summary>
    ''' Opens a new Session for each call and loads the templates whose ContactTypeID matches the
    ''' channel, taking the first one. The subject is set only for email. With no match both values
    ''' become empty, and ReminderType.All leaves them unchanged. The session is disposed before
    ''' returning.
    ''' </summary>
    Private Shared Sub GetDefaultMessage(ByVal MessageType As ReminderType)
        Dim messages As XPCollection(Of Templates) = Nothing
        Dim ss As New DevExpress.Xpo.Session
        Select Case MessageType
            Case ReminderType.EMail
                messages = New XPCollection(Of Templates)(ss, New BinaryOperator(Templates.Fields.ContactTypeID.PropertyName, ContactType.Email))
            Case ReminderType.SMS
                messages = New XPCollection(Of Templates)(ss, New BinaryOperator(Templates.Fields.ContactTypeID.PropertyName, ContactType.SMS))
            Case ReminderType.All
        End Select
        If Not IsNothing(messages) Then
            If messages.Count > 0 Then
                Message = messages.Item(0).TemplateText
                If MessageType = ReminderType.EMail Then
                    MessageSubject = messages.Item(0).MessageSubjectLine
                End If
            Else
                Message = String.Empty
                MessageSubject = String.Empty
            End If
        End If
        ss.Dispose()
    End Sub
#End Region
    ''' <summary>
    ''' Sends messagebody as a Notification to each non-empty address in emailNotify, but only when
    ''' GetEMailSettings accepts aRS. A send error is logged and ends the call before the success
    ''' line.
    ''' </summary>
    Overloads Shared Sub SendEmailNotify(ByVal emailNotify() As String, ByVal messagebody As String)
        Dim eml As New uEmail
        If eml.GetEMailSettings(aRS) Then
            Dim emails As New List(Of String)
            For Each element As String In emailNotify
                If Not element = "" Then
                    emails.Add(element)
                End If
            Next
            Try
                eml.SendEmail(emails, messagebody, uEmail.EmailMessageType.Notification)
            Catch ex As Exception
                Main.logCommand(String.Format("Attempted to send a notify to {0} but got error: {1}", "SMS", ex.Message), False)
                Return
            End Try
            Main.logCommand("Successfully Sent email to notifier", True)
            eml = Nothing
        End If
    End Sub
End Class
End Namespace
