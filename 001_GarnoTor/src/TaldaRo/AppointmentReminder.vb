Imports DevExpress.Xpo
Imports DevExpress.Data.Filtering

Namespace GarnoTor.TaldaRo
    ''' <summary>
    ''' An XPO persistent record that pairs, for each of the phone, SMS and email channels, a flag
    ''' saying a reminder is wanted with a flag saying it has been sent.
    ''' </summary>
    Public Class AppointmentReminder
        Inherits XPLiteObject
        ''' <summary>
        ''' The object belongs to the given session, which loads, tracks and saves it.
        ''' </summary>
        Public Sub New(session As Session)
            MyBase.New(session)
        End Sub
        ''' <summary>
        ''' XPO calls AfterConstruction only for newly created objects, not for ones loaded from the
        ''' database, so only new records get all six flags reset to False.
        ''' </summary>
        Public Overrides Sub AfterConstruction()
            MyBase.AfterConstruction()
            Me.AppointmentEmailReminder = False

            Me.AppointmentEmailReminderSent = False

            Me.AppointmentPhoneReminder = False

            Me.AppointmentPhoneReminderSent = False

            Me.AppointmentSMSReminder = False

            Me.AppointmentSMSReminderSent = False

        End Sub
        Private _appointmentGUID As System.Guid
        ''' <summary>
        ''' Key(False) means XPO does not generate the key, so the caller must assign a unique
        ''' AppointmentGUID before the first save; the unique index rejects duplicates.
        ''' </summary>
        <Key(False),
Indexed(Unique:=True)>
        Public Property AppointmentGUID() As System.Guid
            Get
                Return _appointmentGUID
            End Get
            Set(ByVal value As System.Guid)
                ' SetPropertyValue stores the value and raises a change notification so the
                ' session saves it; the name string must match the property name exactly.
                SetPropertyValue("AppointmentGUID", _appointmentGUID, value)
            End Set
        End Property
        ''' <summary>
        ''' Each channel has a request flag and a matching Sent flag; the setters do not link the
        ''' two.
        ''' </summary>
        Private _appointmentPhoneReminder As Boolean
        Public Property AppointmentPhoneReminder() As Boolean
            Get
                Return _appointmentPhoneReminder
            End Get
            Set(ByVal value As Boolean)
                SetPropertyValue("AppointmentPhoneReminder", _appointmentPhoneReminder, value)
            End Set
        End Property
        Private _appointmentPhoneReminderSent As Boolean
        Public Property AppointmentPhoneReminderSent() As Boolean
            Get
                Return _appointmentPhoneReminderSent
            End Get
            Set(ByVal value As Boolean)
                SetPropertyValue("AppointmentPhoneReminderSent", _appointmentPhoneReminderSent, value)
            End Set
        End Property
        Private _appointmentSMSReminder As Boolean
        Public Property AppointmentSMSReminder() As Boolean
            Get
                Return _appointmentSMSReminder
            End Get
            Set(ByVal value As Boolean)
                SetPropertyValue("AppointmentSMSReminder", _appointmentSMSReminder, value)
            End Set
        End Property
        Private _appointmentSMSReminderSent As Boolean
        Public Property AppointmentSMSReminderSent() As Boolean
            Get
                Return _appointmentSMSReminderSent
            End Get
            Set(ByVal value As Boolean)
                SetPropertyValue("AppointmentSMSReminderSent", _appointmentSMSReminderSent, value)
            End Set
        End Property
        Private _appointmentEmailReminder As Boolean
        Public Property AppointmentEmailReminder() As Boolean
            Get
                Return _appointmentEmailReminder
            End Get
            Set(ByVal value As Boolean)
                SetPropertyValue("AppointmentEmailReminder", _appointmentEmailReminder, value)
            End Set
        End Property
        Private _appointmentEmailReminderSent As Boolean
        Public Property AppointmentEmailReminderSent() As Boolean
            Get
                Return _appointmentEmailReminderSent
            End Get
            Set(ByVal value As Boolean)
                SetPropertyValue("AppointmentEmailReminderSent", _appointmentEmailReminderSent, value)
            End Set
        End Property
        ''' <summary>
        ''' The shared FieldsClass instance is created on first access and then reused by every
        ''' caller.
        ''' </summary>
        Private Shared _Fields As FieldsClass
        Public Shared Shadows ReadOnly Property Fields() As FieldsClass
            Get
                If Object.ReferenceEquals(_Fields, Nothing) Then
                    _Fields = New FieldsClass()
                End If
                Return _Fields
            End Get
        End Property
        ''' <summary>
        ''' FieldsClass supplies typed criteria operands, like the Fields members that
        ''' MessageTransformer passes to BinaryOperator; Shadows hides the base class's FieldsClass
        ''' so these properties are added.
        ''' </summary>
        Public Shadows Class FieldsClass
            Inherits XPLiteObject.FieldsClass
            ''' <summary>
            ''' Created without a name, the operands refer to this class's own properties.
            ''' </summary>
            Public Sub New()
            End Sub
            ''' <summary>
            ''' Created with a property name, GetNestedName prefixes that name, so operands address
            ''' these properties through a reference path.
            ''' </summary>
            Public Sub New(ByVal propertyName As String)
                MyBase.New(propertyName)
            End Sub
            ''' <summary>
            ''' Each access returns a new OperandProperty built from the exact persistent property
            ''' name, so renaming a property means updating its string here too.
            ''' </summary>
            Public ReadOnly Property AppointmentGUID() As OperandProperty
                Get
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

End Namespace
