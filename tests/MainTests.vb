Imports DevExpress.Xpo
Imports GarnoTor
Imports Microsoft.Win32.TaskScheduler

''' <summary>
''' Main's switches, the database option it reads at the start, and the settings the window saves
''' as the batch run and the mailer read them.
''' </summary>
Public Class MainTests

    <Fact>
    Public Sub ValueSwitchesSetTheirSettings()
        Try
            ' Each value switch is followed by its value, and C23 stands alone; the expected array
            ' below follows the same order as these pairs.
            Main.main({"/server", "localhost,14330", "/Database", "OtherDb", "C4", "test@practice.example", "C5", "0400111222", "C11", "2",
                       "C12", "27", "/OnlineServer", "db.local", "/OnlineDatabase", "bookings", "/OnlineUsername", "web", "/OnlinePassword", "secret",
                       "C20", "SMSGLOBAL", "C21", "account", "C22", "password", "C23"})
            Assert.Equal({"localhost,14330", "OtherDb", "test@practice.example", "0400111222", "2", "db.local", "bookings", "web", "secret", "SMSGLOBAL", "account", "password"},
                         {Main.SQLINSTANCE, Main.SQLDBNAME, Main.TestEmail, Main.TestPhone, Main.REPLY_OPTION, Main.ONLINESERVER, Main.ONLINEDATABASE,
                          Main.ONLINEUSERNAME, Main.ONLINEPASSWORD, Main.SMSPROVIDER, Main.SMSUSERNAME, Main.SMSPASSWORD})
            ' The country code is held as a number, so 27 is checked apart from the text settings.
            Assert.Equal(27, Main.COUNTRYCODE)
            Assert.True(Main.ISCREDITACCOUNT)
        Finally
            ' Module state outlives the call; later tests in this process need the defaults back.
            Main.TestEmail = "" : Main.TestPhone = "" : Main.REPLY_OPTION = Global.My.Resources.Resources.C0 : Main.COUNTRYCODE = 0 : Main.ISCREDITACCOUNT = False
            Main.SMSPROVIDER = Global.My.Resources.Resources.C1 : Main.SMSUSERNAME = Global.My.Resources.Resources.C1 : Main.SMSPASSWORD = Global.My.Resources.Resources.C1
        End Try
    End Sub

    <Fact>
    Public Sub FlagSwitchesRunTheirJobsInMainsOrderWhateverTheirOrder()
        ' Neither list's scheduled task exists, so both list jobs stop at their check; reminders are off.
        Using ts As New TaskService
            For Each name In {"myPractice Send Task Lists", "C52"}
                ' FindTask with True searches subfolders too; a task found is deleted from the
                ' myPractice folder.
                Dim t = ts.FindTask(name, True)
                If t IsNot Nothing Then ts.RootFolder.SubFolders.First(Function(f) f.Name = "myPractice").DeleteTask(name, False)
            Next
        End Using
        Dim uow = Practice()
        ' Reads the reminder settings, or makes them when none exist, then saves them with
        ' automatic reminders off.
        Dim settings = If(SMSProcessor.GetAutoReminderSettings(), SMSProcessor.CreateAutoReminderSettings())
        settings.AutoReminder = False
        SMSProcessor.SaveAutoReminderSettings(settings)

        ' The switches come in an order other than the one the jobs run in, with C13 first.
        Dim log = RunProgram("C13", "c10", "/sendTaskLists", "/CHECKSMSREPLIES", "C20", "SMSGLOBAL")

        ' The first entry of each job: replies, task lists, reminders (off), appointment lists.
        Dim marks = {"C33", "C50", "C76", "C53"}.Select(Function(key) log.IndexOf(key)).ToArray()
        ' Each job's first log entry must be present, and their positions must rise in this order:
        ' C13 is given first, yet its entry C53 must come last.
        Assert.DoesNotContain(-1, marks)
        Assert.Equal(marks.OrderBy(Function(i) i), marks)
    End Sub

    <Fact>
    Public Sub APracticeServerThatDoesNotAnswerIsLoggedAndNothingRuns()
        ' Port 1 on the local machine gives a server that does not answer; the log must show C29.
        Dim log = RunProgram("/server", "127.0.0.1,1", "C10", "C7", "2")
        Assert.Contains("C29", log)
    End Sub

    <Fact>
    Public Sub HelpPrintsTheUsageAndRunsNothing()
        ' The whole output equals the usage text, so the /CHECKSMSREPLIES after c24 is not run.
        Assert.Equal("C25", RunProgram("c24", "/CHECKSMSREPLIES"))
    End Sub

    <Fact>
    Public Sub TheCountryCodeComesFromTheDatabaseOptionElseItsDefault()
        Dim uow = Practice()
        ' With the option row gone, the value must fall back to the resource default; COUNTRYCODE
        ' is zeroed before each Practice call, so the value checked can only come from that call.
        uow.ExecuteNonQuery("DELETE FROM DBOptions WHERE DBOption = @p0", {"@p0"}, {"PhoneCountryCode"})
        Main.COUNTRYCODE = 0
        Practice()
        Assert.Equal(CInt(Global.My.Resources.Resources.C27), Main.COUNTRYCODE)
        ' Stored as text, the option's 44 must reach COUNTRYCODE as a number.
        uow.ExecuteNonQuery("INSERT INTO DBOptions (DBOption, DBOptionValue) VALUES (@p0, @p1)", {"@p0", "@p1"}, {"PhoneCountryCode", "44"})
        Try
            Main.COUNTRYCODE = 0
            Practice()
            Assert.Equal(44, Main.COUNTRYCODE)
        Finally
            ' The option row is removed again, so later runs start from the default.
            uow.ExecuteNonQuery("DELETE FROM DBOptions WHERE DBOption = @p0", {"@p0"}, {"PhoneCountryCode"})
            Main.COUNTRYCODE = 0
        End Try
    End Sub

    <Fact>
    Public Sub WhatTheWindowSavesIsWhatTheBatchRunAndTheMailerRead()
        Dim s = Global.My.MySettings.Default
        Try
            AppConfigManager.WriteSetting("myContainerDBName", "SavedDb")
            AppConfigManager.WriteSetting("ExchangeServer", "mail.practice.example")
            AppConfigManager.WriteSetting("ExchangeAccount", "reminders")
            AppConfigManager.WriteSetting("SMTPPort", "587")
            AppConfigManager.WriteSetting("SMTPConnectionTimeout", "45")
            AppConfigManager.WriteSetting("SMTPUseSSL", True.ToString)
            ' Save writes the values out and Reload reads them back, so the checks see what was
            ' stored, not values held in memory.
            s.Save()
            s.Reload()

            ' Main must take the saved database name; uEmail must read the saved server, account,
            ' port, timeout and SSL flag, each compared as text.
            Main.main({"C11", "0"})
            Assert.Equal("SavedDb", Main.SQLDBNAME)
            Dim mail As New uEmail
            mail.GetEMailSettings(New TaldaRo.AutoReminderSettings(New UnitOfWork(XpoDefault.DataLayer)))
            Assert.Equal({"mail.practice.example", "reminders", "587", "45", "True"},
                         {mail.SMTPServer, mail.SMTPUsername, CStr(mail.SMTPPort), CStr(mail.SMTPTimeout), CStr(mail.UseSSL)})
        Finally
            ' Reset puts the settings back to their defaults, so the values written here do not
            ' reach later tests.
            s.Reset()
        End Try
    End Sub

End Class
