' Defines XPO persistent classes for an audit record of each online-booking action and a
' scheduler-style practitioner appointment row, plus a helper that supplies stored booking slots
' per client. Both entity classes derive from XPLiteObject, so they have no optimistic-locking or
' deferred-deletion columns. Every property setter goes through SetPropertyValue, so the owning
' Session sees each change and writes it when the session or unit of work commits. New objects
' must be created against a Session before being saved.
Imports DevExpress.Xpo
Imports DevExpress.Xpo.DB
Imports DevExpress.Xpo.Metadata
Imports DevExpress.Xpo.Metadata.Helpers
Imports DevExpress.Xpo.Helpers
Imports System.Linq.Expressions
Imports System.Runtime.InteropServices

Public Class OnlineBookingAuditLog
    Inherits XPLiteObject

    Private _onlineBookingAuditLogID As Integer
    ''' <summary>
    ''' Key(True) makes the database assign this integer on insert, so a new, unsaved audit row
    ''' reads 0 here until it is committed.
    ''' </summary>
    <Key(True)>
    Public Property OnlineBookingAuditLogID As Integer
        Get
            Return _onlineBookingAuditLogID
        End Get
        Set(value As Integer)
            ' SetPropertyValue assigns the backing field by reference and raises a change
            ' notification only when the value differs, which marks the object as modified for the
            ' session.
            SetPropertyValue("OnlineBookingAuditLogID", _onlineBookingAuditLogID, value)
        End Set
    End Property

    Private _actionDateTime As DateTime
    Public Property ActionDateTime As DateTime
        Get
            Return _actionDateTime
        End Get
        Set(ByVal value As DateTime)
            SetPropertyValue("ActionDateTime", _actionDateTime, value)
        End Set
    End Property

    Private _callerGUID As Guid
    Public Property CallerGUID As Guid
        Get
            Return _callerGUID
        End Get
        Set(ByVal value As Guid)
            SetPropertyValue(Of Guid)("CallerGUID", _callerGUID, value)
        End Set
    End Property

    Private _action As String
    ''' <summary>
    ''' Size(1) maps Action to a one-character column, so it can hold only a single-letter code.
    ''' </summary>
    <Size(1)>
    Public Property Action As String
        Get
            Return _action
        End Get
        Set(ByVal value As String)
            SetPropertyValue(Of String)("Action", _action, value)
        End Set
    End Property

    Private _notes As String
    ''' <summary>
    ''' Notes maps to a column capped at 255 characters.
    ''' </summary>
    <Size(255)>
    Public Property Notes As String
        Get
            Return _notes
        End Get
        Set(ByVal value As String)
            SetPropertyValue(Of String)("Notes", _notes, value)
        End Set
    End Property

    ''' <summary>
    ''' Stored as a plain integer rather than an XPO reference, so no association or foreign key is
    ''' created and audit rows are linked to bookings only by matching values.
    ''' </summary>
    Private _onlineBookingID As Integer
    Public Property OnlineBookingID As Integer
        Get
            Return _onlineBookingID
        End Get
        Set(ByVal value As Integer)
            SetPropertyValue("OnlineBookingID", _onlineBookingID, value)
        End Set
    End Property

    ''' <summary>
    ''' The private parameterless and class-info constructors, with the Friend session constructor,
    ''' mean code outside this assembly cannot create audit rows directly.
    ''' </summary>
    Private Sub New()
    End Sub
    Friend Sub New(ByVal session As Session)
        MyBase.New(session)
    End Sub
    Private Sub New(ByVal session As Session, ByVal classInfo As XPClassInfo)
        MyBase.New(session, classInfo)
    End Sub

    Public Overrides Sub AfterConstruction()
        MyBase.AfterConstruction()

        ' AfterConstruction runs only for objects newly created in code, not for rows loaded from
        ' the database, so loaded records keep their stored time; Now gives local time, not UTC.
        ActionDateTime = Now
    End Sub

End Class
<ComVisible(False)>
Public Class PractitionerSchedule
    Inherits XPLiteObject
    ''' <summary>
    ''' The key is a private field marked persistent explicitly; with Key(True) on a Guid, XPO
    ''' generates the value for a new object when it is saved.
    ''' </summary>
    <Key(True), Persistent()> _
    Dim PractitionerScheduleGUID As Guid
    ''' <summary>
    ''' PersistentAlias lets criteria and sorting use ID, which resolves to the key column, while
    ''' the key itself stays read-only from outside.
    ''' </summary>
    <PersistentAlias("PractitionerScheduleGUID")>
    Public ReadOnly Property ID As Guid
        Get
            Return PractitionerScheduleGUID
        End Get
    End Property
    ''' <summary>
    ''' Implicitly calls the base parameterless constructor, which binds the object to XPO's default
    ''' session.
    ''' </summary>
    Public Sub New()
    End Sub
    Public Sub New(session As Session)
        MyBase.New(session)
    End Sub
    Public Overrides Sub AfterConstruction()
        MyBase.AfterConstruction()
    End Sub

    Private _appointmentType As Integer
    Public Property AppointmentType As Integer
        Get
            Return _appointmentType
        End Get
        Set(ByVal value As Integer)
            SetPropertyValue("AppointmentType", _appointmentType, value)
        End Set
    End Property

    Private _startDate As Date
    Public Property StartDate As Date
        Get
            Return _startDate
        End Get
        Set(ByVal value As Date)
            SetPropertyValue("StartDate", _startDate, value)
        End Set
    End Property

    Private _endDate As Date
    Public Property EndDate As Date
        Get
            Return _endDate
        End Get
        Set(ByVal value As Date)
            SetPropertyValue("EndDate", _endDate, value)
        End Set
    End Property

    Private _allDay As Boolean
    Public Property AllDay As Boolean
        Get
            Return _allDay
        End Get
        Set(ByVal value As Boolean)
            SetPropertyValue(Of Boolean)("AllDay", _allDay, value)
        End Set
    End Property

    Private _subject As String
    ''' <summary>
    ''' Subject and Location carry no Size attribute, so they use XPO's default string column
    ''' length.
    ''' </summary>
    Public Property Subject As String
        Get
            Return _subject
        End Get
        Set(ByVal value As String)
            SetPropertyValue(Of String)("Subject", _subject, value)
        End Set
    End Property

    Private _location As String
    Public Property Location As String
        Get
            Return _location
        End Get
        Set(ByVal value As String)
            SetPropertyValue(Of String)("Location", _location, value)
        End Set
    End Property

    Private _description As String
    ''' <summary>
    ''' Unlimited maps Description, RecurrenceInfo and ReminderInfo to large-text columns with no
    ''' length cap.
    ''' </summary>
    <Size(SizeAttribute.Unlimited)>
    Public Property Description As String
        Get
            Return _description
        End Get
        Set(ByVal value As String)
            SetPropertyValue(Of String)("Description", _description, value)
        End Set
    End Property

    Private _status As Integer
    Public Property Status As Integer
        Get
            Return _status
        End Get
        Set(ByVal value As Integer)
            SetPropertyValue("Status", _status, value)
        End Set
    End Property

    Private _label As Long
    Public Property Label As Long
        Get
            Return _label
        End Get
        Set(ByVal value As Long)
            SetPropertyValue(Of Long)("Label", _label, value)
        End Set
    End Property

    Private _recurrenceInfo As String
    <Size(SizeAttribute.Unlimited)>
    Public Property RecurrenceInfo As String
        Get
            Return _recurrenceInfo
        End Get
        Set(ByVal value As String)
            SetPropertyValue(Of String)("RecurrenceInfo", _recurrenceInfo, value)
        End Set
    End Property

    Private _reminderInfo As String
    <Size(SizeAttribute.Unlimited)>
    Public Property ReminderInfo As String
        Get
            Return _reminderInfo
        End Get
        Set(ByVal value As String)
            SetPropertyValue(Of String)("ReminderInfo", _reminderInfo, value)
        End Set
    End Property

    Private _resourceID As Integer
    Public Property ResourceID As Integer
        Get
            Return _resourceID
        End Get
        Set(ByVal value As Integer)
            SetPropertyValue("ResourceID", _resourceID, value)
        End Set
    End Property

End Class
<ComVisible(False)>
Public Class StoredBookingSlots

    ''' <summary>
    ''' Returns a new, empty dictionary for every ClientGUID, so callers always receive zero slots
    ''' and must handle that case.
    ''' </summary>
    Public Shared Function GetList(ClientGUID As Guid) As Dictionary(Of Integer, Guid)
        Return New Dictionary(Of Integer, Guid)
    End Function
End Class
