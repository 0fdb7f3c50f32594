' Defines two XPO persistent classes for timeslot bookings. mpappointments pairs an integer slot
' key with a string appointment identifier. bookings maps to the ts_booking_bookings table and
' holds customer, payment and reminder data for one booking. Every property setter goes through
' SetPropertyValue, so XPO sees each change and writes it when the owning session commits.
' bookings picks its own key when it is created in code, by reading the current table maximum
' through the same session.
Namespace GarnoTor.timeslots
''' <summary>
''' No PersistentAttribute is given, so XPO maps this class to a table named after the class itself.
''' </summary>
Public Class mpappointments
    Inherits DevExpress.Xpo.XPLiteObject


    ''' <summary>
    ''' The parameterless constructor is protected, so callers outside the class hierarchy must
    ''' supply a Session. That session decides where the object is loaded from and saved to.
    ''' </summary>
    Protected Sub New()
        MyBase.New()
    End Sub
    Sub New(ByVal session As DevExpress.Xpo.Session)
        MyBase.New(session)
    End Sub
    ''' <summary>
    ''' XPO uses this overload when the class metadata is already resolved, for example for derived
    ''' persistent types.
    ''' </summary>
    Protected Sub New(ByVal session As DevExpress.Xpo.Session, ByVal classInfo As DevExpress.Xpo.Metadata.XPClassInfo)
        MyBase.New(session, classInfo)
    End Sub

    Dim _slotID As Integer
    ''' <summary>
    ''' The key has no AutoGenerate setting, so nothing in this class fills SlotID. The caller must
    ''' set a unique value before saving.
    ''' </summary>
    <DevExpress.Xpo.KeyAttribute()> _
    Public Property SlotID() As Integer
        Get
            Return _slotID
        End Get
        Set(ByVal value As Integer)
            ' SetPropertyValue compares the old and new values, stores the new value in the field,
            ' and flags the property as changed. Assigning the field directly would skip this, and
            ' the change would not be persisted.
            SetPropertyValue("SlotID", _slotID, value)
        End Set
    End Property

    Private _appointmentGUID As String

    ''' <summary>
    ''' No SizeAttribute is given, so the column length is XPO's default string size, not the 255
    ''' used in bookings.
    ''' </summary>
    Public Property AppointmentGUID() As String
        Get
            Return _appointmentGUID
        End Get
        Set(ByVal value As String)
            SetPropertyValue(Of String)("AppointmentGUID", _appointmentGUID, value)
        End Set
    End Property


End Class

''' <summary>
''' XPLiteObject maps to a plain table with no extra optimistic-locking or deferred-deletion
''' columns. That keeps this class matched to the existing table layout.
''' </summary>
<DevExpress.Xpo.PersistentAttribute("ts_booking_bookings")>
Public Class bookings
    Inherits DevExpress.Xpo.XPLiteObject


    Private fid As UInt32

    <DevExpress.Xpo.KeyAttribute()>
    Public Property id As UInt32
        Get
            Return fid
        End Get
        Set(value As UInt32)
            SetPropertyValue(Of UInt32)("id", fid, value)
        End Set
    End Property

    Private fcalendar_id As UInt32

    ''' <summary>
    ''' Creates a database index named calendar_id over this column, which speeds up lookups of
    ''' bookings by calendar.
    ''' </summary>
    <DevExpress.Xpo.IndexedAttribute(Name:="calendar_id")>
    Public Property calendar_id As UInt32
        Get
            Return fcalendar_id
        End Get
        Set(value As UInt32)
            SetPropertyValue(Of UInt32)("calendar_id", fcalendar_id, value)
        End Set
    End Property

    ''' <summary>
    ''' The total, deposit and tax amounts are stored independently. Nothing in this class derives
    ''' one from another or checks that they agree.
    ''' </summary>
    Private fbooking_total As Decimal
    Public Property booking_total As Decimal
        Get
            Return fbooking_total
        End Get
        Set(value As Decimal)
            SetPropertyValue(Of Decimal)("booking_total", fbooking_total, value)
        End Set
    End Property

    Private fbooking_deposit As Decimal
    Public Property booking_deposit As Decimal
        Get
            Return fbooking_deposit
        End Get
        Set(value As Decimal)
            SetPropertyValue(Of Decimal)("booking_deposit", fbooking_deposit, value)
        End Set
    End Property

    Private fbooking_tax As Decimal
    Public Property booking_tax As Decimal
        Get
            Return fbooking_tax
        End Get
        Set(value As Decimal)
            SetPropertyValue(Of Decimal)("booking_tax", fbooking_tax, value)
        End Set
    End Property

    Private fcustomer_name As String
    ''' <summary>
    ''' Size 255 sets the column length for this text field. The other 255-sized strings below
    ''' follow the same rule.
    ''' </summary>
    <DevExpress.Xpo.SizeAttribute(255)>
    Public Property customer_name As String
        Get
            Return fcustomer_name
        End Get
        Set(value As String)
            SetPropertyValue(Of String)("customer_name", fcustomer_name, value)
        End Set
    End Property

    Private fcustomer_email As String
    <DevExpress.Xpo.SizeAttribute(255)>
    Public Property customer_email As String
        Get
            Return fcustomer_email
        End Get
        Set(value As String)
            SetPropertyValue(Of String)("customer_email", fcustomer_email, value)
        End Set
    End Property

    Private fcustomer_phone As String
    <DevExpress.Xpo.SizeAttribute(255)>
    Public Property customer_phone As String
        Get
            Return fcustomer_phone
        End Get
        Set(value As String)
            SetPropertyValue(Of String)("customer_phone", fcustomer_phone, value)
        End Set
    End Property

    Private fcustomer_country As UInt32
    Public Property customer_country As UInt32
        Get
            Return fcustomer_country
        End Get
        Set(value As UInt32)
            SetPropertyValue(Of UInt32)("customer_country", fcustomer_country, value)
        End Set
    End Property

    Private fcustomer_city As String
    <DevExpress.Xpo.SizeAttribute(255)>
    Public Property customer_city As String
        Get
            Return fcustomer_city
        End Get
        Set(value As String)
            SetPropertyValue(Of String)("customer_city", fcustomer_city, value)
        End Set
    End Property

    Private fcustomer_address As String
    <DevExpress.Xpo.SizeAttribute(255)>
    Public Property customer_address As String
        Get
            Return fcustomer_address
        End Get
        Set(value As String)
            SetPropertyValue(Of String)("customer_address", fcustomer_address, value)
        End Set
    End Property

    Private fcustomer_zip As String
    <DevExpress.Xpo.SizeAttribute(255)>
    Public Property customer_zip As String
        Get
            Return fcustomer_zip
        End Get
        Set(value As String)
            SetPropertyValue(Of String)("customer_zip", fcustomer_zip, value)
        End Set
    End Property

    Private fcustomer_notes As String
    ''' <summary>
    ''' A size of -1 means unlimited length, so the notes map to a large-text column rather than a
    ''' 255-character field.
    ''' </summary>
    <DevExpress.Xpo.SizeAttribute(-1)>
    Public Property customer_notes As String
        Get
            Return fcustomer_notes
        End Get
        Set(value As String)
            SetPropertyValue(Of String)("customer_notes", fcustomer_notes, value)
        End Set
    End Property

    Private fcc_type As String
    <DevExpress.Xpo.SizeAttribute(255)>
    Public Property cc_type As String
        Get
            Return fcc_type
        End Get
        Set(value As String)
            SetPropertyValue(Of String)("cc_type", fcc_type, value)
        End Set
    End Property

    Private fcc_num As String
    <DevExpress.Xpo.SizeAttribute(255)>
    Public Property cc_num As String
        Get
            Return fcc_num
        End Get
        Set(value As String)
            SetPropertyValue(Of String)("cc_num", fcc_num, value)
        End Set
    End Property

    Private fcc_exp As String
    <DevExpress.Xpo.SizeAttribute(255)>
    Public Property cc_exp As String
        Get
            Return fcc_exp
        End Get
        Set(value As String)
            SetPropertyValue(Of String)("cc_exp", fcc_exp, value)
        End Set
    End Property

    Private fcc_code As String
    <DevExpress.Xpo.SizeAttribute(255)>
    Public Property cc_code As String
        Get
            Return fcc_code
        End Get
        Set(value As String)
            SetPropertyValue(Of String)("cc_code", fcc_code, value)
        End Set
    End Property

    Private ftxn_id As String
    <DevExpress.Xpo.SizeAttribute(255)>
    Public Property txn_id As String
        Get
            Return ftxn_id
        End Get
        Set(value As String)
            SetPropertyValue(Of String)("txn_id", ftxn_id, value)
        End Set
    End Property

    ''' <summary>
    ''' DateTime is a value type, so a booking that was never processed holds DateTime.MinValue, not
    ''' null.
    ''' </summary>
    Private fprocessed_on As DateTime
    Public Property processed_on As DateTime
        Get
            Return fprocessed_on
        End Get
        Set(value As DateTime)
            SetPropertyValue(Of DateTime)("processed_on", fprocessed_on, value)
        End Set
    End Property

    Private freminder_email As Byte
    ''' <summary>
    ''' Stored as a single byte. This class does not interpret the value.
    ''' </summary>
    Public Property reminder_email As Byte
        Get
            Return freminder_email
        End Get
        Set(value As Byte)
            SetPropertyValue(Of Byte)("reminder_email", freminder_email, value)
        End Set
    End Property

    Private freminder_sms As Byte
    Public Property reminder_sms As Byte
        Get
            Return freminder_sms
        End Get
        Set(value As Byte)
            SetPropertyValue(Of Byte)("reminder_sms", freminder_sms, value)
        End Set
    End Property

    Private fcreated As DateTime
    Public Property created As DateTime
        Get
            Return fcreated
        End Get
        Set(value As DateTime)
            SetPropertyValue(Of DateTime)("created", fcreated, value)
        End Set
    End Property

    ''' <summary>
    ''' This is the only constructor, so every bookings instance must be created within a Session.
    ''' </summary>
    Public Sub New(ByVal session As DevExpress.Xpo.Session)
        MyBase.New(session)
    End Sub

    ''' <summary>
    ''' XPO runs AfterConstruction only for objects newly created in code, not for objects loaded
    ''' from the table, so existing ids are never renumbered.
    ''' </summary>
    Public Overrides Sub AfterConstruction()
        MyBase.AfterConstruction()
        ' COALESCE turns the NULL that MAX returns on an empty table into 0. An empty table gives
        ' 0 and then id 1; a table whose highest ID is 41 gives 42. The scalar is converted with
        ' CInt, so it must fit in an Integer.
        Dim maxID As Integer = CInt(Session.ExecuteScalar("SELECT COALESCE(MAX(ID), 0) FROM ts_booking_bookings"))
        ' The value is computed from committed rows only. Two bookings constructed before either
        ' one is saved both receive the same id.
        id = CUInt(maxID + 1)


    End Sub
    ''' <summary>
    ''' These last three string properties have no SizeAttribute, so they use XPO's default column
    ''' length.
    ''' </summary>
    Dim _booking_status As String
    Public Property booking_status As String
        Get
            Return _booking_status

        End Get
        Set(value As String)
            SetPropertyValue(Of String)("booking_status", _booking_status, value)
        End Set
    End Property
    ''' <summary>
    ''' Stored as free text. This class puts no check on which payment methods or options are
    ''' allowed.
    ''' </summary>
    Dim _payment_method As String
    Public Property payment_method As String
        Get
            Return _payment_method

        End Get
        Set(value As String)
            SetPropertyValue(Of String)("payment_method", _payment_method, value)
        End Set
    End Property

    Dim _payment_option As String
    Public Property payment_option As String
        Get
            Return _payment_option

        End Get
        Set(value As String)
            SetPropertyValue(Of String)("payment_option", _payment_option, value)
        End Set
    End Property



End Class

End Namespace
