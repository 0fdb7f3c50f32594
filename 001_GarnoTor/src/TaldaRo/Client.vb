' Defines an XPO persistent client record. It derives from XPLiteObject, so it gets no
' optimistic-locking or deferred-deletion columns, and it has a Guid key that the framework
' generates. Stored fields write through SetPropertyValue so the owning Session tracks each
' change. Read-only calculated properties derive names, age and date parts from those fields, and
' aggregate properties evaluate a count and min/max dates over the associated Appointments
' collection. One-to-many collections of emails, phones, appointments, tasks and contacts come
' from GetCollection under association names that must match the related classes. The shared
' GetClientList builds a text criteria from optional filters and returns a collection bound to a
' new UnitOfWork, and the nested FieldsClass gives typed operands for writing criteria against
' these properties.
Imports DevExpress.Xpo
Imports DevExpress.Data.Filtering

Namespace GarnoTor.TaldaRo
''' <summary>
''' Every instance belongs to a Session passed to the constructor; new objects get their defaults in
''' AfterConstruction, while loaded ones keep their stored values.
''' </summary>
Public Class Client
    Inherits DevExpress.Xpo.XPLiteObject
    ''' <summary>
    ''' With first name A and last name B this gives "A B"; String.Format writes a Nothing name as
    ''' empty, so a client with no names gives a single space.
    ''' </summary>
    Public ReadOnly Property ClientFirstLastName() As String
        Get
            'Firstname + " " + Lastname
            Return String.Format("{0} {1}", FirstName, LastName)
        End Get
    End Property
    ''' <summary>
    ''' With first name A and last name B this gives "B, A", the same text FullName returns; a
    ''' missing name leaves only the comma and space around the other.
    ''' </summary>
    Public ReadOnly Property ClientLastFirstName() As String
        Get
            'Lastname + ", " + Firstname
            Return String.Format("{0}, {1}", LastName, FirstName)
        End Get
    End Property

    Public ReadOnly Property AppointmentsAttended() As Integer
        Get
            ' XPO evaluates a Count over the associated Appointments collection, counting only the
            ' rows whose IsBilled is True; the criteria text is parsed on every read, and a client
            ' with no appointments gives 0.
            Return CType(Evaluate(New AggregateOperand("Appointments", [Aggregate].Count, CriteriaOperator.Parse("IsBilled = True"))), Integer)
        End Get
    End Property

    Public ReadOnly Property AppointmentQty() As Integer
        Get
            ' Adds the stored starting quantity to the billed count, so 5 on load and 3 billed
            ' appointments give 8; each read runs the aggregate in AppointmentsAttended again.
            Return AppointmentQtyOnLoad + AppointmentsAttended
        End Get
    End Property

    Public ReadOnly Property FirstAppointmentDate() As Date
        Get
            ' Takes the smallest ARSERemittanceDate across the client's appointments; with no
            ' appointments the aggregate returns Nothing, which CType turns into Date.MinValue
            ' instead of raising an error.
            Return CType(Evaluate(New AggregateOperand("Appointments", "ARSERemittanceDate", [Aggregate].Min)), Date)
        End Get
    End Property

    Public ReadOnly Property LastAppointmentDate() As Date
        Get
            ' Takes the largest ARSERemittanceDate by the same rules as FirstAppointmentDate, so
            ' the two are equal for a client with exactly one appointment.
            Return CType(Evaluate(New AggregateOperand("Appointments", "ARSERemittanceDate", [Aggregate].Max)), Date)
        End Get
    End Property

    Public ReadOnly Property DOBYear() As Integer
        Get
            ' Date.MinValue is the default of a Date field that was never set, so it is read as no
            ' birth date and reported as 0 instead of year 1; DOBMonth and DOBDay apply the same
            ' rule.
            If DateOfBirth = Date.MinValue Then
                Return 0
            Else
                Return DateAndTime.Year(DateOfBirth)
            End If
        End Get
    End Property

    Public ReadOnly Property DOBMonth() As Integer
        Get
            ' Gives 1 to 12, or 0 when no birth date is stored, so 0 is never mistaken for a real
            ' month.
            If DateOfBirth = Date.MinValue Then
                Return 0
            Else
                Return DateAndTime.Month(DateOfBirth)
            End If
        End Get
    End Property

    Public ReadOnly Property DOBDay() As Integer
        Get
            ' Gives 1 to 31, or 0 when no birth date is stored.
            If DateOfBirth = Date.MinValue Then
                Return 0
            Else
                Return DateAndTime.Day(DateOfBirth)
            End If
        End Get
    End Property

    Private _clientAccess As String 'private variable used by the ClientAccess property
    Public Property ClientAccess() As String
        Get
            Return _clientAccess
        End Get
        Set(ByVal value As String)
            ' The generic SetPropertyValue(Of String) form stores and tracks the value the same
            ' way as the untyped calls used by the other setters.
            SetPropertyValue(Of String)("ClientAccess", _clientAccess, value)
        End Set
    End Property

    ''' <summary>
    ''' Age in completed years at the moment of reading, or 0 when no birth date is stored.
    ''' </summary>
    Public ReadOnly Property ClientAge() As Long
        Get
            If DateOfBirth = Date.MinValue Then
                Return 0
            Else
                ' DateDiff by year counts calendar-year boundaries crossed, which is one more than
                ' the age until this year's birthday has passed.
                Dim yearsAgo As Long = DateDiff(DateInterval.Year, DateOfBirth, DateTime.Now)
                ' Adding the counted years to the birth date gives this year's birthday; if that
                ' is today or earlier the count stands, otherwise one is taken off. Example: 24
                ' boundaries crossed but the birthday still months away gives 23. Through
                ' AddYears, a 29 February birth counts its birthday as 28 February in non-leap
                ' years.
                If DateOfBirth.AddYears(CInt(yearsAgo)) <= Today() Then
                    Return yearsAgo
                Else
                    Return yearsAgo - 1
                End If
            End If
        End Get
    End Property

    ''' <summary>
    ''' NoForeignKey stops XPO from creating a database foreign key constraint for this association;
    ''' the name Client-Emails must match the Association attribute on the Email side, and the
    ''' string passed to GetCollection must equal this property's name.
    ''' </summary>
    <NoForeignKey(), Association("Client-Emails", GetType(Email))> _
    Public ReadOnly Property Emails() As XPCollection(Of Email)
        Get
            Return GetCollection(Of Email)("Emails")
        End Get
    End Property


    ''' <summary>
    ''' Starts from the condition that excludes deleted rows and appends each optional filter with
    ''' AND, then parses the whole text into one criteria.
    ''' </summary>
    Public Shared Function GetClientList(ByVal clientEntryTypeID As Integer?, ByVal clientPractitionerID As Integer?, ByVal includeInactiveClients As Boolean?, ByVal clientAndThirdParty As Boolean?) As XPCollection(Of Client)
        Dim where = "[Deleted] = False"
        ' A null or zero id adds no filter: for Nothing the comparison yields Nothing, and Nothing
        ' And False is False. Example: 2 appends "and ClientEntryTypeID=2".
        If Not clientEntryTypeID = 0 And clientEntryTypeID.HasValue Then
            where += String.Format(" and ClientEntryTypeID={0}", clientEntryTypeID)
        End If
        ' Same null-or-zero rule as the entry type filter, applied to the practitioner id.
        If Not clientPractitionerID = 0 And clientPractitionerID.HasValue Then
            where += String.Format(" and ClientPractitionerID={0}", clientPractitionerID)
        End If
        ' Not on a null Boolean? gives Nothing, which If treats as False, so only an explicit
        ' False adds the Deceased = 0 condition; True or Nothing keeps deceased clients in the
        ' list.
        If Not includeInactiveClients Then
            where += String.Format(" AND [Deceased]={0}", 0)
        End If
        ' Only an explicit True limits entry types to 1 or 3; this is ANDed with any single entry
        ' type filter, so asking for type 2 with this flag set matches no rows.
        If clientAndThirdParty Then
            where += String.Format(" AND (ClientEntryTypeID= {0} OR ClientEntryTypeID = {1})", 1, 3)
        End If
        ' The collection is bound to a new UnitOfWork on the default data layer, which this method
        ' does not keep; the objects belong to that unit, and the collection loads its rows when
        ' it is first accessed.
        Return New XPCollection(Of Client)(New UnitOfWork(XpoDefault.DataLayer), CriteriaOperator.Parse(where))
    End Function

    ''' <summary>
    ''' NonPersistent keeps this out of the table; the text is rebuilt from Phones on every read.
    ''' </summary>
    <NonPersistent()> _
    Public ReadOnly Property PhoneNumbers() As String
        Get
            Dim allPhones As String
            allPhones = ""
            Dim countTotalPhones As Integer

            Dim clientPhone As Phone
            ' An empty Phones collection returns the text <no phone> rather than an empty string.
            If Phones.Count > 0 Then
                'loop through the client phone numbers.
                countTotalPhones = 0
                For Each clientPhone In Phones
                    countTotalPhones = countTotalPhones + 1

                    ' The counter separates the first number, which starts the string, from later
                    ' ones, which follow a CRLF; phones A and B give A, a line break, then B, with
                    ' no trailing break.
                    If countTotalPhones > 1 Then
                        allPhones = allPhones & vbCrLf & clientPhone.PhoneNo
                    Else
                        allPhones = clientPhone.PhoneNo
                    End If
                Next
                Return allPhones
            Else
                'no client phone number.
                Return "<no phone>"
            End If
        End Get
    End Property

    ''' <summary>
    ''' The association name must match the one declared on the Phone class, and NoForeignKey again
    ''' leaves out the database constraint.
    ''' </summary>
    <Association("Client-Phones"), NoForeignKey()> _
    Public ReadOnly Property Phones() As XPCollection(Of Phone)
        Get
            Return GetCollection(Of Phone)("Phones")
        End Get
    End Property

    ''' <summary>
    ''' Source of the billed count and the remittance date aggregates above; the property name
    ''' Appointments is also the path those AggregateOperand calls use, so renaming it would break
    ''' them.
    ''' </summary>
    <Association("Client-Appointments", GetType(Appointments)), NoForeignKey()> _
    Public ReadOnly Property Appointments() As XPCollection(Of Appointments)
        Get
            Return GetCollection(Of Appointments)("Appointments")
        End Get
    End Property

    ''' <summary>
    ''' Collection paired with the Task class under the Task-Client association; the property name
    ''' is singular, and criteria must use it as written.
    ''' </summary>
    <Association("Task-Client", GetType(Task)), NoForeignKey()> _
    Public ReadOnly Property Task() As XPCollection(Of Task)
        Get
            Return GetCollection(Of Task)("Task")
        End Get
    End Property

    Private fFirstName As String
    ''' <summary>
    ''' Size(50) sets the mapped column length to 50 characters for the first name.
    ''' </summary>
    <Size(50)> _
    Public Property FirstName() As String
        Get
            Return fFirstName
        End Get
        Set(ByVal value As String)
            SetPropertyValue("FirstName", fFirstName, value)
        End Set
    End Property

    Private fLastName As String
    <Size(50)> _
    Public Property LastName() As String
        Get
            Return fLastName
        End Get
        Set(ByVal value As String)
            SetPropertyValue("LastName", fLastName, value)
        End Set
    End Property

    ''' <summary>
    ''' Left at Date.MinValue when never assigned, which DOBYear, DOBMonth, DOBDay and ClientAge all
    ''' read as no birth date.
    ''' </summary>
    Private fDateOfBirth As Date
    Public Property DateOfBirth() As Date
        Get
            Return fDateOfBirth
        End Get
        Set(ByVal value As Date)
            SetPropertyValue("DateOfBirth", fDateOfBirth, value)
        End Set
    End Property

    Private fNotes As String
    ''' <summary>
    ''' SizeAttribute.Unlimited maps Notes to an unbounded text column instead of the default string
    ''' length.
    ''' </summary>
    <Size(SizeAttribute.Unlimited)> _
    Public Property Notes() As String
        Get
            Return fNotes
        End Get
        Set(ByVal value As String)
            SetPropertyValue("Notes", fNotes, value)
        End Set
    End Property

    ''' <summary>
    ''' A plain Guid column; this class declares no association for it, so nothing here loads or
    ''' checks the row it refers to, and the same holds for the other Guid fields below.
    ''' </summary>
    Private fOccupationGUID As Guid
    Public Property OccupationGUID() As Guid
        Get
            Return fOccupationGUID
        End Get
        Set(ByVal value As Guid)
            SetPropertyValue("OccupationGUID", fOccupationGUID, value)
        End Set
    End Property

    Private fMaritalStatusGUID As Guid
    Public Property MaritalStatusGUID() As Guid
        Get
            Return fMaritalStatusGUID
        End Get
        Set(ByVal value As Guid)
            SetPropertyValue("MaritalStatusGUID", fMaritalStatusGUID, value)
        End Set
    End Property

    Private fHealthFundGUID As Guid
    Public Property HealthFundGUID() As Guid
        Get
            Return fHealthFundGUID
        End Get
        Set(ByVal value As Guid)
            SetPropertyValue("HealthFundGUID", fHealthFundGUID, value)
        End Set
    End Property

    Private fHealthFundMemberID As String
    ''' <summary>
    ''' The setter trims with the VB Trim function before storing, so surrounding spaces never reach
    ''' the column and a Nothing value is stored as an empty string.
    ''' </summary>
    <Size(20)> _
    Public Property HealthFundMemberID() As String
        Get
            Return fHealthFundMemberID
        End Get
        Set(ByVal value As String)
            SetPropertyValue("HealthFundMemberID", fHealthFundMemberID, Trim(value))
        End Set
    End Property

    Private fMedicareNo As String
    ''' <summary>
    ''' Trimmed on set the same way as HealthFundMemberID.
    ''' </summary>
    <Size(20)> _
    Public Property MedicareNo() As String
        Get
            Return fMedicareNo
        End Get
        Set(ByVal value As String)
            SetPropertyValue("MedicareNo", fMedicareNo, Trim(value))
        End Set
    End Property

    ''' <summary>
    ''' Kept as free text; nothing in this class checks or parses its format.
    ''' </summary>
    Private fMedicareExpiry As String
    Public Property MedicareExpiry() As String
        Get
            Return fMedicareExpiry
        End Get
        Set(ByVal value As String)
            SetPropertyValue("MedicareExpiry", fMedicareExpiry, value)
        End Set
    End Property

    ''' <summary>
    ''' SMS_Reminder, Email_Reminder and Phone_Reminder are independent flags; this class sets no
    ''' rule between them.
    ''' </summary>
    Private fSMS_Reminder As Boolean
    Public Property SMS_Reminder() As Boolean
        Get
            Return fSMS_Reminder
        End Get
        Set(ByVal value As Boolean)
            SetPropertyValue("SMS_Reminder", fSMS_Reminder, value)
        End Set
    End Property

    Private fEmail_Reminder As Boolean
    Public Property Email_Reminder() As Boolean
        Get
            Return fEmail_Reminder
        End Get
        Set(ByVal value As Boolean)
            SetPropertyValue("Email_Reminder", fEmail_Reminder, value)
        End Set
    End Property

    Private fPhone_Reminder As Boolean
    Public Property Phone_Reminder() As Boolean
        Get
            Return fPhone_Reminder
        End Get
        Set(ByVal value As Boolean)
            SetPropertyValue("Phone_Reminder", fPhone_Reminder, value)
        End Set
    End Property

    Private fClientTitleGUID As Guid
    Public Property ClientTitleGUID() As Guid
        Get
            Return fClientTitleGUID
        End Get
        Set(ByVal value As Guid)
            SetPropertyValue("ClientTitleGUID", fClientTitleGUID, value)
        End Set
    End Property


    Private fPreferredPaymentTypeGUID As Guid
    Public Property PreferredPaymentTypeGUID() As Guid
        Get
            Return fPreferredPaymentTypeGUID
        End Get
        Set(ByVal value As Guid)
            SetPropertyValue("PreferredPaymentTypeGUID", fPreferredPaymentTypeGUID, value)
        End Set
    End Property

    Private _defaultConsultationTypeGUID As Guid
    Public Property DefaultConsultationTypeGUID() As Guid
        Get
            Return _defaultConsultationTypeGUID
        End Get
        Set(ByVal value As Guid)
            SetPropertyValue("DefaultConsultationTypeGUID", _defaultConsultationTypeGUID, value)
        End Set
    End Property

    ''' <summary>
    ''' ClientLastUpdated, ClientCreated and their user ids are stored as given; nothing in this
    ''' class assigns them, so callers set them when saving.
    ''' </summary>
    Private fClientLastUpdated As Date
    Public Property ClientLastUpdated() As Date
        Get
            Return fClientLastUpdated
        End Get
        Set(ByVal value As Date)
            SetPropertyValue("ClientLastUpdated", fClientLastUpdated, value)
        End Set
    End Property

    Private fClientLastUpdatedBy As Integer
    Public Property ClientLastUpdatedBy() As Integer
        Get
            Return fClientLastUpdatedBy
        End Get
        Set(ByVal value As Integer)
            SetPropertyValue("ClientLastUpdatedBy", fClientLastUpdatedBy, value)
        End Set
    End Property

    Private fClientCreated As Date
    Public Property ClientCreated() As Date
        Get
            Return fClientCreated
        End Get
        Set(ByVal value As Date)
            SetPropertyValue("ClientCreated", fClientCreated, value)
        End Set
    End Property

    Private fClientCreatedBy As Integer
    Public Property ClientCreatedBy() As Integer
        Get
            Return fClientCreatedBy
        End Get
        Set(ByVal value As Integer)
            SetPropertyValue("ClientCreatedBy", fClientCreatedBy, value)
        End Set
    End Property

    ''' <summary>
    ''' GetClientList compares this with 0 when inactive clients are excluded; AfterConstruction
    ''' starts new clients at False.
    ''' </summary>
    Private fDeceased As Boolean
    Public Property Deceased() As Boolean
        Get
            Return fDeceased
        End Get
        Set(ByVal value As Boolean)
            SetPropertyValue("Deceased", fDeceased, value)
        End Set
    End Property

    Private fPrivacyFormSigned As Boolean
    Public Property PrivacyFormSigned() As Boolean
        Get
            Return fPrivacyFormSigned
        End Get
        Set(ByVal value As Boolean)
            SetPropertyValue("PrivacyFormSigned", fPrivacyFormSigned, value)
        End Set
    End Property

    Private fBenefitTypeGUID As Guid
    Public Property BenefitTypeGUID() As Guid
        Get
            Return fBenefitTypeGUID
        End Get
        Set(ByVal value As Guid)
            SetPropertyValue("BenefitTypeGUID", fBenefitTypeGUID, value)
        End Set
    End Property

    ''' <summary>
    ''' Matched by GetClientList's practitioner filter when a nonzero id is given.
    ''' </summary>
    Private fClientPractitionerID As Integer
    Public Property ClientPractitionerID() As Integer
        Get
            Return fClientPractitionerID
        End Get
        Set(ByVal value As Integer)
            SetPropertyValue("ClientPractitionerID", fClientPractitionerID, value)
        End Set
    End Property

    Private _ethnicityGUID As Guid
    Public Property EthnicityGUID() As Guid
        Get
            Return _ethnicityGUID
        End Get
        Set(ByVal value As Guid)
            SetPropertyValue("EthnicityGUID", _ethnicityGUID, value)
        End Set
    End Property

    ''' <summary>
    ''' The name Client-Contacts must match the association on the Contacts class; the element type
    ''' and this property share the name Contacts.
    ''' </summary>
    <NoForeignKey(), Association("Client-Contacts", GetType(Contacts))> _
    Public ReadOnly Property Contacts() As XPCollection(Of Contacts)
        Get
            Return GetCollection(Of Contacts)("Contacts")
        End Get
    End Property

    Private fOccupationDetails As String
    <Size(SizeAttribute.Unlimited)> _
    Public Property OccupationDetails() As String
        Get
            Return fOccupationDetails
        End Get
        Set(ByVal value As String)
            SetPropertyValue("OccupationDetails", fOccupationDetails, value)
        End Set
    End Property


    ''' <summary>
    ''' Starting count added to the billed appointment count in AppointmentQty; AfterConstruction
    ''' sets it to 0 for new clients.
    ''' </summary>
    Private fAppointmentQtyOnLoad As Integer
    Public Property AppointmentQtyOnLoad() As Integer
        Get
            Return fAppointmentQtyOnLoad
        End Get
        Set(ByVal value As Integer)
            SetPropertyValue("AppointmentQtyOnLoad", fAppointmentQtyOnLoad, value)
        End Set
    End Property

    Private fClientGUID As Guid
    ''' <summary>
    ''' Key(True) makes this the primary key and lets XPO generate a new Guid when a new client is
    ''' saved, so callers need not assign it.
    ''' </summary>
    <Key(True)> _
    Public Property ClientGUID() As Guid
        Get
            Return fClientGUID
        End Get
        Set(ByVal value As Guid)
            SetPropertyValue("ClientGUID", fClientGUID, value)
        End Set
    End Property

    Private fGender As String
    ''' <summary>
    ''' Size(1) holds a single character; GenderExpanded writes only M, F or Nothing here.
    ''' </summary>
    <Size(1)> _
    Public Property Gender() As String
        Get
            Return fGender
        End Get
        Set(ByVal value As String)
            SetPropertyValue("Gender", fGender, value)
        End Set
    End Property

    ''' <summary>
    ''' Non-persistent two-way view of Gender: the getter spells out the stored code and the setter
    ''' converts the spelled-out word back.
    ''' </summary>
    <NonPersistent()> _
    Public Property GenderExpanded() As String
        Get
            Dim expanded As String
            ' Any stored value other than M or F, including Nothing, reads as Not specified.
            If Gender = "M" Then
                expanded = "Male"
            ElseIf Gender = "F" Then
                expanded = "Female"
            Else
                expanded = "Not specified"
            End If

            Return expanded
        End Get
        Set(ByVal value As String)
            ' Any value other than Male or Female, including Not specified itself, clears Gender
            ' to Nothing, which the getter then reports as Not specified, so that choice
            ' round-trips.
            Select Case value
                Case "Male"
                    Gender = "M"
                Case "Female"
                    Gender = "F"
                Case Else
                    Gender = Nothing
            End Select
        End Set
    End Property

    Private fMailingList As Boolean
    Public Property MailingList() As Boolean
        Get
            Return fMailingList
        End Get
        Set(ByVal value As Boolean)
            SetPropertyValue("MailingList", fMailingList, value)
        End Set
    End Property

    ''' <summary>
    ''' GetClientList compares this with a given id and, when the combined filter is requested, with
    ''' 1 or 3.
    ''' </summary>
    Private fClientEntryTypeID As Integer
    Public Property ClientEntryTypeID() As Integer
        Get
            Return fClientEntryTypeID
        End Get
        Set(ByVal value As Integer)
            SetPropertyValue("ClientEntryTypeID", fClientEntryTypeID, value)
        End Set
    End Property

    Private fThirdPartyBillableGUID As Guid
    Public Property ThirdPartyBillableGUID() As Guid
        Get
            Return fThirdPartyBillableGUID
        End Get
        Set(ByVal value As Guid)
            SetPropertyValue("ThirdPartyBillableGUID", fThirdPartyBillableGUID, value)
        End Set
    End Property

    ''' <summary>
    ''' Locked, LockedByUserID and LockedDateTime are stored independently; this class sets none of
    ''' them and ties no rule between them.
    ''' </summary>
    Private _locked As Boolean
    Public Property Locked() As Boolean
        Get
            Return _locked
        End Get
        Set(ByVal value As Boolean)
            SetPropertyValue("Locked", _locked, value)
        End Set
    End Property

    Private _lockedByUserID As Integer
    Public Property LockedByUserID() As Integer
        Get
            Return _lockedByUserID
        End Get
        Set(ByVal value As Integer)
            SetPropertyValue(Of Integer)("LockedByUserID", _lockedByUserID, value)
        End Set
    End Property

    Private _lockedDateTime As Date
    Public Property LockedDateTime() As Date
        Get
            Return _lockedDateTime
        End Get
        Set(ByVal value As Date)
            SetPropertyValue(Of Date)("LockedDateTime", _lockedDateTime, value)
        End Set
    End Property

    ''' <summary>
    ''' The custom text fields hold up to 200 characters each and, like the custom flags and dates
    ''' below, are stored exactly as given.
    ''' </summary>
    Private _clientCustomText1 As String
    <Size(200)> _
    Public Property ClientCustomText1() As String
        Get
            Return _clientCustomText1
        End Get
        Set(ByVal value As String)
            SetPropertyValue("ClientCustomText1", _clientCustomText1, value)
        End Set
    End Property

    Private _clientCustomText2 As String
    <Size(200)> _
    Public Property ClientCustomText2() As String
        Get
            Return _clientCustomText2
        End Get
        Set(ByVal value As String)
            SetPropertyValue("ClientCustomText2", _clientCustomText2, value)
        End Set
    End Property

    Private _clientCustomCheck1 As Boolean
    Public Property ClientCustomCheck1() As Boolean
        Get
            Return _clientCustomCheck1
        End Get
        Set(ByVal value As Boolean)
            SetPropertyValue("ClientCustomCheck1", _clientCustomCheck1, value)
        End Set
    End Property

    Private _clientCustomCheck2 As Boolean
    Public Property ClientCustomCheck2() As Boolean
        Get
            Return _clientCustomCheck2
        End Get
        Set(ByVal value As Boolean)
            SetPropertyValue("ClientCustomCheck2", _clientCustomCheck2, value)
        End Set
    End Property

    Private _clientCustomCheck3 As Boolean
    Public Property ClientCustomCheck3() As Boolean
        Get
            Return _clientCustomCheck3
        End Get
        Set(ByVal value As Boolean)
            SetPropertyValue("ClientCustomCheck3", _clientCustomCheck3, value)
        End Set
    End Property

    Private _clientCustomCheck4 As Boolean
    Public Property ClientCustomCheck4() As Boolean
        Get
            Return _clientCustomCheck4
        End Get
        Set(ByVal value As Boolean)
            SetPropertyValue("ClientCustomCheck4", _clientCustomCheck4, value)
        End Set
    End Property

    Private _clientCustomCheck5 As Boolean
    Public Property ClientCustomCheck5() As Boolean
        Get
            Return _clientCustomCheck5
        End Get
        Set(ByVal value As Boolean)
            SetPropertyValue("ClientCustomCheck5", _clientCustomCheck5, value)
        End Set
    End Property

    ''' <summary>
    ''' An unset custom date stays at Date.MinValue, since nothing here maps it to Nothing.
    ''' </summary>
    Private _clientCustomDate1 As Date
    Public Property ClientCustomDate1() As Date
        Get
            Return _clientCustomDate1
        End Get
        Set(ByVal value As Date)
            SetPropertyValue(Of Date)("ClientCustomDate1", _clientCustomDate1, value)
        End Set
    End Property

    Private _clientCustomDate2 As Date
    Public Property ClientCustomDate2() As Date
        Get
            Return _clientCustomDate2
        End Get
        Set(ByVal value As Date)
            SetPropertyValue(Of Date)("ClientCustomDate2", _clientCustomDate2, value)
        End Set
    End Property

    ''' <summary>
    ''' Stored as an Integer, so leading zeros in any entered reference are not kept.
    ''' </summary>
    Private _medicareReferenceNumber As Integer
    Public Property MedicareReferenceNumber() As Integer
        Get
            Return _medicareReferenceNumber
        End Get
        Set(ByVal value As Integer)
            SetPropertyValue(Of Integer)("MedicareReferenceNumber", _medicareReferenceNumber, value)
        End Set
    End Property

    Private _medicareDetailsLastVerifiedDate As Date
    Public Property MedicareDetailsLastVerifiedDate() As Date
        Get
            Return _medicareDetailsLastVerifiedDate
        End Get
        Set(ByVal value As Date)
            SetPropertyValue(Of Date)("MedicareDetailsLastVerifiedDate", _medicareDetailsLastVerifiedDate, value)
        End Set
    End Property

    Private _friendlyClientID As String
    ''' <summary>
    ''' Size(20) limits the column to 20 characters; this class does not generate or check the
    ''' value.
    ''' </summary>
    <Size(20)> _
    Public Property FriendlyClientID() As String
        Get
            Return _friendlyClientID
        End Get
        Set(ByVal value As String)
            SetPropertyValue("FriendlyClientID", _friendlyClientID, value)
        End Set
    End Property

    ''' <summary>
    ''' Gives the same text as ClientLastFirstName, so changing one format does not change the
    ''' other.
    ''' </summary>
    Public ReadOnly Property FullName() As String
        Get
            Return String.Format("{0}, {1}", LastName, FirstName)
        End Get
    End Property

    Private _preferredName As String
    ''' <summary>
    ''' Size(50) matches the first and last name columns.
    ''' </summary>
    <Size(50)> _
    Public Property PreferredName() As String
        Get
            Return _preferredName
        End Get
        Set(ByVal value As String)
            SetPropertyValue("PreferredName", _preferredName, value)
        End Set
    End Property

    Private _redFlag As Boolean
    Public Property RedFlag() As Boolean
        Get
            Return _redFlag
        End Get
        Set(ByVal value As Boolean)
            SetPropertyValue("RedFlag", _redFlag, value)
        End Set
    End Property

    Private _redFlagNote As String
    ''' <summary>
    ''' The note is capped at 600 characters and kept separately from RedFlag; setting one does not
    ''' change the other.
    ''' </summary>
    <Size(600)> _
    Public Property RedFlagNote() As String
        Get
            Return _redFlagNote
        End Get
        Set(ByVal value As String)
            SetPropertyValue("RedFlagNote", _redFlagNote, value)
        End Set
    End Property

    Private _lang_at_home As String
    ''' <summary>
    ''' Column and criteria names follow these lowercase property names exactly, as the strings in
    ''' FieldsClass show.
    ''' </summary>
    <Size(20)> _
    Public Property lang_at_home() As String
        Get
            Return _lang_at_home
        End Get
        Set(ByVal value As String)
            SetPropertyValue("lang_at_home", _lang_at_home, value)
        End Set
    End Property

    Private _lang_other As String
    <Size(100)> _
    Public Property lang_other() As String
        Get
            Return _lang_other
        End Get
        Set(ByVal value As String)
            SetPropertyValue("lang_other", _lang_other, value)
        End Set
    End Property
    ''' <summary>
    ''' Size(20) text column stored as given, like the other language fields.
    ''' </summary>
    Private _eng_level As String
    <Size(20)> _
    Public Property eng_level() As String
        Get
            Return _eng_level
        End Get
        Set(ByVal value As String)
            SetPropertyValue("eng_level", _eng_level, value)
        End Set
    End Property
    ''' <summary>
    ''' Stored as text up to 10 characters rather than as a Boolean; torres_si below uses the same
    ''' form.
    ''' </summary>
    Private _aboriginal As String
    <Size(10)> _
    Public Property aboriginal() As String
        Get
            Return _aboriginal
        End Get
        Set(ByVal value As String)
            SetPropertyValue("aboriginal", _aboriginal, value)
        End Set
    End Property
    Private _torres_si As String
    <Size(10)> _
    Public Property torres_si() As String
        Get
            Return _torres_si
        End Get
        Set(ByVal value As String)
            SetPropertyValue("torres_si", _torres_si, value)
        End Set
    End Property

    ''' <summary>
    ''' XPO uses this constructor with the owning Session both when loading rows and when a new
    ''' client is created, so every instance is tied to one session.
    ''' </summary>
    Public Sub New(ByVal session As Session)
        MyBase.New(session)

    End Sub

    ' Code to be executed when a new instance is created.
    Public Overrides Sub AfterConstruction()
        ' Runs only for newly created objects, not for rows loaded from the database, so these
        ' defaults never overwrite stored values.
        MyBase.AfterConstruction()

        ' Going through the property setters records each default with the session like any other
        ' change.
        AppointmentQtyOnLoad = 0
        MailingList = False
        Deceased = False
        PrivacyFormSigned = False


    End Sub

    ''' <summary>
    ''' Created on first read and then shared by all callers; FieldsClass keeps no per-client state,
    ''' so one instance serves every query.
    ''' </summary>
    Private Shared _Fields As FieldsClass
    Public Shared ReadOnly Property Fields() As FieldsClass
        Get
            If Object.ReferenceEquals(_Fields, Nothing) Then
                _Fields = New FieldsClass()
            End If
            Return _Fields
        End Get
    End Property
    ''' <summary>
    ''' Each property returns a new OperandProperty that names a Client member, so criteria such as
    ''' Client.Fields.LastName compared with a value can be built without typing member names.
    ''' </summary>
    Public Class FieldsClass
        Inherits PersistentBase.FieldsClass

        ''' <summary>
        ''' Without a path, operands name members of the root object directly.
        ''' </summary>
        Public Sub New()
            MyBase.New()
        End Sub
        ''' <summary>
        ''' With a path, GetNestedName prefixes it to each member name, so a FieldsClass built for a
        ''' reference property gives operands for that related object's members.
        ''' </summary>
        Public Sub New(ByVal propertyName As String)
            MyBase.New(propertyName)
        End Sub
        ''' <summary>
        ''' Each string must equal its property name exactly; renaming a property means updating its
        ''' text here as well, or criteria built from it will name a member that no longer exists.
        ''' </summary>
        Public ReadOnly Property ClientFirstLastName() As OperandProperty
            Get
                Return New OperandProperty(GetNestedName("ClientFirstLastName"))
            End Get
        End Property
        Public ReadOnly Property ClientLastFirstName() As OperandProperty
            Get
                Return New OperandProperty(GetNestedName("ClientLastFirstName"))
            End Get
        End Property
        Public ReadOnly Property AppointmentsAttended() As OperandProperty
            Get
                Return New OperandProperty(GetNestedName("AppointmentsAttended"))
            End Get
        End Property
        Public ReadOnly Property AppointmentQty() As OperandProperty
            Get
                Return New OperandProperty(GetNestedName("AppointmentQty"))
            End Get
        End Property
        Public ReadOnly Property FirstAppointmentDate() As OperandProperty
            Get
                Return New OperandProperty(GetNestedName("FirstAppointmentDate"))
            End Get
        End Property
        Public ReadOnly Property LastAppointmentDate() As OperandProperty
            Get
                Return New OperandProperty(GetNestedName("LastAppointmentDate"))
            End Get
        End Property
        Public ReadOnly Property DOBYear() As OperandProperty
            Get
                Return New OperandProperty(GetNestedName("DOBYear"))
            End Get
        End Property
        Public ReadOnly Property DOBMonth() As OperandProperty
            Get
                Return New OperandProperty(GetNestedName("DOBMonth"))
            End Get
        End Property
        Public ReadOnly Property DOBDay() As OperandProperty
            Get
                Return New OperandProperty(GetNestedName("DOBDay"))
            End Get
        End Property
        Public ReadOnly Property ClientAccess() As OperandProperty
            Get
                Return New OperandProperty(GetNestedName("ClientAccess"))
            End Get
        End Property
        Public ReadOnly Property ClientAge() As OperandProperty
            Get
                Return New OperandProperty(GetNestedName("ClientAge"))
            End Get
        End Property
        Public ReadOnly Property Emails() As OperandProperty
            Get
                Return New OperandProperty(GetNestedName("Emails"))
            End Get
        End Property
        ''' <summary>
        ''' Names a non-persistent property, so there is no column behind this operand.
        ''' </summary>
        Public ReadOnly Property PhoneNumbers() As OperandProperty
            Get
                Return New OperandProperty(GetNestedName("PhoneNumbers"))
            End Get
        End Property
        Public ReadOnly Property Phones() As OperandProperty
            Get
                Return New OperandProperty(GetNestedName("Phones"))
            End Get
        End Property
        Public ReadOnly Property Appointments() As OperandProperty
            Get
                Return New OperandProperty(GetNestedName("Appointments"))
            End Get
        End Property
        Public ReadOnly Property Task() As OperandProperty
            Get
                Return New OperandProperty(GetNestedName("Task"))
            End Get
        End Property
        Public ReadOnly Property FirstName() As OperandProperty
            Get
                Return New OperandProperty(GetNestedName("FirstName"))
            End Get
        End Property
        Public ReadOnly Property LastName() As OperandProperty
            Get
                Return New OperandProperty(GetNestedName("LastName"))
            End Get
        End Property
        Public ReadOnly Property DateOfBirth() As OperandProperty
            Get
                Return New OperandProperty(GetNestedName("DateOfBirth"))
            End Get
        End Property
        Public ReadOnly Property Notes() As OperandProperty
            Get
                Return New OperandProperty(GetNestedName("Notes"))
            End Get
        End Property
        Public ReadOnly Property OccupationGUID() As OperandProperty
            Get
                Return New OperandProperty(GetNestedName("OccupationGUID"))
            End Get
        End Property
        Public ReadOnly Property MaritalStatusGUID() As OperandProperty
            Get
                Return New OperandProperty(GetNestedName("MaritalStatusGUID"))
            End Get
        End Property
        Public ReadOnly Property HealthFundGUID() As OperandProperty
            Get
                Return New OperandProperty(GetNestedName("HealthFundGUID"))
            End Get
        End Property
        Public ReadOnly Property HealthFundMemberID() As OperandProperty
            Get
                Return New OperandProperty(GetNestedName("HealthFundMemberID"))
            End Get
        End Property
        Public ReadOnly Property MedicareNo() As OperandProperty
            Get
                Return New OperandProperty(GetNestedName("MedicareNo"))
            End Get
        End Property
        Public ReadOnly Property MedicareExpiry() As OperandProperty
            Get
                Return New OperandProperty(GetNestedName("MedicareExpiry"))
            End Get
        End Property
        Public ReadOnly Property SMS_Reminder() As OperandProperty
            Get
                Return New OperandProperty(GetNestedName("SMS_Reminder"))
            End Get
        End Property
        Public ReadOnly Property Email_Reminder() As OperandProperty
            Get
                Return New OperandProperty(GetNestedName("Email_Reminder"))
            End Get
        End Property
        Public ReadOnly Property Phone_Reminder() As OperandProperty
            Get
                Return New OperandProperty(GetNestedName("Phone_Reminder"))
            End Get
        End Property
        Public ReadOnly Property ClientTitleGUID() As OperandProperty
            Get
                Return New OperandProperty(GetNestedName("ClientTitleGUID"))
            End Get
        End Property
        Public ReadOnly Property PreferredPaymentTypeGUID() As OperandProperty
            Get
                Return New OperandProperty(GetNestedName("PreferredPaymentTypeGUID"))
            End Get
        End Property
        Public ReadOnly Property DefaultConsultationTypeGUID() As OperandProperty
            Get
                Return New OperandProperty(GetNestedName("DefaultConsultationTypeGUID"))
            End Get
        End Property
        Public ReadOnly Property ClientLastUpdated() As OperandProperty
            Get
                Return New OperandProperty(GetNestedName("ClientLastUpdated"))
            End Get
        End Property
        Public ReadOnly Property ClientLastUpdatedBy() As OperandProperty
            Get
                Return New OperandProperty(GetNestedName("ClientLastUpdatedBy"))
            End Get
        End Property
        Public ReadOnly Property ClientCreated() As OperandProperty
            Get
                Return New OperandProperty(GetNestedName("ClientCreated"))
            End Get
        End Property
        Public ReadOnly Property ClientCreatedBy() As OperandProperty
            Get
                Return New OperandProperty(GetNestedName("ClientCreatedBy"))
            End Get
        End Property
        Public ReadOnly Property Deceased() As OperandProperty
            Get
                Return New OperandProperty(GetNestedName("Deceased"))
            End Get
        End Property
        Public ReadOnly Property PrivacyFormSigned() As OperandProperty
            Get
                Return New OperandProperty(GetNestedName("PrivacyFormSigned"))
            End Get
        End Property
        Public ReadOnly Property BenefitTypeGUID() As OperandProperty
            Get
                Return New OperandProperty(GetNestedName("BenefitTypeGUID"))
            End Get
        End Property
        Public ReadOnly Property ClientPractitionerID() As OperandProperty
            Get
                Return New OperandProperty(GetNestedName("ClientPractitionerID"))
            End Get
        End Property
        Public ReadOnly Property EthnicityGUID() As OperandProperty
            Get
                Return New OperandProperty(GetNestedName("EthnicityGUID"))
            End Get
        End Property
        Public ReadOnly Property Contacts() As OperandProperty
            Get
                Return New OperandProperty(GetNestedName("Contacts"))
            End Get
        End Property
        Public ReadOnly Property OccupationDetails() As OperandProperty
            Get
                Return New OperandProperty(GetNestedName("OccupationDetails"))
            End Get
        End Property
        Public ReadOnly Property AppointmentQtyOnLoad() As OperandProperty
            Get
                Return New OperandProperty(GetNestedName("AppointmentQtyOnLoad"))
            End Get
        End Property
        Public ReadOnly Property ClientGUID() As OperandProperty
            Get
                Return New OperandProperty(GetNestedName("ClientGUID"))
            End Get
        End Property
        Public ReadOnly Property Gender() As OperandProperty
            Get
                Return New OperandProperty(GetNestedName("Gender"))
            End Get
        End Property
        ''' <summary>
        ''' Also names a non-persistent property; the stored column behind it is Gender.
        ''' </summary>
        Public ReadOnly Property GenderExpanded() As OperandProperty
            Get
                Return New OperandProperty(GetNestedName("GenderExpanded"))
            End Get
        End Property
        Public ReadOnly Property MailingList() As OperandProperty
            Get
                Return New OperandProperty(GetNestedName("MailingList"))
            End Get
        End Property
        Public ReadOnly Property ClientEntryTypeID() As OperandProperty
            Get
                Return New OperandProperty(GetNestedName("ClientEntryTypeID"))
            End Get
        End Property
        Public ReadOnly Property ThirdPartyBillableGUID() As OperandProperty
            Get
                Return New OperandProperty(GetNestedName("ThirdPartyBillableGUID"))
            End Get
        End Property
        Public ReadOnly Property Locked() As OperandProperty
            Get
                Return New OperandProperty(GetNestedName("Locked"))
            End Get
        End Property
        Public ReadOnly Property LockedByUserID() As OperandProperty
            Get
                Return New OperandProperty(GetNestedName("LockedByUserID"))
            End Get
        End Property
        Public ReadOnly Property LockedDateTime() As OperandProperty
            Get
                Return New OperandProperty(GetNestedName("LockedDateTime"))
            End Get
        End Property
        Public ReadOnly Property ClientCustomText1() As OperandProperty
            Get
                Return New OperandProperty(GetNestedName("ClientCustomText1"))
            End Get
        End Property
        Public ReadOnly Property ClientCustomText2() As OperandProperty
            Get
                Return New OperandProperty(GetNestedName("ClientCustomText2"))
            End Get
        End Property
        Public ReadOnly Property ClientCustomCheck1() As OperandProperty
            Get
                Return New OperandProperty(GetNestedName("ClientCustomCheck1"))
            End Get
        End Property
        Public ReadOnly Property ClientCustomCheck2() As OperandProperty
            Get
                Return New OperandProperty(GetNestedName("ClientCustomCheck2"))
            End Get
        End Property
        Public ReadOnly Property ClientCustomCheck3() As OperandProperty
            Get
                Return New OperandProperty(GetNestedName("ClientCustomCheck3"))
            End Get
        End Property
        Public ReadOnly Property ClientCustomCheck4() As OperandProperty
            Get
                Return New OperandProperty(GetNestedName("ClientCustomCheck4"))
            End Get
        End Property
        Public ReadOnly Property ClientCustomCheck5() As OperandProperty
            Get
                Return New OperandProperty(GetNestedName("ClientCustomCheck5"))
            End Get
        End Property
        Public ReadOnly Property ClientCustomDate1() As OperandProperty
            Get
                Return New OperandProperty(GetNestedName("ClientCustomDate1"))
            End Get
        End Property
        Public ReadOnly Property ClientCustomDate2() As OperandProperty
            Get
                Return New OperandProperty(GetNestedName("ClientCustomDate2"))
            End Get
        End Property
        Public ReadOnly Property MedicareReferenceNumber() As OperandProperty
            Get
                Return New OperandProperty(GetNestedName("MedicareReferenceNumber"))
            End Get
        End Property
        Public ReadOnly Property MedicareDetailsLastVerifiedDate() As OperandProperty
            Get
                Return New OperandProperty(GetNestedName("MedicareDetailsLastVerifiedDate"))
            End Get
        End Property
        Public ReadOnly Property FriendlyClientID() As OperandProperty
            Get
                Return New OperandProperty(GetNestedName("FriendlyClientID"))
            End Get
        End Property
        Public ReadOnly Property FullName() As OperandProperty
            Get
                Return New OperandProperty(GetNestedName("FullName"))
            End Get
        End Property
        Public ReadOnly Property PreferredName() As OperandProperty
            Get
                Return New OperandProperty(GetNestedName("PreferredName"))
            End Get
        End Property
        Public ReadOnly Property RedFlag() As OperandProperty
            Get
                Return New OperandProperty(GetNestedName("RedFlag"))
            End Get
        End Property
        Public ReadOnly Property RedFlagNote() As OperandProperty
            Get
                Return New OperandProperty(GetNestedName("RedFlagNote"))
            End Get
        End Property
        Public ReadOnly Property lang_at_home() As OperandProperty
            Get
                Return New OperandProperty(GetNestedName("lang_at_home"))
            End Get
        End Property
        Public ReadOnly Property lang_other() As OperandProperty
            Get
                Return New OperandProperty(GetNestedName("lang_other"))
            End Get
        End Property
        Public ReadOnly Property eng_level() As OperandProperty
            Get
                Return New OperandProperty(GetNestedName("eng_level"))
            End Get
        End Property
        Public ReadOnly Property aboriginal() As OperandProperty
            Get
                Return New OperandProperty(GetNestedName("aboriginal"))
            End Get
        End Property
        ''' <summary>
        ''' Last operand; each persistent or calculated property above has one entry here in the
        ''' same pattern.
        ''' </summary>
        Public ReadOnly Property torres_si() As OperandProperty
            Get
                Return New OperandProperty(GetNestedName("torres_si"))
            End Get
        End Property
    End Class

End Class
End Namespace
