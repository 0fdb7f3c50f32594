' Declares an SMS contract with account properties, sending, balance checks and queries for
' message results and replies; these queries return plain strings, unlike ISMS.GetMsgResult, which
' returns an SMSResultCode.
Imports DORVARO.SMS
Imports DORVARO.Factories

Namespace GarnoTor
Public Interface ISMSInfo

    Function SendMsg(ByVal message As String, ByVal mobileNumber As String, ByVal fromNumber As String, Optional ByVal replyOption As Integer = -1) As String
    Property Username() As String
    Property APIID() As String
    Property Password() As String
    Property smsFROM() As String
    Property Userinfo() As String
    Property MessageMediaId() As Integer
    Sub SetReplyCollected(ByVal MessageID As String)
    Function SufficientBalance() As Boolean
    Function QueryBalance() As String
    Function QueryMsgResult(ByVal sMSMsgID As String) As String
    Function QuerySMSReplies() As String

End Interface
End Namespace
