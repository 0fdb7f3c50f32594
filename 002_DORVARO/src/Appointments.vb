' Maps one appointment row to an XPO persistent object. Each stored value sits in a private field
' and is written only through SetPropertyValue, so the owning Session sees the change and marks
' the object for saving. New instances get their starting values in AfterConstruction, which XPO
' calls for newly created objects and not for rows loaded from the database. A few read-only
' members derive display text or the calendar day from the start time instead of holding data of
' their own. The nested FieldsClass, reached through the shared Fields property, hands out
' OperandProperty objects for building criteria against these members by name.
Imports DevExpress.Xpo
Imports DevExpress.Data.Filtering
Imports System.Runtime.InteropServices

''' <summary>
''' Hidden from COM. XPLiteObject maps the class to a table without the optimistic-lock and
''' deferred-deletion columns that XPObject adds, so deleting an instance removes its row.
''' </summary>
<ComVisibleAttribute(False)>
Public Class Appointments
    Inherits XPLiteObject

    ''' <summary>
    ''' Backing fields for the persistent properties. DateTime fields hold DateTime.MinValue,
    ''' Booleans hold False and numbers hold 0 until a setter or AfterConstruction assigns them.
    ''' </summary>
    Private fAppointmentCreated As DateTime
    Private fAppointmentCreatedBy As Integer
    Private fReminderSent As Boolean
    Private fClientHasArrived As Boolean
    Private fAppointmentNotes As String
    Private fAppointmentConfirmationLetter As Boolean
    Private fAppointmentStartTime As DateTime
    ''' <summary>
    ''' Written by the AppointmentDate setter but never read by its getter, which works from
    ''' fAppointmentStartTime instead.
    ''' </summary>
    Private fAppointmentDate As DateTime
    Private fAppointmentEndTime As DateTime
    Private fPractitionerID As Integer
    Private fRecurrenceInfo As String
    Private fReminderInfo As String
    Private fAppointmentConfirmationLetterDate As DateTime
    Private fAppointmentConfirmationLetterSent As Boolean
    Private fAllDay As Boolean
    Private fStatusID As Integer
    Private fLabelID As Integer
    Private fTypeID As Integer
    Private fAppointmentCancelled As Boolean
    Private fAppointmentTypeID As Integer
    Private fCancellationReasonGUID As Guid
    Private fAppointmentGUID As Guid
    Private fAppointmentGLGUID As Guid
    Private fAppointmentItemGUID As Guid
    ''' <summary>
    ''' Backs ClientGUID. XPO goes by the property name passed to SetPropertyValue, not by this
    ''' field's name, so the different prefix has no effect on mapping.
    ''' </summary>
    Private m_clientGuid As Guid
    Private fAppointmentReferralGUID As Guid
    Private fOutlookEntryID As String
    Private _appointmentLastUpdated As Date
    Private _appointmentInvoiced As Boolean
    Public Property AppointmentCreated As DateTime
        Get
            Return fAppointmentCreated
        End Get
        Set(value As DateTime)
            ' SetPropertyValue compares the old and new value, assigns the field by reference and
            ' raises the change notification only when they differ. Every setter in this class
            ' follows this pattern, and the string must match the property name or the
            ' notification names the wrong member.
            SetPropertyValue("AppointmentCreated", fAppointmentCreated, value)
        End Set
    End Property

    Public Property AppointmentCreatedBy As Integer
        Get
            Return fAppointmentCreatedBy
        End Get
        Set(value As Integer)
            SetPropertyValue("AppointmentCreatedBy", fAppointmentCreatedBy, value)
        End Set
    End Property

    Public Property ReminderSent As Boolean
        Get
            Return fReminderSent
        End Get
        Set(value As Boolean)
            SetPropertyValue("ReminderSent", fReminderSent, value)
        End Set
    End Property

    Public Property ClientHasArrived As Boolean
        Get
            Return fClientHasArrived
        End Get
        Set(value As Boolean)
            SetPropertyValue("ClientHasArrived", fClientHasArrived, value)
        End Set
    End Property

    ''' <summary>
    ''' Size(-1) asks XPO for an unlimited-length text column rather than the default string length.
    ''' </summary>
    <Size(-1)>
    Public Property AppointmentNotes As String
        Get
            Return fAppointmentNotes
        End Get
        Set(value As String)
            SetPropertyValue("AppointmentNotes", fAppointmentNotes, value)
        End Set
    End Property

    Public Property AppointmentConfirmationLetter As Boolean
        Get
            Return fAppointmentConfirmationLetter
        End Get
        Set(value As Boolean)
            SetPropertyValue("AppointmentConfirmationLetter", fAppointmentConfirmationLetter, value)
        End Set
    End Property

    Public Property AppointmentStartTime As DateTime
        Get
            Return fAppointmentStartTime
        End Get
        Set(value As DateTime)
            SetPropertyValue("AppointmentStartTime", fAppointmentStartTime, value)
        End Set
    End Property

    ''' <summary>
    ''' Read from the start time, not from the value last given to the setter, so assigning
    ''' AppointmentDate does not change what this property returns.
    ''' </summary>
    Public Property AppointmentDate As DateTime
        Get
            ' Formatting to yyyy-MM-dd and parsing back with CDate drops the time of day. A start
            ' at 14:30 on a given day therefore comes back as 00:00 on that same day, and moving
            ' AppointmentStartTime to another day moves this value with it.
            Return CDate(Format(fAppointmentStartTime, "yyyy-MM-dd"))
        End Get
        Set(value As DateTime)
            SetPropertyValue("AppointmentDate", fAppointmentDate, value)
        End Set
    End Property

    Public Property AppointmentEndTime As DateTime
        Get
            Return fAppointmentEndTime
        End Get
        Set(value As DateTime)
            SetPropertyValue("AppointmentEndTime", fAppointmentEndTime, value)
        End Set
    End Property

    Public Property PractitionerID As Integer
        Get
            Return fPractitionerID
        End Get
        Set(value As Integer)
            SetPropertyValue("PractitionerID", fPractitionerID, value)
        End Set
    End Property

    ''' <summary>
    ''' Unlimited-length text. Nothing in this class parses or checks the recurrence content; it is
    ''' stored as given.
    ''' </summary>
    <Size(-1)>
    Public Property RecurrenceInfo As String
        Get
            Return fRecurrenceInfo
        End Get
        Set(value As String)
            SetPropertyValue("RecurrenceInfo", fRecurrenceInfo, value)
        End Set
    End Property

    <Size(-1)>
    Public Property ReminderInfo As String
        Get
            Return fReminderInfo
        End Get
        Set(value As String)
            SetPropertyValue("ReminderInfo", fReminderInfo, value)
        End Set
    End Property

    Public Property AppointmentConfirmationLetterDate As DateTime
        Get
            Return fAppointmentConfirmationLetterDate
        End Get
        Set(value As DateTime)
            SetPropertyValue("AppointmentConfirmationLetterDate", fAppointmentConfirmationLetterDate, value)
        End Set
    End Property

    Public Property AppointmentConfirmationLetterSent As Boolean
        Get
            Return fAppointmentConfirmationLetterSent
        End Get
        Set(value As Boolean)
            SetPropertyValue("AppointmentConfirmationLetterSent", fAppointmentConfirmationLetterSent, value)
        End Set
    End Property

    Public Property AllDay As Boolean
        Get
            Return fAllDay
        End Get
        Set(value As Boolean)
            SetPropertyValue("AllDay", fAllDay, value)
        End Set
    End Property

    Public Property StatusID As Integer
        Get
            Return fStatusID
        End Get
        Set(value As Integer)
            SetPropertyValue("StatusID", fStatusID, value)
        End Set
    End Property

    Public Property LabelID As Integer
        Get
            Return fLabelID
        End Get
        Set(value As Integer)
            SetPropertyValue("LabelID", fLabelID, value)
        End Set
    End Property

    Public Property TypeID As Integer
        Get
            Return fTypeID
        End Get
        Set(value As Integer)
            SetPropertyValue("TypeID", fTypeID, value)
        End Set
    End Property

    Public Property AppointmentCancelled As Boolean
        Get
            Return fAppointmentCancelled
        End Get
        Set(value As Boolean)
            SetPropertyValue("AppointmentCancelled", fAppointmentCancelled, value)
        End Set
    End Property

    Public Property AppointmentTypeID As Integer
        Get
            Return fAppointmentTypeID
        End Get
        Set(value As Integer)
            SetPropertyValue("AppointmentTypeID", fAppointmentTypeID, value)
        End Set
    End Property

    Public Property CancellationReasonGUID As Guid
        Get
            Return fCancellationReasonGUID
        End Get
        Set(value As Guid)
            SetPropertyValue("CancellationReasonGUID", fCancellationReasonGUID, value)
        End Set
    End Property

    ''' <summary>
    ''' Key(True) makes XPO generate the Guid key itself, so callers do not assign AppointmentGUID
    ''' for new rows.
    ''' </summary>
    <Key(True)>
    Public Property AppointmentGUID As Guid
        Get
            Return fAppointmentGUID
        End Get
        Set(value As Guid)
            SetPropertyValue("AppointmentGUID", fAppointmentGUID, value)
        End Set
    End Property

    Public Property AppointmentGLGUID As Guid
        Get
            Return fAppointmentGLGUID
        End Get
        Set(value As Guid)
            SetPropertyValue("AppointmentGLGUID", fAppointmentGLGUID, value)
        End Set
    End Property

    Public Property AppointmentItemGUID As Guid
        Get
            Return fAppointmentItemGUID
        End Get
        Set(value As Guid)
            SetPropertyValue("AppointmentItemGUID", fAppointmentItemGUID, value)
        End Set
    End Property

    ''' <summary>
    ''' Has no setter and no backing field, so it is recomputed from the start time on each read.
    ''' </summary>
    Public ReadOnly Property DateFormat As String
        Get
            ' D is the long date pattern of the current culture, so the text changes with the
            ' thread's culture settings.
            Return fAppointmentStartTime.ToString("D")
        End Get
    End Property

    Public ReadOnly Property TimeFormat As String
        Get
            ' t is the short time pattern of the current culture, giving hours and minutes only.
            Return fAppointmentStartTime.ToString("t")
        End Get
    End Property

    Public Property ClientGUID As Guid
        Get
            Return m_clientGuid
        End Get
        Set(value As Guid)
            SetPropertyValue("ClientGUID", m_clientGuid, value)
        End Set
    End Property

    Public Property AppointmentReferralGUID As Guid
        Get
            Return fAppointmentReferralGUID
        End Get
        Set(value As Guid)
            SetPropertyValue("AppointmentReferralGUID", fAppointmentReferralGUID, value)
        End Set
    End Property

    ''' <summary>
    ''' Limited to 255 characters in the mapped column.
    ''' </summary>
    <Size(255)>
    Public Property OutlookEntryID As String
        Get
            Return fOutlookEntryID
        End Get
        Set(value As String)
            SetPropertyValue("OutlookEntryID", fOutlookEntryID, value)
        End Set
    End Property

    ''' <summary>
    ''' Binds the object to XPO's Session.DefaultSession, so it is saved and loaded through that
    ''' shared session rather than one the caller owns.
    ''' </summary>
    Public Sub New()
        MyBase.New(Session.DefaultSession)
    End Sub

    ''' <summary>
    ''' Preferred when the caller manages its own Session or unit of work.
    ''' </summary>
    Public Sub New(ByVal session As Session)
        MyBase.New(session)
    End Sub

    ''' <summary>
    ''' Runs only for newly created objects, so these defaults never overwrite values loaded from an
    ''' existing row.
    ''' </summary>
    Public Overrides Sub AfterConstruction()
        MyBase.AfterConstruction()
        AllDay = False
        AppointmentCancelled = False
        ' Now is local machine time, including the time of day.
        AppointmentCreated = Now
        AppointmentConfirmationLetter = False
        AppointmentConfirmationLetterSent = False
        ' New appointments start with 1 for creator, appointment type, label, practitioner and
        ' status, while TypeID starts at 0. These are literal values; nothing here looks them up.
        AppointmentCreatedBy = 1
        ' Set through its property like the others, so the initial value also goes through
        ' SetPropertyValue.
        AppointmentInvoiced = False
        AppointmentTypeID = 1

        ClientHasArrived = False
        LabelID = 1
        PractitionerID = 1

        ReminderSent = False
        StatusID = 1
        TypeID = 0
    End Sub

    ''' <summary>
    ''' Shared across all instances and created on first use by the Fields getter.
    ''' </summary>
    Private Shared _fields As FieldsClass

    ''' <summary>
    ''' Overloads Shared gives this class its own Fields, so callers get the operands declared in
    ''' this FieldsClass rather than only the base ones.
    ''' </summary>
    Public Overloads Shared ReadOnly Property Fields As FieldsClass
        Get
            ' Lazy creation: the first read builds the FieldsClass, and later reads return that
            ' same instance.
            If ReferenceEquals(_fields, Nothing) Then
                _fields = New FieldsClass()
            End If
            Return _fields
        End Get
    End Property

    ''' <summary>
    ''' Not set in AfterConstruction, so a new appointment holds DateTime.MinValue here until a
    ''' caller assigns it.
    ''' </summary>
    Public Property AppointmentLastUpdated As Date
        Get
            Return _appointmentLastUpdated
        End Get
        Set(value As Date)
            SetPropertyValue("AppointmentLastUpdated", _appointmentLastUpdated, value)
        End Set
    End Property

    Public Property AppointmentInvoiced As Boolean
        Get
            Return _appointmentInvoiced
        End Get
        Set(value As Boolean)
            SetPropertyValue("AppointmentInvoiced", _appointmentInvoiced, value)
        End Set
    End Property

    ''' <summary>
    ''' Builds criteria operands by name. Each getter below creates a new OperandProperty on every
    ''' call, so operands can be combined freely without sharing state.
    ''' </summary>
    Public Class FieldsClass
        Inherits PersistentBase.FieldsClass

        ''' <summary>
        ''' Without a property path, GetNestedName returns member names as they stand, for criteria
        ''' on Appointments itself.
        ''' </summary>
        Public Sub New()
        End Sub

        ''' <summary>
        ''' With a path, GetNestedName prefixes each member name with it, so operands can address
        ''' these members through a reference property of another object.
        ''' </summary>
        Public Sub New(propertyName As String)
            MyBase.New(propertyName)
        End Sub

        ''' <summary>
        ''' For example, Appointments.Fields.AppointmentCreated yields an OperandProperty naming
        ''' AppointmentCreated, which can be compared inside a CriteriaOperator.
        ''' </summary>
        Public ReadOnly Property AppointmentCreated As OperandProperty
            Get
                Return New OperandProperty(GetNestedName("AppointmentCreated"))
            End Get
        End Property

        Public ReadOnly Property AppointmentCreatedBy As OperandProperty
            Get
                Return New OperandProperty(GetNestedName("AppointmentCreatedBy"))
            End Get
        End Property

        Public ReadOnly Property ReminderSent As OperandProperty
            Get
                Return New OperandProperty(GetNestedName("ReminderSent"))
            End Get
        End Property

        Public ReadOnly Property ClientHasArrived As OperandProperty
            Get
                Return New OperandProperty(GetNestedName("ClientHasArrived"))
            End Get
        End Property

        Public ReadOnly Property AppointmentNotes As OperandProperty
            Get
                Return New OperandProperty(GetNestedName("AppointmentNotes"))
            End Get
        End Property

        Public ReadOnly Property AppointmentConfirmationLetter As OperandProperty
            Get
                Return New OperandProperty(GetNestedName("AppointmentConfirmationLetter"))
            End Get
        End Property

        Public ReadOnly Property AppointmentStartTime As OperandProperty
            Get
                Return New OperandProperty(GetNestedName("AppointmentStartTime"))
            End Get
        End Property

        Public ReadOnly Property AppointmentDate As OperandProperty
            Get
                Return New OperandProperty(GetNestedName("AppointmentDate"))
            End Get
        End Property

        Public ReadOnly Property AppointmentEndTime As OperandProperty
            Get
                Return New OperandProperty(GetNestedName("AppointmentEndTime"))
            End Get
        End Property

        Public ReadOnly Property PractitionerID As OperandProperty
            Get
                Return New OperandProperty(GetNestedName("PractitionerID"))
            End Get
        End Property

        Public ReadOnly Property RecurrenceInfo As OperandProperty
            Get
                Return New OperandProperty(GetNestedName("RecurrenceInfo"))
            End Get
        End Property

        Public ReadOnly Property ReminderInfo As OperandProperty
            Get
                Return New OperandProperty(GetNestedName("ReminderInfo"))
            End Get
        End Property

        Public ReadOnly Property AppointmentConfirmationLetterDate As OperandProperty
            Get
                Return New OperandProperty(GetNestedName("AppointmentConfirmationLetterDate"))
            End Get
        End Property

        Public ReadOnly Property AppointmentConfirmationLetterSent As OperandProperty
            Get
                Return New OperandProperty(GetNestedName("AppointmentConfirmationLetterSent"))
            End Get
        End Property

        Public ReadOnly Property AllDay As OperandProperty
            Get
                Return New OperandProperty(GetNestedName("AllDay"))
            End Get
        End Property

        Public ReadOnly Property StatusID As OperandProperty
            Get
                Return New OperandProperty(GetNestedName("StatusID"))
            End Get
        End Property

        Public ReadOnly Property LabelID As OperandProperty
            Get
                Return New OperandProperty(GetNestedName("LabelID"))
            End Get
        End Property

        Public ReadOnly Property TypeID As OperandProperty
            Get
                Return New OperandProperty(GetNestedName("TypeID"))
            End Get
        End Property

        Public ReadOnly Property AppointmentCancelled As OperandProperty
            Get
                Return New OperandProperty(GetNestedName("AppointmentCancelled"))
            End Get
        End Property

        Public ReadOnly Property AppointmentTypeID As OperandProperty
            Get
                Return New OperandProperty(GetNestedName("AppointmentTypeID"))
            End Get
        End Property

        Public ReadOnly Property CancellationReasonGUID As OperandProperty
            Get
                Return New OperandProperty(GetNestedName("CancellationReasonGUID"))
            End Get
        End Property

        Public ReadOnly Property AppointmentGUID As OperandProperty
            Get
                Return New OperandProperty(GetNestedName("AppointmentGUID"))
            End Get
        End Property

        Public ReadOnly Property AppointmentGLGUID As OperandProperty
            Get
                Return New OperandProperty(GetNestedName("AppointmentGLGUID"))
            End Get
        End Property

        Public ReadOnly Property AppointmentItemGUID As OperandProperty
            Get
                Return New OperandProperty(GetNestedName("AppointmentItemGUID"))
            End Get
        End Property

        Public ReadOnly Property ConsultationType As OperandProperty
            Get
                Return New OperandProperty(GetNestedName("ConsultationType"))
            End Get
        End Property

        Public ReadOnly Property DateFormat As OperandProperty
            Get
                Return New OperandProperty(GetNestedName("DateFormat"))
            End Get
        End Property

        Public ReadOnly Property TimeFormat As OperandProperty
            Get
                Return New OperandProperty(GetNestedName("TimeFormat"))
            End Get
        End Property

        Public ReadOnly Property AppointmentReferralGUID As OperandProperty
            Get
                Return New OperandProperty(GetNestedName("AppointmentReferralGUID"))
            End Get
        End Property

        Public ReadOnly Property OutlookEntryID As OperandProperty
            Get
                Return New OperandProperty(GetNestedName("OutlookEntryID"))
            End Get
        End Property

        Public ReadOnly Property ClientFirstLastName As OperandProperty
            Get
                Return New OperandProperty(GetNestedName("ClientFirstLastName"))
            End Get
        End Property

        Public ReadOnly Property AppointmentLastUpdated As OperandProperty
            Get
                Return New OperandProperty(GetNestedName("AppointmentLastUpdated"))
            End Get
        End Property
        Public ReadOnly Property Subject As OperandProperty
            Get
                Return New OperandProperty(GetNestedName("Subject"))
            End Get
        End Property

    End Class
End Class
