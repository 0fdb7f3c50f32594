' Holds one XPO-persisted record of automatic-reminder settings: an on/off flag, SMS account
' details and provider, notification and sender addresses, a practice name, and a per-weekday
' number of days in advance. Each persisted property stores through SetPropertyValue, so XPO sees
' every change and writes it when the owning Session commits. UserName is computed and has no
' column. The nested FieldsClass, reached through the shared Fields property, builds typed
' criteria operands from the same property names.
Option Strict On

Imports System.ComponentModel
Imports DevExpress.Xpo
Imports DevExpress.Xpo.DB
Imports DevExpress.Data.Filtering

Namespace GarnoTor.TaldaRo
''' <summary>
''' XPLiteObject is XPO's lightweight base, with no deferred deletion and no optimistic-locking
''' column, so deleting a row removes it outright.
''' </summary>
Public Class AutoReminderSettings
    Inherits XPLiteObject

    ''' <summary>
    ''' Backing field for SMSProvider, declared apart from its property.
    ''' </summary>
    Private _sMSProvider As String
    ''' <summary>
    ''' Primary key. KeyAttribute is used without AutoGenerate, so XPO will not assign it and the
    ''' caller must set a unique value before saving.
    ''' </summary>
    <KeyAttribute()> Public Property ARSID() As Integer
        Get
            Return _aRSID
        End Get
        Set(ByVal value As Integer)
            ' SetPropertyValue stores the value and raises change notification only when it
            ' differs from the current one, so setting the same value again does not mark the
            ' object as changed.
            SetPropertyValue(Of Integer)("ARSID", _aRSID, value)
        End Set
    End Property
    Private _aRSID As Integer

    ''' <summary>
    ''' Master switch for automatic reminders, stored as a boolean column that defaults to False on
    ''' new objects.
    ''' </summary>
    Public Property AutoReminder() As Boolean
        Get
            Return _autoReminder
        End Get
        Set(value As Boolean)
            SetPropertyValue(Of Boolean)("AutoReminder", _autoReminder, value)
        End Set
    End Property
    Private _autoReminder As Boolean

    ''' <summary>
    ''' Without a SizeAttribute, this and the other unsized string properties get XPO's default
    ''' string column length.
    ''' </summary>
    Public Property AutoReminderSMSAccount() As String
        Get
            Return _autoReminderSMSAccount
        End Get
        Set(value As String)
            SetPropertyValue("AutoReminderSMSAccount", _autoReminderSMSAccount, value)
        End Set
    End Property
    Private _autoReminderSMSAccount As String

    Public Property AutoReminderSMSPassword() As String
        Get
            Return _autoReminderSMSPassword
        End Get
        Set(value As String)
            SetPropertyValue("AutoReminderSMSPassword", _autoReminderSMSPassword, value)
        End Set
    End Property
    Private _autoReminderSMSPassword As String

    Public Property AutoReminderNotifyEmail() As String
        Get
            Return _autoReminderNotifyEmail
        End Get
        Set(value As String)
            SetPropertyValue("AutoReminderNotifyEmail", _autoReminderNotifyEmail, value)
        End Set
    End Property
    Private _autoReminderNotifyEmail As String

    Public Property AutoReminderNotifyPhone() As String
        Get
            Return _autoReminderNotifyPhone
        End Get
        Set(value As String)
            SetPropertyValue("AutoReminderNotifyPhone", _autoReminderNotifyPhone, value)
        End Set
    End Property
    Private _autoReminderNotifyPhone As String

    ''' <summary>
    ''' The seven DaysInAdvance properties hold one integer per weekday and are set independently.
    ''' The code applies no range check, so zero or negative values are stored as given.
    ''' </summary>
    Public Property DaysInAdvance_Mon() As Integer
        Get
            Return _daysInAdvance_Mon
        End Get
        Set(value As Integer)
            SetPropertyValue(Of Integer)("DaysInAdvance_Mon", _daysInAdvance_Mon, value)
        End Set
    End Property
    ''' <summary>
    ''' Field initializers run on construction through either constructor, so a new record starts
    ''' with 1 for Monday to Thursday, 3 for Friday and 0 for Saturday and Sunday. A row loaded from
    ''' the database has these overwritten by its stored values.
    ''' </summary>
    Private _daysInAdvance_Mon As Integer = 1


    Public Property DaysInAdvance_Tue() As Integer
        Get
            Return _daysInAdvance_Tue
        End Get
        Set(value As Integer)
            SetPropertyValue(Of Integer)("DaysInAdvance_Tue", _daysInAdvance_Tue, value)
        End Set
    End Property
    Private _daysInAdvance_Tue As Integer = 1


    Public Property DaysInAdvance_Wed() As Integer
        Get
            Return _daysInAdvance_Wed
        End Get
        Set(value As Integer)
            SetPropertyValue(Of Integer)("DaysInAdvance_Wed", _daysInAdvance_Wed, value)
        End Set
    End Property
    Private _daysInAdvance_Wed As Integer = 1


    Public Property DaysInAdvance_Thu() As Integer
        Get
            Return _daysInAdvance_Thu
        End Get
        Set(value As Integer)
            SetPropertyValue(Of Integer)("DaysInAdvance_Thu", _daysInAdvance_Thu, value)
        End Set
    End Property
    Private _daysInAdvance_Thu As Integer = 1


    Public Property DaysInAdvance_Fri() As Integer
        Get
            Return _daysInAdvance_Fri
        End Get
        Set(value As Integer)
            SetPropertyValue(Of Integer)("DaysInAdvance_Fri", _daysInAdvance_Fri, value)
        End Set
    End Property
    ''' <summary>
    ''' Friday's default of 3 is the only one that differs from the weekday value of 1.
    ''' </summary>
    Private _daysInAdvance_Fri As Integer = 3


    Public Property DaysInAdvance_Sat() As Integer
        Get
            Return _daysInAdvance_Sat
        End Get
        Set(value As Integer)
            SetPropertyValue(Of Integer)("DaysInAdvance_Sat", _daysInAdvance_Sat, value)
        End Set
    End Property
    ''' <summary>
    ''' Weekend days default to 0, unlike the weekdays.
    ''' </summary>
    Private _daysInAdvance_Sat As Integer = 0


    Public Property DaysInAdvance_Sun() As Integer
        Get
            Return _daysInAdvance_Sun
        End Get
        Set(value As Integer)
            SetPropertyValue(Of Integer)("DaysInAdvance_Sun", _daysInAdvance_Sun, value)
        End Set
    End Property
    Private _daysInAdvance_Sun As Integer = 0

    Public Property AutoReminderFromEmail() As String
        Get
            Return _autoReminderFromEmail
        End Get
        Set(value As String)
            SetPropertyValue("AutoReminderFromEmail", _autoReminderFromEmail, value)
        End Set
    End Property
    Private _autoReminderFromEmail As String

    Public Property AutoReminderFromPhone() As String
        Get
            Return _autoReminderFromPhone
        End Get
        Set(value As String)
            SetPropertyValue("AutoReminderFromPhone", _autoReminderFromPhone, value)
        End Set
    End Property
    Private _autoReminderFromPhone As String

    ''' <summary>
    ''' Limits the PracticeName column to 50 characters. Longer values can be assigned in memory,
    ''' but the database may reject or cut them when saving.
    ''' </summary>
    <SizeAttribute(50)>
    Public Property PracticeName() As String
        Get
            Return _practiceName
        End Get
        Set(value As String)
            SetPropertyValue("PracticeName", _practiceName, value)
        End Set
    End Property
    Private _practiceName As String

    ''' <summary>
    ''' NonPersistent means UserName has no column and is never loaded or saved. It is read-only and
    ''' always returns the same fixed literal, whatever the record holds.
    ''' </summary>
    <NonPersistent()>
    Public ReadOnly Property UserName() As String
        Get
            Return "UserName_UserName"
        End Get
    End Property

    ''' <summary>
    ''' Boolean flag stored as given. Nothing in this class reads it.
    ''' </summary>
    Public Property ReplyToEmail() As Boolean
        Get
            Return _replyToEmail
        End Get
        Set(value As Boolean)
            SetPropertyValue("ReplyToEmail", _replyToEmail, value)
        End Set
    End Property
    Private _replyToEmail As Boolean

    ''' <summary>
    ''' Column limited to 10 characters.
    ''' </summary>
    <SizeAttribute(10)>
    Public Property SMSProvider() As String
        Get
            Return _sMSProvider
        End Get
        Set(value As String)
            SetPropertyValue("SMSProvider", _sMSProvider, value)
        End Set
    End Property

    ''' <summary>
    ''' Parameterless constructor: XPO then uses its default session, so it only fits code that
    ''' relies on that default.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Normal constructor: binds the object to the given Session, which tracks its changes and
    ''' saves them on commit.
    ''' </summary>
    Public Sub New(ByVal session As Session)
        MyBase.New(session)
    End Sub

    ''' <summary>
    ''' XPO calls AfterConstruction only for objects newly created in code, not for ones loaded from
    ''' storage. It only calls the base method, so the field initializers above are the only
    ''' defaults.
    ''' </summary>
    Public Overrides Sub AfterConstruction()
        MyBase.AfterConstruction()
    End Sub

    ''' <summary>
    ''' Shared cache of the FieldsClass instance returned by Fields.
    ''' </summary>
    Private Shared _Fields As FieldsClass
    Public Shared ReadOnly Property Fields() As FieldsClass
        Get
            ' Created lazily on first access and then reused for every later call.
            If Object.ReferenceEquals(_Fields, Nothing) Then
                _Fields = New FieldsClass()
            End If
            Return _Fields
        End Get
    End Property

    ''' <summary>
    ''' Typed criteria helpers. The constants hold the property names as plain strings, and each
    ''' OperandProperty member builds a criteria operand for the same name.
    ''' </summary>
    Public Class FieldsClass
        Inherits PersistentBase.FieldsClass

        Public Const ARSIDFieldName As String = "ARSID"
        Public Const AutoReminderFieldName As String = "AutoReminder"
        Public Const AutoReminderSMSAccountFieldName As String = "AutoReminderSMSAccount"
        Public Const AutoReminderSMSPasswordFieldName As String = "AutoReminderSMSPassword"
        Public Const AutoReminderNotifyEmailFieldName As String = "AutoReminderNotifyEmail"
        Public Const AutoReminderNotifyPhoneFieldName As String = "AutoReminderNotifyPhone"
        Public Const DaysInAdvance_MonFieldName As String = "DaysInAdvance_Mon"
        Public Const DaysInAdvance_TueFieldName As String = "DaysInAdvance_Tue"
        Public Const DaysInAdvance_WedFieldName As String = "DaysInAdvance_Wed"
        Public Const DaysInAdvance_ThuFieldName As String = "DaysInAdvance_Thu"
        Public Const DaysInAdvance_FriFieldName As String = "DaysInAdvance_Fri"
        Public Const DaysInAdvance_SatFieldName As String = "DaysInAdvance_Sat"
        Public Const DaysInAdvance_SunFieldName As String = "DaysInAdvance_Sun"
        Public Const AutoReminderFromEmailFieldName As String = "AutoReminderFromEmail"
        Public Const AutoReminderFromPhoneFieldName As String = "AutoReminderFromPhone"
        Public Const PracticeNameFieldName As String = "PracticeName"
        ''' <summary>
        ''' UserName is non-persistent, so criteria using this name have no column behind them.
        ''' </summary>
        Public Const UserNameFieldName As String = "UserName"
        Public Const ReplyToEmailFieldName As String = "ReplyToEmail"
        Public Const SMSProviderFieldName As String = "SMSProvider"

        ''' <summary>
        ''' Root form: GetNestedName returns the bare property name, for example "ARSID".
        ''' </summary>
        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Nested form: built with a path prefix, so GetNestedName joins the prefix and the
        ''' property name with a dot, letting a related class filter through its reference to this
        ''' one.
        ''' </summary>
        Public Sub New(ByVal propertyName As String)
            MyBase.New(propertyName)
        End Sub

        ''' <summary>
        ''' A new OperandProperty is built on each access, so callers can combine the result freely
        ''' into CriteriaOperator expressions.
        ''' </summary>
        Public ReadOnly Property ARSID() As OperandProperty
            Get
                Return New OperandProperty(GetNestedName("ARSID"))
            End Get
        End Property

        Public ReadOnly Property AutoReminder() As OperandProperty
            Get
                Return New OperandProperty(GetNestedName("AutoReminder"))
            End Get
        End Property

        Public ReadOnly Property AutoReminderSMSAccount() As OperandProperty
            Get
                Return New OperandProperty(GetNestedName("AutoReminderSMSAccount"))
            End Get
        End Property

        Public ReadOnly Property AutoReminderSMSPassword() As OperandProperty
            Get
                Return New OperandProperty(GetNestedName("AutoReminderSMSPassword"))
            End Get
        End Property

        Public ReadOnly Property AutoReminderNotifyEmail() As OperandProperty
            Get
                Return New OperandProperty(GetNestedName("AutoReminderNotifyEmail"))
            End Get
        End Property

        Public ReadOnly Property AutoReminderNotifyPhone() As OperandProperty
            Get
                Return New OperandProperty(GetNestedName("AutoReminderNotifyPhone"))
            End Get
        End Property

        ''' <summary>
        ''' Weekday operands follow the same pattern, for example Fields.DaysInAdvance_Fri gives the
        ''' operand "DaysInAdvance_Fri", or "Prefix.DaysInAdvance_Fri" when nested.
        ''' </summary>
        Public ReadOnly Property DaysInAdvance_Mon() As OperandProperty
            Get
                Return New OperandProperty(GetNestedName("DaysInAdvance_Mon"))
            End Get
        End Property

        Public ReadOnly Property DaysInAdvance_Tue() As OperandProperty
            Get
                Return New OperandProperty(GetNestedName("DaysInAdvance_Tue"))
            End Get
        End Property

        Public ReadOnly Property DaysInAdvance_Wed() As OperandProperty
            Get
                Return New OperandProperty(GetNestedName("DaysInAdvance_Wed"))
            End Get
        End Property

        Public ReadOnly Property DaysInAdvance_Thu() As OperandProperty
            Get
                Return New OperandProperty(GetNestedName("DaysInAdvance_Thu"))
            End Get
        End Property

        Public ReadOnly Property DaysInAdvance_Fri() As OperandProperty
            Get
                Return New OperandProperty(GetNestedName("DaysInAdvance_Fri"))
            End Get
        End Property

        Public ReadOnly Property DaysInAdvance_Sat() As OperandProperty
            Get
                Return New OperandProperty(GetNestedName("DaysInAdvance_Sat"))
            End Get
        End Property

        Public ReadOnly Property DaysInAdvance_Sun() As OperandProperty
            Get
                Return New OperandProperty(GetNestedName("DaysInAdvance_Sun"))
            End Get
        End Property

        Public ReadOnly Property AutoReminderFromEmail() As OperandProperty
            Get
                Return New OperandProperty(GetNestedName("AutoReminderFromEmail"))
            End Get
        End Property

        Public ReadOnly Property AutoReminderFromPhone() As OperandProperty
            Get
                Return New OperandProperty(GetNestedName("AutoReminderFromPhone"))
            End Get
        End Property

        Public ReadOnly Property PracticeName() As OperandProperty
            Get
                Return New OperandProperty(GetNestedName("PracticeName"))
            End Get
        End Property

        ''' <summary>
        ''' Builds an operand for the computed UserName property, which has no stored column.
        ''' </summary>
        Public ReadOnly Property UserName() As OperandProperty
            Get
                Return New OperandProperty(GetNestedName("UserName"))
            End Get
        End Property

        Public ReadOnly Property ReplyToEmail() As OperandProperty
            Get
                Return New OperandProperty(GetNestedName("ReplyToEmail"))
            End Get
        End Property

        ''' <summary>
        ''' This is the last operand. Its name matches SMSProviderFieldName and the SMSProvider
        ''' property.
        ''' </summary>
        Public ReadOnly Property SMSProvider() As OperandProperty
            Get
                Return New OperandProperty(GetNestedName("SMSProvider"))
            End Get
        End Property
    End Class

End Class
End Namespace
