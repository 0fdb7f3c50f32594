' Stand-in for the Windows Task Scheduler library (Microsoft.Win32.TaskScheduler), which needs the
' Windows service. Tasks are kept as XML files in a folder of this machine: the folder named by the
' environment variable TASKSCHEDULER_DIR, else "TaskScheduler" under the user's application data.
' Each task folder is a directory and each task a file "<name>.xml". Only the members the program calls.
Imports System.IO

Namespace Microsoft.Win32.TaskScheduler

    Public Class TaskService
        Implements IDisposable

        ''' <summary>
        ''' Always 1.2 in this stub, whereas the library reports the highest Task Scheduler version
        ''' that the connected system supports.
        ''' </summary>
        Public ReadOnly Property HighestSupportedVersion As Version = New Version(1, 2)

        Public ReadOnly Property RootFolder As TaskFolder
            Get
                Dim dir As String = Environment.GetEnvironmentVariable("TASKSCHEDULER_DIR")
                If String.IsNullOrEmpty(dir) Then dir = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "TaskScheduler")
                Directory.CreateDirectory(dir)
                Return New TaskFolder(dir, "\")
            End Get
        End Property

        Public Function NewTask() As TaskDefinition
            Return New TaskDefinition()
        End Function

        ''' <summary>Nothing when no task has that name.</summary>
        Public Function FindTask(name As String, Optional searchAllFolders As Boolean = True) As Task
            Return RootFolder.Find(name, searchAllFolders)
        End Function

        ''' <summary>
        ''' Does nothing in this stub, whereas the library releases its connection to the Task
        ''' Scheduler service here.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class TaskFolder
        Private ReadOnly _dir As String

        Friend Sub New(dir As String, folderPath As String)
            _dir = dir
            Path = folderPath
        End Sub

        Public ReadOnly Property Path As String

        Public ReadOnly Property Name As String
            Get
                Return If(Path = "\", Path, Path.Substring(Path.LastIndexOf("\"c) + 1))
            End Get
        End Property

        Public ReadOnly Property SubFolders As List(Of TaskFolder)
            Get
                Return Directory.GetDirectories(_dir).OrderBy(Function(d) d).Select(Function(d) New TaskFolder(d, PathOf(IO.Path.GetFileName(d)))).ToList()
            End Get
        End Property

        Public ReadOnly Property Tasks As List(Of Task)
            Get
                Return Directory.GetFiles(_dir, "*.xml").OrderBy(Function(f) f).Select(Function(f) New Task(IO.Path.GetFileNameWithoutExtension(f), TaskDefinition.Load(XElement.Load(f)))).ToList()
            End Get
        End Property

        ''' <summary>
        ''' The sddl argument is ignored in this stub, whereas the library applies it as the
        ''' security descriptor of the new folder.
        ''' </summary>
        Public Function CreateFolder(subFolderName As String, Optional sddl As String = Nothing, Optional exceptionOnExists As Boolean = True) As TaskFolder
            Dim dir As String = IO.Path.Combine(_dir, subFolderName)
            If Directory.Exists(dir) AndAlso exceptionOnExists Then Throw New IOException("The folder " & subFolderName & " already exists.")
            Directory.CreateDirectory(dir)
            Return New TaskFolder(dir, PathOf(subFolderName))
        End Function

        ''' <summary>Creates the task, or replaces the one of that name.</summary>
        Public Function RegisterTaskDefinition(taskPath As String, definition As TaskDefinition) As Task
            definition.ToXml().Save(FileOf(taskPath))
            Return New Task(taskPath, definition)
        End Function

        Public Sub DeleteTask(taskName As String, Optional exceptionOnNotExists As Boolean = True)
            If File.Exists(FileOf(taskName)) Then
                File.Delete(FileOf(taskName))
            ElseIf exceptionOnNotExists Then
                Throw New FileNotFoundException("The task " & taskName & " does not exist.")
            End If
        End Sub

        Friend Function Find(name As String, searchSubFolders As Boolean) As Task
            Dim t As Task = Tasks.FirstOrDefault(Function(x) String.Equals(x.Name, name, StringComparison.OrdinalIgnoreCase))
            If t Is Nothing AndAlso searchSubFolders Then
                For Each sf As TaskFolder In SubFolders
                    t = sf.Find(name, True)
                    If t IsNot Nothing Then Exit For
                Next
            End If
            Return t
        End Function

        Private Function PathOf(child As String) As String
            Return If(Path = "\", "", Path) & "\" & child
        End Function

        Private Function FileOf(taskName As String) As String
            Return IO.Path.Combine(_dir, taskName & ".xml")
        End Function
    End Class

    Public Class Task
        Friend Sub New(taskName As String, def As TaskDefinition)
            Name = taskName
            Definition = def
        End Sub

        Public ReadOnly Property Name As String
        Public ReadOnly Property Definition As TaskDefinition

        ''' <summary>
        ''' Read-only in this stub, whereas the library's Task.Enabled can also be set to enable or
        ''' disable the registered task.
        ''' </summary>
        Public ReadOnly Property Enabled As Boolean
            Get
                Return Definition.Settings.Enabled
            End Get
        End Property

        ''' <summary>
        ''' The earliest time after now at which a trigger fires, for a disabled task or trigger too (the
        ''' settings window shows it as the task's time of day); DateTime.MinValue when none will.
        ''' </summary>
        Public ReadOnly Property NextRunTime As DateTime
            Get
                Dim times = Definition.Triggers.Select(Function(tr) tr.NextAfter(DateTime.Now)).Where(Function(d) d <> DateTime.MinValue).ToList()
                Return If(times.Count = 0, DateTime.MinValue, times.Min())
            End Get
        End Property
    End Class

    Public Class TaskDefinition
        Public ReadOnly Property RegistrationInfo As New TaskRegistrationInfo()
        Public ReadOnly Property Settings As New TaskSettings()
        Public ReadOnly Property Principal As New TaskPrincipal()
        Public ReadOnly Property Triggers As New List(Of Trigger)
        Public ReadOnly Property Actions As New List(Of ExecAction)

        Friend Function ToXml() As XElement
            Return New XElement("Task",
                New XElement("Description", RegistrationInfo.Description),
                New XElement("Enabled", Settings.Enabled),
                New XElement("Hidden", Settings.Hidden),
                New XElement("ExecutionTimeLimit", Settings.ExecutionTimeLimit.ToString()),
                New XElement("Principal", New XAttribute("UserId", If(Principal.UserId, "")), New XAttribute("LogonType", Principal.LogonType), New XAttribute("RunLevel", Principal.RunLevel)),
                New XElement("Triggers", Triggers.Select(Function(tr) New XElement(tr.GetType().Name,
                    New XAttribute("StartBoundary", tr.StartBoundary.ToString("s")), New XAttribute("Enabled", tr.Enabled),
                    New XAttribute("Interval", tr.Repetition.Interval.ToString()),
                    If(TypeOf tr Is DailyTrigger, New XAttribute("DaysInterval", DirectCast(tr, DailyTrigger).DaysInterval), Nothing)))),
                New XElement("Actions", Actions.Select(Function(a) New XElement("Exec", New XAttribute("Path", a.Path), New XAttribute("Arguments", If(a.Arguments, ""))))))
        End Function

        Friend Shared Function Load(x As XElement) As TaskDefinition
            Dim td As New TaskDefinition()
            td.RegistrationInfo.Description = CStr(x.Element("Description"))
            td.Settings.Enabled = CBool(x.Element("Enabled"))
            td.Settings.Hidden = CBool(x.Element("Hidden"))
            td.Settings.ExecutionTimeLimit = TimeSpan.Parse(CStr(x.Element("ExecutionTimeLimit")))
            Dim p As XElement = x.Element("Principal")
            td.Principal.UserId = CStr(p.Attribute("UserId"))
            td.Principal.LogonType = [Enum].Parse(GetType(TaskLogonType), CStr(p.Attribute("LogonType")))
            td.Principal.RunLevel = [Enum].Parse(GetType(TaskRunLevel), CStr(p.Attribute("RunLevel")))
            For Each e As XElement In x.Element("Triggers").Elements()
                Dim tr As Trigger = If(e.Name.LocalName = "DailyTrigger", New DailyTrigger(CInt(e.Attribute("DaysInterval"))), New TimeTrigger())
                tr.StartBoundary = DateTime.Parse(CStr(e.Attribute("StartBoundary")), Globalization.CultureInfo.InvariantCulture)
                tr.Enabled = CBool(e.Attribute("Enabled"))
                tr.Repetition.Interval = TimeSpan.Parse(CStr(e.Attribute("Interval")))
                td.Triggers.Add(tr)
            Next
            For Each e As XElement In x.Element("Actions").Elements()
                td.Actions.Add(New ExecAction(CStr(e.Attribute("Path")), CStr(e.Attribute("Arguments"))))
            Next
            Return td
        End Function
    End Class

    Public Class TaskRegistrationInfo
        Public Property Description As String
    End Class

    Public Class TaskSettings
        Public Property Enabled As Boolean = True
        Public Property Hidden As Boolean
        Public Property ExecutionTimeLimit As TimeSpan = TimeSpan.FromHours(72)
    End Class

    Public Class TaskPrincipal
        Public Property UserId As String
        Public Property LogonType As TaskLogonType
        Public Property RunLevel As TaskRunLevel
    End Class

    ''' <summary>
    ''' Only two logon types, with ServiceAccount numbered 1, whereas the library's enum has more
    ''' members and gives ServiceAccount the value 5, so a cast from a number differs.
    ''' </summary>
    Public Enum TaskLogonType
        None
        ServiceAccount
    End Enum

    Public Enum TaskRunLevel
        LUA
        Highest
    End Enum

    Public Class ExecAction
        Public Sub New(path As String, Optional arguments As String = Nothing)
            Me.Path = path
            Me.Arguments = arguments
        End Sub

        Public Property Path As String
        Public Property Arguments As String
    End Class

    Public Class RepetitionPattern
        Public Property Interval As TimeSpan
    End Class

    Public MustInherit Class Trigger
        Public Property StartBoundary As DateTime = DateTime.Now
        Public Property Enabled As Boolean = True
        Public ReadOnly Property Repetition As New RepetitionPattern()

        ''' <summary>The first time after the given moment at which this trigger fires; DateTime.MinValue when it never does again.</summary>
        Friend Overridable Function NextAfter(moment As DateTime) As DateTime
            Return Repeat(StartBoundary, Repetition.Interval, moment)
        End Function

        Protected Shared Function Repeat(start As DateTime, interval As TimeSpan, moment As DateTime) As DateTime
            If start > moment Then Return start
            If interval <= TimeSpan.Zero Then Return DateTime.MinValue
            Return start.AddTicks(((moment - start).Ticks \ interval.Ticks + 1) * interval.Ticks)
        End Function
    End Class

    ''' <summary>Fires once at its start boundary, then at each repetition interval if one is set.</summary>
    Public Class TimeTrigger
        Inherits Trigger
    End Class

    ''' <summary>Fires at the time of day of its start boundary, every DaysInterval days.</summary>
    Public Class DailyTrigger
        Inherits Trigger

        Public Sub New(Optional daysInterval As Short = 1)
            Me.DaysInterval = daysInterval
        End Sub

        Public Property DaysInterval As Short

        Friend Overrides Function NextAfter(moment As DateTime) As DateTime
            Return Repeat(StartBoundary, TimeSpan.FromDays(DaysInterval), moment)
        End Function
    End Class

End Namespace
