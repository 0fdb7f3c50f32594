' Declares what an SMS provider class must offer: account and sender properties, the client and
' message body, sending, balance checks, and the status of a sent message as an SMSResultCode
' value.
Namespace GarnoTor
''' <summary>
'''     Interface for SMS Provider
''' </summary>
Public Interface ISMS

    Sub AddToContactHistory(ByVal ReminderToSend As TaldaRo.RemindersToSend)
    Property ClientGUID() As Guid
    Function GetMobilePhone(ByVal _ClientGUID As Guid) As String
    Property MessageBody As String
    Property Username As String
    Property Password As String
    Property APIID As String
    Property MessageID As String
    Function GetSMSBalance() As String
    ReadOnly Property UserInfo As String
    Property Sendername As String

    Function CheckBalance() As Boolean
    ''' <summary>
    ''' TestMessage defaults to False and ReplyToEmail to -1, so callers may pass only the message,
    ''' number, header and reminder; the result comes back as a String.
    ''' </summary>
    Function SendMessage(ByVal Message As String, ByVal MobileNumber As String, ByVal HeaderFrom As String, ByVal ReminderToSend As TaldaRo.RemindersToSend, Optional ByVal TestMessage As Boolean = False, Optional ByVal ReplyToEmail As Integer = -1) As String
    Function GetMsgResult(ByVal SMSMsgID As String) As SMSResultCode

End Interface
End Namespace
