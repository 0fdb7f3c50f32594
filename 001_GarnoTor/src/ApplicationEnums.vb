Namespace GarnoTor
Public Class ApplicationEnums
    ''' <summary>
    ''' Members take implicit values 0 to 7 in declaration order, so inserting a member renumbers
    ''' every member after it.
    ''' </summary>
    Public Enum FailureReason
        Success
        NoMobileNumber
        LoginFailedOrInsufficientCredit
        SMSGlobalNotResponding
        NoEMailAddress
        MailServerNotResponding
        Unknown
        ReminderPreviouslySent
    End Enum
    Public Enum SMSProvider
        SMSCentral
        SMSGlobal
    End Enum
End Class
End Namespace
