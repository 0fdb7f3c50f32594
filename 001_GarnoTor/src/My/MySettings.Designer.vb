Option Strict On
Option Explicit On

Namespace My

    ''' <summary>
    ''' The program's settings, user-scoped so the settings window can save them. The defaults point
    ''' at this machine.
    ''' </summary>
    <Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "12.0.0.0"),
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()), MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("127.0.0.1,14330")>
        Public Property myPracticeServer() As String
            Get
                Return CType(Me("myPracticeServer"), String)
            End Get
            Set(value As String)
                Me("myPracticeServer") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("myPractice")>
        Public Property myPracticeDBName() As String
            Get
                Return CType(Me("myPracticeDBName"), String)
            End Get
            Set(value As String)
                Me("myPracticeDBName") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("127.0.0.1")>
        Public Property SMTPServer() As String
            Get
                Return CType(Me("SMTPServer"), String)
            End Get
            Set(value As String)
                Me("SMTPServer") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("2525")>
        Public Property SMTPPort() As Integer
            Get
                Return CType(Me("SMTPPort"), Integer)
            End Get
            Set(value As Integer)
                Me("SMTPPort") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property SMTPUsername() As String
            Get
                Return CType(Me("SMTPUsername"), String)
            End Get
            Set(value As String)
                Me("SMTPUsername") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property SMTPPassword() As String
            Get
                Return CType(Me("SMTPPassword"), String)
            End Get
            Set(value As String)
                Me("SMTPPassword") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("False")>
        Public Property SMTPUseSSL() As Boolean
            Get
                Return CType(Me("SMTPUseSSL"), Boolean)
            End Get
            Set(value As Boolean)
                Me("SMTPUseSSL") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("10")>
        Public Property SMTPTimeout() As Integer
            Get
                Return CType(Me("SMTPTimeout"), Integer)
            End Get
            Set(value As Integer)
                Me("SMTPTimeout") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("reminders@localhost")>
        Public Property SMTPFromAddress() As String
            Get
                Return CType(Me("SMTPFromAddress"), String)
            End Get
            Set(value As String)
                Me("SMTPFromAddress") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("False")>
        Public Property CheckForSMSRepliesEnabled() As Boolean
            Get
                Return CType(Me("CheckForSMSRepliesEnabled"), Boolean)
            End Get
            Set(value As Boolean)
                Me("CheckForSMSRepliesEnabled") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("15")>
        Public Property CheckForSMSRepliesEveryNMinutes() As Integer
            Get
                Return CType(Me("CheckForSMSRepliesEveryNMinutes"), Integer)
            End Get
            Set(value As Integer)
                Me("CheckForSMSRepliesEveryNMinutes") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("False")>
        Public Property SendTasksList() As Boolean
            Get
                Return CType(Me("SendTasksList"), Boolean)
            End Get
            Set(value As Boolean)
                Me("SendTasksList") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("0")>
        Public Property SMSReplyOption() As Integer
            Get
                Return CType(Me("SMSReplyOption"), Integer)
            End Get
            Set(value As Integer)
                Me("SMSReplyOption") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("127.0.0.1")>
        Public Property OnlineBookingServer() As String
            Get
                Return CType(Me("OnlineBookingServer"), String)
            End Get
            Set(value As String)
                Me("OnlineBookingServer") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("onlinebooking")>
        Public Property OnlineBookingDatabase() As String
            Get
                Return CType(Me("OnlineBookingDatabase"), String)
            End Get
            Set(value As String)
                Me("OnlineBookingDatabase") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("onlinebooking")>
        Public Property OnlineBookingUsername() As String
            Get
                Return CType(Me("OnlineBookingUsername"), String)
            End Get
            Set(value As String)
                Me("OnlineBookingUsername") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("onlinebooking")>
        Public Property OnlineBookingPassword() As String
            Get
                Return CType(Me("OnlineBookingPassword"), String)
            End Get
            Set(value As String)
                Me("OnlineBookingPassword") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("4")>
        Public Property OnlinePractitionerScheduleUpdate() As Integer
            Get
                Return CType(Me("OnlinePractitionerScheduleUpdate"), Integer)
            End Get
            Set(value As Integer)
                Me("OnlinePractitionerScheduleUpdate") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("15")>
        Public Property OnlineAppointmentSyncPeriod() As Integer
            Get
                Return CType(Me("OnlineAppointmentSyncPeriod"), Integer)
            End Get
            Set(value As Integer)
                Me("OnlineAppointmentSyncPeriod") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("0")>
        Public Property EmailThrottling() As Integer
            Get
                Return CType(Me("EmailThrottling"), Integer)
            End Get
            Set(value As Integer)
                Me("EmailThrottling") = value
            End Set
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("<db-user>")>
        Public ReadOnly Property RemindersDBUsername() As String
            Get
                Return CType(Me("RemindersDBUsername"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("<db-password>")>
        Public ReadOnly Property RemindersDBPassword() As String
            Get
                Return CType(Me("RemindersDBPassword"), String)
            End Get
        End Property
    End Class

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute(),
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()>
    Friend Module MySettingsProperty

        <Global.System.ComponentModel.Design.HelpKeywordAttribute("My.Settings")>
        Friend ReadOnly Property Settings() As Global.My.MySettings
            Get
                Return Global.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
