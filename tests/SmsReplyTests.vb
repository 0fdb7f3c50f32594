Imports System.IO
Imports DevExpress.Data.Filtering
Imports DevExpress.Xpo
Imports GarnoTor
Imports GarnoTor.TaldaRo

''' <summary>
''' Check SMS replies (/checkSMSReplies) as its scheduled task runs it: replies wait at the gateway
''' (run/sms/replies) for SMS that clients 9303 and 9304 were sent.
''' </summary>
Public Class SmsReplyTests
    ''' <summary>
    ''' Fixed client keys, so the constructor, every test and the separate App.exe process all refer
    ''' to the same two clients.
    ''' </summary>
    Shared ReadOnly Client1 As New Guid("00000000-0000-0000-0000-000000009303"), Client2 As New Guid("00000000-0000-0000-0000-000000009304")
    ''' <summary>
    ''' This is tomorrow at 10:00, computed once for the class; the first test compares it as text
    ''' with the filed contact's reminder date, so it must be the same value stored in the reminder
    ''' history.
    ''' </summary>
    Shared ReadOnly Appointment As Date = Today.AddDays(1).AddHours(10)

    ''' <summary>
    ''' xUnit builds one instance per test, so this runs before each test and commits the settings
    ''' and both clients before the program reads them.
    ''' </summary>
    Public Sub New()
        Dim uow = Practice()
        Settings(uow)
        NewClient(uow, Client1, "Ria")
        NewClient(uow, Client2, "Ned")
        uow.CommitChanges()
    End Sub

    ''' <summary>A reply waiting at the gateway to the message of that session.</summary>
    Private Shared Function Reply(session As Guid, text As String) As String
        ' Each reply file is named after its session; its lines hold the message id the program
        ' matches on, a received time and the text.
        Dim name = Folder("sms", "replies", session.ToString & ".txt")
        File.WriteAllText(name, "messageid=" & session.ToString & vbLf & "received=2026-01-02 09:30:00" & vbLf & "text=" & text & vbLf)
        ' Only the file name is returned, because Collected looks for it in both the replies
        ' folder and its collected subfolder.
        Return Path.GetFileName(name)
    End Function

    Private Shared Function Collected(name As String) As Boolean
        ' A reply counts as collected only when it was moved: it is present under collected and
        ' gone from the replies folder.
        Return File.Exists(Folder("sms", "replies", "collected", name)) AndAlso Not File.Exists(Folder("sms", "replies", name))
    End Function

    <Fact>
    Public Sub AReplyToAReminderIsFiledOnItsClientWithAStaffTask()
        Dim uow = Practice()
        Dim session = Guid.NewGuid
        ' The message id in the reply must equal InternalSessionID for this history row to link
        ' the reply to Client1 and the appointment.
        Dim sent As New AutoReminderHistory(uow) With {.ClientGUID = Client1, .AppointmentStartTime = Appointment, .InternalSessionID = session, .NotificationType = "SMS"}
        uow.CommitChanges()
        Dim waiting = Reply(session, "Yes see you then")

        RunProgram("/checkSMSReplies")

        ' The program committed in another process, so a fresh unit of work is needed to read its
        ' rows.
        uow = Practice()
        Dim contact = Assert.Single(New XPCollection(Of Contacts)(uow, CriteriaOperator.Parse("Client.ClientGUID = ?", Client1)))
        ' The expected contact date comes from the received line in the reply file.
        Assert.Equal({"5", "Yes see you then", session.ToString, Appointment.ToString, "2026-01-02"},
                     {CStr(contact.ContactTypeID), contact.MessageDetail, contact.SMSSessionID, contact.ReminderAppointmentDate.ToString, Format(contact.ContactDate, "yyyy-MM-dd")})
        Dim task = Assert.Single(New XPCollection(Of Task)(uow, CriteriaOperator.Parse("Client.ClientGUID = ?", Client1)))
        Assert.True(task.IsSMSReply AndAlso Not task.Completed)
        Assert.Equal(contact.ContactGUID, task.ContactGUID)
        Assert.EndsWith("Yes see you then", task.Message)
        Assert.True(Collected(waiting))
    End Sub

    <Fact>
    Public Sub AReplyFoundOnlyInContactHistoryIsFiledAndAnUnknownOneIsMailedAsANotice()
        Dim uow = Practice()
        Dim known = Guid.NewGuid, unknown = Guid.NewGuid
        ' No reminder history row exists here, so the known session can be matched only through
        ' this contact record.
        Dim reminder As New Contacts(uow) With {.Client = uow.GetObjectByKey(Of Client)(Client2), .ContactTypeID = 3, .SMSSessionID = known.ToString,
            .ContactDate = Today, .ReminderAppointmentDate = Appointment}
        uow.CommitChanges()
        Dim waiting = {Reply(known, "Running late"), Reply(unknown, "Who is this")}

        Dim log As String = Nothing
        Dim out = Sent(log, "/checkSMSReplies")

        Dim task = Assert.Single(New XPCollection(Of Task)(Practice(), CriteriaOperator.Parse("Client.ClientGUID = ?", Client2)))
        Assert.EndsWith("Running late", task.Message)
        ' The unknown session matches no client, so exactly one mail carries its id, followed
        ' directly by the reply text.
        Dim notice = Assert.Single(out, Function(m) m.Contains(unknown.ToString))
        Assert.Contains("X-Envelope-To: notify@practice.example" & vbCrLf, notice)
        Assert.Contains(unknown.ToString & "Who is this", notice)
        ' Both replies, filed or mailed, must end up moved out of the replies folder.
        Assert.All(waiting, Sub(name) Assert.True(Collected(name)))
    End Sub

End Class
