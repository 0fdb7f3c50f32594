Imports DevExpress.Xpo

''' <summary>
''' What the tests share: the practice database as the program connects to it, and the program run
''' the way its users and scheduled tasks run it (App.exe under Mono with switches).
''' </summary>
Module TestSupport

    ''' <summary>
    ''' A unit of work on the practice database, after the program's own start in batch mode with no
    ''' job (log file, country code option, data layer), in this process.
    ''' </summary>
    Function Practice() As UnitOfWork
        GarnoTor.Main.main({"/server", Global.My.MySettings.Default.myPracticeServer, "/database", Global.My.MySettings.Default.myPracticeDBName})
        Return New UnitOfWork(XpoDefault.DataLayer)
    End Function

    ''' <summary>Runs App.exe with the switches and returns what it wrote; it must exit with 0.</summary>
    Function RunProgram(ParamArray switches() As String) As String
        Dim exe = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "App.exe")
        Dim args = String.Join(" ", {exe}.Concat(switches).Select(Function(a) """" & a & """"))
        Using p = Process.Start(New ProcessStartInfo("mono", args) With {.UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True})
            Dim output = p.StandardOutput.ReadToEnd() & p.StandardError.ReadToEnd()
            p.WaitForExit()
            Assert.True(p.ExitCode = 0, output)
            Return output
        End Using
    End Function

End Module
