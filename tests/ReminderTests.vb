Imports System.IO
Imports DevExpress.Data.Filtering
Imports DevExpress.Xpo
Imports GarnoTor
Imports GarnoTor.TaldaRo

''' <summary>
''' What the SMS and e-mail jobs leave behind them: the messages the gateway and the SMTP sink kept
''' (run/sms/sent, run/mail), and the practice rows of this file's clients.
''' </summary>
Module Outbox
    ''' <summary>
    ''' This is the run folder four levels above the test binaries, where the outgoing SMS and mail
    ''' files are found.
    ''' </summary>
    ReadOnly RunDir As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "run"))

    Function Folder(ParamArray parts() As String) As String
        Return Path.Combine({RunDir}.Concat(parts).ToArray())
    End Function

    ''' <summary>Runs the program and returns the texts of the SMS and e-mails it sent, and its log.</summary>
    Function Sent(ByRef log As String, ParamArray switches() As String) As List(Of String)
        ' The lambda lists both folders again on every call, so it can be taken before and after
        ' the run.
        Dim files = Function() Directory.GetFiles(Folder("mail")).Concat(Directory.GetFiles(Folder("sms", "sent"))).ToList()
        Dim before = files()
        log = RunProgram(switches)
        ' Only files that appeared during the run are returned, found by the set difference of
        ' their paths. Their order follows the directory listing, which is why the tests look
        ' messages up by content.
        Return files().Except(before).Select(Function(f) File.ReadAllText(f)).ToList()
    End Function

    ''' <summary>The reminder settings (ARSID 1) for an SMS Global account with credit, and notices to notify@practice.example.</summary>
    Sub Settings(uow As UnitOfWork)
        ' The row with key 1 is reused if present, otherwise created. Either way, every field the
        ' jobs read is set again.
        Dim s = If(uow.GetObjectByKey(Of AutoReminderSettings)(1), New AutoReminderSettings(uow) With {.ARSID = 1})
        s.AutoReminder = True : s.SMSProvider = "SMSGLOBAL" : s.AutoReminderSMSAccount = "practice" : s.AutoReminderSMSPassword = "secret"
        s.AutoReminderFromEmail = "reminders@practice.example" : s.AutoReminderFromPhone = "Practice" : s.PracticeName = "Practice"
        s.AutoReminderNotifyEmail = "notify@practice.example"
        ' Templates of contact types 2 and 3 get the texts "Reminder 2" and "Reminder 3". The
        ' tests find the first in the e-mail and the second in the SMS.
        For Each type In {2, 3}
            Dim t = If(uow.FindObject(Of Templates)(CriteriaOperator.Parse("ContactTypeID = ?", type)), New Templates(uow) With {.ContactTypeID = type})
            t.TemplateText = "Reminder " & type : t.MessageSubjectLine = "Appointment"
        Next
        ' The balance is reset to 100 before each test. A test that changes it, or sends against
        ' it, therefore doesn't leave the next one without credit.
        File.WriteAllText(Folder("sms", "balance"), "100")
    End Sub

    ''' <summary>The client anew: no appointments, history, contacts, tasks, phones or addresses.</summary>
    Function NewClient(uow As UnitOfWork, id As Guid, name As String) As Client
        ' AutoReminderHistory is matched on its own ClientGUID, and the others through their
        ' Client reference. The deletions stay uncommitted until the caller commits.
        Clear(Of Appointments)(uow, "Client.ClientGUID", id) : Clear(Of AutoReminderHistory)(uow, "ClientGUID", id) : Clear(Of Contacts)(uow, "Client.ClientGUID", id)
        Clear(Of Task)(uow, "Client.ClientGUID", id) : Clear(Of Phone)(uow, "Client.ClientGUID", id) : Clear(Of Email)(uow, "Client.ClientGUID", id)
        ' The client keyed by the fixed GUID is reused, and both reminder flags are turned off.
        ' The constructor then turns on exactly one for each client.
        Dim c = If(uow.GetObjectByKey(Of Client)(id), New Client(uow) With {.ClientGUID = id})
        c.FirstName = name : c.LastName = "Test" : c.SMS_Reminder = False : c.Email_Reminder = False
        Return c
    End Function

    Private Sub Clear(Of T)(uow As UnitOfWork, member As String, id As Guid)
        ' ToList takes a snapshot so that deleting inside the loop doesn't alter the collection
        ' being walked.
        For Each o In New XPCollection(Of T)(uow, CriteriaOperator.Parse(member & " = ?", id)).ToList()
            uow.Delete(o)
        Next
    End Sub

    Function Mobile(uow As UnitOfWork, c As Client, number As String) As Phone
        ' The fixed key means the mobile phone type is created once and then found again by every
        ' later call.
        Dim mobileType = New Guid("00000000-0000-0000-0000-00000000a001")
        If uow.GetObjectByKey(Of PhoneType)(mobileType) Is Nothing Then
            Dim pt As New PhoneType(uow) With {.PhoneTypeGUID = mobileType, .PhoneType_ = "Mobile", .IsMobilePhoneType = True}
        End If
        Return New Phone(uow) With {.Client = c, .PhoneNo = number, .PrimaryPhone = True, .PhoneTypeGUID = mobileType}
    End Function

    Function Appointment(uow As UnitOfWork, c As Client) As Appointments
        ' Tomorrow from 10:00 to 10:30, which is inside a reminder window of one day ahead.
        Return New Appointments(uow) With {.AppointmentGUID = Guid.NewGuid, .Client = c, .AppointmentDate = Today.AddDays(1),
            .AppointmentStartTime = Today.AddDays(1).AddHours(10), .AppointmentEndTime = Today.AddDays(1).AddHours(10.5), .AppointmentCancelled = False}
    End Function

    ''' <summary>RemindPhone and RemindLetter of the appointment, as "True|False".</summary>
    Function Marks(a As Appointments) As String
        ' Raw SQL on a new unit of work reads what the job wrote, not what the test's own objects
        ' still hold. Rows(0) throws if the appointment is gone.
        Dim r = Practice().ExecuteQuery("SELECT RemindPhone, RemindLetter FROM Appointments WHERE AppointmentGUID = @p0", {"@p0"}, {a.AppointmentGUID}).ResultSet(0).Rows(0).Values
        ' The two booleans are joined as text, for example "True|False".
        Return String.Join("|", r)
    End Function
End Module

''' <summary>
''' Process reminders (C10) as the scheduled task runs it, for tomorrow's appointments (days 1: the
''' window takes the whole of its last day) of an SMS client (9301) and an e-mail client (9302).
''' </summary>
Public Class ReminderTests
    ''' <summary>
    ''' The client keys are fixed, so each test's constructor resets the same two clients instead of
    ''' adding new ones.
    ''' </summary>
    Shared ReadOnly SmsClient As New Guid("00000000-0000-0000-0000-000000009301"), MailClient As New Guid("00000000-0000-0000-0000-000000009302")
    ReadOnly sms, mail As Appointments

    ''' <summary>
    ''' This runs before every test and commits both clients, their contact details and their
    ''' appointments as one change.
    ''' </summary>
    Public Sub New()
        Dim uow = Practice()
        Settings(uow)
        Dim c = NewClient(uow, SmsClient, "Sam")
        c.SMS_Reminder = True
        Mobile(uow, c, "0412 345 678")
        sms = Appointment(uow, c)
        c = NewClient(uow, MailClient, "Mia")
        c.Email_Reminder = True
        Dim address As New Email(uow) With {.Client = c, .EmailAddress = "mia@client.example", .PrimaryEmail = True}
        ' The e-mail client has no phone, and the SMS client has no e-mail address, so each can be
        ' reached only one way.
        mail = Appointment(uow, c)
        uow.CommitChanges()
    End Sub

    <Fact>
    Public Sub RemindersGoBySmsAndEmailAreRecordedAndMarkTheirAppointments()
        Dim log As String = Nothing
        Dim out = Sent(log, "C10", "C7", "1")

        ' Worked case: the mobile "0412 345 678" is sent to 61412345678, with the spaces and
        ' leading 0 dropped and 61 in front. The text is the type-3 template.
        Assert.Single(out, Function(m) m.Contains("to=61412345678" & vbLf) AndAlso m.Contains("text=Reminder 3" & vbLf))
        Assert.Single(out, Function(m) m.Contains("X-Envelope-To: mia@client.example") AndAlso m.Contains("Reminder 2"))
        ' A single notice goes to the notify address and names both clients.
        Assert.Single(out, Function(m) m.Contains("X-Envelope-To: notify@practice.example") AndAlso m.Contains("Sam Test") AndAlso m.Contains("Mia Test"))
        ' The SMS sets RemindPhone only, and the e-mail sets RemindLetter only.
        Assert.Equal("True|False", Marks(sms))
        Assert.Equal("False|True", Marks(mail))
        Dim uow = Practice()
        Dim history = New XPCollection(Of AutoReminderHistory)(uow, CriteriaOperator.Parse("ClientGUID = ? Or ClientGUID = ?", SmsClient, MailClient)).
            Select(Function(h) h.AppointmentGUID.ToString & h.NotificationType & h.SentTo).ToList()
        ' There is one history row per message, holding the appointment, the channel and the
        ' address. Both sides are sorted because the order the rows are written in isn't fixed.
        Assert.Equal({sms.AppointmentGUID.ToString & "SMS61412345678", mail.AppointmentGUID.ToString & "Emailmia@client.example"}.OrderBy(Function(h) h), history.OrderBy(Function(h) h))
        Dim contacts = New XPCollection(Of Contacts)(uow, CriteriaOperator.Parse("Client.ClientGUID = ? Or Client.ClientGUID = ?", SmsClient, MailClient)).
            Select(Function(h) h.Client.FirstName & h.ContactTypeID & h.MessageDetail).ToList()
        ' There is one contact row per client, combining first name, contact type and message
        ' text.
        Assert.Equal({"Mia2Reminder 2", "Sam3Reminder 3"}, contacts.OrderBy(Function(h) h))
        ' Only a notice from the last two minutes counts, so a row left by an earlier run can't
        ' satisfy this check.
        Assert.Contains(New XPCollection(Of AutoReminderNotificationHistory)(uow), Function(n) n.SentTo = "notify@practice.example" AndAlso n.SendDateTime > Now.AddMinutes(-2) AndAlso n.NotificationDetail.Contains("Sam Test"))
    End Sub

    <Fact>
    Public Sub TestRunSendsOnlyTheNoticeToTheTestAddressAndOnlyLogsTheUpdate()
        Dim log As String = Nothing
        Dim out = Sent(log, "C10", "C7", "2", "C6", "C4", "test@practice.example", "C5", "0400999888")

        ' In a test run the only message written is the notice, so neither client gets anything.
        Dim notice = Assert.Single(out)
        Assert.StartsWith("X-Envelope-From: reminders@practice.example" & vbCrLf & "X-Envelope-To: test@practice.example" & vbCrLf, notice)
        ' The table rows show the test number or the test address in place of the client's own,
        ' with each client's channel and name.
        Assert.Contains("<td>0400999888</td><td>True</td><td>SMS</td><td>Sam Test</td>", notice)
        Assert.Contains("<td>test@practice.example</td><td>True</td><td>Email</td><td>Mia Test</td>", notice)
        ' The log records the update the run would have made, while the appointment itself stays
        ' unmarked.
        Assert.Contains("TRUE" & sms.AppointmentGUID.ToString & "C40UPDATED", log)
        Assert.Equal("False|False", Marks(sms))
        Assert.Equal("False|False", Marks(mail))
        ' The e-mail history row is written in a test run too, with the test address; the SMS one is not.
        Dim history = New XPCollection(Of AutoReminderHistory)(Practice(), CriteriaOperator.Parse("ClientGUID = ? Or ClientGUID = ?", SmsClient, MailClient))
        Assert.Equal({"Emailtest@practice.example"}, history.Select(Function(h) h.NotificationType & h.SentTo))
    End Sub

    <Fact>
    Public Sub TheProviderAsTheWindowSavesItSendsAndARunWithNoNoticeAddressEndsWell()
        Dim uow = Practice()
        Dim s = uow.GetObjectByKey(Of AutoReminderSettings)(1)
        ' The provider is changed through the settings row, and the notify address is emptied.
        ' Both stay changed for the rest of this test only, because the next constructor resets
        ' them.
        s.SMSProvider = SMSProviders.Auspost : s.AutoReminderNotifyEmail = ""
        uow.CommitChanges()
        Dim log As String = Nothing
        Dim out = Sent(log, "C10", "C7", "2")

        ' With this provider the SMS still reaches the same gateway folder, in the same form.
        Assert.Single(out, Function(m) m.Contains("to=61412345678" & vbLf) AndAlso m.Contains("text=Reminder 3"))
        ' With the notify address empty, no notice is written, and the run still completes.
        Assert.DoesNotContain(out, Function(m) m.Contains("Sam Test"))
        Assert.Equal("True|False", Marks(sms))
    End Sub

    <Fact>
    Public Sub WithoutSmsCreditNothingIsSentAndTheAppointmentStaysToRemind()
        ' MessageMedia's balance is the credit codes held, and none is held.
        Dim log As String = Nothing
        ' The provider is forced by the last switch pair, with no credit on its account.
        Dim out = Sent(log, "C10", "C7", "2", "C20", "MESSAGEMEDIA")

        Assert.DoesNotContain(out, Function(m) m.Contains("to=61412345678"))
        ' The appointment stays unmarked, so a later run will try it again.
        Assert.Equal("False|False", Marks(sms))
        Dim history = New XPCollection(Of AutoReminderHistory)(Practice(), CriteriaOperator.Parse("ClientGUID = ?", SmsClient))
        ' The failed attempt is still recorded, as one history row carrying the failure code.
        Assert.Equal(CInt(ApplicationEnums.FailureReason.LoginFailedOrInsufficientCredit), Assert.Single(history).SMSResultCode)
    End Sub

    <Fact>
    Public Sub HistoryRowsMadeBeforeOneCommitEachTakeTheirOwnKey()
        Dim uow = Practice()
        Dim first As New AutoReminderHistory(uow) With {.ClientGUID = SmsClient, .NotificationType = "SMS"}
        Dim second As New AutoReminderHistory(uow) With {.ClientGUID = SmsClient, .NotificationType = "SMS"}
        Dim notices = {New AutoReminderNotificationHistory(uow), New AutoReminderNotificationHistory(uow)}
        uow.CommitChanges()
        ' The keys are handed out row by row, so two rows created before a single commit get
        ' consecutive keys: second = first + 1, for both tables.
        Assert.Equal(first.ARHID + 1, second.ARHID)
        Assert.Equal(notices(0).ARNHID + 1, notices(1).ARNHID)
    End Sub

End Class
