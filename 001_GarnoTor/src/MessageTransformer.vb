Imports GarnoTor.TaldaRo
Imports DevExpress.Xpo
Imports DevExpress.Data.Filtering

Namespace GarnoTor
Public Class MessageTransformer
    Public Shared Function ProcessReminderMessage(ByVal Message As String,
                                                  ByVal ReminderToSend As RemindersToSend,
                                                  ByVal UserFullName As String) As String
        ' The result starts as the raw message and is returned unchanged if the TemplateVariables
        ' table has no rows.
        Dim ProcessReminderMessageResult As String = Message
        Using sesh As New Session(XpoDefault.DataLayer)
            ' The location is looked up once, matching LocationID against the reminder's LabelID,
            ' and reused by every location token; if none matches it stays Nothing and those
            ' tokens become empty.
            Dim location As Locations = sesh.FindObject(Of Locations)(New BinaryOperator(Locations.Fields.LocationID.PropertyName, ReminderToSend.LabelID, BinaryOperatorType.Equal))
            ' Every TemplateVariables row is loaded, and each row's TemplateVariable text is the
            ' token searched for in the message.
            Using TemplateVariablesCollection As New XPCollection(Of TemplateVariables)(sesh)
                For Each TemplateVariable As TemplateVariables In TemplateVariablesCollection
                    Dim SearchFor As String = TemplateVariable.TemplateVariable
                    Dim ReplaceWith As String = String.Empty
                    ' Matching is exact; a token with no Case here keeps an empty ReplaceWith, so
                    ' its occurrences are deleted from the message.
                    Select Case SearchFor
                        Case "<CLIENTNAME>"
                            ReplaceWith = ReminderToSend.Client.ClientFirstLastName
                        Case "<RAPPTDATE>"
                            ' The pattern gives a two-digit day, an abbreviated month name and a
                            ' four-digit year.
                            ReplaceWith = Format(ReminderToSend.AppointmentDate, "dd MMM yyyy")
                        Case "<RAPPTDAY>"
                            ' DayOfWeek.ToString yields the enum name, such as Monday, whatever
                            ' the current culture.
                            ReplaceWith = ReminderToSend.AppointmentDate.DayOfWeek.ToString
                        Case "<RAPPTTIME>"
                            ' A 12-hour clock with an AM/PM designator is used, so 14:30 becomes
                            ' 02:30 PM.
                            ReplaceWith = Format(ReminderToSend.AppointmentStartTime, "hh:mm tt")
                        Case "<LOCATION>"
                            If Not IsNothing(location) Then
                                ReplaceWith = location.Location
                            End If
                        Case "<LOCATIONPHONENUMBER>"
                            If Not IsNothing(location) Then
                                ReplaceWith = location.LocationPhone
                            End If
                        Case "<LOCATIONEMAIL>"
                            If Not IsNothing(location) Then
                                ReplaceWith = location.LocationEmail
                            End If
                        Case "<LOCATIONADDRESS>"
                            If Not IsNothing(location) Then
                                ReplaceWith = location.LocationAddressLine1
                                If Not String.IsNullOrEmpty(location.LocationAddressLine2) Then
                                    ReplaceWith &= Environment.NewLine & location.LocationAddressLine2
                                End If
                            End If
                        Case "<CLINICSUBURB>"
                            ' The suburb needs a second lookup, from the location's PostcodeGUID
                            ' into Postcode, and is left empty if either lookup fails.
                            If Not IsNothing(location) AndAlso Not IsDBNull(location.PostcodeGUID) Then
                                Dim _postcode As Postcode = sesh.FindObject(Of Postcode)(New BinaryOperator(Postcode.Fields.PostcodeGUID, location.PostcodeGUID, BinaryOperatorType.Equal))
                                If Not IsNothing(_postcode) Then
                                    ReplaceWith = _postcode.Suburb
                                End If
                            End If
                        Case "<PRACTITIONER>"
                            ReplaceWith = UserFullName
                        Case "<CLIENTNAMEFIRST>"
                            ' This token uses its own Session, created without the
                            ' XpoDefault.DataLayer argument and disposed right after the Client
                            ' lookup by ClientGUID.
                            Using cSesh As New Session
                                Dim client As Client = cSesh.FindObject(Of Client)(New BinaryOperator("ClientGUID", ReminderToSend.ClientGUID, BinaryOperatorType.Equal))
                                If Not IsNothing(client) Then ReplaceWith = client.FirstName
                            End Using
                        Case "<PRACTITIONERFULL>"
                            ' The practitioner is found by matching UserID to the reminder's
                            ' PractitionerID; first and last names are joined by one space.
                            Dim practitioner As Users = sesh.FindObject(Of Users)(New BinaryOperator(Users.Fields.UserID, ReminderToSend.PractitionerID, BinaryOperatorType.Equal))
                            If Not IsNothing(practitioner) Then
                                ReplaceWith = $"{practitioner.UserFirstname} {practitioner.UserLastName}"
                            End If
                    End Select
                    ' Every occurrence is replaced, case-sensitively, and each pass works on the
                    ' previous pass's output, so a replacement value holding a token that comes
                    ' later in the collection is also substituted.
                    ProcessReminderMessageResult = Replace(ProcessReminderMessageResult, SearchFor, ReplaceWith)
                Next
            End Using
        End Using
        Return ProcessReminderMessageResult
    End Function
End Class
End Namespace
