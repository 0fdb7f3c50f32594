' Sends SMS reminders through one of several provider objects and records each sent message as a
' client contact. The settings-based constructor picks the provider name and credentials,
' preferring the global values and falling back to the reminder settings, then builds the matching
' provider object. Balance, send, result, reply and user-info calls all pass through that object.
' SendMessage normalises the number, sends, keeps the returned id and body, and then writes the
' contact record, so GetMobilePhone or a caller supplies the number first.
Imports DevExpress.Xpo
Imports DevExpress.Data.Filtering

Namespace GarnoTor
Public Class uSMS
    Implements ISMS

    ''' <summary>
    ''' Provider object that every query and send goes through; it stays Nothing when the provider
    ''' name matches no case or the parameterless constructor is used.
    ''' </summary>
    Private ReadOnly SMS As ISMSInfo
    ''' <summary>
    ''' Provider name used to pick the provider object; it is also stored on each contact record.
    ''' </summary>
    Private ReadOnly _SMSProvider As String
    Private ReadOnly _SMSHelper As TaldaRo.AutoReminderSettings

#Region "properties API"

    Public Property ClientGUID As Guid Implements ISMS.ClientGUID
    Public Property MessageBody As String Implements ISMS.MessageBody
    Public Property Username As String Implements ISMS.Username
    Public Property Password As String Implements ISMS.Password
    Public Property APIID As String Implements ISMS.APIID
    Public Property MessageID As String Implements ISMS.MessageID
    Public Property Sendername As String Implements ISMS.Sendername

#End Region

    Sub New(ByVal smsHelper As TaldaRo.AutoReminderSettings)
        _SMSHelper = smsHelper

        ' The global provider name wins; the saved setting is used only when the global is empty,
        ' and "SMSGLOBAL" applies when both are empty.
        If Main.SMSPROVIDER = "" Then
            If String.IsNullOrEmpty(_SMSHelper.SMSProvider) Then
                _SMSProvider = "SMSGLOBAL"
            Else
                _SMSProvider = _SMSHelper.SMSProvider
            End If
        Else
            _SMSProvider = Main.SMSPROVIDER
        End If
        ' Credentials follow the same precedence: a non-empty global overrides the reminder
        ' settings.
        If SMSUSERNAME = "" Then
            Username = _SMSHelper.AutoReminderSMSAccount
        Else
            Username = SMSUSERNAME
        End If
        If SMSPASSWORD = "" Then
            Password = _SMSHelper.AutoReminderSMSPassword
        Else
            Password = SMSPASSWORD
        End If

        ' Only these names select a provider object: the settings window saves SMS Central and
        ' SMS Global under the names of its list.
        Select Case _SMSProvider
            ' Username and Password are already assigned here, so the provider objects built with
            ' Me see them if they read them.
            Case "SMSCENTRAL", SMSProviders.Central
                SMS = New SMSInfoSMSCentral(Me)
            Case "SMSGLOBAL", SMSProviders.Auspost
                SMS = New SMSInfoSMSGlobal(Me)
            Case "MESSAGEMEDIA"
                SMS = New SMSInfoMessageMedia(Me)
            Case Else
                Return
        End Select
    End Sub

    ''' <summary>
    ''' Leaves SMS and _SMSProvider unset, so only the plain properties are usable on an instance
    ''' built this way.
    ''' </summary>
    Public Sub New()
    End Sub

    Public Function GetSMSBalance() As String Implements ISMS.GetSMSBalance
        Dim Balance As String
        Balance = SMS.QueryBalance()
        logCommand("Balance is $" & Balance, True)
        Return Balance
    End Function

    ''' <summary>
    ''' Relies on MessageBody and MessageID from the latest SendMessage, and on the provider
    ''' object's Userinfo and MessageMediaId.
    ''' </summary>
    Public Sub AddToContactHistory(ByVal ReminderToSend As TaldaRo.RemindersToSend) Implements ISMS.AddToContactHistory
        Using uow As UnitOfWork = New UnitOfWork(XpoDefault.DataLayer)
            Dim ContactSMS = New TaldaRo.Contacts(uow)
            ContactSMS.MessageDetail = MessageBody
            ContactSMS.ContactDate = System.DateTime.Today
            ContactSMS.ContactTime = System.DateTime.Now
            ContactSMS.ContactTypeID = ContactType.SMS
            ContactSMS.AddedByUserID = -1 'indicates autoSMS to user
            ' The client is loaded through the same unit of work, so the new contact and its
            ' client are committed together.
            ContactSMS.Client = uow.GetObjectByKey(Of TaldaRo.Client)(ReminderToSend.ClientGUID)

            ContactSMS.SMSSessionID = SMS.Userinfo
            ContactSMS.SMSMsgID = MessageID
            ContactSMS.SMSResult = SMSResultCode.Unknown
            ' A reminder without an appointment carries DateTime.MinValue; the appointment date is
            ' then left unset.
            If Not System.DateTime.MinValue.Equals(ReminderToSend.AppointmentStartTime) Then
                ContactSMS.ReminderAppointmentDate = ReminderToSend.AppointmentStartTime
            End If

            ContactSMS.SMSProvider = _SMSProvider.ToString
            ContactSMS.MessageMediaId = SMS.MessageMediaId

            uow.CommitChanges()
        End Using
    End Sub

    'Add mobile phone number to message. Take PhoneNo marked as Primary
    Public Function GetMobilePhone(ByVal _ClientGUID As Guid) As String Implements ISMS.GetMobilePhone
        ' Also stores the GUID in ClientGUID, which the closing log line reads.
        ClientGUID = _ClientGUID
        logCommand("getting mobile no for panel member " & _ClientGUID.ToString, True)
        Using uow As UnitOfWork = New UnitOfWork(XpoDefault.DataLayer)
            Dim cClientPhoneCriteria = CriteriaOperator.Parse(String.Format("Client.ClientGUID = '{0}'", _ClientGUID))
            Dim ClientPhones = New XPCollection(Of TaldaRo.Phone)(uow, cClientPhoneCriteria)
            Using uow2 As UnitOfWork = New UnitOfWork(XpoDefault.DataLayer)
                ' Phone types are read once into a separate unit of work and checked against each
                ' phone's type GUID.
                Dim PhoneTypes = New XPCollection(Of TaldaRo.PhoneType)(uow2)

                ' First pass: only a phone flagged primary whose type is a mobile type is
                ' accepted, and the first such phone is returned.
                For Each row As TaldaRo.Phone In ClientPhones
                    If row.PrimaryPhone Then ' look for Primary Phone only
                        logCommand("   primary phone:" & row.PhoneNo, True)
                        For Each ptype As TaldaRo.PhoneType In PhoneTypes
                            If ptype.IsMobilePhoneType Then
                                If row.PhoneTypeGUID.Equals(ptype.PhoneTypeGUID) Then
                                    Dim MobileNo As String = GetMobileNo(row) 'add country code here
                                    logCommand("   primary number:" & MobileNo, True)
                                    Return MobileNo
                                End If
                            End If
                        Next
                    End If
                Next

                ' Second pass, reached when no primary mobile exists: the first phone of any
                ' mobile type, in collection order, is returned.
                For Each row As TaldaRo.Phone In ClientPhones ' look for any mobile number
                    For Each ptype As TaldaRo.PhoneType In PhoneTypes
                        logCommand("   not primary phone:" & row.PhoneNo, True)
                        If ptype.IsMobilePhoneType Then
                            If row.PhoneTypeGUID.Equals(ptype.PhoneTypeGUID) Then
                                Dim MobileNo As String = GetMobileNo(row) 'add country code here
                                logCommand("   primary number:" & MobileNo, True)
                                Return MobileNo
                            End If
                        End If
                    Next
                Next
            End Using
        End Using
        ' An empty string signals that the client has no mobile number.
        logCommand("No mobile phone listed for panel member " & ClientGUID.ToString & ", message not sent.", True)
        Return String.Empty
    End Function

    Public Function CheckBalance() As Boolean Implements ISMS.CheckBalance
        Return SMS.SufficientBalance()
    End Function

    Public Function SendMessage(ByVal Message As String, ByVal MobileNumber As String, ByVal HeaderFrom As String, ByVal ReminderToSend As TaldaRo.RemindersToSend, Optional TestMessage As Boolean = False,
                                Optional ReplyOption As Integer = -1) As String Implements ISMS.SendMessage
        SMS.smsFROM = HeaderFrom
        MessageBody = Message

        ' Example: "(0412) 345-678" becomes "0412345678", then "412345678"; if the
        ' PhoneCountryCode option holds 61, it is sent as "61412345678".
        MobileNumber = Replace(MobileNumber, " ", "")
        MobileNumber = Replace(MobileNumber, "-", "")
        MobileNumber = Replace(MobileNumber, "(", "")
        MobileNumber = Replace(MobileNumber, ")", "")

        ' Up to two leading zeros are removed, so "00412345678" also becomes "412345678".
        If MobileNumber.StartsWith("0") Then MobileNumber = Mid(MobileNumber, 2)
        If MobileNumber.StartsWith("0") Then MobileNumber = Mid(MobileNumber, 2)

        Dim CountryCode As String = getDBOptionValue("PhoneCountryCode", "")
        ' The prefix is added only when the number does not already begin with the code, so a
        ' number that already carries it is not doubled.
        If Not MobileNumber.StartsWith(CountryCode) Then
            MobileNumber = CountryCode & MobileNumber
        End If

        Try
            logCommand("Send to " & MobileNumber, True)

            MessageID = SMS.SendMsg(Message, MobileNumber, HeaderFrom, ReplyOption)
        Catch ex As Exception
            logCommand("Error", False, String.Format("Error sending SMS to {0}: {1}", MobileNumber, ex.Message))
            Return "ERROR: " & ex.Message
        End Try

        ' History is written only for real sends whose returned id does not begin with "0"; test
        ' messages are never recorded.
        If Not TestMessage AndAlso Not MessageID.StartsWith("0") Then
            logCommand("Added reminder to Client History" & MobileNumber, True)
            AddToContactHistory(ReminderToSend)
        End If

        Return MessageID
    End Function

    Public Function GetMsgResult(ByVal SMSMsgID As String) As SMSResultCode Implements ISMS.GetMsgResult
        Dim ResultCode As Integer
        Dim result As String
        result = SMS.QueryMsgResult(SMSMsgID)
        Select Case _SMSProvider
            Case 0
                ResultCode = CInt(result)
            Case 1
                If Right(result, 3) = "0" Then
                    ResultCode = 0
                Else
                    ResultCode = CInt(Right(result, 3))
                End If
        End Select
        Return CType(ResultCode, SMSResultCode)
    End Function

    Public Function GetSMSReplies() As String
        Return SMS.QuerySMSReplies()
    End Function

    Public ReadOnly Property UserInfo() As String Implements ISMS.UserInfo
        Get
            Return SMS.Userinfo
        End Get
    End Property

    Public Sub SetReplyCollected(ByVal MessageID As String)
        SMS.SetReplyCollected(MessageID)
    End Sub

    ''' <summary>
    ''' Unlike SendMessage, this removes just one leading zero, does not strip parentheses, and
    ''' takes the prefix from COUNTRYCODE rather than the database option.
    ''' </summary>
    Private Shared Function GetMobileNo(ByVal PhoneRow As TaldaRo.Phone) As String

        Dim PhoneNo As String = PhoneRow.PhoneNo
        PhoneNo = Replace(PhoneNo, " ", "")
        PhoneNo = Replace(PhoneNo, "-", "")
        If PhoneNo.StartsWith("0") Then
            PhoneNo = Mid(PhoneNo, 2)
        End If
        If Not PhoneNo.StartsWith(CStr(COUNTRYCODE)) Then
            PhoneNo = CStr(COUNTRYCODE) & PhoneNo  'add country code here
        End If

        Return PhoneNo
    End Function


    End Class
End Namespace
