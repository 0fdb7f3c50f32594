' Runs a practice database's background jobs, either from a form when started with no arguments or
' as a batch from command-line switches. main takes the server and database from settings and lets
' switches override them. It then opens the log file, adjusts the instance name and sets up the
' XPO data layer, and runs the requested jobs in a fixed order: SMS replies, task lists,
' reminders, appointment lists, practitioner availability and online appointment sync. The jobs
' share module-level state: the loaded reminder settings, the per-user message dictionary with its
' session, the days-to-process value and the test-run redirection.
Imports DevExpress.Data.Filtering
Imports DevExpress.Xpo
Imports DevExpress.Xpo.DB
Imports DevExpress.XtraEditors
Imports MessageMedia.Api
Imports Microsoft.Win32.TaskScheduler
Imports GarnoTor.TaldaRo
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports System.IO
Imports System.Net.Mail

Namespace GarnoTor
Module Main
    ''' <summary>
    ''' Zero means no switch supplied a code, which makes main read it from the database options.
    ''' </summary>
    Friend COUNTRYCODE As Integer = 0
    ''' <summary>
    ''' These job flags start False and become True only through their switches; main checks them in
    ''' a fixed order.
    ''' </summary>
    Dim CHECK_FOR_REPLIES As Boolean 'm|c|r
    Dim PROCESS_REMINDERS As Boolean 'm|r
    Dim SEND_TASK_LIST As Boolean 'm|t
    ''' <summary>
    ''' Set once by SetLogFileName; each logCommand call appends to this path.
    ''' </summary>
    Dim LogFileName As String
    ''' <summary>
    ''' Starts from My.Settings and can be overridden by a switch. The same value feeds both the
    ''' direct SqlConnection in getDBOptionValue and the XPO connection string.
    ''' </summary>
    Friend SQLDBNAME As String = ""
    ''' <summary>
    ''' ConfigureSQLINSTANCEName may rewrite this value after the switches are read, before any
    ''' connection is opened.
    ''' </summary>
    Friend SQLINSTANCE As String = ""
    Dim TestRun As Boolean
    ''' <summary>
    ''' Loaded by CheckForReplies and ProcessReminders. SetDaysToProcess reads it, so it has to be
    ''' loaded before that call.
    ''' </summary>
    Public aRS As AutoReminderSettings
    ''' <summary>
    ''' Kept at module level so SendTaskEmails looks users up in the same session that
    ''' ProcessTaskLists used to load them.
    ''' </summary>
    Dim sessTasks As Session
    Dim sessAppts As Session
    ''' <summary>
    ''' Keyed by user ID. For task lists each value collects message text; for appointment lists
    ''' each value is the user's name. Each list job replaces the dictionary.
    ''' </summary>
    Dim usrMessages As Dictionary(Of Integer, String)
    Dim xpcUsers As XPCollection(Of Users)
    ''' <summary>
    ''' Kept as text. A switch value is used as given; when it is empty, ProcessReminders fills it
    ''' from the weekday settings.
    ''' </summary>
    Dim DAYSTOPROCESS As String = ""
    Dim SEND_APPT_LIST As Boolean ' m|a
    Dim PRACT_SCHED_UPDATE As Boolean ' m|u
    Dim ONLINE_APPT_SYNC As Boolean ' m|o
    Public TestEmail As String = ""
    Public TestPhone As String = ""
    ''' <summary>
    ''' Holds text. ProcessReminders converts it to Integer, and zero there means use the
    ''' SMSReplyOption setting.
    ''' </summary>
    Friend REPLY_OPTION As String = My.Resources.C0
    ''' <summary>
    ''' ProcessReminders compares this with its starting resource value to tell whether a switch
    ''' supplied a provider.
    ''' </summary>
    Friend SMSPROVIDER As String = My.Resources.C1
    Friend SMSUSERNAME As String = My.Resources.C1
    Friend SMSPASSWORD As String = My.Resources.C1
    Friend ISCREDITACCOUNT As Boolean = False
    ''' <summary>
    ''' These four online values are passed unchanged to OnlineBookingMain by both online jobs.
    ''' </summary>
    Friend Property ONLINEDATABASE As String
    Friend Property ONLINESERVER As String
    Friend Property ONLINEUSERNAME As String
    Friend Property ONLINEPASSWORD As String

    <STAThread>
    Sub main(ByVal args() As String)

        SQLDBNAME = My.Settings.myPracticeDBName

        SQLINSTANCE = My.Settings.myPracticeServer


        ' Each argument is upper-cased before matching, so switches are case-insensitive. A switch
        ' that takes a value reads the next argument.
        For i = 0 To args.Length - 1
            Select Case args(i).ToUpper
                Case My.Resources.C2
                    SQLINSTANCE = args(i + 1)

                Case My.Resources.C3
                    SQLDBNAME = args(i + 1)

                Case My.Resources.C4
                    TestEmail = args(i + 1)

                Case My.Resources.C5
                    TestPhone = args(i + 1)

                Case My.Resources.C6
                    TestRun = True

                Case My.Resources.C7
                    DAYSTOPROCESS = args(i + 1)

                Case My.Resources.C8
                    CHECK_FOR_REPLIES = True

                Case My.Resources.C9
                    SEND_TASK_LIST = True

                Case My.Resources.C10
                    PROCESS_REMINDERS = True

                Case My.Resources.C11
                    REPLY_OPTION = args(i + 1)

                Case My.Resources.C12
                    ' The value is converted implicitly to Integer, so it must be numeric text.
                    COUNTRYCODE = args(i + 1)

                Case My.Resources.C13
                    SEND_APPT_LIST = True

                Case My.Resources.C14
                    PRACT_SCHED_UPDATE = True

                Case My.Resources.C15
                    ONLINE_APPT_SYNC = True

                Case My.Resources.C16
                    ONLINEDATABASE = args(i + 1)

                Case My.Resources.C17
                    ONLINESERVER = args(i + 1)

                Case My.Resources.C18
                    ONLINEUSERNAME = args(i + 1)

                Case My.Resources.C19
                    ONLINEPASSWORD = args(i + 1)

                Case My.Resources.C20
                    SMSPROVIDER = args(i + 1)

                Case My.Resources.C21
                    SMSUSERNAME = args(i + 1)

                Case My.Resources.C22
                    SMSPASSWORD = args(i + 1)

                Case My.Resources.C23
                    ISCREDITACCOUNT = True

                ' Prints the C25 text and returns before any log file, database or job setup
                ' happens.
                Case My.Resources.C24
                    Console.Write(My.Resources.C25)
                    Exit Sub

            End Select
        Next


        ' The log file has to be named before the first logCommand writes to it. The instance name
        ' has to be adjusted before getDBOptionValue and SetXPODefaults connect.
        SetLogFileName()
        ConfigureSQLINSTANCEName()
        If COUNTRYCODE = 0 Then
            ' The returned option text, or the C27 default, is converted implicitly to the Integer
            ' field.
            COUNTRYCODE = getDBOptionValue(My.Resources.C26, My.Resources.C27)
        End If

        ' SetXPODefaults returns -1 when the data layer cannot be created. With no arguments the
        ' user is told in a message box; in batch mode the failure is only logged.
        Dim setxPOResult = SetXPODefaults()
        If setxPOResult <> 0 Then
            If args.Count = 0 Then
                XtraMessageBox.Show(My.Resources.C28, My.Resources.C95, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Sub
            Else
                logCommand(My.Resources.C29, True, "")
                Exit Sub
            End If
        End If

        ' Any argument at all selects batch mode. If no argument sets a job flag, only the
        ' completion line is logged.
        If args.Count = 0 Then
            Using frm As New SchedulerMainForm
                frm.ShowDialog()
            End Using
        Else

            ' The jobs run independently in this order. The task-list job and the appointment-list
            ' job each rebuild usrMessages and xpcUsers, so neither sees the other's entries.
            If CHECK_FOR_REPLIES Then
                CheckForReplies()
            End If

            If SEND_TASK_LIST Then
                ProcessTaskLists()
            End If

            If PROCESS_REMINDERS Then
                ProcessReminders()
            End If

            If SEND_APPT_LIST Then
                ProcessAppointmentLists()
            End If

            If PRACT_SCHED_UPDATE Then
                Dim schedules As New OnlineBookingMain(SQLINSTANCE, SQLDBNAME, ONLINESERVER, ONLINEDATABASE, ONLINEUSERNAME, ONLINEPASSWORD)
                schedules.UpdatePractitionerAvailability(90)
            End If

            If ONLINE_APPT_SYNC Then
                ProcessOnlineAppointments()
            End If

            logCommand(My.Resources.C30, True, "")
        End If

    End Sub


    ''' <summary>
    ''' Opens a direct SQL connection, separate from XPO, built from the instance, the database and
    ''' resource credentials. It returns the first column of the first row of the C99 query for the
    ''' given option.
    ''' </summary>
    Public Function getDBOptionValue(OptionToGet As String, Optional DefaultValue As String = "") As String
        ' This function returns the value of an application option from the database.

        Dim DBConnx As New SqlConnection(String.Format(My.Resources.C96, SQLINSTANCE, SQLDBNAME, My.Resources.C97, My.Resources.C98))
        ' Single quotes in the option name are doubled so the name stays inside the quoted literal
        ' of the query text. A Nothing name becomes an empty string.
        Dim Sqlcmdx As New SqlCommand(String.Format(My.Resources.C99, If(OptionToGet, String.Empty).Replace("'", "''")), DBConnx)

        Try
            Sqlcmdx.Connection.Open()
            ' An open or query failure, or a DBNull that cannot be converted to String, ends up in
            ' the catch and yields DefaultValue.
            getDBOptionValue = Sqlcmdx.ExecuteScalar
        Catch exc As Exception
            getDBOptionValue = DefaultValue
        Finally
            ' The connection is closed whether or not the query succeeded.
            Sqlcmdx.Connection.Close()
        End Try

        ' ExecuteScalar returns Nothing when no row matches, so the default is used in that case
        ' too.
        If IsNothing(getDBOptionValue) Then
            getDBOptionValue = DefaultValue
        End If

    End Function

    ''' <summary>
    ''' Fetches SMS replies, splits them into records, matches each record to a client and records
    ''' it. A matched record gets a contact row, sometimes a task, and is marked collected. An
    ''' unmatched record triggers a notify email and is also marked collected.
    ''' </summary>
    Private Sub CheckForReplies()

        '1. Get SMS replies from API
        logCommand(My.Resources.C33, True, "")

        ' When no stored settings exist, new settings are created so the SMS object can still be
        ' built.
        aRS = GetAutoReminderSettings()
        If IsNothing(aRS) Then
            aRS = SMSProcessor.CreateAutoReminderSettings()
        End If

        Dim objSMS As New uSMS(aRS)

        ' Replies are fetched only when the provider differs from C100 or the SMSReplyOption
        ' setting is 3.
        If aRS.SMSProvider <> My.Resources.C100 Or My.Settings.SMSReplyOption = 3 Then
            logCommand(My.Resources.C34, True, "")
            Dim reply = objSMS.GetSMSReplies
            logCommand(My.Resources.C35, True, "")
            Dim Notifyemail As String

            ' A test run sends notifications to the test address instead of the configured one.
            If Not TestRun Then
                Notifyemail = aRS.AutoReminderNotifyEmail
            Else
                Notifyemail = TestEmail
            End If

            Dim emailNotifyRecipients() As String
            If Not String.IsNullOrEmpty(Notifyemail) Then
                ' The address list is separated by semicolons. An empty list means unmatched
                ' replies are only logged, not emailed.
                emailNotifyRecipients = Notifyemail.Split(";")
            Else
                emailNotifyRecipients = Nothing
            End If

            ' A reply equal to C36 means there is nothing to process, and the job ends here.
            If reply = My.Resources.C36 Then
                logCommand(My.Resources.C37, True, "")
                Exit Sub
            Else
                ' Records are separated by "~" and fields by "|". Only records with 3 or 6 fields
                ' are handled; any other record is skipped without being marked collected.
                Dim replies = reply.Split("~")
                For Each rp In replies
                    '2. Process replies and create contact history
                    Dim BodyText = rp.Split("|")
                    ' Each record gets its own UnitOfWork, so it commits on its own. A failure is
                    ' caught and logged per record, and the loop moves on.
                    Dim uow As New UnitOfWork(XpoDefault.DataLayer)
                    Dim SMSID As String = String.Empty
                    Dim ContactID As Guid = Guid.Empty
                    Dim ContactType As String = My.Resources.C101
                    Dim AppointmentTime As Date = Date.MinValue
                    Dim institution As String = ""
                    ' In the 3-field layout, field 0 is both the session ID and the value passed
                    ' to SetReplyCollected, field 1 is the message and field 2 is the time
                    ' received.
                    If BodyText.Count = 3 Then
                        'this is a reply to an appt reminder
                        Try
                            institution = BodyText(0)
                            SMSID = BodyText(0)

                            ' Field 0 is parsed as a Guid here. Text that is not a Guid throws,
                            ' sending the record to the catch so it is logged and left
                            ' uncollected.
                            Dim arh = From tmp In uow.Query(Of AutoReminderHistory)
                                      Where tmp.InternalSessionID = New Guid(SMSID)
                                      Select tmp
                            If Not IsNothing(arh.FirstOrDefault) Then
                                ContactID = arh.FirstOrDefault.ClientGUID
                                AppointmentTime = arh.FirstOrDefault.AppointmentStartTime
                            End If


                            'if its still empty then try the contacts table
                            If ContactID.Equals(Guid.Empty) Then
                                ' AppointmentTime keeps its MinValue start unless a history row or
                                ' a contact row supplied it.
                                Dim conts = From tmp In uow.Query(Of Contacts)
                                            Where tmp.SMSSessionID = SMSID
                                            Select tmp
                                If Not IsNothing(conts.FirstOrDefault) Then
                                    ContactID = conts.FirstOrDefault.Client.ClientGUID
                                    AppointmentTime = conts.FirstOrDefault.ReminderAppointmentDate
                                End If
                            End If

                            ' An empty ContactID means neither the reminder history nor the
                            ' contacts table knows this session.
                            If Not ContactID.Equals(Guid.Empty) Then
                                'there is a valid contact record for the SMSID
                                Dim co = uow.GetObjectByKey(Of Client)(ContactID)
                                ' If the client key no longer loads, nothing is saved, no email is
                                ' sent and SetReplyCollected is not called.
                                If Not IsNothing(co) Then
                                    logCommand(My.Resources.C38, True, co.FullName)
                                    Dim co_contact As New Contacts(uow)
                                    With co_contact
                                        .Client = co
                                        ' The same field 2 text is converted implicitly into both
                                        ' the date and the time. Text that cannot be parsed throws
                                        ' into the catch.
                                        .ContactDate = BodyText(2)
                                        .ContactTime = BodyText(2)
                                        .ContactTypeID = 5
                                        .AddedByUserID = -1
                                        .MessageDetail = BodyText(1)
                                        .SMSSessionID = SMSID
                                        .SMSResult = SMSResultCode.SMSReply
                                        ' For a Date, Nothing is Date.MinValue, which is
                                        ' AppointmentTime's starting value. So the reminder date
                                        ' is set only when a lookup found one.
                                        If Not AppointmentTime.Equals(Nothing) Then
                                            .ReminderAppointmentDate = AppointmentTime
                                        End If
                                        .SMSProvider = aRS.SMSProvider.ToString
                                    End With

                                    uow.Save(co_contact)

                                    'create a task to alert the user that a reply has been received
                                    Dim newTask As New TaldaRo.Task(uow)
                                    newTask.Client = co
                                    If Not AppointmentTime.Equals(Nothing) Then
                                        newTask.Message = String.Format(My.Resources.C39, newTask.Client.ClientFirstLastName, My.Resources.C40, AppointmentTime, BodyText(1))
                                    Else
                                        newTask.Message = String.Format(My.Resources.C102, newTask.Client.ClientFirstLastName, My.Resources.C40, BodyText(1))
                                    End If
                                    newTask.ContactGUID = co_contact.ContactGUID
                                    newTask.IsSMSReply = True
                                    newTask.Completed = False
                                    newTask.DateCreated = Today
                                    ' Committing before SetReplyCollected means a failed commit
                                    ' skips the collection mark, leaving the reply for a later
                                    ' run.
                                    uow.CommitChanges()

                                    'Add this sms to the marked as read field
                                    objSMS.SetReplyCollected(institution)

                                    logCommand(My.Resources.C41, True, co.FullName)

                                End If
                            Else
                                '3. If no contact ID exists or invalid, send email notice to user.
                                Dim notifyBody As String = String.Format(My.Resources.C42, SMSID, BodyText(1), BodyText(2), My.Resources.C40)
                                ' The reply is marked collected even when there is nobody to
                                ' email, so after this log entry it will not be fetched again.
                                If Not IsNothing(emailNotifyRecipients) Then
                                    SMSProcessor.SendEmailNotify(emailNotifyRecipients, notifyBody)
                                End If


                                'Add this sms to the marked as read field for now
                                objSMS.SetReplyCollected(institution)
                                logCommand(My.Resources.C41, True, notifyBody)

                            End If

                        Catch ex As Exception
                            logCommand(ex.Message & My.Resources.C40 & ex.StackTrace, True, "")
                        End Try
                    ElseIf BodyText.Count = 6 Then
                        Try
                            institution = BodyText(5)
                            SMSID = BodyText(0)
                            ContactType = BodyText(3)
                            Dim arh = From tmp In uow.Query(Of AutoReminderHistory)
                                      Where tmp.SMSSessionID = SMSID
                                      Select tmp
                            If Not IsNothing(arh.FirstOrDefault) Then
                                ContactID = arh.FirstOrDefault.ClientGUID
                                AppointmentTime = arh.FirstOrDefault.AppointmentStartTime
                            End If

                            'if its still empty then try the contacts table
                            If ContactID.Equals(Guid.Empty) Then
                                Dim conts = From tmp In uow.Query(Of Contacts)
                                            Where tmp.SMSSessionID = SMSID
                                            Select tmp
                                If Not IsNothing(conts.FirstOrDefault) Then
                                    ContactID = conts.FirstOrDefault.Client.ClientGUID
                                    AppointmentTime = conts.FirstOrDefault.ReminderAppointmentDate
                                End If
                            End If

                            ' Unlike the 3-field branch, a client key that no longer loads falls
                            ' through to the email notice.
                            If Not ContactID.Equals(Guid.Empty) AndAlso Not IsNothing(uow.GetObjectByKey(Of Client)(ContactID)) Then
                                'there is a valid contact record for the SMSID
                                Dim co = uow.GetObjectByKey(Of Client)(ContactID)
                                logCommand(My.Resources.C38, True, co.FullName)
                                Dim co_contact As New Contacts(uow)
                                With co_contact
                                    .Client = co
                                    .ContactDate = BodyText(2)
                                    .ContactTime = BodyText(2)
                                    .ContactTypeID = 5
                                    .AddedByUserID = -1
                                    ' For the C103 type, the stored detail is the C46 prefix
                                    ' followed by field 4 instead of the message field.
                                    If ContactType = My.Resources.C103 Then
                                        .MessageDetail = $"{My.Resources.C46}{BodyText(4)}"
                                    Else
                                        .MessageDetail = BodyText(1)
                                    End If

                                    .SMSSessionID = SMSID
                                    .SMSResult = SMSResultCode.SMSReply
                                    If Not AppointmentTime.Equals(Nothing) Then
                                        .ReminderAppointmentDate = AppointmentTime
                                    End If
                                    .SMSProvider = aRS.SMSProvider.ToString
                                End With

                                uow.Save(co_contact)

                                ' Only the C101 type, which is also ContactType's starting value,
                                ' creates a follow-up task. Every type gets a contact row.
                                If ContactType = My.Resources.C101 Then
                                    'create a task to alert the user that a confirmation has been received
                                    Dim newTask As New TaldaRo.Task(uow)
                                    newTask.Client = co
                                    If Not AppointmentTime.Equals(Nothing) Then
                                        newTask.Message = String.Format(My.Resources.C39, newTask.Client.ClientFirstLastName, My.Resources.C40, AppointmentTime, BodyText(1))
                                    Else
                                        newTask.Message = String.Format(My.Resources.C102, newTask.Client.ClientFirstLastName, My.Resources.C40, BodyText(1))
                                    End If
                                    newTask.ContactGUID = co_contact.ContactGUID
                                    newTask.IsSMSReply = True
                                    newTask.Completed = False
                                    newTask.DateCreated = Today
                                End If
                                uow.CommitChanges()

                                'Add this sms to the marked as read field
                                objSMS.SetReplyCollected(institution)

                                logCommand(My.Resources.C41, True, co.FullName)
                            Else
                                '3. If no contact ID exists or invalid, send email notice to user.
                                Dim notifyBody As String = String.Format(My.Resources.C42, SMSID, BodyText(1), BodyText(2), My.Resources.C40)
                                If Not IsNothing(emailNotifyRecipients) Then
                                    SMSProcessor.SendEmailNotify(emailNotifyRecipients, notifyBody)
                                End If

                                'Add this sms to the marked as read field for now
                                objSMS.SetReplyCollected(institution)
                                logCommand(My.Resources.C41, True, notifyBody)
                            End If
                        Catch ex As Exception
                            logCommand(ex.Message & My.Resources.C40 & ex.StackTrace, True, "")
                        End Try
                    End If
                    ' Disposal runs for every record, including skipped layouts and records whose
                    ' processing was caught.
                    uow.Dispose()

                Next
            End If
        Else
            ' Reached when the provider is C100 and the SMSReplyOption setting is not 3.
            logCommand(My.Resources.C45, True, "")
        End If

    End Sub

    ''' <summary>
    ''' Runs only when the C49 scheduled task is enabled. It gives every user an empty message,
    ''' appends the text of each selected task to its assignees' entries, and then emails each user
    ''' who has text.
    ''' </summary>
    Private Sub ProcessTaskLists()

        If Not TasksEnabled() Then
            Exit Sub
        End If

        sessTasks = New Session(XpoDefault.DataLayer)

        xpcUsers = New XPCollection(Of Users)(sessTasks)

        usrMessages = New Dictionary(Of Integer, String)

        ' Every user gets a key first, so ProcessTask can append by ID. Users with no tasks keep
        ' "" and SendTaskEmails skips them.
        For Each usr As Users In xpcUsers
            usrMessages.Add(usr.UserID, "")
        Next

        ' The criteria parameter is midnight at the start of tomorrow. A run at 18:30 on any day,
        ' for example, passes the following 00:00.
        Dim roc As CriteriaOperator = CriteriaOperator.Parse(My.Resources.C47, DateAdd(DateInterval.Day, 1, Now.Date))
        Dim soc As New SortProperty(My.Resources.C48, DevExpress.Xpo.DB.SortingDirection.Descending)


        ' The tasks are read in descending order of the C48 property, and their text is appended
        ' in that order.
        Using xpcTasks As New XPCollection(Of TaldaRo.Task)(sessTasks, roc, soc)
            For Each Task As TaldaRo.Task In xpcTasks
                ProcessTask(Task)
            Next
        End Using


        SendTaskEmails()

    End Sub

    ''' <summary>
    ''' Runs only when the C52 scheduled task is enabled. Only users with SendDailyTaskList get an
    ''' entry, holding their name, so SendApptEmails sends to each of them whose name is not empty.
    ''' </summary>
    Private Sub ProcessAppointmentLists()

        If Not ApptListsEnabled() Then
            Exit Sub
        End If

        sessAppts = New Session(XpoDefault.DataLayer)

        xpcUsers = New XPCollection(Of Users)(sessAppts)

        usrMessages = New Dictionary(Of Integer, String)

        For Each usr As Users In xpcUsers
            If usr.SendDailyTaskList = True Then usrMessages.Add(usr.UserID, usr.UserFirstLastName)
        Next

        SendApptEmails()

    End Sub

    ''' <summary>
    ''' Any failure while finding the C49 task (searching subfolders too) or reading its Enabled
    ''' flag is logged and treated as disabled.
    ''' </summary>
    Private Function TasksEnabled() As Boolean

        Dim retVal As Boolean = False

        Try

            Using ts As New TaskService

                retVal = ts.FindTask(My.Resources.C49, True).Enabled

            End Using

        Catch ex As Exception
            logCommand(My.Resources.C50, True, My.Resources.C51)
            retVal = False
        End Try


        Return retVal

    End Function

    ''' <summary>
    ''' Same check as TasksEnabled, for the C52 task.
    ''' </summary>
    Private Function ApptListsEnabled() As Boolean

        Dim retVal As Boolean = False

        Try

            Using ts As New TaskService

                retVal = ts.FindTask(My.Resources.C52, True).Enabled

            End Using

        Catch ex As Exception
            logCommand(My.Resources.C53, True, My.Resources.C51)
            retVal = False
        End Try


        Return retVal

    End Function

    ''' <summary>
    ''' Appends one formatted line for the task to the entry of each assigned user. It returns False
    ''' when the task has no user list or appending fails.
    ''' </summary>
    Private Function ProcessTask(lTask As TaldaRo.Task) As Boolean

        Dim retVal As Boolean = True

        Dim chrSep(0) As Char
        chrSep(0) = ","c

        Dim userIDs() As String

        If lTask.UserIDs Is Nothing Then
            logCommand(String.Format(My.Resources.C55, lTask.CreatedByUserID, lTask.DateDue.ToString), True, My.Resources.C51)
            retVal = False

        Else
            ' Empty entries are dropped, so "3,,7," gives the IDs "3" and "7".
            userIDs = lTask.UserIDs.Split(chrSep, StringSplitOptions.RemoveEmptyEntries)

            Dim FullClientName As String = ""

            Try
                Dim aMessage As String = ""

                ' A task without a client uses the C57 text in place of a name.
                If IsNothing(lTask.Client) Then
                    FullClientName = My.Resources.C57
                Else
                    FullClientName = String.Format(My.Resources.C104, lTask.Client.FirstName, lTask.Client.LastName)
                End If

                aMessage = BuildMessage(FullClientName, lTask.Message, lTask.DateDue)

                For Each userID In userIDs
                    ' Each ID text is converted to the Integer key. An ID with no key throws into
                    ' the catch, but users earlier in the list have already had the text appended.
                    usrMessages(userID) &= aMessage
                Next
            Catch ex As Exception
                retVal = False
                Exit Function
            End Try

        End If


        Return retVal

    End Function

    ''' <summary>
    ''' Builds one task line: the due-date part (only when the date is not MinValue), then the name
    ''' part (only when the name is not empty), then the message ending in the C59 suffix so lines
    ''' can be joined.
    ''' </summary>
    Private Function BuildMessage(FullClientName As String, message As String, dateDue As DateTime) As String

        Dim retVal As String = ""

        If Not dateDue.Equals(Nothing) Then retVal &= String.Format(My.Resources.C58, dateDue.ToShortDateString)

        If Not String.IsNullOrEmpty(FullClientName) Then retVal &= $"{FullClientName}{My.Resources.C40}"

        retVal &= $"{message}{My.Resources.C59}"

        Return retVal

    End Function


    ''' <summary>
    ''' Sends one email per user who has collected task text, using SMTP values from My.Settings.
    ''' Each email uses a freshly configured uEmail object.
    ''' </summary>
    Private Sub SendTaskEmails()

        For Each kvp As KeyValuePair(Of Integer, String) In usrMessages

            If kvp.Value <> "" Then

                Dim emailRecipients As New List(Of String)

                ' The lookup uses sessTasks, the session that loaded the users for this run.
                Dim usr As Users = sessTasks.GetObjectByKey(Of Users)(kvp.Key)

                ' A user who has opted out or has no address is logged, and that user's task text
                ' is not sent.
                If usr.SendDailyTaskList AndAlso Not String.IsNullOrEmpty(usr.UserEmailAddress) Then
                    emailRecipients.Add(usr.UserEmailAddress)
                Else
                    logCommand(String.Format(My.Resources.C60, usr.UserFirstname, usr.UserLastName), True, My.Resources.C51)
                End If

                If emailRecipients.Count > 0 Then

                    Dim uemail As New uEmail

                    uemail.Sendername = My.Resources.C63

                    uemail.AdhocEmailSubjectLine = String.Format(My.Resources.C64, Format(Today, My.Resources.C65))

                    uemail.SMTPServer = My.Settings.SMTPServer
                    uemail.SMTPSendFromAddress = My.Settings.SMTPFromAddress
                    uemail.SMTPSendFromName = My.Resources.C66
                    uemail.SMTPUsername = My.Settings.SMTPUsername
                    uemail.SMTPPassword = My.Settings.SMTPPassword
                    uemail.UseSSL = My.Settings.SMTPUseSSL
                    uemail.SMTPPort = My.Settings.SMTPPort
                    uemail.SMTPTimeout = My.Settings.SMTPTimeout

                    Dim formattedMessage As String = String.Format(My.Resources.C67, My.Resources.C40, kvp.Value)

                    uemail.SendEmail(emailRecipients, formattedMessage, uEmail.EmailMessageType.Tasks, Nothing, False, False)

                    logCommand(String.Format(My.Resources.C68, usr.UserFirstname, usr.UserLastName), True, "")

                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' Mirrors SendTaskEmails for appointment lists. Each value here is the user's name, which is
    ''' passed into the C73 body along with today's date.
    ''' </summary>
    Private Sub SendApptEmails()

        For Each kvp As KeyValuePair(Of Integer, String) In usrMessages

            If kvp.Value <> "" Then

                Dim emailRecipients As New List(Of String)

                Dim usr As Users = sessAppts.GetObjectByKey(Of Users)(kvp.Key)

                ' ProcessAppointmentLists added only users with SendDailyTaskList, so in practice
                ' only a missing address fails this check.
                If usr.SendDailyTaskList AndAlso Not String.IsNullOrEmpty(usr.UserEmailAddress) Then
                    emailRecipients.Add(usr.UserEmailAddress)
                Else
                    logCommand(String.Format(My.Resources.C60, usr.UserFirstname, usr.UserLastName), True, My.Resources.C51)
                End If

                If emailRecipients.Count > 0 Then

                    Dim uemail As New uEmail

                    Dim AttachmentName As String = ""
                    ' create an empty attachment and record it in the Attachment property of the uEmail class
                    uemail.Attachment = New Attachment(New MemoryStream(), AttachmentName)

                    uemail.Sendername = My.Resources.C63

                    uemail.AdhocEmailSubjectLine = String.Format(My.Resources.C72, Format(Today, My.Resources.C65))

                    uemail.SMTPServer = My.Settings.SMTPServer
                    uemail.SMTPSendFromAddress = My.Settings.SMTPFromAddress
                    uemail.SMTPSendFromName = My.Resources.C63
                    uemail.SMTPUsername = My.Settings.SMTPUsername
                    uemail.SMTPPassword = My.Settings.SMTPPassword
                    uemail.UseSSL = My.Settings.SMTPUseSSL
                    uemail.SMTPPort = My.Settings.SMTPPort
                    uemail.SMTPTimeout = My.Settings.SMTPTimeout

                    Dim emailMessage = String.Format(My.Resources.C73, My.Resources.C40, kvp.Value, Format(Today, My.Resources.C65))

                    uemail.SendEmail(emailRecipients, emailMessage, uEmail.EmailMessageType.Appointments, Nothing, False, False)

                    logCommand(String.Format(My.Resources.C68, usr.UserFirstname, usr.UserLastName), True, "")

                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' Checks the settings in order: settings exist, reminders are on, a provider is known, an
    ''' account is set, and a password is set for any provider except C100. A failed check is logged
    ''' as unsuccessful and ends the job before any reminder is sent.
    ''' </summary>
    Private Sub ProcessReminders()
        ' 1. Get All reminders and add them to the history table
        ' 2. Send each reminder
        ' 3. Notify user of processing

        aRS = GetAutoReminderSettings()
        If aRS Is Nothing Then
            logCommand(My.Resources.C74, False, My.Resources.C75)
            Exit Sub
        End If

        If Not aRS.AutoReminder Then
            logCommand(My.Resources.C76, False, My.Resources.C77)
            Exit Sub
        End If

        ' The provider still holding its starting value means no switch set it, so the provider
        ' comes from settings. A provider given by switch instead overrides the loaded settings
        ' object.
        If SMSPROVIDER.Equals(My.Resources.C1) Then
            If aRS.SMSProvider = String.Empty Then
                logCommand(My.Resources.C78, False, My.Resources.C77)
                Exit Sub
            Else
                SMSPROVIDER = aRS.SMSProvider
                logCommand(String.Format(My.Resources.C79, SMSPROVIDER), False, My.Resources.C77)
            End If
        Else
            aRS.SMSProvider = SMSPROVIDER
            logCommand(String.Format(My.Resources.C80, SMSPROVIDER), False, My.Resources.C77)
        End If

        If aRS.AutoReminderSMSAccount = String.Empty Then
            logCommand(My.Resources.C81, False, My.Resources.C77)
            Exit Sub
        End If

        If Not aRS.SMSProvider = My.Resources.C100 Then
            If aRS.AutoReminderSMSPassword = String.Empty Then
                logCommand(My.Resources.C82, False, My.Resources.C77)
                Exit Sub
            End If
        End If

        ' The parameterless UnitOfWork uses the default XPO data layer that SetXPODefaults set up.
        Using uow As New UnitOfWork

            Dim arnh As New AutoReminderNotificationHistory(uow)
            Dim Notifyemail As String
            If Not TestRun Then
                Notifyemail = aRS.AutoReminderNotifyEmail
            Else
                Notifyemail = TestEmail
            End If
            Dim emailNotifyRecipients() As String
            If Not String.IsNullOrEmpty(Notifyemail) Then
                emailNotifyRecipients = Notifyemail.Split(";")
            Else
                emailNotifyRecipients = Nothing
            End If

            Dim Body As String = ""

            '------------
            Dim reply As Integer = REPLY_OPTION
            ' The reply option text is converted to Integer; zero falls back to the SMSReplyOption
            ' setting.
            If reply = 0 Then reply = My.Settings.SMSReplyOption
            ' A days value given by switch is used as is; otherwise it comes from the weekday
            ' setting in aRS.
            If String.IsNullOrEmpty(DAYSTOPROCESS) Then
                SetDaysToProcess()
            End If
            logCommand(My.Resources.C83, True, "")
            SMSProcessor.ProcessSMSAppointments(DAYSTOPROCESS, Body, TestRun, reply)
            logCommand(My.Resources.C84, True, "")
            '------------

            If String.IsNullOrEmpty(Body) Then
                ' If SMS processing left Body empty, a default C85 line takes its place so the
                ' summary is never blank.
                Body = String.Format(My.Resources.C85, My.Resources.C40)
            End If

            Dim ResultBody As String = ""
            logCommand(My.Resources.C86, True, "")
            SMSProcessor.ProcessEmailAppointments(DAYSTOPROCESS, ResultBody, TestRun)
            logCommand(My.Resources.C87, True, "")

            '5. Send settings.NotifyEmail a notification that the schedule has been processed
            If String.IsNullOrEmpty(ResultBody) Then
                ResultBody = My.Resources.C88

            End If

            ' The history row stores both summaries and the recipient text. It is committed after
            ' the email attempt, so it is written even when there are no recipients.
            arnh.NotificationDetail = Body & ResultBody
            arnh.NotificationType = My.Resources.C89
            arnh.SendDateTime = Now
            arnh.SentTo = Notifyemail


            If Not IsNothing(emailNotifyRecipients) Then
                SMSProcessor.SendEmailNotify(emailNotifyRecipients, Body & ResultBody)
            End If

            uow.CommitChanges()
        End Using


    End Sub

    ''' <summary>
    ''' Takes the days-in-advance setting for today's weekday from aRS, so aRS must be loaded first.
    ''' When that setting is empty, the Integer 0 is converted to the text "0".
    ''' </summary>
    Private Sub SetDaysToProcess()

        Select Case Today.DayOfWeek
            Case DayOfWeek.Monday
                DAYSTOPROCESS = aRS.DaysInAdvance_Mon
            Case DayOfWeek.Tuesday
                DAYSTOPROCESS = aRS.DaysInAdvance_Tue
            Case DayOfWeek.Wednesday
                DAYSTOPROCESS = aRS.DaysInAdvance_Wed
            Case DayOfWeek.Thursday
                DAYSTOPROCESS = aRS.DaysInAdvance_Thu
            Case DayOfWeek.Friday
                DAYSTOPROCESS = aRS.DaysInAdvance_Fri
            Case DayOfWeek.Saturday
                DAYSTOPROCESS = aRS.DaysInAdvance_Sat
            Case DayOfWeek.Sunday
                DAYSTOPROCESS = aRS.DaysInAdvance_Sun
        End Select
        If String.IsNullOrEmpty(DAYSTOPROCESS) Then DAYSTOPROCESS = 0

    End Sub


    Function GetAutoReminderSettings() As AutoReminderSettings
        logCommand(My.Resources.C90, True, "")
        Return SMSProcessor.GetAutoReminderSettings
    End Function

    ''' <summary>
    ''' Returns 0 on success and -1 when the data layer cannot be created. An empty connection
    ''' string skips the setup and still returns 0.
    ''' </summary>
    Function SetXPODefaults() As Integer

        Dim strConnx As String = String.Empty
        strConnx = MSSqlConnectionProvider.GetConnectionString(SQLINSTANCE, My.Resources.C97, My.Resources.C98, SQLDBNAME)

        If strConnx <> String.Empty Then
            Try
                ' The old layer is cleared first, so a failed GetDataLayer leaves no earlier layer
                ' in place.
                XpoDefault.DataLayer = Nothing
                XpoDefault.DataLayer = XpoDefault.GetDataLayer(strConnx, DevExpress.Xpo.DB.AutoCreateOption.SchemaOnly)
                ' With this set, a reference to a row missing from the database loads as Nothing
                ' instead of raising an error.
                Session.GlobalSuppressExceptionOnReferredObjectAbsentInDataStore = True
            Catch ex As Exception
                Return -1
            End Try
        End If


        Return 0
    End Function

    ''' <summary>
    ''' Rewrites the instance when it contains the C105 separator, after empty pieces are dropped.
    ''' With the separator written as S, "ASB" becomes C107 followed by "B", while "SB" and "AS"
    ''' each leave one piece and become C106.
    ''' </summary>
    Private Sub ConfigureSQLINSTANCEName()
        If SQLINSTANCE.Contains(My.Resources.C105) Then
            Dim Instance() As String = SQLINSTANCE.Split(New String() {My.Resources.C105}, StringSplitOptions.RemoveEmptyEntries)
            If Instance.Length = 1 Then
                SQLINSTANCE = My.Resources.C106
            Else
                SQLINSTANCE = My.Resources.C107 & Instance(1)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Writes one line to the console and appends it to LogFileName, so SetLogFileName must run
    ''' first. Success appears upper-cased, as "TRUE" or "FALSE".
    ''' </summary>
    Friend Sub logCommand(command As String, success As Boolean, Optional errormsg As String = "")

        'Log entry in logfile


        Dim logmsg As String = String.Format(My.Resources.C91, DateTime.Now, success.ToString.ToUpper, command, My.Resources.C40, errormsg)
        Console.WriteLine(logmsg)
        My.Computer.FileSystem.WriteAllText(LogFileName, logmsg, True)

    End Sub

    Private Sub SetLogFileName()

        ' The file sits in the current user's application data folder and is named from the
        ' database and today's date. Runs on the same day for the same database append to one
        ' file.
        LogFileName = System.IO.Path.Combine(My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData, String.Format(My.Resources.C108, SQLDBNAME, Format(Date.Today, My.Resources.C92)))

        logCommand(My.Resources.C93, True, "")
        logCommand(My.Resources.C94 & My.Application.Info.Version.ToString, True, "")

    End Sub

    ''' <summary>
    ''' Builds the online booking object from the local and online connection values on each run.
    ''' </summary>
    Private Sub ProcessOnlineAppointments()
        Dim onlineBooking As New OnlineBookingMain(SQLINSTANCE, SQLDBNAME, ONLINESERVER, ONLINEDATABASE, ONLINEUSERNAME, ONLINEPASSWORD)
        onlineBooking.SyncAppointments(90)


    End Sub


End Module
End Namespace
