' Fills the scheduler settings form when it loads. Values come first from application settings,
' then from the Windows Task Scheduler, then from the auto-reminder settings, and finally
' CheckConnection runs. The order matters: the scheduled-task pass runs after the settings block,
' so a matching task's Enabled state replaces the SMS-replies and task-list checkboxes read from
' settings. EnumAllTasks opens the scheduler, and EnumFolderTasks walks its folder tree
' depth-first. Each task goes to ActOnTask, which copies next run time and enabled state only for
' tasks whose names it recognises.
Imports System.Data.SqlClient
Imports DevExpress.XtraEditors
Imports Microsoft.Win32.TaskScheduler
Namespace GarnoTor
Partial Public Class SchedulerMainForm
    Inherits System.Windows.Forms.Form

    Private Sub SchedulerMainForm_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        _mps = New MPSettings()
        _mps.LoadSettings()
        With My.Settings

            txtDBName.Text = .myPracticeDBName
            txtPort.Text = .SMTPPort
            txtSMTPPass.Text = .SMTPPassword
            txtSMTPServer.Text = .SMTPServer
            txtSMTPUser.Text = .SMTPUsername
            txtSQLServer.Text = .myPracticeServer
            txtTimeout.Text = .SMTPTimeout
            chkUseSSL.Checked = .SMTPUseSSL

            chkSMSRepliesEnabled.Checked = .CheckForSMSRepliesEnabled
            txtCheckForRepliesRunEvery.EditValue = .CheckForSMSRepliesEveryNMinutes
            chkSendTasksList.EditValue = .SendTasksList
            rgrpSMSGlobalReplies.EditValue = .SMSReplyOption
            txtOnlineBookingServer.EditValue = .OnlineBookingServer
            txtOnlineBookingDatabase.EditValue = .OnlineBookingDatabase
            txtOnlineBookingUsername.EditValue = .OnlineBookingUsername
            txtOnlineBookingPassword.EditValue = .OnlineBookingPassword
            txtOnlinePractitionerSchedule.EditValue = .OnlinePractitionerScheduleUpdate
            txtOnlineAppointmentSyncPeriod.EditValue = .OnlineAppointmentSyncPeriod
            txtEmailThrottle.EditValue = .EmailThrottling


        End With

        ' Runs after the settings block on purpose, so that the checkbox values at 23 and 25 are
        ' replaced whenever a matching scheduled task exists.
        EnumAllTasks()

        ' If this block fails, the form only shows a message and still goes on to CheckConnection.
        Try

        'get autoreminder settings
            aRS = GetAutoReminderSettings()
            ' When no stored reminder settings come back, a default object is built, so the
            ' editors below never read from Nothing.
            If IsNothing(aRS) Then
                aRS = SMSProcessor.CreateAutoReminderSettings()
            End If
            Monday.EditValue = aRS.DaysInAdvance_Mon
            Tuesday.EditValue = aRS.DaysInAdvance_Tue
            Wednesday.EditValue = aRS.DaysInAdvance_Wed
            Thursday.EditValue = aRS.DaysInAdvance_Thu
            Friday.EditValue = aRS.DaysInAdvance_Fri
            Saturday.EditValue = aRS.DaysInAdvance_Sat
            Sunday.EditValue = aRS.DaysInAdvance_Sun
            txtSMSLogin.EditValue = aRS.AutoReminderSMSAccount
            txtSMSPassword.EditValue = aRS.AutoReminderSMSPassword
            txtEmailFrom.EditValue = aRS.AutoReminderFromEmail
            txtSMSFrom.EditValue = aRS.AutoReminderFromPhone
            txtNotificationEmailAddress.EditValue = aRS.AutoReminderNotifyEmail
            ' A stored provider of "Voipmine" is shown as "MessageMedia"; any other value, for
            ' example "Twilio", is shown unchanged.
            txtSMSProvider.EditValue = If(aRS.SMSProvider = "Voipmine", "MessageMedia", aRS.SMSProvider)

        Catch ex As Exception
            XtraMessageBox.Show("Current settings for AutoReminders could not be loaded")
        End Try

        CheckConnection()
    End Sub

    Private Sub EnumAllTasks()
        ' Using disposes the scheduler connection once the whole tree has been walked; the tasks
        ' are only read inside this block.
        Using ts = New TaskService()

            EnumFolderTasks(ts.RootFolder)
        End Using
    End Sub

    Private Sub EnumFolderTasks(fld As TaskFolder)


        ' Each folder's own tasks are handled before its subfolders are visited.
        For Each t As Task In fld.Tasks
            ActOnTask(t)
        Next

        For Each sfld As TaskFolder In fld.SubFolders
            EnumFolderTasks(sfld)
        Next

    End Sub

    Private Sub ActOnTask(t As Task)
        ' Names are compared with plain equality. If two folders hold tasks with the same name,
        ' the last task visited sets the editors.
        If t.Name = "myPractice Schedule 1" Then
            sch1Time.EditValue = t.NextRunTime
            chkSch1Enabled.Checked = t.Enabled
        End If
        If t.Name = "myPractice Schedule 2" Then
            sch2Time.EditValue = t.NextRunTime
            chkSch2Enabled.Checked = t.Enabled
        End If
        If t.Name = "myPractice Send Task Lists" Then
            schTaskLists.EditValue = t.NextRunTime
            chkSendTasksList.Checked = t.Enabled
        End If

        ' This task sets only the checkbox; no run time is shown for it.
        If t.Name = "myPractice Check SMS Replies" Then
            chkSMSRepliesEnabled.Checked = t.Enabled
        End If

    End Sub

    ''' <summary>
    ''' Closes the form without saving any edited values.
    ''' </summary>
    Private Sub btnCancel_Click(sender As System.Object, e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub



End Class
End Namespace
