' Lets the settings form register the program's recurring Windows scheduled tasks, switch the SMS
' provider fields, run online booking updates on demand, and send a test email. UpdateTasks reads
' the form's time pickers, check boxes and text fields, clears the old tasks out of the folder
' that GetmyPracticeTaskFolder returns, then registers each task again. Each task relaunches this
' same executable with command-line switches built from the server, database and online booking
' fields. CheckConnection queries the database to decide which provider entries the provider
' drop-down offers. txtSMSProvider_EditValueChanged then fills the login, password and reply
' options from the _mps settings for the chosen entry.
Imports DORVARO
Imports DevExpress.Xpo
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.Utils
Imports DevExpress.XtraEditors

Namespace GarnoTor
Partial Public Class SchedulerMainForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rebuilds every task from the current form values, so it must run after the fields are
    ''' filled; each run deletes and recreates the tasks rather than editing them in place.
    ''' </summary>
    Private Sub UpdateTasks()
        ' Any morning time is forced to a fixed early hour: 1:00 AM for schedule 1, 2:00 AM for
        ' schedule 2 and 3:00 AM for task lists, so a pick of 9:30 AM becomes 1:00 AM. The match
        ' is on the text of EditValue containing "AM".
        If sch1Time.EditValue.ToString.Contains("AM") Then sch1Time.Time = New Date(2013, 1, 1, 1, 0, 0)
        If sch2Time.EditValue.ToString.Contains("AM") Then sch2Time.Time = New Date(2013, 1, 1, 2, 0, 0)
        If schTaskLists.EditValue.ToString.Contains("AM") Then schTaskLists.Time = New Date(2013, 1, 1, 3, 0, 0)

        If sch1Time.Time.Equals(sch2Time.Time) Then sch2Time.Time = DateAdd(DateInterval.Minute, 2, sch2Time.Time)
        If sch2Time.Time.Equals(schTaskLists.Time) Then schTaskLists.Time = DateAdd(DateInterval.Minute, 2, schTaskLists.Time)
        If sch1Time.Time.Equals(schTaskLists.Time) Then schTaskLists.Time = DateAdd(DateInterval.Minute, 4, schTaskLists.Time)

        ' Any failure while connecting, deleting or registering lands in the Catch below. Tasks
        ' deleted before the failure stay deleted, and the button text is not updated.
        Try
            Using ts As New Microsoft.Win32.TaskScheduler.TaskService
                ' Each task launches this running executable, so the scheduled runs use the same
                ' installed program that set them up.
                Dim thisApplicationsPath As String = Process.GetCurrentProcess.MainModule.FileName
                If ts.HighestSupportedVersion >= New Version(1, 2) Then

                    Dim myPracticeTF As Microsoft.Win32.TaskScheduler.TaskFolder = GetmyPracticeTaskFolder(ts)

                    ' Remove all tasks that start with "myPractice" from the folder
                    For i As Integer = myPracticeTF.Tasks.Count - 1 To 0 Step -1
                        If myPracticeTF.Tasks.Item(i).Name.StartsWith("myPractice") Then
                            myPracticeTF.DeleteTask(myPracticeTF.Tasks.Item(i).Name, True)
                        End If
                    Next

                    ' A task registered with Enabled off is still created, so unchecking a box
                    ' keeps the task but stops it from running.
                    Dim td As Microsoft.Win32.TaskScheduler.TaskDefinition = ts.NewTask
                    td.Settings.Hidden = True
                    td.Settings.Enabled = chkSch1Enabled.Checked
                    ' Each run is limited to 15 minutes by the Task Scheduler.
                    td.Settings.ExecutionTimeLimit = TimeSpan.FromMinutes(15)
                    td.RegistrationInfo.Description = My.Resources.MTS_Schedulers

                    td.Actions.Add(New Microsoft.Win32.TaskScheduler.ExecAction(thisApplicationsPath, String.Format(My.Resources.DbConnStr2, txtSQLServer.Text, txtDBName.Text)))
                    ' Runs under the System service account at the least-privileged run level, so
                    ' no user needs to be logged on.
                    td.Principal.RunLevel = Microsoft.Win32.TaskScheduler.TaskRunLevel.LUA
                    td.Principal.LogonType = Microsoft.Win32.TaskScheduler.TaskLogonType.ServiceAccount
                    td.Principal.UserId = "System"

                    ' A DailyTrigger with interval 1 fires each day at the time of day in
                    ' StartBoundary.
                    Dim td1daytrig As New Microsoft.Win32.TaskScheduler.DailyTrigger(1)
                    ' The start boundary is set one day before the chosen time. Only its time of
                    ' day decides when the daily runs happen.
                    td1daytrig.StartBoundary = DateAdd(DateInterval.Day, -1, sch1Time.Time)
                    td1daytrig.Enabled = chkSch1Enabled.Checked
                    td.Triggers.Add(td1daytrig)

                    myPracticeTF.RegisterTaskDefinition("myPractice Schedule 1", td)

                    Dim td2 As Microsoft.Win32.TaskScheduler.TaskDefinition = ts.NewTask
                    td2.Settings.Hidden = True
                    td2.Settings.Enabled = chkSch2Enabled.Checked
                    td2.Settings.ExecutionTimeLimit = TimeSpan.FromMinutes(15)
                    td2.RegistrationInfo.Description = My.Resources.XMedia_Schedulers
                    td2.Actions.Add(New Microsoft.Win32.TaskScheduler.ExecAction(thisApplicationsPath, String.Format(My.Resources.DbConnStr2, txtSQLServer.Text, txtDBName.Text)))
                    td2.Principal.RunLevel = Microsoft.Win32.TaskScheduler.TaskRunLevel.LUA
                    td2.Principal.LogonType = Microsoft.Win32.TaskScheduler.TaskLogonType.ServiceAccount
                    td2.Principal.UserId = "System"

                    Dim td2daytrig As New Microsoft.Win32.TaskScheduler.DailyTrigger(1)
                    td2daytrig.StartBoundary = DateAdd(DateInterval.Day, -1, sch2Time.Time)
                    td2daytrig.Enabled = chkSch2Enabled.Checked
                    td2.Triggers.Add(td2daytrig)

                    myPracticeTF.RegisterTaskDefinition("myPractice Schedule 2", td2)

                    ' Check SMS Replies
                    Dim iCheckForRepliesRunEvery As Integer = txtCheckForRepliesRunEvery.EditValue
                    ' A zero interval means no minutes were chosen. That task is skipped and
                    ' logged, and the remaining tasks are still registered.
                    If iCheckForRepliesRunEvery = 0 Then
                        Main.logCommand("Task Scheduler", True, "Could not Add Check For Replies Schedule Task, a value in minutes must be selected for this scheduled task")
                    Else
                        Dim tSMS As Microsoft.Win32.TaskScheduler.TaskDefinition = ts.NewTask
                        tSMS.Settings.Hidden = True
                        tSMS.Settings.Enabled = chkSMSRepliesEnabled.Checked
                        tSMS.Settings.ExecutionTimeLimit = TimeSpan.FromMinutes(15)
                        tSMS.RegistrationInfo.Description = My.Resources.checkforrepliesDesc
                        tSMS.Actions.Add(New Microsoft.Win32.TaskScheduler.ExecAction(thisApplicationsPath, String.Format("/server {0} /database {1} /checkSMSReplies", txtSQLServer.Text, txtDBName.Text)))
                        tSMS.Principal.RunLevel = Microsoft.Win32.TaskScheduler.TaskRunLevel.LUA
                        tSMS.Principal.LogonType = Microsoft.Win32.TaskScheduler.TaskLogonType.ServiceAccount
                        tSMS.Principal.UserId = "System"

                        Dim tSMStrig As New Microsoft.Win32.TaskScheduler.TimeTrigger()
                        ' Starts at the moment of registration and then repeats every
                        ' iCheckForRepliesRunEvery minutes. For example, 10 gives new TimeSpan(0,
                        ' 10, 0), which is ten minutes.
                        tSMStrig.StartBoundary = Now
                        tSMStrig.Enabled = chkSMSRepliesEnabled.Checked
                        tSMStrig.Repetition.Interval = New TimeSpan(0, iCheckForRepliesRunEvery, 0)
                        tSMS.Triggers.Add(tSMStrig)
                        myPracticeTF.RegisterTaskDefinition("myPractice Check SMS Replies", tSMS)
                    End If

                    Dim tsk As Microsoft.Win32.TaskScheduler.TaskDefinition = ts.NewTask
                    tsk.Settings.Hidden = True
                    tsk.Settings.Enabled = chkSendTasksList.Checked
                    tsk.Settings.ExecutionTimeLimit = TimeSpan.FromMinutes(15)
                    tsk.RegistrationInfo.Description = "Sends the daily task lists"

                    tsk.Actions.Add(New Microsoft.Win32.TaskScheduler.ExecAction(thisApplicationsPath, String.Format("/server {0} /database {1} /sendTaskLists", txtSQLServer.Text, txtDBName.Text)))
                    tsk.Principal.RunLevel = Microsoft.Win32.TaskScheduler.TaskRunLevel.LUA
                    tsk.Principal.LogonType = Microsoft.Win32.TaskScheduler.TaskLogonType.ServiceAccount
                    tsk.Principal.UserId = "System"

                    Dim tsktrig As New Microsoft.Win32.TaskScheduler.DailyTrigger(1)
                    tsktrig.StartBoundary = DateAdd(DateInterval.Day, -1, schTaskLists.Time)
                    tsktrig.Enabled = chkSendTasksList.Checked
                    tsk.Triggers.Add(tsktrig)
                    myPracticeTF.RegisterTaskDefinition("myPractice Send Task Lists", tsk)

                    Dim iPractitionerScheduleUpdate As Integer = txtOnlinePractitionerSchedule.EditValue
                    ' Zero hours means no interval was chosen, so the online calendar task is
                    ' skipped and logged.
                    If iPractitionerScheduleUpdate = 0 Then
                        Main.logCommand("Task Scheduler", True, "Could not Add Practitioner Schedule Update Task, a value in hours must be selected for this scheduled task")
                    Else
                        Dim tSched As Microsoft.Win32.TaskScheduler.TaskDefinition = ts.NewTask
                        tSched.Settings.Hidden = True
                        tSched.Settings.Enabled = chkEnablePractScheduleUpdate.Checked
                        tSched.Settings.ExecutionTimeLimit = TimeSpan.FromMinutes(15)
                        tSched.RegistrationInfo.Description = My.Resources.UpdatePractitionerOnlineCalendarDesc
                        ' Passes the local server and database plus all four online booking fields
                        ' as switches, so the scheduled run needs no saved settings.
                        tSched.Actions.Add(New Microsoft.Win32.TaskScheduler.ExecAction(thisApplicationsPath, String.Format("/server {0} /database {1} /OnlineServer {2} /OnlineDatabase {3} /OnlineUsername {4} /OnlinePassword {5} /UpdatePractitionersSchedule", txtSQLServer.Text, txtDBName.Text, txtOnlineBookingServer.Text, txtOnlineBookingDatabase.Text, txtOnlineBookingUsername.Text, txtOnlineBookingPassword.Text)))
                        tSched.Principal.RunLevel = Microsoft.Win32.TaskScheduler.TaskRunLevel.LUA
                        tSched.Principal.LogonType = Microsoft.Win32.TaskScheduler.TaskLogonType.ServiceAccount
                        tSched.Principal.UserId = "System"

                        Dim tSchedTrig As New Microsoft.Win32.TaskScheduler.TimeTrigger()
                        tSchedTrig.StartBoundary = Now
                        tSchedTrig.Enabled = chkEnablePractScheduleUpdate.Checked
                        ' This interval is in hours, not minutes. A value of 6 gives new
                        ' TimeSpan(6, 0, 0), which is six hours.
                        tSchedTrig.Repetition.Interval = New TimeSpan(iPractitionerScheduleUpdate, 0, 0)
                        tSched.Triggers.Add(tSchedTrig)
                        myPracticeTF.RegisterTaskDefinition("myPractice Update Practitioners Online Calendar Availability", tSched)
                    End If

                    Dim iSyncOnlineApptsUpdate As Integer = txtOnlineAppointmentSyncPeriod.EditValue
                    ' Zero minutes means no interval was chosen, so the appointment sync task is
                    ' skipped and logged.
                    If iSyncOnlineApptsUpdate = 0 Then
                        Main.logCommand("Task Scheduler", True, "Could not Add Sync Online Appointments Update Task, a value in minutes must be selected for this scheduled task")
                    Else
                        Dim tSyncAppt As Microsoft.Win32.TaskScheduler.TaskDefinition = ts.NewTask
                        tSyncAppt.Settings.Hidden = True
                        tSyncAppt.Settings.Enabled = chkEnableSyncOnlineAppts.Checked
                        tSyncAppt.Settings.ExecutionTimeLimit = TimeSpan.FromMinutes(15)
                        tSyncAppt.RegistrationInfo.Description = "myPractice Sync Online Appointments"
                        tSyncAppt.Actions.Add(New Microsoft.Win32.TaskScheduler.ExecAction(thisApplicationsPath, String.Format("/server {0} /database {1} /OnlineServer {2} /OnlineDatabase {3} /OnlineUsername {4} /OnlinePassword {5} /SyncAppointments", txtSQLServer.Text, txtDBName.Text, txtOnlineBookingServer.Text, txtOnlineBookingDatabase.Text, txtOnlineBookingUsername.Text, txtOnlineBookingPassword.Text)))
                        tSyncAppt.Principal.RunLevel = Microsoft.Win32.TaskScheduler.TaskRunLevel.LUA
                        tSyncAppt.Principal.LogonType = Microsoft.Win32.TaskScheduler.TaskLogonType.ServiceAccount
                        tSyncAppt.Principal.UserId = "System"

                        Dim tSyncApptTrig As New Microsoft.Win32.TaskScheduler.TimeTrigger()
                        tSyncApptTrig.StartBoundary = Now
                        tSyncApptTrig.Enabled = chkEnableSyncOnlineAppts.Checked
                        ' Repeats every iSyncOnlineApptsUpdate minutes from the moment of
                        ' registration.
                        tSyncApptTrig.Repetition.Interval = New TimeSpan(0, iSyncOnlineApptsUpdate, 0)
                        tSyncAppt.Triggers.Add(tSyncApptTrig)
                        myPracticeTF.RegisterTaskDefinition("myPractice Sync Online Appointments", tSyncAppt)
                    End If
                End If
            End Using
            ' Shows when the tasks were last rebuilt in 12-hour form, such as "02:05 PM".
            btnUpdateSchedule.Text = String.Format("Update Schedule Again (Last update: {0})", Format(Now, "hh:mm tt"))
        Catch ex As Exception
            ' Shows the message and the stack trace to the user instead of rethrowing.
            MessageBox.Show(ex.Message & ControlChars.NewLine & ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the folder that holds the program's tasks. On version 1.2 or later it is the
    ''' "myPractice" subfolder of the root; on older versions it is the root folder.
    ''' </summary>
    Private Shared Function GetmyPracticeTaskFolder(ByVal ts As Microsoft.Win32.TaskScheduler.TaskService) As Microsoft.Win32.TaskScheduler.TaskFolder
        If ts.HighestSupportedVersion >= New Version(1, 2) Then
            ' If() returns the existing subfolder when FirstOrDefault finds one, and only calls
            ' CreateFolder when the search returns Nothing.
            Return If(ts.RootFolder.SubFolders.FirstOrDefault(Function(f) f.Name = "myPractice"), ts.RootFolder.CreateFolder("myPractice", Nothing, True))
        Else
            Return ts.RootFolder
        End If
    End Function

    ''' <summary>
    ''' Saves the form values first and reloads My.Settings, so the stored settings match what is on
    ''' screen before the online booking object is created.
    ''' </summary>
    Private Sub btnUpdatePractitionerSchedules_Click(sender As Object, e As EventArgs) Handles btnUpdatePractitionerSchedules.Click
        SaveSettings()
        My.Settings.Reload()
        Dim onlineBooking As New OnlineBookingMain
        Cursor = Cursors.WaitCursor
        ' Runs on the UI thread, so the form does not respond until the call returns. If it
        ' throws, the wait cursor is not reset and no message appears.
        onlineBooking.UpdatePractitionerAvailability(90)
        Cursor = Cursors.Default
        MessageBox.Show("Update Completed.")
    End Sub

    Private Sub btnSyncAppointments_Click(sender As Object, e As EventArgs) Handles btnSyncAppointments.Click
        SaveSettings()
        My.Settings.Reload()
        Dim onlineBooking As New OnlineBookingMain
        Cursor = Cursors.WaitCursor
        ' Same save, reload, wait-cursor flow as the practitioner update, but calls
        ' SyncAppointments with 90.
        onlineBooking.SyncAppointments(90)
        Cursor = Cursors.Default
        MessageBox.Show("Update Completed.")
    End Sub

    ''' <summary>
    ''' Loads the stored credentials and reply options for the chosen provider from _mps. It also
    ''' enables only the reply options (radio items 0 to 3) that this provider supports; item 0 is
    ''' enabled in every case.
    ''' </summary>
    Private Sub txtSMSProvider_EditValueChanged(sender As Object, e As EventArgs) Handles txtSMSProvider.EditValueChanged
        Select Case txtSMSProvider.EditValue
            Case "Message Media AU"
                ' The first provider keeps its saved reply choice and allows all four options.
                txtSMSLogin.EditValue = _mps.SMSAUUsername
                rgrpSMSGlobalReplies.EditValue = _mps.SMSGlobalReplies
                rgrpSMSGlobalReplies.Properties.Items(0).Enabled = True
                rgrpSMSGlobalReplies.Properties.Items(1).Enabled = True
                rgrpSMSGlobalReplies.Properties.Items(2).Enabled = True
                rgrpSMSGlobalReplies.Properties.Items(3).Enabled = True
                txtSMSPassword.EditValue = _mps.SMSAUPassword
                txtSMSPassword.Enabled = True
            Case "Message Media"
                txtSMSLogin.EditValue = _mps.SMSCentralUsername
                ' This provider is limited to option 0, and the saved reply choice is not used.
                rgrpSMSGlobalReplies.EditValue = 0
                rgrpSMSGlobalReplies.Properties.Items(0).Enabled = True
                rgrpSMSGlobalReplies.Properties.Items(1).Enabled = False
                rgrpSMSGlobalReplies.Properties.Items(2).Enabled = False
                rgrpSMSGlobalReplies.Properties.Items(3).Enabled = False

                txtSMSPassword.EditValue = _mps.SMSCentralPassword
                txtSMSPassword.Enabled = True
            Case "MessageMedia API"
                txtSMSLogin.EditValue = _mps.MessageMediaUsername
                ' The API entry maps the stored Boolean to option 3 when true and option 0 when
                ' false. It takes no password, so the password field is cleared and disabled.
                rgrpSMSGlobalReplies.EditValue = If(_mps.MessageMediaCheckReplies, 3, 0)
                rgrpSMSGlobalReplies.Properties.Items(0).Enabled = True
                rgrpSMSGlobalReplies.Properties.Items(1).Enabled = False
                rgrpSMSGlobalReplies.Properties.Items(2).Enabled = False
                rgrpSMSGlobalReplies.Properties.Items(3).Enabled = True

                txtSMSPassword.EditValue = ""
                txtSMSPassword.Enabled = False
            Case Else
                ' For any other value, including an empty one, the login and password are cleared
                ' and only option 0 is allowed.
                txtSMSLogin.EditValue = ""
                rgrpSMSGlobalReplies.EditValue = 0
                rgrpSMSGlobalReplies.Properties.Items(0).Enabled = True
                rgrpSMSGlobalReplies.Properties.Items(1).Enabled = False
                rgrpSMSGlobalReplies.Properties.Items(2).Enabled = False
                rgrpSMSGlobalReplies.Properties.Items(3).Enabled = False

                txtSMSPassword.EditValue = ""
                txtSMSPassword.Enabled = True
        End Select

    End Sub

    ''' <summary>
    ''' Rebuilds the provider list from the database each time, just before the drop-down opens.
    ''' </summary>
    Private Sub txtSMSProvider_BeforePopup(sender As Object, e As EventArgs) Handles txtSMSProvider.BeforePopup
        CheckConnection()
    End Sub

    ''' <summary>
    ''' Does nothing when no XPO data layer exists. Otherwise it works out a level from two queries:
    ''' 4 by default, 5 when the first query returns "VoiceOnly", and 6 when the second query
    ''' succeeds.
    ''' </summary>
    Private Sub CheckConnection()
        If Not IsNothing(XpoDefault.DataLayer) Then
            Dim uow As New UnitOfWork(XpoDefault.DataLayer)
            Dim iVOLicense As Integer = 4
            Try
                ' Any error from this query is swallowed and the level stays at 4.
                If uow.ExecuteScalar("Select VoiceOnlyClinicLicense FROM tbclinicCard") = "VoiceOnly" Then
                    iVOLicense = 5
                End If
            Catch
            End Try
            Try
                Dim obj = uow.ExecuteScalar("SELECT [SmsReplies] FROM [dbo].[tbSysSMSMessageMedia]")
                iVOLicense = 6
            Catch
            End Try
            If iVOLicense = 4 Then

                ' At level 4 two entries are removed and the drop-down is disabled. Remove does
                ' nothing if an entry is already absent.
                txtSMSProvider.Properties.Items.Remove("Message Media")
                txtSMSProvider.Properties.Items.Remove("MessageMedia API")
                txtSMSProvider.Enabled = False

            ElseIf iVOLicense = 5 Then

                ' The Contains checks stop an entry from being added twice across repeated popups.
                If Not txtSMSProvider.Properties.Items.Contains("Message Media") Then txtSMSProvider.Properties.Items.Add("Message Media")
                txtSMSProvider.Properties.Items.Remove("MessageMedia API")
                txtSMSProvider.Enabled = True

            ElseIf iVOLicense = 6 Then

                If Not txtSMSProvider.Properties.Items.Contains("Message Media") Then txtSMSProvider.Properties.Items.Add("Message Media")
                If Not txtSMSProvider.Properties.Items.Contains("MessageMedia API") Then txtSMSProvider.Properties.Items.Add("MessageMedia API")
                txtSMSProvider.Enabled = True

            End If

            ' If the current value was just removed, or was never in the list, it falls back to
            ' the default entry. That change also fires EditValueChanged, which refills the
            ' fields.
            If Not txtSMSProvider.Properties.Items.Contains(txtSMSProvider.EditValue) Then txtSMSProvider.EditValue = "Message Media AU"
        End If

    End Sub

    ''' <summary>
    ''' Sends a single test message using the SMTP values currently on the form, not the saved
    ''' settings.
    ''' </summary>
    Private Sub btnTestEmail_Click(sender As Object, e As EventArgs) Handles btnTestEmail.Click
        Dim eml As New uEmail()
        ' The prompt is pre-filled with the sender address. Cancelling or clearing it returns an
        ' empty string, and then nothing is sent.
        Dim strTestSendTo As String = InputBox(My.Resources.SendA, My.Resources.SendTestEmailTo, txtEmailFrom.Text)
        Dim blnSucceeded As Boolean

        'Comment - set the defaults for test email
        If strTestSendTo <> String.Empty Then
            ' A blank SMTP server stops the test with an error before any email object settings
            ' are applied.
            If txtSMTPServer.Text = String.Empty Then
                XtraMessageBox.Show(My.Resources.PleaseEnterSMTPServer, "", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return
            Else
                Try
                    eml.Sendername = "myPractice"
                    eml.AdhocEmailSubjectLine = My.Resources.TestingTheEmail
                    eml.SMTPServer = txtSMTPServer.Text
                    eml.SMTPSendFromAddress = txtEmailFrom.Text
                    eml.SMTPSendFromName = My.Resources.mPractice
                    eml.SMTPUsername = txtSMTPUser.Text
                    eml.SMTPPassword = txtSMTPPass.Text
                    eml.UseSSL = chkUseSSL.Checked
                    eml.SMTPPort = txtPort.EditValue
                    Dim lstSendTo As New List(Of String)
                    lstSendTo.Add(strTestSendTo)

                    ' A false result with no exception shows no message at all; only success or an
                    ' exception is reported.
                    blnSucceeded = eml.SendEmail(lstSendTo, "This is a test email.", uEmail.EmailMessageType.Adhoc, Nothing, True, False)

                    If blnSucceeded Then
                        XtraMessageBox.Show(My.Resources.Authenticationsucceeded, My.Resources.Testsucceeded, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                Catch ex As Exception
                    ' Errors from setting the port or from sending appear here with the
                    ' exception's message.
                    XtraMessageBox.Show(ex.Message, My.Resources.Testfailed, MessageBoxButtons.OK, MessageBoxIcon.Error)
                End Try
            End If
        End If
    End Sub
End Class
End Namespace
