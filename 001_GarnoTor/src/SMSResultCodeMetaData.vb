' Maps each SMSResultCode value to a display description through two parallel arrays, filled once
' by the shared constructor and matched by position, so both arrays must keep the same order and
' length.
Imports GarnoTor
Namespace GarnoTor
Public Class SMSResultCodeMetaData
Public Shared Descriptions() As String
Public Shared Values() As SMSResultCode
Shared Sub New()
    Descriptions = {"Delivered", "Received", "ErrorWithMessage", "Cancelled", "ErrorDeliveringMessage", "MessageExpired", "Unknown", "MessageUnknown", "MessageQueued", "AllOK", "RoutingError", "MessageQueuedForLaterDelivery"}
    Values = {SMSResultCode.Delivered, SMSResultCode.Received, SMSResultCode.ErrorWithMessage, SMSResultCode.Cancelled, SMSResultCode.ErrorDeliveringMessage, SMSResultCode.MessageExpired, SMSResultCode.Unknown, SMSResultCode.MessageUnknown, SMSResultCode.MessageQueued, SMSResultCode.AllOK, SMSResultCode.RoutingError, SMSResultCode.MessageQueuedForLaterDelivery}
End Sub
Public Shared Function GetDescription(ByVal enumValue As GarnoTor.SMSResultCode) As String
    ' A value missing from Values gives index -1, which makes this lookup throw.
    Return Descriptions(Array.IndexOf(Values, enumValue))
End Function
End Class
End Namespace
