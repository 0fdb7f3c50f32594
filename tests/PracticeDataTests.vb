Imports DevExpress.Xpo
Imports GarnoTor
Imports GarnoTor.TaldaRo

''' <summary>
''' The practice database's own classes as the jobs use them: the one reminder settings row, and a
''' client's mobile number found through its phones and their types.
''' </summary>
Public Class PracticeDataTests

    <Fact>
    Public Sub TheReminderSettingsRowIsCreatedSavedAndReadBack()
        Dim uow = Practice()
        ' Every settings row is removed first, so the following Get finds nothing and must return
        ' Nothing.
        For Each row In New XPCollection(Of AutoReminderSettings)(uow).ToList()
            uow.Delete(row)
        Next
        uow.CommitChanges()
        ' SMSProcessor reads through its shared session. A new Session over the same data layer
        ' makes the read go to the database rather than to objects an earlier session already
        ' holds.
        SMSProcessor.session = New Session(XpoDefault.DataLayer)
        Assert.Null(SMSProcessor.GetAutoReminderSettings())

        ' DaysInAdvance_Mon is never set in this test but reads back as 1, so creating the row
        ' gives it that value.
        Dim created = SMSProcessor.CreateAutoReminderSettings()
        created.AutoReminderSMSAccount = "account"
        created.DaysInAdvance_Fri = 4
        created.SMSProvider = "SMSCENTRAL"
        Assert.True(SMSProcessor.SaveAutoReminderSettings(created))

        ' The session is swapped again so the read-back comes from the saved row, not from the
        ' created object.
        SMSProcessor.session = New Session(XpoDefault.DataLayer)
        Dim read = SMSProcessor.GetAutoReminderSettings()
        Assert.Equal({"account", "4", "1", "SMSCENTRAL"}, {read.AutoReminderSMSAccount, CStr(read.DaysInAdvance_Fri), CStr(read.DaysInAdvance_Mon), read.SMSProvider})
        ' Exactly one row exists after create and save, so saving didn't add a second one.
        Assert.Equal(1, New XPCollection(Of AutoReminderSettings)(New Session(XpoDefault.DataLayer)).Count)
    End Sub

    <Fact>
    Public Sub TheMobileIsTheClientsPrimaryMobileElseAnyOfItsMobiles()
        Dim uow = Practice()
        Dim mobile As New PhoneType(uow) With {.PhoneType_ = "Mobile", .IsMobilePhoneType = True}
        Dim home As New PhoneType(uow) With {.PhoneType_ = "Home", .IsMobilePhoneType = False}
        Dim person As New Client(uow) With {.FirstName = "Mo", .LastName = "Bile"}
        uow.CommitChanges()
        ' The landline is primary too, so being primary alone doesn't pick it: the number must
        ' also be of a mobile type.
        Dim landline As New Phone(uow) With {.Client = person, .PhoneNo = "03 9555 1234", .PrimaryPhone = True, .PhoneTypeGUID = home.PhoneTypeGUID}
        Dim other As New Phone(uow) With {.Client = person, .PhoneNo = "0400 111 222", .PrimaryPhone = False, .PhoneTypeGUID = mobile.PhoneTypeGUID}
        Dim primary As New Phone(uow) With {.Client = person, .PhoneNo = "0411-333-444", .PrimaryPhone = True, .PhoneTypeGUID = mobile.PhoneTypeGUID}
        uow.CommitChanges()

        ' Worked case: "0411-333-444" loses its separators and its leading 0, and COUNTRYCODE goes
        ' in front, giving COUNTRYCODE & "411333444".
        Assert.Equal(Main.COUNTRYCODE & "411333444", New uSMS().GetMobilePhone(person.ClientGUID))
        primary.Delete()
        uow.CommitChanges()
        ' With the primary mobile deleted, the non-primary mobile is used, and the primary
        ' landline still isn't.
        Assert.Equal(Main.COUNTRYCODE & "400111222", New uSMS().GetMobilePhone(person.ClientGUID))
    End Sub

End Class
