Imports DevExpress.Xpo
Imports DevExpress.Data.Filtering
Imports MessageMedia.Api

Namespace GarnoTor
    ''' <summary>
    ''' Information required to send a message via the MessageMedia API.
    ''' </summary>
    Public Class SMSInfoMessageMedia

        Implements ISMSInfo

        ''' <summary>
        ''' Maps each SMS reference to the receipt id of its first matching reply. It is rebuilt by
        ''' QuerySMSReplies and read by SetReplyCollected, so SetReplyCollected needs
        ''' QuerySMSReplies to have run first on the same instance, or this field is still Nothing.
        ''' </summary>
        Private _receiptLookup As Dictionary(Of String, UInt32)

        Public Property APIID As String Implements ISMSInfo.APIID

        Public Property Password As String Implements ISMSInfo.Password

        Public Property smsFROM As String Implements ISMSInfo.smsFROM

        Public Property Userinfo As String Implements ISMSInfo.Userinfo


        ''' <summary>
        ''' Takes only the username from the given SMS object and sets the password itself; the
        ''' MessageMedia id starts at zero until SendMsg assigns one.
        ''' </summary>
        Public Sub New(SMS As ISMS)

            MessageMediaId = 0
            Password = "YOUR_MESSAGEMEDIA_PASSWORD"
            Username = SMS.Username

        End Sub

        Public Sub New()

            MessageMediaId = 0

        End Sub

        Public Property MessageMediaId As Integer Implements ISMSInfo.MessageMediaId

        Public Property Username As String Implements ISMSInfo.Username

        ''' <summary>
        ''' Can be valid to have non-alphanumeric characters, and case does matter.
        ''' </summary>
        Private Function ConvertCharacterStringToInt(input As String) As Int32

            Dim retVal As Int32 = 0

            For i As Integer = 0 To 5

                retVal = retVal * 10 + "YOUR_SMS_KEY_CHARACTERS".IndexOf(input.Substring(i, 1))

            Next

            Return retVal

        End Function

        ''' <summary>
        ''' The key needs at least 27 characters. Characters 21 to 26 decode to an offset, and
        ''' characters 14 to 19 decode to the credit field. For example, an offset of 100000 and a
        ''' credit field of 223556 give 223556 - 100000 - 123456 = 100 credits.
        ''' </summary>
        Public Function GetCreditsFromSMSKey(serialKey As String) As Integer

            Dim creditkey As String = serialKey.Substring(21, 6)
            Dim credits As String = serialKey.Substring(14, 6)

            Dim offset As Int32 = ConvertCharacterStringToInt(creditkey)

            Return ConvertCharacterStringToInt(credits) - offset - 123456

        End Function

        ''' <summary>
        ''' Uses the same offset as the credit count, but on characters 0 to 5 with 111111
        ''' subtracted, and returns the result as text.
        ''' </summary>
        Public Function GetClinicIdFromSMSKey(serialKey As String) As String

            Dim creditkey As String = serialKey.Substring(21, 6)
            Dim clinickey As String = serialKey.Substring(0, 6)

            Dim offset As Int32 = ConvertCharacterStringToInt(creditkey)

            Return (ConvertCharacterStringToInt(clinickey) - offset - 111111).ToString()

        End Function

        ''' <summary>
        ''' Checks that the field at characters 7 to 12, less two times 123456, matches the credit
        ''' field less 123456 once. Because both sides subtract the same offset, it cancels out. So
        ''' the check passes exactly when the balance field decodes to the credit field plus 123456.
        ''' </summary>
        Public Function ValidateSMSKey(serialKey As String) As Boolean

            Dim creditkey As String = serialKey.Substring(21, 6)
            Dim credits As String = serialKey.Substring(14, 6)
            Dim balancekey As String = serialKey.Substring(7, 6)

            Dim offset As Int32 = ConvertCharacterStringToInt(creditkey)
            Dim value1 As Int32 = ConvertCharacterStringToInt(credits) - offset - 123456
            Dim value2 As Int32 = ConvertCharacterStringToInt(balancekey) - 123456 - 123456 - offset

            Return (value1 = value2)

        End Function

        ''' <summary>
        ''' Duplicates are judged on the first 27 characters against every stored non-null code. A
        ''' repeat returns False and stores nothing, and each stored code must also be at least 27
        ''' characters long. The key is saved without calling ValidateSMSKey.
        ''' </summary>
        Public Function SaveSMSCreditCode(serialKey As String) As Boolean

            Dim uow As New UnitOfWork(XpoDefault.DataLayer)

            Dim credexists As Boolean = False

            For Each creditcode As TaldaRo.SMSCreditCodes In New XPCollection(Of TaldaRo.SMSCreditCodes)(uow, TaldaRo.SMSCreditCodes.Fields.CreditCode.IsNotNull())

                If serialKey.Substring(0, 27) = creditcode.CreditCode.Substring(0, 27) Then
                    credexists = True
                End If

            Next


            ' Returning here leaves the unit of work with no new object, so nothing is committed.
            If credexists = True Then Return False

            Dim newserialcode As New TaldaRo.SMSCreditCodes(uow)

            newserialcode.CreditCode = serialKey

            uow.CommitChanges()

            Return True

        End Function

        ''' <summary>
        ''' The balance is the credits decoded from every stored code, minus one for each contacts
        ''' row whose MessageMediaId is not -1. For example, two codes worth 100 and 50 and 30 such
        ''' rows give "120". The result can be negative.
        ''' </summary>
        Public Function QueryBalance() As String Implements ISMSInfo.QueryBalance

            Dim uow As New UnitOfWork(XpoDefault.DataLayer)

            Dim creditsums As Int32 = 0

            For Each creditcode As TaldaRo.SMSCreditCodes In New XPCollection(Of TaldaRo.SMSCreditCodes)(uow, TaldaRo.SMSCreditCodes.Fields.CreditCode.IsNotNull())

                creditsums = creditsums + GetCreditsFromSMSKey(creditcode.CreditCode.Substring(0, 27))

            Next

            Dim creditreduction As Int32 = CInt(uow.ExecuteScalar("SELECT COUNT(*) FROM contacts WHERE MessageMediaId != -1"))

            Dim take1 As Int32 = creditsums - creditreduction

            Return (take1).ToString()

        End Function

        ''' <summary>
        ''' Any failure, whether in the database query, key decoding or number conversion, is
        ''' reported as an insufficient balance rather than passed to the caller. A balance of
        ''' exactly zero also counts as insufficient.
        ''' </summary>
        Public Function SufficientBalance() As Boolean Implements ISMSInfo.SufficientBalance

            Try

                If CDbl(QueryBalance()) > 0 Then

                    Return True

                End If

                Return False

            Catch
                Return False

            End Try

        End Function

        ''' <summary>
        ''' This is basically just the bare minimum required to send an SMS message.
        ''' </summary>
        ''' <param name="message">just a string</param>
        ''' <param name="mobileNumber">something like 15550100000</param>
        ''' <param name="fromNumber">the sender shown to the recipient</param>
        Public Function SendMsg(message As String, mobileNumber As String, fromNumber As String, Optional replyOption As Integer = -1) As String Implements ISMSInfo.SendMsg

            ' Each send gets a fresh GUID, which is returned as the message reference. Its hash
            ' becomes the numeric uid sent to the provider, which later matches delivery reports
            ' and replies.
            Dim messageGuid As Guid = Guid.NewGuid()

            _UserInfo = messageGuid.ToString()
            _MessageMediaId = Math.Abs(messageGuid.GetHashCode())

            Dim proxy As MessageMediaSoapClient = New MessageMediaSoapClient(_Username, _Password)

            Dim results As SendMessagesResultType = proxy.SendMessage(fromNumber, mobileNumber, message, CUInt(_MessageMediaId))

            Dim datErr As String = ""

            ' Collects every provider error as "code : content" lines. An empty result means
            ' success, so the caller gets either the GUID or this error text.
            If results.errors IsNot Nothing Then
                For Each err As MessageErrorType In results.errors
                    datErr &= err.code.ToString() + " : " + err.content + Environment.NewLine
                Next
            End If


            If datErr = "" Then

                Return _UserInfo

            End If

            Return "Errors occurred during message sending: " + datErr

        End Function

        ''' <summary>
        ''' The contact whose SMSMsgID matches supplies the uid to look for; with several matches
        ''' the last one wins, and with none the uid stays 0. Only the first 100 pending reports are
        ''' fetched. The last matching report sets the status, and only Delivered receipts are
        ''' confirmed back to the provider.
        ''' </summary>
        Public Function QueryMsgResult(smsMsgID As String) As String Implements ISMSInfo.QueryMsgResult

            Dim proxy As MessageMediaSoapClient = New MessageMediaSoapClient(_Username, _Password)

            Dim retVal As String = "Unknown"

            Dim searchItem As Integer = 0

            Dim uow As New UnitOfWork(XpoDefault.DataLayer)

            For Each contact As TaldaRo.Contacts In New XPCollection(Of TaldaRo.Contacts)(uow, TaldaRo.Contacts.Fields.SMSMsgID = smsMsgID)

                searchItem = contact.MessageMediaId

            Next

            Dim results As CheckReportsResultType = proxy.CheckReports(100)

            If results.reports IsNot Nothing Then

                Dim receiptIds As New List(Of UInt32)
                For Each rpt As ReportType In results.reports

                    If rpt.uid = CUInt(searchItem) Then

                        If rpt.status = DeliveryStatusType.Delivered Then

                            retVal = "Delivered"
                            receiptIds.Add(rpt.receiptId)

                        ElseIf rpt.status = DeliveryStatusType.Expired Then

                            retVal = "Expired"

                        ElseIf rpt.status = DeliveryStatusType.Failed Then

                            retVal = "Failed"

                        Else

                            retVal = "Unknown"

                        End If

                    End If

                Next

                If receiptIds.Count > 0 Then

                    proxy.ConfirmReports(receiptIds)

                End If

            End If

            Return retVal

        End Function

        ''' <summary>
        ''' Only MESSAGEMEDIA contacts with a positive id are indexed. Two such contacts sharing an
        ''' id make Dictionary.Add throw. A reply is listed only if its uid matches an indexed
        ''' contact, and up to 100 replies are checked per call.
        ''' </summary>
        Public Function QuerySMSReplies() As String Implements ISMSInfo.QuerySMSReplies

            _receiptLookup = New Dictionary(Of String, UInt32)()

            Dim replyLookup As New Dictionary(Of UInt32, String)()

            Dim uow As New UnitOfWork(XpoDefault.DataLayer)

            For Each contact As TaldaRo.Contacts In New XPCollection(Of TaldaRo.Contacts)(uow, TaldaRo.Contacts.Fields.SMSProvider = "MESSAGEMEDIA")

                If contact.MessageMediaId > 0 Then

                    replyLookup.Add(CUInt(contact.MessageMediaId), contact.SMSMsgID)

                End If

            Next

            Dim retVal As String = ""

            Dim proxy As MessageMediaSoapClient = New MessageMediaSoapClient(_Username, _Password)
            Dim replyResults As CheckRepliesResultType = proxy.CheckReplies(100)

            If replyResults.replies Is Nothing Then

                retVal = "No replies"

            Else
                If replyResults.replies.Length = 0 Then

                    retVal = "No replies"

                Else

                    For Each reply As ReplyType In replyResults.replies

                        If replyLookup.ContainsKey(reply.uid) Then

                            Dim smsReference As String = replyLookup(reply.uid)

                            retVal += String.Format("SMS reference: {0} Reply: {1} Received date/time: {2}" & vbCrLf, smsReference, reply.content, reply.received)

                            ' A later reply for the same reference keeps the first receipt id, so
                            ' only that receipt can be confirmed by SetReplyCollected.
                            If Not _receiptLookup.ContainsKey(smsReference) Then

                                _receiptLookup.Add(smsReference, reply.receiptId)

                            End If

                        End If

                    Next

                End If

            End If

            Return retVal

        End Function

        ''' <summary>
        ''' Confirms the one stored receipt for this reference with the provider; an unknown
        ''' reference does nothing.
        ''' </summary>
        Public Sub SetReplyCollected(smsMsgID As String) Implements ISMSInfo.SetReplyCollected

            If _receiptLookup.ContainsKey(smsMsgID) Then

                Dim proxy As MessageMediaSoapClient = New MessageMediaSoapClient(_Username, _Password)
                Dim lst As New List(Of UInt32)()

                lst.Add(_receiptLookup(smsMsgID))

                proxy.ConfirmReplies(lst)

            End If

        End Sub

    End Class

End Namespace
