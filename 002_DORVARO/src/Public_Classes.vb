' Declares three booking-related types. OnlineBooking and Locations are XPO persistent objects
' whose private fields change only through SetPropertyValue, so their Session tracks edits.
' MPOnlineBooking is a plain class with auto-properties that carries booking values without any
' session or change tracking. OnlineBooking lets XPO generate its integer key, whereas Locations
' expects the caller to supply LocationID. Locations uses the same lazily created shared Fields
' pattern as Appointments, but its FieldsClass declares no operands of its own.
Imports DevExpress.Xpo
Imports System.Runtime.InteropServices

''' <summary>
''' Visible to COM, unlike Appointments and Locations, and mapped without the lock and
''' deferred-deletion columns because it derives from XPLiteObject.
''' </summary>
<ComVisibleAttribute(True)>
Public Class OnlineBooking
    Inherits XPLiteObject

    Private _onlineBookingID As Integer
    Private _appointmentGUID As Guid
    Private _appointmentTime As Date
    Private _appointmentEndTime As Date
    Private _locationID As Integer
    Private _practitionerID As Integer
    Private _description As String
    Private _onlineBookingStatusID As Integer
    ''' <summary>
    ''' Stored as given; nothing in this class computes or checks the hash.
    ''' </summary>
    Private _hash As Integer

    ''' <summary>
    ''' Key(True) on an Integer makes XPO let the database generate the value, which becomes
    ''' available once the object has been saved.
    ''' </summary>
    <Key(True)>
    Public Property OnlineBookingID As Integer
        Get
            Return _onlineBookingID
        End Get
        Set(value As Integer)
            SetPropertyValue("OnlineBookingID", _onlineBookingID, value)
        End Set
    End Property

    ''' <summary>
    ''' Holds a Guid of the same type as Appointments.AppointmentGUID, but no association attribute
    ''' ties the two, so any link depends on the code that sets it.
    ''' </summary>
    Public Property AppointmentGUID As Guid
        Get
            Return _appointmentGUID
        End Get
        Set(value As Guid)
            SetPropertyValue("AppointmentGUID", _appointmentGUID, value)
        End Set
    End Property

    Public Property AppointmentTime As Date
        Get
            Return _appointmentTime
        End Get
        Set(value As Date)
            SetPropertyValue("AppointmentTime", _appointmentTime, value)
        End Set
    End Property

    Public Property AppointmentEndTime As Date
        Get
            Return _appointmentEndTime
        End Get
        Set(value As Date)
            SetPropertyValue("AppointmentEndTime", _appointmentEndTime, value)
        End Set
    End Property

    Public Property LocationID As Integer
        Get
            Return _locationID
        End Get
        Set(value As Integer)
            SetPropertyValue("LocationID", _locationID, value)
        End Set
    End Property

    Public Property PractitionerID As Integer
        Get
            Return _practitionerID
        End Get
        Set(value As Integer)
            SetPropertyValue("PractitionerID", _practitionerID, value)
        End Set
    End Property

    ''' <summary>
    ''' Limited to 255 characters in the mapped column.
    ''' </summary>
    <Size(255)>
    Public Property Description As String
        Get
            Return _description
        End Get
        Set(value As String)
            SetPropertyValue("Description", _description, value)
        End Set
    End Property

    Public Property OnlineBookingStatusID As Integer
        Get
            Return _onlineBookingStatusID
        End Get
        Set(value As Integer)
            SetPropertyValue("OnlineBookingStatusID", _onlineBookingStatusID, value)
        End Set
    End Property

    Public Property Hash As Integer
        Get
            Return _hash
        End Get
        Set(value As Integer)
            SetPropertyValue("Hash", _hash, value)
        End Set
    End Property

    ''' <summary>
    ''' Adds no defaults, so a new booking keeps 0 for its integers, DateTime.MinValue for its dates
    ''' and Nothing for Description until assigned.
    ''' </summary>
    Public Overrides Sub AfterConstruction()
        MyBase.AfterConstruction()
    End Sub

    ''' <summary>
    ''' This is the only constructor, so every instance must be created with an explicit Session;
    ''' there is no fallback to the default session.
    ''' </summary>
    Public Sub New(ByVal session As Session)
        MyBase.New(session)
    End Sub
End Class

''' <summary>
''' A plain data holder rather than a persistent object. Assigning its properties neither touches a
''' session nor saves anything, and its members mix names used by OnlineBooking and Appointments.
''' </summary>
Public Class MPOnlineBooking
    Public Property AppointmentGUID As Guid
    Public Property AppointmentStartTime As Date
    Public Property AppointmentEndTime As Date
    Public Property LocationID As Integer
    Public Property PractitionerID As Integer
    Public Property ClientGUID As Guid
    ''' <summary>
    ''' Named DescriptionString, so it does not line up by name with OnlineBooking.Description when
    ''' values are copied between the two.
    ''' </summary>
    Public Property DescriptionString As String
    Public Property AppointmentCreatedBy As Integer
    Public Property CancellationReasonGUID As Guid
    Public Property OutlookEntryID As String
    Public Property StatusID As Integer
    Public Property AppointmentLastUpdated As Date
    Public Property OnlineBookingID As Integer
End Class

''' <summary>
''' Hidden from COM; the base type is written fully qualified but is the same XPLiteObject used
''' above.
''' </summary>
<ComVisible(False)>
Public Class Locations
    Inherits Global.DevExpress.Xpo.XPLiteObject

    Private fLocationID As Integer
    Private fLocation As String
    Private fLocationAddressLine1 As String
    Private fLocationAddressLine2 As String
    Private fLocationPhone As String
    Private fLocationEmail As String
    Private fLocationFax As String
    Private fLocationColour As Integer
    Private fLocationNextInvoiceNumber As Integer
    Private fLocationNextPaymentNumber As Integer
    Private fPostcodeGUID As System.Guid
    Private fLocationInactive As Boolean
    Private fLocationAbbreviation As String
    ''' <summary>
    ''' Shared cache for the Fields property, created on first access.
    ''' </summary>
    Private Shared _Fields As FieldsClass
    ''' <summary>
    ''' Key without True means XPO does not generate LocationID, so a caller must assign a unique
    ''' value before a new location is saved.
    ''' </summary>
    <Key()>
    Public Property LocationID As Integer
        Get
            Return Me.fLocationID
        End Get
        Set(value As Integer)
            SetPropertyValue(Of Integer)("LocationID", Me.fLocationID, value)
        End Set
    End Property

    ''' <summary>
    ''' The Size attributes set column lengths: 50 for the name and e-mail, 200 for each address
    ''' line, 14 for phone and fax and 3 for the abbreviation.
    ''' </summary>
    <Size(50)>
    Public Property Location As String
        Get
            Return Me.fLocation
        End Get
        Set(value As String)
            SetPropertyValue(Of String)("Location", Me.fLocation, value)
        End Set
    End Property

    <Size(200)>
    Public Property LocationAddressLine1 As String
        Get
            Return Me.fLocationAddressLine1
        End Get
        Set(value As String)
            SetPropertyValue(Of String)("LocationAddressLine1", Me.fLocationAddressLine1, value)
        End Set
    End Property

    <Size(200)>
    Public Property LocationAddressLine2 As String
        Get
            Return Me.fLocationAddressLine2
        End Get
        Set(value As String)
            SetPropertyValue(Of String)("LocationAddressLine2", Me.fLocationAddressLine2, value)
        End Set
    End Property

    <Size(14)>
    Public Property LocationPhone As String
        Get
            Return Me.fLocationPhone
        End Get
        Set(value As String)
            SetPropertyValue(Of String)("LocationPhone", Me.fLocationPhone, value)
        End Set
    End Property

    <Size(50)>
    Public Property LocationEmail As String
        Get
            Return Me.fLocationEmail
        End Get
        Set(value As String)
            SetPropertyValue(Of String)("LocationEmail", Me.fLocationEmail, value)
        End Set
    End Property

    <Size(14)>
    Public Property LocationFax As String
        Get
            Return Me.fLocationFax
        End Get
        Set(value As String)
            SetPropertyValue(Of String)("LocationFax", Me.fLocationFax, value)
        End Set
    End Property

    Public Property LocationColour As Integer
        Get
            Return Me.fLocationColour
        End Get
        Set(value As Integer)
            SetPropertyValue(Of Integer)("LocationColour", Me.fLocationColour, value)
        End Set
    End Property

    ''' <summary>
    ''' Stored only; nothing in this class increments or reserves the next invoice or payment
    ''' number.
    ''' </summary>
    Public Property LocationNextInvoiceNumber As Integer
        Get
            Return Me.fLocationNextInvoiceNumber
        End Get
        Set(value As Integer)
            SetPropertyValue(Of Integer)("LocationNextInvoiceNumber", Me.fLocationNextInvoiceNumber, value)
        End Set
    End Property

    Public Property LocationNextPaymentNumber As Integer
        Get
            Return Me.fLocationNextPaymentNumber
        End Get
        Set(value As Integer)
            SetPropertyValue(Of Integer)("LocationNextPaymentNumber", Me.fLocationNextPaymentNumber, value)
        End Set
    End Property

    Public Property PostcodeGUID As System.Guid
        Get
            Return Me.fPostcodeGUID
        End Get
        Set(value As System.Guid)
            SetPropertyValue(Of System.Guid)("PostcodeGUID", Me.fPostcodeGUID, value)
        End Set
    End Property

    Public Property LocationInactive As Boolean
        Get
            Return Me.fLocationInactive
        End Get
        Set(value As Boolean)
            SetPropertyValue(Of Boolean)("LocationInactive", Me.fLocationInactive, value)
        End Set
    End Property

    <Size(3)>
    Public Property LocationAbbreviation As String
        Get
            Return Me.fLocationAbbreviation
        End Get
        Set(value As String)
            SetPropertyValue(Of String)("LocationAbbreviation", Me.fLocationAbbreviation, value)
        End Set
    End Property

    ''' <summary>
    ''' Binds the object to the caller's Session.
    ''' </summary>
    Public Sub New(ByVal session As Session)
        MyBase.New(session)
    End Sub

    ''' <summary>
    ''' Falls back to Session.DefaultSession when no session is given.
    ''' </summary>
    Public Sub New()
        MyBase.New(Session.DefaultSession)
    End Sub

    ''' <summary>
    ''' Adds no defaults, so every column starts at its type's default value.
    ''' </summary>
    Public Overrides Sub AfterConstruction()
        MyBase.AfterConstruction()

    End Sub
    ''' <summary>
    ''' Lazy creation: the first read builds the FieldsClass, and later reads return the same
    ''' instance.
    ''' </summary>
    Public Shared ReadOnly Property Fields() As FieldsClass
        Get
            If Object.ReferenceEquals(_Fields, Nothing) Then
                _Fields = New FieldsClass()
            End If
            Return _Fields
        End Get
    End Property
    ''' <summary>
    ''' Declares no operands of its own, so it offers only what PersistentBase.FieldsClass provides.
    ''' </summary>
    Public Class FieldsClass
        Inherits PersistentBase.FieldsClass
        Public Sub New()
        End Sub
        ''' <summary>
        ''' Passes the property path to the base, which uses it to prefix nested member names.
        ''' </summary>
        Public Sub New(ByVal propertyName As String)
            MyBase.New(propertyName)
        End Sub


    End Class
End Class
