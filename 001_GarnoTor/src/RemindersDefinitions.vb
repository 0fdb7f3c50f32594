Namespace GarnoTor
''' <summary>
''' Fixed texts of the test SMS: the e-mail to SMS gateway address (the mobile number fills {0}),
''' the gateway e-mail's subject and sender name, and the test message.
''' </summary>
Module RemindersDefinitions
    Public Const MobileToPhoneGatewayAddress As String = "{0}@sms.example"
    Public Const MOBILE_PHONE_NO_REPLY_EMAIL_SUBJECTLINE As String = "Test SMS (no reply)"
    Public Const MAIL_SCHEDULER_NO_REPLY As String = "Scheduler (no reply)"
    Public Const FROM_SCHEDULER As String = "This is a test message from the scheduler."
End Module

''' <summary>
''' The SMS providers of the settings window's list. MessageMedia is stored as Default, the name
''' uSMS selects it by.
''' </summary>
Public Class SMSProviders
    Public Const Auspost As String = "Message Media AU"
    Public Const Central As String = "Message Media"
    Public Const MessageMedia As String = "MessageMedia API"
    Public Const [Default] As String = "MESSAGEMEDIA"
End Class

''' <summary>
''' Values of the SMS replies option: 0 does nothing with replies, 3 checks for them.
''' </summary>
Public Enum SMSReplyStatus As Integer
    Disabled = 0
    Enabled = 3
End Enum

Module Basic_Functions
    ''' <summary>
    ''' Separates the parts of an error message.
    ''' </summary>
    Public Function GetDelimiter() As String
        Return vbNewLine
    End Function
End Module
End Namespace
