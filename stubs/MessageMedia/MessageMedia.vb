' Stand-in for the MessageMedia SOAP API client (MessageMedia.Api), a web service that can't be
' reached here. Everything is kept as text files of "key=value" lines under the folder named by the
' environment variable MESSAGEMEDIA_DIR, else "MessageMedia" under the user's application data:
'   sent\<n>.txt     each message sent: user, from, to, uid, sent, then content (to the end of the file)
'   replies\*.txt    a reply waiting: uid (of the message replied to), received (optional), content
'   reports\*.txt    a delivery report waiting: uid, status (Pending, Delivered, Failed or Expired)
' A waiting file is numbered <receiptId>.txt when first read, and is returned by CheckReplies or
' CheckReports until ConfirmReplies or ConfirmReports moves it into a "confirmed" folder beside it.
' Only the members the program calls.
Imports System.IO

Namespace MessageMedia.Api

    Public Class MessageMediaSoapClient
        Private ReadOnly _userId As String

        Public Sub New(userId As String, password As String)
            _userId = userId
        End Sub

        Private Shared Function Folder(name As String) As String
            Dim dir As String = Environment.GetEnvironmentVariable("MESSAGEMEDIA_DIR")
            If String.IsNullOrEmpty(dir) Then dir = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "MessageMedia")
            dir = Path.Combine(dir, name)
            Directory.CreateDirectory(Path.Combine(dir, "confirmed"))
            Return dir
        End Function

        Public Function SendMessage(from As String, recipient As String, content As String, uid As UInteger) As SendMessagesResultType
            Dim result As New SendMessagesResultType()
            Dim number As String = If(recipient, "").TrimStart("+"c)
            If number.Length = 0 OrElse Not number.All(AddressOf Char.IsDigit) Then
                result.errors = {New MessageErrorType With {.code = "InvalidRecipient", .content = "Invalid recipient: " & recipient}}
                Return result
            End If
            Dim dir As String = Folder("sent")
            File.WriteAllText(Path.Combine(dir, NextNumber(dir) & ".txt"), String.Format("user={0}{5}from={1}{5}to={2}{5}uid={3}{5}sent={4:yyyy-MM-dd HH:mm:ss}{5}content=", _userId, from, number, uid, DateTime.Now, vbLf) & content)
            Return result
        End Function

        Public Function CheckReplies(maximumReplies As Integer) As CheckRepliesResultType
            Return New CheckRepliesResultType With {.replies = Waiting("replies", maximumReplies).Select(Function(w) New ReplyType With {
                .receiptId = w.Item1, .uid = CUInt(w.Item2("uid")), .content = w.Item2("content"),
                .received = If(w.Item2.ContainsKey("received"), CDate(w.Item2("received")), w.Item3)}).ToArray()}
        End Function

        Public Sub ConfirmReplies(receiptIds As List(Of UInteger))
            Confirm("replies", receiptIds)
        End Sub

        Public Function CheckReports(maximumReports As Integer) As CheckReportsResultType
            Return New CheckReportsResultType With {.reports = Waiting("reports", maximumReports).Select(Function(w) New ReportType With {
                .receiptId = w.Item1, .uid = CUInt(w.Item2("uid")),
                .status = [Enum].Parse(GetType(DeliveryStatusType), w.Item2("status"), True)}).ToArray()}
        End Function

        Public Sub ConfirmReports(receiptIds As List(Of UInteger))
            Confirm("reports", receiptIds)
        End Sub

        ''' <summary>The unconfirmed files of a folder as (receipt id, fields, file time), oldest receipt first.</summary>
        Private Shared Function Waiting(name As String, maximum As Integer) As List(Of Tuple(Of UInteger, Dictionary(Of String, String), DateTime))
            Dim dir As String = Folder(name)
            Dim found As New List(Of Tuple(Of UInteger, Dictionary(Of String, String), DateTime))
            For Each f As String In Directory.GetFiles(dir, "*.txt").OrderBy(Function(x) File.GetLastWriteTime(x))
                Dim id As UInteger
                If Not UInteger.TryParse(Path.GetFileNameWithoutExtension(f), id) Then
                    id = NextNumber(dir)
                    File.Move(f, Path.Combine(dir, id & ".txt"))
                    f = Path.Combine(dir, id & ".txt")
                End If
                found.Add(Tuple.Create(id, Fields(File.ReadAllText(f)), File.GetLastWriteTime(f)))
            Next
            Return found.OrderBy(Function(x) x.Item1).Take(maximum).ToList()
        End Function

        Private Shared Sub Confirm(name As String, receiptIds As List(Of UInteger))
            Dim dir As String = Folder(name)
            For Each id As UInteger In receiptIds
                Dim f As String = Path.Combine(dir, id & ".txt")
                If File.Exists(f) Then File.Move(f, Path.Combine(dir, "confirmed", id & ".txt"))
            Next
        End Sub

        ''' <summary>One more than the highest number used by a file of the folder or its confirmed folder.</summary>
        Private Shared Function NextNumber(dir As String) As UInteger
            Dim n As UInteger = 0
            For Each f As String In Directory.GetFiles(dir, "*.txt").Concat(Directory.GetFiles(Path.Combine(dir, "confirmed"), "*.txt"))
                Dim i As UInteger
                If UInteger.TryParse(Path.GetFileNameWithoutExtension(f), i) AndAlso i > n Then n = i
            Next
            Return n + 1UI
        End Function

        ''' <summary>"key=value" lines; the content key takes the rest of the text, line breaks included.</summary>
        Private Shared Function Fields(text As String) As Dictionary(Of String, String)
            Dim d As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
            Dim lines As String() = text.Replace(vbCrLf, vbLf).Split(vbLf(0))
            For i As Integer = 0 To lines.Length - 1
                Dim eq As Integer = lines(i).IndexOf("="c)
                If eq < 0 Then Continue For
                Dim key As String = lines(i).Substring(0, eq).Trim()
                If key.Equals("content", StringComparison.OrdinalIgnoreCase) Then
                    d(key) = String.Join(vbLf, lines.Skip(i)).Substring(eq + 1).TrimEnd(vbLf(0))
                    Exit For
                End If
                d(key) = lines(i).Substring(eq + 1).Trim()
            Next
            Return d
        End Function
    End Class

    Public Class SendMessagesResultType
        Public Property errors As MessageErrorType()
    End Class

    Public Class MessageErrorType
        Public Property code As String
        Public Property content As String
    End Class

    Public Class CheckRepliesResultType
        Public Property replies As ReplyType()
    End Class

    Public Class ReplyType
        Public Property receiptId As UInteger
        Public Property uid As UInteger
        Public Property content As String
        Public Property received As DateTime
    End Class

    Public Class CheckReportsResultType
        Public Property reports As ReportType()
    End Class

    Public Class ReportType
        Public Property receiptId As UInteger
        Public Property uid As UInteger
        Public Property status As DeliveryStatusType
    End Class

    Public Enum DeliveryStatusType
        Pending
        Delivered
        Failed
        Expired
    End Enum

End Namespace
