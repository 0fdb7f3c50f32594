Imports DORVARO.SMS
Imports DORVARO.Factories

Namespace GarnoTor
''' <summary>
''' Interface that should be implemented the in projects with Scheduler
''' </summary>
''' <remarks></remarks>
Public Interface ISMSHelper
    Function SMSDetailsEntered() As Boolean
    ReadOnly Property SMSUsername() As String
    ReadOnly Property SMSPassword() As String
    ''' <summary>
    ''' Integer, like the ReplyToEmail argument of SendMessage, whose default when omitted is -1.
    ''' </summary>
    Property ReplyToEmail As Integer
    ReadOnly Property SMSAccountID As String
    Property Provider() As SMSProvider

End Interface
End Namespace
