Imports DevExpress.Data.Filtering
Imports DevExpress.Xpo
Imports GarnoTor.TaldaRo
Imports TaskService = Microsoft.Win32.TaskScheduler.TaskService

''' <summary>
''' Send task lists (/sendTaskLists) and send appointment lists (C13) as their scheduled tasks run
''' them. User 9305 takes the daily list, 9306 does not; both have open tasks due today.
''' </summary>
Public Class ListTests
    ''' <summary>
    ''' Names of the scheduled tasks the two list jobs check; Schedule registers them under these
    ''' names.
    ''' </summary>
    Const TaskLists = "myPractice Send Task Lists", ApptLists = "C52"
    ''' <summary>
    ''' A fixed GUID, so every test and run uses the same client.
    ''' </summary>
    Shared ReadOnly Patient As New Guid("00000000-0000-0000-0000-000000009305")

    ''' <summary>
    ''' xUnit runs this before each test, so each test starts with the same three tasks per user:
    ''' open and due today with a client, completed, and due in a week; these users' old tasks are
    ''' deleted first.
    ''' </summary>
    Public Sub New()
        Dim uow = Practice()
        Dim c = NewClient(uow, Patient, "Tom")
        For Each id In {9305, 9306}
            Dim u = If(uow.GetObjectByKey(Of Users)(id), New Users(uow) With {.UserID = id})
            u.UserFirstname = "List" : u.UserLastName = "User " & id : u.UserEmailAddress = "u" & id & "@practice.example" : u.SendDailyTaskList = (id = 9305)
            For Each t In New XPCollection(Of Task)(uow, CriteriaOperator.Parse("UserIDs = ?", CStr(id))).ToList()
                t.Delete()
            Next
            Dim open As New Task(uow) With {.UserIDs = CStr(id), .Client = c, .DateDue = Today, .Message = "Call back " & id}
            Dim done As New Task(uow) With {.UserIDs = CStr(id), .DateDue = Today, .Message = "Done " & id, .Completed = True}
            Dim later As New Task(uow) With {.UserIDs = CStr(id), .DateDue = Today.AddDays(7), .Message = "Later " & id}
        Next
        uow.CommitChanges()
    End Sub

    ''' <summary>Registers the list job's scheduled task in the program's folder, enabled or not.</summary>
    Private Shared Sub Schedule(name As String, enabled As Boolean)
        Using ts As New TaskService
            ' Reuses the myPractice folder or creates it; registering under an existing name
            ' replaces that task, so each test sets the enabled state it needs.
            Dim folder = If(ts.RootFolder.SubFolders.FirstOrDefault(Function(f) f.Name = "myPractice"), ts.RootFolder.CreateFolder("myPractice"))
            Dim td = ts.NewTask()
            td.Settings.Enabled = enabled
            folder.RegisterTaskDefinition(name, td)
        End Using
    End Sub

    Private Shared Function MailTo(out As List(Of String), id As Integer) As List(Of String)
        ' Keeps messages whose envelope header names this user's address; the trailing CRLF stops
        ' a match on a longer address that merely starts with it.
        Return out.Where(Function(m) m.Contains("X-Envelope-To: u" & id & "@practice.example" & vbCrLf)).ToList()
    End Function

    <Fact>
    Public Sub TaskListGoesToEachUserWhoTakesItWithTheirOpenTasksDue()
        Schedule(TaskLists, True)
        Dim log As String = Nothing
        Dim out = Sent(log, "/sendTaskLists")

        Dim mail = Assert.Single(MailTo(out, 9305))
        ' The client's name, the C40 text and the task message must appear adjacent, in this
        ' order.
        Assert.Contains("TomTest" & "C40" & "Call back 9305", mail)
        ' Only the open task due today is listed: the completed one and the one due next week are
        ' left out.
        Assert.DoesNotContain("Done 9305", mail)
        Assert.DoesNotContain("Later 9305", mail)
        ' 9306 has an open task due today too, but does not take the daily list, so gets no mail.
        Assert.Empty(MailTo(out, 9306))
    End Sub

    <Fact>
    Public Sub AppointmentListGoesToEachUserWhoTakesTheDailyList()
        Schedule(ApptLists, True)
        Dim log As String = Nothing
        Dim out = Sent(log, "C13")

        Assert.Contains("List User 9305", Assert.Single(MailTo(out, 9305)))
        Assert.Empty(MailTo(out, 9306))
    End Sub

    <Fact>
    Public Sub ListsAreNotSentWhileTheirScheduledTasksAreDisabled()
        Schedule(TaskLists, False)
        Schedule(ApptLists, False)
        Dim log As String = Nothing
        ' Both switches run, yet with both tasks disabled no mail reaches 9305, who would
        ' otherwise get both lists.
        Dim out = Sent(log, "/sendTaskLists", "C13")

        Assert.Empty(MailTo(out, 9305))
    End Sub

End Class
