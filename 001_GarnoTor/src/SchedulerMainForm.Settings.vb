' Provides the settings screen of the scheduler form. SaveSettings writes each editor's value
' under a string key through AppConfigManager, saves and reloads My.MySettings, then copies the
' auto-reminder fields into aRS and stores them with SMSProcessor. The OK handler runs that save,
' copies the server and database names into SQLINSTANCE and SQLDBNAME, and calls CheckConnection
' only when SetXPODefaults returns zero. The registry button only fills the editors from _mps, so
' nothing is stored until OK is pressed. The other buttons start a hidden copy of this executable
' to run reminders and refresh tasks.
Imports DevExpress.Xpo
Imports DevExpress.XtraEditors
Imports System.Data.SqlClient
Imports DevExpress
Imports System.Runtime.InteropServices
Imports DevExpress.Utils
Imports DevExpress.Data.Filtering
Imports System.Configuration
Imports DevExpress.XtraEditors.Controls
Imports System.Net.Mail
Imports System.ComponentModel
Imports GarnoTor.TaldaRo

Namespace GarnoTor
Partial Public Class SchedulerMainForm
    Inherits System.Windows.Forms.Form

    Private Sub SaveSettings()

        ' Nothing is assigned through s directly; values go in by key through AppConfigManager,
        ' and s is used only to save and then reload them.
        Dim s As My.MySettings = My.MySettings.Default

        ' SQL Container settings
        AppConfigManager.WriteSetting("myContainerDBName", txtDBName.Text)
        ' Exchange Server settings
        AppConfigManager.WriteSetting("ExchangeServer", txtSMTPServer.Text)
        AppConfigManager.WriteSetting("ExchangeAccount", txtSMTPUser.Text)
        ' MSSQL Server setting
        AppConfigManager.WriteSetting("myPracticeServer", txtSQLServer.Text)
        ' EditValue.ToString throws a NullReferenceException when the editor is empty, and every
        ' write after it is skipped; from btnOK_Click that exception reaches the general error
        ' message.
        AppConfigManager.WriteSetting("SMTPPort", txtPort.EditValue.ToString)
        AppConfigManager.WriteSetting("ExchangePassword", txtSMTPPass.Text)
        AppConfigManager.WriteSetting("SMTPConnectionTimeout", txtTimeout.Text)
        AppConfigManager.WriteSetting("SMTPUseSSL", chkUseSSL.Checked.ToString)
        ' Email settings 
        AppConfigManager.WriteSetting("ExchangeFromAddress", txtEmailFrom.Text)
        ' The two checkbox values go in as Boolean, unlike chkUseSSL, which is written as its
        ' string form.
        AppConfigManager.WriteSetting("sendTaskListReminder", chkSendTasksList.Checked)
        AppConfigManager.WriteSetting("SMSEnableReplies", chkSMSRepliesEnabled.Checked)
        AppConfigManager.WriteSetting("SMSGlobalReplyStatus", rgrpSMSGlobalReplies.EditValue.ToString)
        ' Online Booking settings
        AppConfigManager.WriteSetting("WebAppointmentServer", txtOnlineBookingServer.EditValue.ToString)
        ' The online booking values are converted the same way, so an empty editor here also stops
        ' the save partway, after the earlier keys are already written.
        AppConfigManager.WriteSetting("WebAppointmentDatabase", txtOnlineBookingDatabase.EditValue.ToString)
        AppConfigManager.WriteSetting("WebAppointmentUsername", txtOnlineBookingUsername.EditValue.ToString)
        AppConfigManager.WriteSetting("WebAppointmentPassword", txtOnlineBookingPassword.EditValue.ToString)
        AppConfigManager.WriteSetting("OnlinePractitionerScheduleUpdate", txtOnlinePractitionerSchedule.EditValue.ToString)
        AppConfigManager.WriteSetting("OnlineAppointmentSyncPeriod", txtOnlineAppointmentSyncPeriod.EditValue.ToString)
        ' Auto Reminder settings
        AppConfigManager.WriteSetting("AutoReminderEmailThrottle", txtEmailThrottle.EditValue.ToString)

        ' Save then Reload, so the My.Settings values read back in btnOK_Click reflect what was
        ' just stored.
        s.Save()
        s.Reload()

        ' Auto Reminder settings
        If aRS IsNot Nothing Then
            ' Auto-reminder fields are stored only when aRS exists; otherwise their on-screen
            ' values are not saved anywhere by this method.
            With aRS
                .AutoReminderFromEmail = CType(txtEmailFrom.EditValue, String)
                .AutoReminderFromPhone = CType(txtSMSFrom.EditValue, String)
                .AutoReminderNotifyEmail = CType(txtNotificationEmailAddress.EditValue, String)
                .AutoReminderSMSAccount = CType(txtSMSLogin.EditValue, String)
                .AutoReminderSMSPassword = CType(txtSMSPassword.EditValue, String)
                ' CType on an empty EditValue (Nothing) yields 0 days, while a non-numeric text
                ' throws an InvalidCastException.
                .DaysInAdvance_Fri = CType(Friday.EditValue, Integer)
                .DaysInAdvance_Mon = CType(Monday.EditValue, Integer)
                .DaysInAdvance_Sat = CType(Saturday.EditValue, Integer)
                .DaysInAdvance_Sun = CType(Sunday.EditValue, Integer)
                .DaysInAdvance_Thu = CType(Thursday.EditValue, Integer)
                .DaysInAdvance_Tue = CType(Tuesday.EditValue, Integer)
                .DaysInAdvance_Wed = CType(Wednesday.EditValue, Integer)
                ' MessageMedia is stored as SMSProviders.Default, the reverse of the load in
                ' btnLoadFromRegistry_Click, where Default is shown as MessageMedia, so choosing
                ' MessageMedia survives a save and reload.
                .SMSProvider = CStr(If(txtSMSProvider.EditValue = SMSProviders.MessageMedia, SMSProviders.Default, txtSMSProvider.EditValue))
            End With

            ' Runs only after the config save above, so the two stores are written in that order.
            SMSProcessor.SaveAutoReminderSettings(aRS)
        End If

    End Sub

    Private Sub btnOK_Click(sender As System.Object, e As System.EventArgs) Handles btnOK.Click

        ' The previous cursor is kept so the Finally block can restore it even when saving or
        ' connecting throws.
        Dim oldcursor As Cursor = Cursor.Current
        Try
            ' Set the current cursor to an hourglass until we are done.
            Cursor.Current = Cursors.WaitCursor

            SaveSettings() ' save setting to app/config

            ' These are read after SaveSettings has saved and reloaded, so they hold the stored
            ' values, not the raw editor text.
            SQLINSTANCE = My.Settings.myPracticeServer
            SQLDBNAME = My.Settings.myPracticeDBName

            '	Load the values to the XP objects
            If SetXPODefaults() <> 0 Then
                ' Any nonzero result from SetXPODefaults counts as failure, and CheckConnection is
                ' called only when it returns zero.
                XtraMessageBox.Show("Connecting to Database Failed!", "Error", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Else
                CheckConnection()
            End If
        Catch ex As Exception
            XtraMessageBox.Show("Unexpected error was experienced." & vbNewLine & _
                                 ex.Message & GetDelimiter & ex.StackTrace, _
                                 "Unexpected Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' Set the current cursor back to the way it was.
            Cursor.Current = oldcursor
        End Try

    End Sub

    Private Sub btnLoadFromRegistry_Click(sender As System.Object, e As System.EventArgs) Handles btnLoadFromRegistry.Click

        If XtraMessageBox.Show("This will load the settings you used to originally compile this app." & vbNewLine & vbNewLine &
            "Originally this was all stored in the registry" & vbNewLine & _
            "Do you want to load them?", "Load from the Registry", MessageBoxButtons.YesNo, MessageBoxIcon.Information) = Windows.Forms.DialogResult.Yes Then

            ' load settings from registry
            _mps.LoadSettings()

            ' Exchange Server settings
            chkUseSSL.Checked = _mps.SMTPUseSSL
            ' The editors are set only here and are not written to config until SaveSettings runs
            ' from btnOK_Click.
            txtSMTPServer.EditValue = _mps.SMTPServer
            ' default provider if it was not setup
            txtSMSProvider.EditValue = If(_mps.SMSProvider = SMSProviders.Default, SMSProviders.MessageMedia, _mps.SMSProvider)
            ' provider credentials
            Select Case txtSMSProvider.EditValue
                Case SMSProviders.Auspost
                    ' SMS login and password
                    txtSMSLogin.EditValue = _mps.SMSAUUsername
                    txtSMSPassword.EditValue = _mps.SMSAUPassword
                Case SMSProviders.Central
                    ' Tas Central SMS credentials
                    txtSMSLogin.EditValue = _mps.SMSCentralUsername
                    txtSMSPassword.EditValue = _mps.SMSCentralPassword
                Case SMSProviders.MessageMedia
                    txtSMSLogin.EditValue = _mps.MessageMediaUsername  ' Current username
                    txtSMSPassword.EditValue = "" ' Always null, so can't be set
                Case Else
                    txtSMSLogin.EditValue = ""  ' Catches any blank values in registry
                    txtSMSPassword.EditValue = ""  ' Catches any blank values in registry
            End Select
            ' SMTP credentials and the port and timeout are loaded whatever the SMS provider
            ' branch did.
            txtSMTPUser.EditValue = _mps.SMTPUsername
            txtSMTPPass.EditValue = _mps.SMTPPassword
            txtPort.EditValue = _mps.SMTPPort
            txtTimeout.EditValue = _mps.SMTPTimeout

            ' Email settings
            txtSMSFrom.EditValue = _mps.SMSHeader
            txtEmailFrom.EditValue = _mps.UserEmailAddress

            ' SQL Container settings
            txtDBName.EditValue = _mps.LocalDBName
            txtSQLServer.EditValue = _mps.LocalSQLServer

            ' SMS Tasks Replies (Global status)
            If _mps.SMSProvider = SMSProviders.Default Then
                rgrpSMSGlobalReplies.EditValue = If(_mps.MessageMediaCheckReplies, SMSReplyStatus.Enabled, SMSReplyStatus.Disabled)
            Else
                rgrpSMSGlobalReplies.EditValue = _mps.SMSGlobalReplies
            End If

            ' Online Booking settings
            txtOnlineBookingServer.EditValue = _mps.OnlineBookingServer
            ' The online booking fields are copied one-to-one from _mps; notification email, SMS
            ' from-number and per-day advance values are not touched by this load.
            txtOnlineBookingDatabase.EditValue = _mps.OnlineBookingDatabase
            txtOnlineBookingUsername.EditValue = _mps.OnlineBookingUserName
            txtOnlineBookingPassword.EditValue = _mps.OnlineBookingPassword
            txtOnlinePractitionerSchedule.EditValue = _mps.OnlinePractitionerScheduleUpdate
            txtOnlineAppointmentSyncPeriod.EditValue = _mps.OnlineAppointmentSyncPeriod

        End If

    End Sub

    Private Sub btnSendRemindersNow_Click(sender As System.Object, e As System.EventArgs) Handles btnSendRemindersNow.Click

        ' The server and database come from the editors' current text, not from saved settings, so
        ' unsaved edits to those two fields are used by the run.
        Dim objMessage As String = "Using the current settings, do you wish to perform a full reminder run now?" & vbNewLine & vbNewLine & _
            "After OK, you will be prompted once the run has finished."

        If XtraMessageBox.Show(objMessage, "Send Reminders Now", MessageBoxButtons.YesNo, MessageBoxIcon.Information) = Windows.Forms.DialogResult.Yes Then
            Try
                ' Embedded double quotes are stripped so each value stays inside its own quoted
                ' argument; a server typed as srv"01 is passed as /server "srv01".
                Process.Start(New ProcessStartInfo() With {.FileName = Application.ExecutablePath, _
                                                           .Arguments = String.Format("/server ""{0}"" /database ""{1}"" {2}", txtSQLServer.Text.Replace("""", ""), txtDBName.Text.Replace("""", ""), My.Resources.C10), _
                                                           .WindowStyle = ProcessWindowStyle.Hidden}).WaitForExit()

                XtraMessageBox.Show("Reminders run has completed." & vbNewLine & vbNewLine & _
                                    "Please check the SMS logs and Reminders screen to see what was sent." & vbNewLine _
                                    , "Reminders Complete", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Catch ex As Exception
                ' Only exceptions from starting or waiting on the process are reported here; the
                ' child's exit code is not read, so the completion message is shown whatever the
                ' run's result.
                XtraMessageBox.Show(String.Format("There as a problem trying to start the backgound reminder task." & vbNewLine & vbNewLine & _
                                    "{0}" & vbNewLine & vbNewLine & _
                                    "{1}" & vbNewLine & vbNewLine & _
                                    "{2}", GetDelimiter, ex.Message, ex.StackTrace), "Background Reminder Task Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End If

    End Sub

    Private Sub btnUpdateSchedule_Click(sender As System.Object, e As System.EventArgs) Handles btnUpdateSchedule.Click
        ' Called directly from the button, without saving the current settings first.
        UpdateTasks()
    End Sub

End Class
End Namespace
