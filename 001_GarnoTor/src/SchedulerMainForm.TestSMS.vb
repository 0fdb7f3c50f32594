' Sends a test SMS from the scheduler settings form so the entered SMS and SMTP details can be
' checked. The button handler prompts for a mobile number, screens the input, saves the settings
' and confirms the SMS fields are filled in. It then hands off to SMSTest. SMSTest loads or
' creates the auto reminder settings into the shared aRS field and branches on the stored
' provider. Depending on the provider and the replies setting, it sends through uSMS or through an
' email-to-SMS gateway.
Imports System.Data.SqlClient
Imports GarnoTor.Main
Imports Microsoft.Win32.TaskScheduler
Imports DevExpress.XtraEditors

Namespace GarnoTor
Partial Public Class SchedulerMainForm
    Inherits System.Windows.Forms.Form

    Private Sub btnTestSMS_Click(sender As Object, e As EventArgs) Handles btnTestSMS.Click

        Dim mobileNo = InputBox("Please enter a mobile number to send to in the format 071234567 (10 digits, starting with zero)", "Enter your mobile number", "0")

        If mobileNo = "0" Then ' The default response "0" is returned when the user accepts the prompt without typing a number.
            MsgBox("Cancelled.", MsgBoxStyle.Exclamation, "Cancelled")
            Exit Sub
        End If

        If mobileNo = String.Empty Then ' Cancel returns an empty string.
            Exit Sub
        End If

        'First check if digits are numbers
        If Not IsNumeric(Replace(mobileNo, "0", "")) Then
            ' Reached when the input, with every zero removed, is not numeric. For example "07abc"
            ' becomes "7abc" and lands here, while "0712345678" becomes "712345678" and passes.
            MsgBox("You did not input the number in the correct format. Please type a number in the format 071234567 (10 digits starting with a 0).", MsgBoxStyle.Exclamation, "Cancelled")
            Exit Sub
        End If

        ' Runs before the details check, so the settings are saved even when the test stops at
        ' SMSDetailsEntered.
        SaveSettings()

        If SMSDetailsEntered() Then
            SMSTest(mobileNo)
        End If

    End Sub

    Private Function SMSDetailsEntered() As Boolean

        ' The password may be blank only when the provider is MessageMedia, while login and
        ' provider are always required. A blank password with provider BulkSMS fails, and the same
        ' with MessageMedia passes. VB's And and Or evaluate every operand.
        If (String.IsNullOrWhiteSpace(txtSMSPassword.EditValue) And (txtSMSProvider.EditValue <> SMSProviders.MessageMedia)) Or String.IsNullOrWhiteSpace(txtSMSLogin.EditValue) Or String.IsNullOrWhiteSpace(txtSMSProvider.EditValue) Then
            DevExpress.XtraEditors.XtraMessageBox.Show("Please fill in your SMS details.", "", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        Else
            Return True
        End If

    End Function

    ''' <summary>
    ''' Sends one test message to _mobileNo and reports the outcome in message boxes. Every
    ''' exception, including provider errors raised as ApplicationException, is caught and shown at
    ''' the end.
    ''' </summary>
    Private Sub SMSTest(ByVal _mobileNo As String)

        Dim smsRepliesEnabled As Boolean = True

        ' Fills the form-level aRS, which uSMS is built from below.
        aRS = GetAutoReminderSettings()
        If IsNothing(aRS) Then
            aRS = SMSProcessor.CreateAutoReminderSettings() ' This will create a default record.
        End If

        Dim response As String
        Dim uSMS As New uSMS(aRS)

        Try

            uSMS.Username = txtSMSLogin.EditValue
            uSMS.Password = txtSMSPassword.EditValue

            ' A failed check only warns. The send is still attempted afterwards.
            If Not uSMS.CheckBalance() Then ' Check balance, this doubles as a username check.
                XtraMessageBox.Show("Could not connect to the web service. Perhaps your username is wrong?", "Try again.", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If

            ' Kept so the Finally block can restore it whether or not the send throws.
            Dim cCursor As Cursor = Cursor.Current

            Try

                Cursor.Current = Cursors.WaitCursor

                ' Branches on the stored setting in _mps, not on the text box checked earlier. A
                ' provider matching no case sends nothing and shows nothing.
                Select Case _mps.SMSProvider

                    Case "MessageMedia"

                        If _mps.SMSGlobalReplies = 1 Then ' Replies enabled: send through the email to SMS gateway.

                            Dim eM As New uEmail
                            ' Inserts the mobile number into the gateway address template.
                            Dim MobileToPhoneGatewayAddress As String = String.Format(RemindersDefinitions.MobileToPhoneGatewayAddress, _mobileNo)

                            eM.Sendername = "Scheduler"
                            eM.AdhocEmailSubjectLine = MOBILE_PHONE_NO_REPLY_EMAIL_SUBJECTLINE
                            eM.SMTPServer = txtSMTPServer.Text
                            eM.SMTPSendFromAddress = "no-reply@scheduler.example"
                            eM.SMTPSendFromName = MAIL_SCHEDULER_NO_REPLY ' Intentionally not using NO_REPLY_SIGNED_MESSAGE
                            eM.SMTPUsername = txtSMTPUser.EditValue
                            eM.SMTPPassword = txtSMTPPass.Text
                            eM.UseSSL = chkUseSSL.Checked
                            eM.SMTPPort = txtPort.EditValue


                            Dim toAddresses As New List(Of String)
                            toAddresses.Add(MobileToPhoneGatewayAddress)

                            ' A False result shows no message.
                            If eM.SendEmail(toAddresses, FROM_SCHEDULER, uEmail.EmailMessageType.Adhoc, Nothing, True, False) Then
                                XtraMessageBox.Show("Test text completed.", "Completed", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                            End If

                        Else

                            ' An "ERROR" prefixed reply is thrown and ends up in the outer Catch,
                            ' where its text is displayed.
                            response = uSMS.SendMessage(FROM_SCHEDULER, _mobileNo, txtSMSFrom.Text, Nothing, True, _mps.SMSGlobalReplies)

                            If response.StartsWith("ERROR") Then
                                Throw New ApplicationException(response)
                            Else
                                XtraMessageBox.Show("Test text completed.", "Completed", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                            End If

                        End If

                    Case "BulkSMS"

                        ' Passes 0 when the replies box is checked (equal to True) and -1 when it
                        ' is not.
                        response = uSMS.SendMessage(FROM_SCHEDULER, _mobileNo, txtSMSFrom.Text, Nothing, True, If(chkSMSRepliesEnabled.Checked = smsRepliesEnabled, 0, -1))

                        If response.Length = 36 Then ' We know if the message is successfully sent if we are passed a GUID.
                            XtraMessageBox.Show("Test text completed.", "Completed", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                        Else
                            XtraMessageBox.Show("Error in sending message " & response, "Not completed", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            ' uSMS returns the error message in string response if the request fails.
                        End If

                    Case "CLX"

                        ' The response is not inspected, so no confirmation is shown for this
                        ' provider.
                        response = uSMS.SendMessage(FROM_SCHEDULER, _mobileNo, txtSMSFrom.Text, Nothing, True, -1)

                End Select

            Finally
                Cursor.Current = cCursor
            End Try

        Catch ex As Exception

            ' The Finally above has already restored the cursor when this runs.
            XtraMessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try

    End Sub

End Class
End Namespace
