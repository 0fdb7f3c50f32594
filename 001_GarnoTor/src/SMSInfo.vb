Imports System.Net
Imports System.IO
Imports System.Xml

Namespace GarnoTor

''' <summary>
''' Implements ISMSInfo over the gateway's HTTP API. Every operation builds a GET URL with the
''' credentials copied in the constructor and passes it through RequestForResponse, which turns the
''' reply body into a plain string.
''' </summary>
Public Class SMSInfoSMSGlobal
    Implements ISMSInfo

    ''' <summary>
    ''' Copies the credentials from the supplied ISMS. _Password and _Username are the backing
    ''' fields of the Password and Username auto-properties, so later requests read these values.
    ''' </summary>
    Sub New(ByVal SMS As ISMS)
        MyBase.New()
        Me.MessageMediaId = 0
        Me.Userinfo = String.Empty

        _Password = SMS.Password
        _Username = SMS.Username
    End Sub

    ''' <summary>
    ''' Leaves Userinfo as Nothing, unlike the public constructor. The credentials also stay unset.
    ''' </summary>
    Private Sub New()
        MyBase.New()
        Me.MessageMediaId = 0
    End Sub

    ''' <summary>
    ''' Sends a GET request and returns the body as text. It narrows a success reply to its message
    ''' id, and an "ERR: 304" reply to its last colon-separated value. Any exception is caught and
    ''' returned as "ERROR: " plus its message, so callers get a string and never an exception from
    ''' here.
    ''' </summary>
    Private Shared Function RequestForResponse(ByVal url As Uri) As String
        ' Use the URL to create a GET request. 
        Dim request As WebRequest = WebRequest.Create(url)
        Try
            ' Get the response. 
            Dim response As WebResponse = request.GetResponse()
            request = Nothing
            ' Get the stream containing content returned by the server. 
            Dim dataStream As Stream = response.GetResponseStream()
            ' Open the stream using a StreamReader for easy access. 
            Dim reader As New StreamReader(dataStream, System.Text.Encoding.UTF8)
            ' Read the content
            Dim responseFromServer As String = reader.ReadToEnd()
            ' Closing the response frees its connection; the few a host allows are otherwise used up.
            response.Close()

            'look only for the the first sms id
            'There must be only on id for the sms sent
            If responseFromServer.Contains("OK:") Then


                ' IndexOf is 0-based and Mid is 1-based, so adding 5 gives the 1-based start of
                ' the id. For "OK: 0; ID: 123 X", "ID: " is at 7 and ind is 12. The next space is
                ' at 14, so index is 15, and Mid(s, 12, 3) gives "123".
                Dim ind As Integer = responseFromServer.IndexOf("ID: ") + 5
                ' If no space follows the id, IndexOf returns -1 and the length passed to Mid
                ' becomes negative. Mid then throws, and the catch block returns an "ERROR: "
                ' string.
                Dim index As Integer = responseFromServer.IndexOf(" ", ind) + 1

                responseFromServer = Mid(responseFromServer, ind, (index - ind))

            End If

            If responseFromServer.StartsWith("ERR: 304") Then

                ' Takes the last space-separated token and then the text after its last colon. For
                ' example, "ERR: 304 x:abc" yields "abc".
                Dim errorArray As String() = responseFromServer.Split(" "c)
                Dim arrayIndex As Integer = errorArray.Length - 1

                Dim smstrx As String = errorArray(arrayIndex)

                Dim getresp As String() = smstrx.Split(":"c)
                arrayIndex = getresp.Length - 1

                responseFromServer = getresp(arrayIndex)

            End If

            Return responseFromServer
        Catch ex As Exception
            request = Nothing
            Return "ERROR: " & ex.Message
        End Try
    End Function

    ''' <summary>
    ''' Asks the gateway to delete the collected message. The reply is discarded, and failures are
    ''' absorbed by RequestForResponse.
    ''' </summary>
    Public Sub SetReplyCollected(ByVal MessageID As String) Implements ISMSInfo.SetReplyCollected
        Dim Url As New Uri(String.Format("http://www.smsglobal.co.za/http-api.php?action=deletemessage&messageid={0}&username={1}", MessageID, _Username))
        RequestForResponse(Url)
    End Sub

    Public Function SufficientBalance() As Boolean Implements ISMSInfo.SufficientBalance
        Try
            ' A failed query returns "ERROR: ...", which CDbl cannot convert, so the catch yields
            ' False. A balance of exactly 0 also yields False.
            If CDbl(QueryBalance()) > 0.0 Then
                Return True
            Else
                Return False
            End If
        Catch
            Return False
        End Try
    End Function


    Public Function QueryBalance() As String Implements ISMSInfo.QueryBalance
        Main.logCommand("QueryBalance", True, "")
        ' The country parameter always resolves to "ZA", because GetSMSCountry returns that value
        ' on every path.
        Dim bal As String = RequestForResponse(New Uri(String.Format("http://www.smsglobal.co.za/http-api.php?{0}", String.Format("action=getbalance&username={0}&password={1}&country={2}", _Username, _Password, GetSMSCountry(CStr(Main.COUNTRYCODE))))))
        Main.logCommand("QueryBalance: " & bal, True, "")
        Return bal
    End Function

    Public Shared Function GetSMSCountry(ByVal CountryCode As String) As String
        If String.IsNullOrEmpty(CountryCode) Then
            Return "ZA"
        Else
            ' Every branch, including Case Else, returns "ZA", so the value of CountryCode never
            ' changes the result.
            Select Case CountryCode
                Case ""
                    Return "ZA"
                Case "+27"
                    Return "ZA"
                Case Else
                    Return "ZA"
            End Select
        End If
    End Function

    Public Function QueryMsgResult(ByVal sMSMsgID As String) As String Implements ISMSInfo.QueryMsgResult
        ' GetReturnCode compares the whole reply text, so only a body that is exactly one of its
        ' known keywords maps to SENT or RESEND.
        Dim Rslt = RequestForResponse(New Uri(String.Format("http://www.smsglobal.co.za/http-api.php?action=enquiry&username={0}&password={1}&messageid={2}", _Username, _Password, sMSMsgID)))
        Return GetReturnCode(Rslt)
    End Function

    Public Function QuerySMSReplies() As String Implements ISMSInfo.QuerySMSReplies
        Dim url As New Uri(String.Format("http://www.smsglobal.co.za/http-api.php?action=readnewmessages&username={0}", _Username))
        Main.logCommand(url.ToString(), True, "")
        Dim Rslt As String = RequestForResponse(url)
        Main.logCommand("QuerySMSReplies: ", True, Rslt)
        Return Rslt
    End Function


    Private Shared Function GetReturnCode(ByVal rslt As String) As String

        ' Matching is case-insensitive through ToUpper. Any other text, including "ERROR: ..."
        ' strings from RequestForResponse, becomes "Failed -".
        Select Case rslt.ToUpper()
            Case "OK"
                Return "SENT"
            Case "QUEUED"
                Return "RESEND"
            Case "MAXSEND"
                Return "RESEND"
            Case "FROMERR"
                Return "RESEND"
            Case "NO_ACTIVE_SHORTS"
                Return "RESEND"
            Case Else
                Return "Failed -"
        End Select

    End Function


    Public Function SendMsg(ByVal message As String, ByVal mobileNumber As String, ByVal fromNumber As String, Optional ByVal replyOption As Integer = -1) As String Implements ISMSInfo.SendMsg
        ' A fresh GUID per send is stored in Userinfo, so the property always reflects the most
        ' recent message.
        _UserInfo = System.Guid.NewGuid.ToString()
        Dim usrInfo As String = String.Format("http://www.smsglobal.co.za/http-api.php?action=replyenquiry&username={0}&messageid={1}", _Username, _UserInfo)
        Main.logCommand("SMS Number: " & mobileNumber, True, "")
        Dim requestUrl As Uri
        Dim url As Uri

        ' Only the message text is percent-escaped. The mobile and from numbers are inserted as
        ' given.
        Dim escapedMessage As String = Uri.EscapeDataString(message)

        ' With 1, no userinfo is sent. With 3, userinfo is the escaped reply-enquiry URL built
        ' above. Any other value, including the default -1, sends the bare GUID.
        Select Case replyOption

            Case 1 'No Reply
                url = New Uri(String.Format("http://www.smsglobal.co.za/http-api.php?{0}", String.Format("action=sendsms&username={0}&password={1}&to={2}&text={3}&from={4}&maxsplit=1", _Username, _Password, mobileNumber, escapedMessage, fromNumber)))
            Case 3
                url = New Uri(String.Format("http://www.smsglobal.co.za/http-api.php?{0}", String.Format("action=sendsms&username={0}&password={1}&userinfo={2}&to={3}&text={4}&from={5}&maxsplit=1", _Username, _Password, Uri.EscapeDataString(usrInfo), mobileNumber, escapedMessage, fromNumber)))
            Case Else
                url = New Uri(String.Format("http://www.smsglobal.co.za/http-api.php?{0}", String.Format("action=sendsms&username={0}&password={1}&userinfo={2}&to={3}&text={4}&from={5}&maxsplit=1", _Username, _Password, _UserInfo, mobileNumber, escapedMessage, fromNumber)))
        End Select

        ' GetLeftPart(Path) keeps only the scheme, host and path, so the query string with the
        ' username and password stays out of the log.
        Main.logCommand("SMS request URL: " & url.GetLeftPart(UriPartial.Path), True, "")

        requestUrl = url
        Dim Rslt = RequestForResponse(requestUrl)

        Main.logCommand("SMS send response: " & Rslt, True, "")

        ' Returns the output of RequestForResponse unchanged: the extracted id, the text after
        ' "ERR: 304", another raw reply, or an "ERROR: " string.
        Return Rslt
    End Function

    Public Property smsFROM As String Implements ISMSInfo.smsFROM
    Public Property Userinfo As String Implements ISMSInfo.Userinfo
    Public Property MessageMediaId As Integer Implements ISMSInfo.MessageMediaId


    Public Property Username As String Implements ISMSInfo.Username
    Public Property APIID As String Implements ISMSInfo.APIID
    Public Property Password As String Implements ISMSInfo.Password

End Class

'''Creates The SMSCentral SMS protocol
Public Class SMSInfoSMSCentral
    Implements ISMSInfo

    ''' <summary>
    ''' Same credential copy as SMSInfoSMSGlobal. SendMsg reads these values back through the
    ''' Username and Password properties.
    ''' </summary>
    Public Sub New(ByVal SMS As ISMS)
        MyBase.New()
        Me.MessageMediaId = 0
        Me.Userinfo = String.Empty
        _Password = SMS.Password
        _Username = SMS.Username
    End Sub
    Private Sub New()
        MyBase.New()
        Me.MessageMediaId = 0
    End Sub

    Public Property APIID As String Implements ISMSInfo.APIID
    Public Property Password As String Implements ISMSInfo.Password


    Public Function QueryBalance() As String Implements ISMSInfo.QueryBalance
        ' For credit accounts, no request is made. SufficientBalance cannot convert this text to
        ' Double, so it returns False.
        If Main.ISCREDITACCOUNT Then
            Return "Out Of Credit"
        End If

        Main.logCommand("QueryBalance", True, "")
        Dim url As Uri = New Uri(String.Format("http://www.smsglobal.co.za/http-api.php?{0}", String.Format("action=getbalance&username={0}&password={1}", _Username, _Password)))

        Dim Rslt As String = RequestForResponse(url)

        Dim xml_doc As New XmlDocument
        ' The reply is parsed as XML before either tag is checked, so a non-XML body throws
        ' XmlException out of this method.
        xml_doc.LoadXml(Rslt)

        ' Returns the first availablecredits value, or else the first availableunits value. If
        ' neither tag appears, the raw XML string is returned.
        If Rslt.Contains("availablecredits") Then
            Rslt = xml_doc.GetElementsByTagName("availablecredits")(0).InnerText

        ElseIf Rslt.Contains("availableunits") Then
            Rslt = xml_doc.GetElementsByTagName("availableunits")(0).InnerText
        End If
        Main.logCommand("QueryBalance: " & Rslt, True, "")
        Return Rslt
    End Function

    Public Function QueryMsgResult(ByVal sMSMsgID As String) As String Implements ISMSInfo.QueryMsgResult
        Dim url As Uri = New Uri(String.Format("http://www.smsglobal.co.za/http-api.php?action=enquiry&username={0}&password={1}&messageid={2}", _Username, _Password, sMSMsgID))
        Dim Rslt As String = RequestForResponse(url)
        Rslt = GetReturnCode(Rslt)
        Return Rslt
    End Function

    Public Function QuerySMSReplies() As String Implements ISMSInfo.QuerySMSReplies
        Dim url As Uri = New Uri(String.Format("http://www.smsglobal.co.za/http-api.php?action=rcvdsms&username={0}", _Username))

        Main.logCommand(url.ToString(), True, "")
        Dim Rslt As String = RequestForResponse(url)
        Main.logCommand("QuerySMSReplies: ", True, Rslt)

        Return Rslt
    End Function

    Public Function SendMsg(ByVal message As String, ByVal mobileNumber As String, ByVal fromNumber As String, Optional ByVal replyOption As Integer = -1) As String Implements ISMSInfo.SendMsg
        _UserInfo = System.Guid.NewGuid.ToString()
        Dim usrInfo As String = String.Format("http://www.smsglobal.co.za/http-api.php?action=replyenquiry&username={0}&messageid={1}", _Username, _UserInfo)
        Dim reply As String
        Dim requestUrl As Uri
        ' The default -1 sends the caller's from number as sender. Any other replyOption sends
        ' "***" instead.
        If replyOption = -1 Then
            reply = fromNumber
        Else
            reply = "***"
        End If

        Dim escapedMessage As String = Uri.EscapeDataString(message)

        Main.logCommand("SMS Number: " & mobileNumber, True, "")
        ' The placeholders are listed out of order in the format string. Values are indexed by
        ' position in the array: {0} Username, {1} Password, {2} escaped reply URL, {3} number,
        ' {4} text, {5} sender.
        requestUrl = New Uri(String.Format("http://www.smsglobal.co.za/http-api.php?{0}", String.Format("action=sendsms&username={0}&password={1}" &
                                      "&from={5}&to={3}&text={4}&userinfo={2}&maxsplit=2", {Username, Password, Uri.EscapeDataString(usrInfo), mobileNumber, escapedMessage, reply})))

        Main.logCommand("SMS request URL: " & requestUrl.GetLeftPart(UriPartial.Path), True, "")
        If (IsNothing(requestUrl)) Then Return ""

        Dim Rslt As String = RequestForResponse(requestUrl)

        ' A reply equal to the all-zero GUID text counts as success. The locally generated GUID in
        ' _UserInfo is then returned as the message id for later QueryMsgResult calls.
        If Rslt.Equals(Guid.Empty.ToString()) Then
            Main.logCommand("SMS send response: " & _UserInfo, True, "")
            Return _UserInfo
        Else
            Main.logCommand("SMS send raw response: " & Rslt, True, "")
            ' Any other reply is returned with a "Failed - " prefix, so callers can test the start
            ' of the string.
            Return "Failed - " & Rslt
        End If

    End Function

    Public Property smsFROM As String Implements ISMSInfo.smsFROM

    Public Function SufficientBalance() As Boolean Implements ISMSInfo.SufficientBalance
        Try
            ' An XML parse error, a non-numeric balance, or the "Out Of Credit" text all land in
            ' the catch and yield False.
            If CType(QueryBalance(), Double) > 0.0 Then
                Return True
            Else
                Return False
            End If
        Catch
            Return False
        End Try
    End Function

    Public Property Userinfo As String Implements ISMSInfo.Userinfo
    Public Property MessageMediaId As Integer Implements ISMSInfo.MessageMediaId
    Public Property Username As String Implements ISMSInfo.Username

    ''' <summary>
    ''' Unlike the shared version in SMSInfoSMSGlobal, this one only catches WebExceptions that
    ''' carry a response. Their error body is returned as if it were a normal reply. Other failures,
    ''' such as an unreachable host, propagate to the caller.
    ''' </summary>
    Private Function RequestForResponse(ByVal url As Uri) As String
        ' Use the URL to create a GET request.
        Dim request As HttpWebRequest = DirectCast(WebRequest.Create(url), HttpWebRequest)

        request.Method = "GET"
        ' Marks the GET as having no request body.
        request.ContentLength = 0

        Try

            ' Using disposes the response, which frees its connection even when Return exits the
            ' block early.
            Using response As HttpWebResponse = DirectCast(request.GetResponse, HttpWebResponse)
                Dim rslt As String = New StreamReader(response.GetResponseStream()).ReadToEnd
                Main.logCommand("Response: " & rslt, True, "")
                Return rslt
            End Using

        Catch ex As WebException When ex.Response IsNot Nothing
            Using response As Stream = ex.Response.GetResponseStream()
                Dim rslt As String = New StreamReader(response).ReadToEnd
                Main.logCommand("Response: " & rslt, True, "")
                Return rslt
            End Using

        End Try

    End Function

    Private Function GetReturnCode(ByVal rslt As String) As String

        Dim xml_doc As New XmlDocument
        xml_doc.LoadXml(rslt)
        ' Each outcome element overwrites status, so the last one decides the result. With no
        ' outcome elements the method returns "". Every value except OK maps to RESEND, so a send
        ' is only ever reported as SENT or to be retried.
        Dim outcomes As XmlNodeList = xml_doc.GetElementsByTagName("outcome")
        Dim status As String = ""
        For Each node As XmlNode In outcomes

            Select Case node.InnerText.ToUpper()
                Case "OK"
                    status = "SENT"
                Case "QUEUED"
                    status = "RESEND"
                Case "MAXSEND"
                    status = "RESEND"
                Case "FROMERR"
                    status = "RESEND"
                Case "TOERR"
                    status = "RESEND"
                Case Else
                    status = "RESEND"
            End Select
        Next

        Return status

    End Function

    Public Sub SetReplyCollected(ByVal MessageID As String) Implements ISMSInfo.SetReplyCollected
        ' The result is ignored. A WebException without a response still propagates from
        ' RequestForResponse.
        Dim url As Uri = New Uri(String.Format("http://www.smsglobal.co.za/http-api.php?action=setreplycollected&messageid={0}&username={1}", MessageID, _Username))
        RequestForResponse(url)
    End Sub

End Class

End Namespace
