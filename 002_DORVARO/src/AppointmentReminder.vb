' Stores one reminder record per appointment through XPO, keyed by the appointment's GUID. Each of
' three channels (phone, SMS and email) has a requested flag and a sent flag. Setters go through
' SetPropertyValue so XPO tracks changes, and AfterConstruction starts every new record with all
' six flags false. The nested FieldsClass and the shared Fields instance supply typed
' OperandProperty objects, so criteria can be built without repeating property-name strings.
Imports DevExpress.Xpo
Imports System.ComponentModel
Imports DevExpress.Data.Filtering
Imports DevExpress.Xpo.Metadata

Public Class AppointmentReminder
    Inherits XPLiteObject

    Private _appointmentGUID As Guid
    Private _appointmentPhoneReminder As Boolean
    Private _appointmentPhoneReminderSent As Boolean
    Private _appointmentSMSReminder As Boolean
    Private _appointmentSMSReminderSent As Boolean
    Private _appointmentEmailReminder As Boolean
    Private _appointmentEmailReminderSent As Boolean

    ''' <summary>
    ''' Key(False) means XPO does not generate the key, so callers must assign AppointmentGUID
    ''' before saving. The unique index allows at most one reminder row per appointment GUID.
    ''' </summary>
    <Indexed(Unique:=True), Key(False)>
    Public Property AppointmentGUID As Guid
        Get
            Return _appointmentGUID
        End Get
        Set(value As Guid)
            ' SetPropertyValue compares the old and new values, updates the field by reference and
            ' raises change notification, which XPO uses to decide what to write on commit. The
            ' string must match the property name exactly.
            SetPropertyValue(Of Guid)("AppointmentGUID", _appointmentGUID, value)
        End Set
    End Property

    Public Property AppointmentPhoneReminder As Boolean
        Get
            Return _appointmentPhoneReminder
        End Get
        Set(value As Boolean)
            ' This is a request flag only; AppointmentPhoneReminderSent separately records whether
            ' the reminder has gone out, and the SMS and email pairs follow the same pattern.
            SetPropertyValue(Of Boolean)("AppointmentPhoneReminder", _appointmentPhoneReminder, value)
        End Set
    End Property

    Public Property AppointmentPhoneReminderSent As Boolean
        Get
            Return _appointmentPhoneReminderSent
        End Get
        Set(value As Boolean)
            SetPropertyValue(Of Boolean)("AppointmentPhoneReminderSent", _appointmentPhoneReminderSent, value)
        End Set
    End Property

    Public Property AppointmentSMSReminder As Boolean
        Get
            Return _appointmentSMSReminder
        End Get
        Set(value As Boolean)
            SetPropertyValue(Of Boolean)("AppointmentSMSReminder", _appointmentSMSReminder, value)
        End Set
    End Property

    Public Property AppointmentSMSReminderSent As Boolean
        Get
            Return _appointmentSMSReminderSent
        End Get
        Set(value As Boolean)
            SetPropertyValue(Of Boolean)("AppointmentSMSReminderSent", _appointmentSMSReminderSent, value)
        End Set
    End Property

    Public Property AppointmentEmailReminder As Boolean
        Get
            Return _appointmentEmailReminder
        End Get
        Set(value As Boolean)
            SetPropertyValue(Of Boolean)("AppointmentEmailReminder", _appointmentEmailReminder, value)
        End Set
    End Property

    Public Property AppointmentEmailReminderSent As Boolean
        Get
            Return _appointmentEmailReminderSent
        End Get
        Set(value As Boolean)
            SetPropertyValue(Of Boolean)("AppointmentEmailReminderSent", _appointmentEmailReminderSent, value)
        End Set
    End Property

    Public Sub New(session As Session)
        MyBase.New(session)
    End Sub
    ''' <summary>
    ''' XPO calls AfterConstruction only for newly created objects, not when loading stored rows, so
    ''' these defaults never overwrite persisted flags.
    ''' </summary>
    Public Overrides Sub AfterConstruction()
        MyBase.AfterConstruction()
        AppointmentEmailReminder = False
        AppointmentEmailReminderSent = False
        AppointmentPhoneReminder = False
        AppointmentPhoneReminderSent = False
        AppointmentSMSReminder = False
        AppointmentSMSReminderSent = False
    End Sub
    Private Shared _Fields As FieldsClass
    ''' <summary>
    ''' Shadows hides the inherited Fields, so criteria written against AppointmentReminder.Fields
    ''' resolve to this class's properties.
    ''' </summary>
    Public Shared Shadows ReadOnly Property Fields() As FieldsClass
        Get
            ' The instance is created on first access and then reused by all callers.
            If _Fields Is Nothing Then
                _Fields = New FieldsClass()
            End If
            Return _Fields
        End Get
    End Property
    Public Shadows Class FieldsClass
        Inherits PersistentBase.FieldsClass
        Public Sub New()
        End Sub
        ''' <summary>
        ''' With a propertyName, GetNestedName prefixes each field with it, so a path through a
        ''' reference named Owner would yield "Owner.AppointmentGUID".
        ''' </summary>
        Public Sub New(ByVal propertyName As String)
            MyBase.New(propertyName)
        End Sub
        Public ReadOnly Property AppointmentGUID() As OperandProperty
            Get
                ' A new OperandProperty is built on every access; with the parameterless
                ' constructor the name is simply "AppointmentGUID".
                Return New OperandProperty(GetNestedName("AppointmentGUID"))
            End Get
        End Property
        Public ReadOnly Property AppointmentPhoneReminder() As OperandProperty
            Get
                Return New OperandProperty(GetNestedName("AppointmentPhoneReminder"))
            End Get
        End Property
        Public ReadOnly Property AppointmentPhoneReminderSent() As OperandProperty
            Get
                Return New OperandProperty(GetNestedName("AppointmentPhoneReminderSent"))
            End Get
        End Property
        Public ReadOnly Property AppointmentSMSReminder() As OperandProperty
            Get
                Return New OperandProperty(GetNestedName("AppointmentSMSReminder"))
            End Get
        End Property
        Public ReadOnly Property AppointmentSMSReminderSent() As OperandProperty
            Get
                Return New OperandProperty(GetNestedName("AppointmentSMSReminderSent"))
            End Get
        End Property
        Public ReadOnly Property AppointmentEmailReminder() As OperandProperty
            Get
                Return New OperandProperty(GetNestedName("AppointmentEmailReminder"))
            End Get
        End Property
        Public ReadOnly Property AppointmentEmailReminderSent() As OperandProperty
            Get
                Return New OperandProperty(GetNestedName("AppointmentEmailReminderSent"))
            End Get
        End Property
    End Class
End Class
