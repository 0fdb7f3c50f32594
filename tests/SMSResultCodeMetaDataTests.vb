Imports GarnoTor

Public Class SMSResultCodeMetaDataTests
    <Fact>
    Public Sub DescriptionFollowsTheCodeAndACodeItLacksThrows()
        ' For the codes it holds, GetDescription gives the member's own name. SMSReply isn't among
        ' them, so it throws IndexOutOfRangeException instead of returning a fallback.
        Assert.Equal("Delivered", SMSResultCodeMetaData.GetDescription(SMSResultCode.Delivered))
        Assert.Equal("MessageQueuedForLaterDelivery", SMSResultCodeMetaData.GetDescription(SMSResultCode.MessageQueuedForLaterDelivery))
        Assert.Throws(Of IndexOutOfRangeException)(Function() SMSResultCodeMetaData.GetDescription(SMSResultCode.SMSReply))
    End Sub
End Class
