Namespace GarnoTor
''' <summary>
''' Writes a value from the settings window into My.Settings under the name the program reads it
''' by; My.Settings.Save then stores it. Keys without a different setting name are the setting's
''' own name.
''' </summary>
Public Class AppConfigManager

    Private Shared ReadOnly SettingNames As New Dictionary(Of String, String) From {
        {"myContainerDBName", "myPracticeDBName"},
        {"ExchangeServer", "SMTPServer"},
        {"ExchangeAccount", "SMTPUsername"},
        {"ExchangePassword", "SMTPPassword"},
        {"SMTPConnectionTimeout", "SMTPTimeout"},
        {"ExchangeFromAddress", "SMTPFromAddress"},
        {"sendTaskListReminder", "SendTasksList"},
        {"SMSEnableReplies", "CheckForSMSRepliesEnabled"},
        {"SMSGlobalReplyStatus", "SMSReplyOption"},
        {"WebAppointmentServer", "OnlineBookingServer"},
        {"WebAppointmentDatabase", "OnlineBookingDatabase"},
        {"WebAppointmentUsername", "OnlineBookingUsername"},
        {"WebAppointmentPassword", "OnlineBookingPassword"},
        {"AutoReminderEmailThrottle", "EmailThrottling"}}

    Public Shared Sub WriteSetting(key As String, value As String)
        Dim name As String = Nothing
        If Not SettingNames.TryGetValue(key, name) Then name = key
        My.Settings(name) = Convert.ChangeType(value, My.Settings.Properties(name).PropertyType)
    End Sub

End Class
End Namespace
