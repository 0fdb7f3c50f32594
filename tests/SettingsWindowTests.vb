Imports System.IO
Imports System.Reflection
Imports DevExpress.Data.Filtering
Imports DevExpress.Xpo
Imports DevExpress.Xpo.DB
Imports DORVARO
Imports GarnoTor
Imports Microsoft.Win32
Imports Microsoft.Win32.TaskScheduler
Imports System.Windows.Forms

''' <summary>
''' The settings window as its user works it: shown on the display, its buttons pressed and the
''' dialogs it opens answered, over the practice database and the stand-ins (stubs/services.sh).
''' Scheduled tasks and MessageMedia messages go to a folder of this class; the reminder settings
''' row and My.Settings get their values back after each test.
''' </summary>
Public Class SettingsWindowTests
    Implements IDisposable

    ''' <summary>
    ''' This is the full path of the legacy registry key used with Registry.SetValue.
    ''' WithLegacySettings and the SMS test open the same key again by its path under LocalMachine.
    ''' </summary>
    Const Legacy As String = "HKEY_LOCAL_MACHINE\Software\symeLin\myPractice"
    ''' <summary>
    ''' These are the reminder row's properties that the window can change. They are read by name in
    ''' the constructor and written back by name in Dispose, so each entry must match a property
    ''' exactly.
    ''' </summary>
    Shared ReadOnly RowFields As String() = {"AutoReminderFromEmail", "AutoReminderFromPhone", "AutoReminderNotifyEmail", "AutoReminderSMSAccount", "AutoReminderSMSPassword",
        "DaysInAdvance_Mon", "DaysInAdvance_Tue", "DaysInAdvance_Wed", "DaysInAdvance_Thu", "DaysInAdvance_Fri", "DaysInAdvance_Sat", "DaysInAdvance_Sun", "SMSProvider"}
    ''' <summary>
    ''' Scratch is deleted at the start of each test, so tasks and messages from earlier tests don't
    ''' carry over.
    ''' </summary>
    ReadOnly Scratch As String = Path.Combine(Path.GetTempPath(), "SettingsWindowTests")
    ''' <summary>
    ''' These environment variables are pointed at subfolders of Scratch. Their former values are
    ''' kept in FoldersBefore, where Nothing means the variable was unset and is removed again in
    ''' Dispose.
    ''' </summary>
    ReadOnly Folders As String() = {"TASKSCHEDULER_DIR", "MESSAGEMEDIA_DIR"}
    ReadOnly FoldersBefore As String()
    ''' <summary>
    ''' RowBefore stays Nothing when no row 1 existed, and Dispose then leaves the row alone.
    ''' </summary>
    ReadOnly RowBefore As Object()
    ReadOnly Windows As New List(Of SchedulerMainForm)
    ReadOnly Answers As New Queue(Of String)
    ''' <summary>
    ''' Captions records, in order, each dialog's caption, any "unexpected:" entries, and the "(run
    ''' ended)" entries from Children. The tests compare the whole list.
    ''' </summary>
    ReadOnly Captions As New List(Of String)
    ''' <summary>
    ''' A modal dialog blocks the test's thread inside its own message loop, but that loop still
    ''' dispatches timer ticks. Pump_Tick therefore runs while the dialog is open and can answer it.
    ''' </summary>
    WithEvents Pump As New Timer With {.Interval = 50}

    Public Sub New()
        ' The old values are taken before anything is overwritten.
        FoldersBefore = Folders.Select(AddressOf Environment.GetEnvironmentVariable).ToArray()
        If Directory.Exists(Scratch) Then Directory.Delete(Scratch, True)
        For Each name In Folders
            Environment.SetEnvironmentVariable(name, Path.Combine(Scratch, name))
        Next
        Dim row = Practice().GetObjectByKey(Of TaldaRo.AutoReminderSettings)(1)
        ' CallByName reads each field by name, in the order of RowFields, so RowBefore(i) belongs
        ' to RowFields(i).
        If row IsNot Nothing Then RowBefore = RowFields.Select(Function(f) CallByName(row, f, CallType.Get)).ToArray()
        Pump.Start()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The timer is stopped first so that no tick tries to answer a form while the windows are
        ' being disposed.
        Pump.Stop()
        Windows.ForEach(Sub(w) w.Dispose())
        ' Reset puts My.Settings back to their default values, undoing whatever OK saved there.
        Global.My.MySettings.Default.Reset()
        If RowBefore IsNot Nothing Then
            Dim row = SMSProcessor.GetAutoReminderSettings()
            For i = 0 To RowFields.Length - 1
                ' Each field is written back by name, and the row is then saved through
                ' SMSProcessor.
                CallByName(row, RowFields(i), CallType.Let, RowBefore(i))
            Next
            SMSProcessor.SaveAutoReminderSettings(row)
        End If
        For i = 0 To Folders.Length - 1
            Environment.SetEnvironmentVariable(Folders(i), FoldersBefore(i))
        Next
    End Sub

    ''' <summary>The window as Main opens it with no arguments, shown (its Load fills it).</summary>
    Private Function Open() As SchedulerMainForm
        ' Each window is added to Windows before it is shown, so Dispose disposes it even when an
        ' assertion fails.
        Dim w As New SchedulerMainForm
        Windows.Add(w)
        w.Show()
        ' DoEvents lets Load and the first layout run before the test reads the controls.
        Application.DoEvents()
        Return w
    End Function

    ''' <summary>Presses a button as its user does: on its tab page, brought to the front.</summary>
    Private Shared Sub Press(button As Button)
        ' The loop climbs the parents to the nearest TabPage. A button that isn't on any tab is
        ' pressed where it is.
        Dim page = button.Parent
        While page IsNot Nothing AndAlso TypeOf page IsNot TabPage
            page = page.Parent
        End While
        ' Controls on a tab page that isn't selected report Visible as False. Without selecting
        ' the page, the assertion below would fail.
        If page IsNot Nothing Then DirectCast(page.Parent, TabControl).SelectedTab = DirectCast(page, TabPage)
        Application.DoEvents()
        ' PerformClick does nothing for a button that can't be selected. This check turns that
        ' silent no-op into a failure that names the button.
        Assert.True(button.Visible AndAlso button.Enabled, button.Name)
        button.PerformClick()
    End Sub

    ''' <summary>Raises a control's Click as its user's click does, for the controls the designer keeps hidden.</summary>
    Private Shared Sub RaiseClick(control As Control)
        ' OnClick is protected, so it is called through reflection. This raises Click even on a
        ' hidden control, where PerformClick would do nothing.
        GetType(Control).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(control, {EventArgs.Empty})
    End Sub

    ''' <summary>
    ''' Answers the dialogs (message and input boxes) the window opens, in turn: each answer names the
    ''' button to press, after "|" the text to type first. Their captions go to Captions; a dialog
    ''' with no answer left is closed and noted as unexpected.
    ''' </summary>
    Private Sub Pump_Tick(sender As Object, e As EventArgs) Handles Pump.Tick
        ' The dialog is taken to be any visible open form other than a settings window. If several
        ' are open, the first is answered on this tick and the next on a later one.
        Dim dialog = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.Visible AndAlso TypeOf f IsNot SchedulerMainForm)
        ' If no dialog is open yet, nothing happens until the next tick, 50 ms later.
        If dialog Is Nothing Then Return
        ' An unexpected dialog is closed so the test doesn't wait forever. Recording it makes the
        ' Captions assertions fail.
        If Answers.Count = 0 Then
            Captions.Add("unexpected: " & dialog.Text)
            dialog.Close()
            Return
        End If
        Captions.Add(dialog.Text)
        ' For example, "OK|0412345678" types 0412345678 and then presses OK, while plain "Yes"
        ' just presses Yes.
        Dim answer = Answers.Dequeue().Split("|"c)
        Dim controls = Descendants(dialog)
        ' Single requires the dialog to have exactly one TextBox whenever text is to be typed.
        If answer.Length > 1 Then controls.OfType(Of TextBox).Single().Text = answer(1)
        ' "&" is removed from each button's text, so a mnemonic such as "&Yes" still matches
        ' "Yes".
        controls.OfType(Of Button).Single(Function(b) b.Text.Replace("&", "") = answer(0)).PerformClick()
    End Sub

    Private Shared Function Descendants(c As Control) As List(Of Control)
        ' The tree is walked depth first: each child, then all of that child's descendants.
        Return c.Controls.Cast(Of Control).SelectMany(Function(x) {x}.Concat(Descendants(x))).ToList()
    End Function

    Private Sub Expect(ParamArray answersInTurn() As String)
        ' Answers are queued before the press that opens the dialogs, because those dialogs are
        ' answered during PerformClick itself.
        Array.ForEach(answersInTurn, AddressOf Answers.Enqueue)
    End Sub

    <Fact>
    Public Sub CancelClosesWithoutSavingAndOkSavesWhatTheNextLoadShows()
        Dim w = Open()
        w.txtEmailThrottle.Text = "25"
        Press(w.btnCancel)
        Assert.False(w.Visible)
        ' Cancel closes without saving, so the throttle keeps its default of 0 restored by the
        ' last Reset.
        Assert.Equal(0, Global.My.MySettings.Default.EmailThrottling)

        w = Open()
        Assert.Equal("0", w.txtEmailThrottle.Text)
        w.txtEmailThrottle.Text = "25"
        w.Monday.Text = "2"
        w.txtEmailFrom.Text = "front@practice.example"
        Press(w.btnOK)
        ' No dialog appeared, so OK passed every check of the typed values.
        Assert.Empty(Captions)
        ' The Monday box goes into DaysInAdvance_Mon of the row, which is read here through a new
        ' unit of work.
        Assert.Equal(2, Practice().GetObjectByKey(Of TaldaRo.AutoReminderSettings)(1).DaysInAdvance_Mon)

        w = Open()
        ' The next Load shows the saved values in all three boxes, and the throttle is also kept
        ' in My.Settings.
        Assert.Equal({"25", "2", "front@practice.example"}, {w.txtEmailThrottle.Text, w.Monday.Text, w.txtEmailFrom.Text})
        Assert.Equal(25, Global.My.MySettings.Default.EmailThrottling)
    End Sub

    <Fact>
    Public Sub TheProviderListFollowsTheLicenceAsTheWindowLoadsAndAsTheListOpens()
        Dim uow = Practice()
        ' The result has the form "items|enabled|value". For example, "A,B|False|X" means two
        ' items are offered, the list is locked, and X is chosen.
        Dim providers = Function(w As SchedulerMainForm) String.Join(",", w.txtSMSProvider.Properties.Items.Cast(Of String)) & "|" & w.txtSMSProvider.Enabled & "|" & CStr(w.txtSMSProvider.EditValue)
        Try
            ' Level 4: no voice-only licence, no MessageMedia table.
            Assert.Equal("Datafix,Message Media (Legacy MPS),Message Media Restful API (MPOA)|False|Message Media AU", providers(Open()))

            ' Level 5: a voice-only licence.
            uow.ExecuteNonQuery("INSERT INTO tbclinicCard (VoiceOnlyClinicLicense) VALUES (@p0)", {"@p0"}, {"VoiceOnly"})
            Dim w = Open()
            Assert.Equal("Datafix,Message Media (Legacy MPS),Message Media Restful API (MPOA),Message Media|True|Message Media AU", providers(w))

            ' Level 6: the MessageMedia table answers, seen as the list opens.
            uow.ExecuteNonQuery("CREATE TABLE [dbo].[tbSysSMSMessageMedia] ([SmsReplies] int NULL)")
            ' Opening and closing the drop-down makes the window read the licence level again,
            ' without loading the window anew.
            w.txtSMSProvider.DroppedDown = True
            w.txtSMSProvider.DroppedDown = False
            Assert.Equal("Datafix,Message Media (Legacy MPS),Message Media Restful API (MPOA),Message Media,MessageMedia API|True|Message Media AU", providers(w))

            ' Picking a provider sets which reply options and whether a password it takes.
            Dim replies = Function() String.Join("", w.rgrpSMSGlobalReplies.Properties.Items.Select(Function(i) If(i.Enabled, "1", "0"))) & "|" & w.txtSMSPassword.Enabled
            w.txtSMSProvider.EditValue = "MessageMedia API"
            Assert.Equal("1001|False", replies())
            w.txtSMSProvider.EditValue = "Message Media"
            Assert.Equal("1000|True", replies())
            w.txtSMSProvider.EditValue = "Message Media AU"
            Assert.Equal("1111|True", replies())

            ' Back to level 4 as the list opens: the list locks and its choice falls back.
            uow.ExecuteNonQuery("DROP TABLE [dbo].[tbSysSMSMessageMedia]")
            uow.ExecuteNonQuery("DELETE FROM tbclinicCard WHERE VoiceOnlyClinicLicense = @p0", {"@p0"}, {"VoiceOnly"})
            ' "Message Media" is chosen before the list reopens. Once it is no longer offered, the
            ' choice falls back to "Message Media AU".
            w.txtSMSProvider.EditValue = "Message Media"
            w.txtSMSProvider.DroppedDown = True
            w.txtSMSProvider.DroppedDown = False
            Assert.Equal("Datafix,Message Media (Legacy MPS),Message Media Restful API (MPOA)|False|Message Media AU", providers(w))
        Finally
            ' The table may already have been dropped by the test, so any error from dropping it
            ' again is ignored. Deleting the licence row again just removes nothing.
            Try
                uow.ExecuteNonQuery("DROP TABLE [dbo].[tbSysSMSMessageMedia]")
            Catch ex As Exception
            End Try
            uow.ExecuteNonQuery("DELETE FROM tbclinicCard WHERE VoiceOnlyClinicLicense = @p0", {"@p0"}, {"VoiceOnly"})
        End Try
        ' This is checked after the cleanup, so a dialog that appeared anywhere in the test shows
        ' up here.
        Assert.Empty(Captions)
    End Sub

    <Fact>
    Public Sub LoadFromRegistryFillsTheFormFromTheLegacySettingsWhenAnsweredYes()
        ' The keys are the legacy value names, and only these values are set, so the password has
        ' no legacy value to load.
        Dim values As New Dictionary(Of String, String) From {{"SMTPServer", "mail.legacy.example"}, {"SMTPPort", "587"}, {"SMTPUsername", "legacy"},
            {"SMSProvider", "MESSAGEMEDIA"}, {"MessageMediaUsername", "mm-legacy"}, {"MessageMediaCheckReplies", "True"}, {"SMSHeader", "Legacy"},
            {"UserEmailAddress", "legacy@practice.example"}, {"OnlineBookingServer", "web.legacy.example"}}
        WithLegacySettings(values,
            Sub()
                Dim w = Open()
                ' "Yes" answers the question the button asks before it loads anything.
                Expect("Yes")
                Press(w.btnLoadFromRegistry)

                Assert.Equal({"Load from the Registry"}, Captions)
                ' Worked mapping: the legacy provider "MESSAGEMEDIA" shows as "MessageMedia API".
                ' The password box stays empty because no password value was set.
                Assert.Equal({"mail.legacy.example", "587", "legacy", "MessageMedia API", "mm-legacy", "", "Legacy", "legacy@practice.example", "web.legacy.example"},
                             {w.txtSMTPServer.Text, w.txtPort.Text, w.txtSMTPUser.Text, w.txtSMSProvider.Text, w.txtSMSLogin.Text, w.txtSMSPassword.Text, w.txtSMSFrom.Text, w.txtEmailFrom.Text, w.txtOnlineBookingServer.Text})
                ' A MessageMediaCheckReplies value of "True" selects the Enabled reply option.
                Assert.Equal(SMSReplyStatus.Enabled, CType(w.rgrpSMSGlobalReplies.EditValue, SMSReplyStatus))
            End Sub)
    End Sub

    ''' <summary>Runs the action with the values in the legacy registry key, removed again afterwards.</summary>
    Private Shared Sub WithLegacySettings(values As Dictionary(Of String, String), action As Action)
        For Each v In values
            ' Registry.SetValue creates the key when it is missing and stores each value as a
            ' string.
            Registry.SetValue(Legacy, v.Key, v.Value)
        Next
        Try
            action()
        Finally
            ' The key is opened writable, and DeleteValue with False ignores a value that isn't
            ' there. This removes the values even if the action failed.
            Using key = Registry.LocalMachine.OpenSubKey("Software\symeLin\myPractice", True)
                For Each v In values
                    key.DeleteValue(v.Key, False)
                Next
            End Using
        End Try
    End Sub

    <Fact>
    Public Sub SendRemindersNowStartsThisProgramWithTheTypedServerAndDatabaseAndTheRemindersSwitch()
        Dim w = Open()
        ' The server includes a port after a comma, and the database name contains a double quote.
        w.txtSQLServer.Text = "127.0.0.1,14330"
        w.txtDBName.Text = "my""Practice"
        ' "Yes" confirms the send, and "OK" closes the completion message that appears after the
        ' started program has ended.
        Expect("Yes", "OK")
        Dim started = Children(Sub() Press(w.btnSendRemindersNow))

        ' The order shows the program was started, and had ended, before the completion message
        ' appeared.
        Assert.Equal({"Send Reminders Now", "(run ended)", "Reminders Complete"}, Captions)
        ' Only the child whose arguments include this program's path counts. The arguments after
        ' that path are compared.
        Dim args = started.Single(Function(a) a.Contains(Application.ExecutablePath))
        ' Worked case: the quote is dropped from my"Practice, giving myPractice, and the server
        ' text passes through unchanged, comma and all.
        Assert.Equal({"/server", "127.0.0.1,14330", "/database", "myPractice", Global.My.Resources.Resources.C10}, args.Skip(Array.IndexOf(args, Application.ExecutablePath) + 1))
    End Sub

    ''' <summary>
    ''' kill from libc sends the given signal to the process with that pid.
    ''' </summary>
    Private Declare Function kill Lib "libc" (pid As Integer, signal As Integer) As Integer
    Const SIGSTOP As Integer = 19

    ''' <summary>
    ''' The arguments of each program this process starts while the action runs (read from /proc), each
    ''' held for a second once seen, then ended and noted in Captions as "(run ended)": under the tests
    ''' the window's own program is the test runner.
    ''' </summary>
    Private Function Children(action As Action) As List(Of String())
        ' seen is keyed by pid text, so each child is handled only once. done is shared with the
        ' watcher thread through Volatile reads and writes.
        Dim seen As New Dictionary(Of String, String()), done = False
        ' A forked child that hasn't yet started its program has this same command line. Comparing
        ' against it tells such a child apart.
        Dim own = File.ReadAllText("/proc/self/cmdline")
        ' The watcher runs on a pool thread because this thread must stay free to run the action
        ' and the dialogs it opens.
        Dim watch = Threading.Tasks.Task.Run(
            Sub()
                While Not Threading.Volatile.Read(done)
                    ' Threads and children come and go while they are read: the ones gone are skipped.
                    For Each t In Directory.GetDirectories("/proc/self/task")
                        Try
                            For Each pid In File.ReadAllText(t & "/children").Split({" "c}, StringSplitOptions.RemoveEmptyEntries)
                                ' Until it starts its program, a child has this process's arguments.
                                Dim args = File.ReadAllText("/proc/" & pid & "/cmdline")
                                ' An empty command line is skipped too. That is what a process
                                ' that is exiting shows.
                                If args = own OrElse args = "" OrElse seen.ContainsKey(pid) Then Continue For
                                ' The command line is NUL-separated with a trailing NUL. For
                                ' example, "a" NUL "b" NUL gives {"a", "b"}.
                                seen(pid) = args.TrimEnd(ChrW(0)).Split(ChrW(0))
                                ' The child is stopped as soon as it is seen, so it can't do any
                                ' work during the second it is held before being killed.
                                kill(CInt(pid), SIGSTOP)
                                Threading.Thread.Sleep(1000)
                                Captions.Add("(run ended)")
                                Process.GetProcessById(CInt(pid)).Kill()
                            Next
                        Catch ex As Exception
                        End Try
                    Next
                End While
            End Sub)
        action()
        ' done is set only after the action returns, which covers everything the action started.
        ' The watcher finishes its current pass before it stops.
        Threading.Volatile.Write(done, True)
        watch.Wait()
        Return seen.Values.ToList()
    End Function

    <Fact>
    Public Sub UpdateScheduleRegistersTheTasksThatTheNextLoadShows()
        Dim w = Open()
        ' Only the time of day is used by the test, here 21:00 for schedule 1 and 22:00 for
        ' schedule 2.
        w.sch1Time.Time = Today.AddHours(21)
        w.sch2Time.Time = Today.AddHours(22)
        w.chkSch1Enabled.Checked = True
        w.chkSch2Enabled.Checked = False
        Press(w.btnUpdateSchedule)

        Assert.Empty(Captions)
        ' After saving, the button's text changes to offer another update.
        Assert.StartsWith("Update Schedule Again", w.btnUpdateSchedule.Text)
        Using ts As New TaskService
            ' Six tasks are expected in the folder, listed by name in the order the folder returns
            ' them.
            Dim folder = ts.RootFolder.SubFolders.Single(Function(f) f.Name = "myPractice")
            Assert.Equal({"myPractice Check SMS Replies", "myPractice Schedule 1", "myPractice Schedule 2", "myPractice Send Task Lists",
                          "myPractice Sync Online Appointments", "myPractice Update Practitioners Online Calendar Availability"}, folder.Tasks.Select(Function(t) t.Name))
            ' Schedule 1's action arguments are the connection string built from the resource
            ' format with the typed server and database.
            Assert.Equal(String.Format(Global.My.Resources.Resources.DbConnStr2, w.txtSQLServer.Text, w.txtDBName.Text),
                         CType(ts.FindTask("myPractice Schedule 1").Definition.Actions(0), ExecAction).Arguments)
        End Using

        ' The disabled schedule keeps its time, and saving again keeps every task.
        w = Open()
        ' The disabled schedule keeps its 22:00 time and its unchecked box after reloading.
        Assert.Equal({"21:00", "True", "22:00", "False"}, {w.sch1Time.Time.ToString("HH:mm"), CStr(w.chkSch1Enabled.Checked), w.sch2Time.Time.ToString("HH:mm"), CStr(w.chkSch2Enabled.Checked)})
        Press(w.btnUpdateSchedule)
        Assert.Empty(Captions)
        Using ts As New TaskService
            ' Saving a second time still leaves six tasks, so existing tasks are replaced rather
            ' than added again.
            Assert.Equal(6, ts.RootFolder.SubFolders.Single(Function(f) f.Name = "myPractice").Tasks.Count)
        End Using
    End Sub

    <Fact>
    Public Sub TestEmailSendsToTheTypedAddressThroughTheFormsServer()
        ' This is the same mail folder that the Outbox module reads.
        Dim mail = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "run", "mail"))
        Dim before = Directory.GetFiles(mail)
        Dim w = Open()
        w.txtEmailFrom.Text = "reminders@practice.example"
        ' The address is typed into the input box and OK is pressed, then OK closes the result
        ' message.
        Expect("OK|someone@practice.example", "OK")
        Press(w.btnTestEmail)

        Assert.Equal({Global.My.Resources.Resources.SendTestEmailTo, Global.My.Resources.Resources.Testsucceeded}, Captions)
        ' Exactly one new mail file must have appeared during the press.
        Dim sent = File.ReadAllText(Directory.GetFiles(mail).Except(before).Single())
        Assert.Contains("someone@practice.example", sent)
        Assert.Contains("Subject: " & Global.My.Resources.Resources.TestingTheEmail, sent)
    End Sub

    <Fact>
    Public Sub TestSmsSendsThroughTheProviderTheRegistryNames()
        Dim uow = Practice()
        Registry.SetValue(Legacy, "SMSProvider", "MessageMedia")
        Registry.SetValue(Legacy, "SMSGlobalReplies", "0")
        ' Creating this table raises the licence level, so the provider chosen next is offered in
        ' the list.
        uow.ExecuteNonQuery("CREATE TABLE [dbo].[tbSysSMSMessageMedia] ([SmsReplies] int NULL)")
        Try
            Dim w = Open()
            w.txtSMSProvider.EditValue = "MessageMedia API"
            w.txtSMSLogin.Text = "practice"
            ' The account has no SMS credit codes: the balance check warns, and the test message still goes.
            Expect("OK|0412345678", "OK", "OK")
            Press(w.btnTestSMS)

            ' The middle "Try again." is the balance warning, and the test message is sent after
            ' it.
            Assert.Equal({"Enter your mobile number", "Try again.", "Completed"}, Captions)
            Dim sent = File.ReadAllText(Directory.GetFiles(Path.Combine(Scratch, "MESSAGEMEDIA_DIR", "sent"), "*.txt").Single())
            ' The number is sent without its leading 0: 0412345678 becomes 412345678, followed by
            ' a newline.
            Assert.Contains("412345678" & vbLf, sent)
            Assert.EndsWith("content=" & FROM_SCHEDULER, sent)
            ' A test send doesn't save the chosen provider, so the row still holds
            ' SMSProviders.Default.
            Assert.Equal(SMSProviders.Default, Practice().GetObjectByKey(Of TaldaRo.AutoReminderSettings)(1).SMSProvider)
        Finally
            uow.ExecuteNonQuery("DROP TABLE [dbo].[tbSysSMSMessageMedia]")
            Using key = Registry.LocalMachine.OpenSubKey("Software\symeLin\myPractice", True)
                key.DeleteValue("SMSProvider", False)
                key.DeleteValue("SMSGlobalReplies", False)
            End Using
        End Try
    End Sub

    <Fact>
    Public Sub TestSmsAtTheLowestLicenceLevelSendsThroughTheListsProvider()
        ' The login and password are stored encrypted, as the window reads them from the legacy
        ' key.
        Dim values As New Dictionary(Of String, String) From {{"SMSProvider", "MessageMedia"}, {"SMSGlobalReplies", "0"},
            {"SMSAUUsername", CryptorEngine.Encrypt("practice", True)}, {"SMSAUPassword", CryptorEngine.Encrypt("secret", True)}}
        ' Emptying the row's provider makes the window show the provider that the list itself
        ' offers at this level.
        Dim row = If(SMSProcessor.GetAutoReminderSettings(), SMSProcessor.CreateAutoReminderSettings())
        row.SMSProvider = ""
        SMSProcessor.SaveAutoReminderSettings(row)
        ' Credit is reset so the balance check passes and no warning dialog appears.
        File.WriteAllText(Folder("sms", "balance"), "100")
        Dim before = Directory.GetFiles(Folder("sms", "sent"))
        WithLegacySettings(values,
            Sub()
                Dim w = Open()
                ' The list's provider is shown, and the login is the decrypted legacy value
                ' "practice".
                Assert.Equal({SMSProviders.Auspost, "practice"}, {w.txtSMSProvider.Text, w.txtSMSLogin.Text})
                Expect("OK|0412345678", "OK")
                Press(w.btnTestSMS)

                Assert.Equal({"Enter your mobile number", "Completed"}, Captions)
                Dim sent = File.ReadAllText(Directory.GetFiles(Folder("sms", "sent")).Except(before).Single())
                ' This provider's gateway file also receives the number without its leading 0.
                Assert.Contains("to=412345678" & vbLf, sent)
                Assert.Contains("text=" & FROM_SCHEDULER, sent)
            End Sub)
    End Sub

    <Fact>
    Public Sub TheHiddenOnlineBookingButtonsUpdateTheScheduleAndSyncTheAppointments()
        ' P differs from the ids used in OnlineBookingTests, so the two classes don't clear each
        ' other's rows.
        Const P As Integer = 9203
        Dim uow = Practice()
        ' The practitioner with online booking and no appointments or availability; switched off afterwards.
        Dim practitioner = Sub(bookable As Boolean)
                               ' Appointments and schedules are merged as PersistentBase, so both
                               ' kinds are deleted in a single loop.
                               For Each o As PersistentBase In New XPCollection(Of Appointments)(uow, CriteriaOperator.Parse("PractitionerID = ?", P)).Cast(Of PersistentBase).
                                       Concat(New XPCollection(Of PractitionerSchedule)(uow, CriteriaOperator.Parse("ResourceID = ?", P))).ToList()
                                   o.Delete()
                               Next
                               Dim u As Users = If(uow.GetObjectByKey(Of Users)(P), New Users(uow) With {.UserID = P})
                               ' The lambda is called with True before the test and with False in
                               ' Finally, so the user is left without online booking.
                               u.UserFirstname = "Window" : u.UserLastName = "Practitioner" : u.OnlineBookingEnabled = bookable : u.OnlineBookingDefaultDuration = 30
                               uow.CommitChanges()
                           End Sub
        practitioner(True)
        Dim day = Today.AddDays(1)
        ' Availability is tomorrow from 09:00 to 12:00, and the appointment falls inside it at
        ' 10:00–10:30.
        Dim a As New PractitionerSchedule(uow) With {.ResourceID = P, .Location = CStr(P), .Subject = "Online", .StartDate = day.AddHours(9), .EndDate = day.AddHours(12)}
        Dim appt As New Appointments(uow) With {.AppointmentGUID = Guid.NewGuid, .PractitionerID = P, .LabelID = P, .StatusID = 1, .ClientGUID = Guid.NewGuid,
            .AppointmentStartTime = day.AddHours(10), .AppointmentEndTime = day.AddHours(10.5), .AppointmentCancelled = False}
        uow.CommitChanges()
        Dim s = Global.My.MySettings.Default
        Dim online As New UnitOfWork(XpoDefault.GetDataLayer(MySqlConnectionProvider.GetConnectionString(s.OnlineBookingServer, s.OnlineBookingUsername, s.OnlineBookingPassword, s.OnlineBookingDatabase), AutoCreateOption.None))
        ' @p0 is always bound to P, so each query here filters on this practitioner's calendar.
        Dim texts = Function(sql As String) online.ExecuteQuery(sql, {"@p0"}, {P}).ResultSet(0).Rows.Select(Function(r) Convert.ToString(r.Values(0)))

        Try
            Dim w = Open()
            ' Both buttons are hidden, so they can only be clicked through RaiseClick.
            Assert.False(w.btnUpdatePractitionerSchedules.Visible OrElse w.btnSyncAppointments.Visible)
            ' There is one "OK" for each button's completion message.
            Expect("OK", "OK")
            RaiseClick(w.btnUpdatePractitionerSchedules)
            ' Filtering on is_dayoff = 0 keeps only the one working day out of the whole window.
            Assert.Equal({Format(day, "yyyy-MM-dd") & "|09:00|12:00"}, texts("SELECT CONCAT_WS('|', date1, start_time, end_time) FROM dates WHERE calendar_id = @p0 AND is_dayoff = 0"))
            RaiseClick(w.btnSyncAppointments)
            ' The appointment was copied to the online side and linked to a slot of this calendar.
            Assert.Contains(appt.AppointmentGUID.ToString(), texts("SELECT m.GUID FROM mpappointments m JOIN booking_slots s ON s.id = m.booking_id WHERE s.calendar_id = @p0"))
        Finally
            practitioner(False)
        End Try
        ' Both completion messages have empty captions, and nothing unexpected opened.
        Assert.Equal({"", ""}, Captions)
    End Sub

End Class
