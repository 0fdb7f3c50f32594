' Defines DevExpress XPO business objects: Contacts, a persistent record with message, SMS and
' document fields and a reference to a Client stored in a ClientGUID column; RemindersToSend, a
' non-persistent shape keyed by an appointment GUID that looks up its Client from the same
' Session; and SMSCreditCodes, a persistent table with a database-generated integer key. Property
' setters go through SetPropertyValue so the owning Session tracks changes and writes them on
' commit. Each class exposes a shared Fields object whose nested FieldsClass builds
' OperandProperty values for typed criteria, and the Client entries return Client.FieldsClass so
' criteria paths can continue into the related object.
Option Explicit On
Imports DevExpress.Xpo
Imports DevExpress.Data.Filtering

Namespace GarnoTor.TaldaRo

''' <summary>
''' The Indices attribute makes XPO create a database index on the SMSProvider column when it
''' updates the schema. Inheriting XPLiteObject means the table gets no OptimisticLockField or
''' GCRecord columns, so saves do no optimistic locking check and a delete removes the row outright.
''' </summary>
<Indices("SMSProvider")> _
Public Class Contacts
    Inherits XPLiteObject

    Private fContactTypeID As Integer
    ''' <summary>
    ''' ContactDate and ContactTime have the same CLR type, because Date is the Visual Basic alias
    ''' of System.DateTime; any split into a date part and a time part exists only in the values
    ''' callers store.
    ''' </summary>
    Private fContactDate As System.DateTime
    Private fContactTime As Date
    Private fMessageDetail As String
    Private fLetterID As Integer
    Private fSMSMsgID As String
    Private fSMSSessionID As String
    Private fSMSResult As Integer
    ''' <summary>
    ''' SMSProvider has no Size attribute, so XPO gives its column the default string length of 100
    ''' characters.
    ''' </summary>
    Private fSMSProvider As String
    Private fMessageMediaId As Integer
    ''' <summary>
    ''' Primary key value; AfterConstruction fills it for objects created in code, and loaded
    ''' objects take it from the row.
    ''' </summary>
    Private fContactGUID As Guid
    Private f_client As Client
    Private fDocumentLocation As String
    Private fTimeElapsed As String
    Private fReminderAppointmentDate As DateTime
    Private fAddedByUserID As Integer
    ''' <summary>
    ''' Cached FieldsClass built on the first read of Fields and then shared by every caller.
    ''' </summary>
    Private Shared _Fields As FieldsClass

    Public Property ContactTypeID() As Integer
        Get
            Return fContactTypeID
        End Get
        Set(ByVal value As Integer)
            ' SetPropertyValue writes the backing field by reference and, only when the value
            ' really changes, raises the change notification that marks the object modified in its
            ' Session; assigning the field directly would skip that, and the change would not be
            ' saved.
            SetPropertyValue(Of Integer)(NameOf(ContactTypeID), fContactTypeID, value)
        End Set
    End Property

    Public Property ContactDate() As System.DateTime
        Get
            Return fContactDate
        End Get
        Set(ByVal value As System.DateTime)
            SetPropertyValue(Of System.DateTime)(NameOf(ContactDate), fContactDate, value)
        End Set
    End Property

    Public Property ContactTime() As Date
        Get
            Return fContactTime
        End Get
        Set(ByVal value As Date)
            SetPropertyValue(Of Date)(NameOf(ContactTime), fContactTime, value)
        End Set
    End Property

    ''' <summary>
    ''' Unlimited maps to the provider's large text type rather than a bounded string column.
    ''' </summary>
    <Size(SizeAttribute.Unlimited)> _
    Public Property MessageDetail() As String
        Get
            Return fMessageDetail
        End Get
        Set(ByVal value As String)
            SetPropertyValue(Of String)(NameOf(MessageDetail), fMessageDetail, value)
        End Set
    End Property

    Public Property LetterID() As Integer
        Get
            Return fLetterID
        End Get
        Set(ByVal value As Integer)
            SetPropertyValue(Of Integer)(NameOf(LetterID), fLetterID, value)
        End Set
    End Property

    ''' <summary>
    ''' The column is created 50 characters wide, as is SMSSessionID below.
    ''' </summary>
    <Size(50)> _
    Public Property SMSMsgID() As String
        Get
            Return fSMSMsgID
        End Get
        Set(ByVal value As String)
            SetPropertyValue(Of String)(NameOf(SMSMsgID), fSMSMsgID, value)
        End Set
    End Property

    <Size(50)> _
    Public Property SMSSessionID() As String
        Get
            Return fSMSSessionID
        End Get
        Set(ByVal value As String)
            SetPropertyValue(Of String)(NameOf(SMSSessionID), fSMSSessionID, value)
        End Set
    End Property

    Public Property SMSResult() As Integer
        Get
            Return fSMSResult
        End Get
        Set(ByVal value As Integer)
            SetPropertyValue(Of Integer)(NameOf(SMSResult), fSMSResult, value)
        End Set
    End Property

    Public Property SMSProvider() As String
        Get
            Return fSMSProvider
        End Get
        Set(ByVal value As String)
            SetPropertyValue(Of String)(NameOf(SMSProvider), fSMSProvider, value)
        End Set
    End Property

    Public Property MessageMediaId() As Integer
        Get
            Return fMessageMediaId
        End Get
        Set(ByVal value As Integer)
            SetPropertyValue(Of Integer)(NameOf(MessageMediaId), fMessageMediaId, value)
        End Set
    End Property

    ''' <summary>
    ''' Key(True) makes ContactGUID the primary key with automatic generation; because
    ''' AfterConstruction already assigns a new Guid, a new contact has its key before it is ever
    ''' saved.
    ''' </summary>
    <Key(True)> _
    Public Property ContactGUID() As Guid
        Get
            Return fContactGUID
        End Get
        Set(ByVal value As Guid)
            SetPropertyValue(Of Guid)(NameOf(ContactGUID), fContactGUID, value)
        End Set
    End Property

    ''' <summary>
    ''' Persistent("ClientGUID") stores the reference as the Client's key in a column named
    ''' ClientGUID; the Association name is how XPO pairs this reference with the matching
    ''' collection side; NoForeignKey keeps XPO from creating a foreign key constraint, so the
    ''' database itself does not check that ClientGUID matches a Client row.
    ''' </summary>
    <Persistent("ClientGUID")> _
    <Association("Client-Contacts")> _
    <NoForeignKey()> _
    Public Property Client() As Client
        Get
            Return f_client
        End Get
        Set(ByVal value As Client)
            SetPropertyValue(Of Client)(NameOf(Client), f_client, value)
        End Set
    End Property

    <Size(200)> _
    Public Property DocumentLocation() As String
        Get
            Return fDocumentLocation
        End Get
        Set(ByVal value As String)
            SetPropertyValue(Of String)(NameOf(DocumentLocation), fDocumentLocation, value)
        End Set
    End Property

    ''' <summary>
    ''' Stored as text of at most 20 characters, so any duration is kept in whatever string form
    ''' callers give it.
    ''' </summary>
    <Size(20)> _
    Public Property TimeElapsed() As String
        Get
            Return fTimeElapsed
        End Get
        Set(ByVal value As String)
            SetPropertyValue(Of String)(NameOf(TimeElapsed), fTimeElapsed, value)
        End Set
    End Property

    Public Property ReminderAppointmentDate() As DateTime
        Get
            Return fReminderAppointmentDate
        End Get
        Set(ByVal value As DateTime)
            SetPropertyValue(Of DateTime)(NameOf(ReminderAppointmentDate), fReminderAppointmentDate, value)
        End Set
    End Property

    Public Property AddedByUserID() As Integer
        Get
            Return fAddedByUserID
        End Get
        Set(ByVal value As Integer)
            SetPropertyValue(Of Integer)(NameOf(AddedByUserID), fAddedByUserID, value)
        End Set
    End Property

    ''' <summary>
    ''' Every instance belongs to a Session, which XPO also passes in through this constructor when
    ''' it loads rows.
    ''' </summary>
    Public Sub New(ByVal session As Session)
        MyBase.New(session)
    End Sub

    ''' <summary>
    ''' AfterConstruction runs only when an object is created in code, not when XPO loads an
    ''' existing row, so loaded contacts keep their stored GUID and each new one gets a fresh one.
    ''' </summary>
    Public Overrides Sub AfterConstruction()
        MyBase.AfterConstruction()
        Me.ContactGUID = Guid.NewGuid
    End Sub

    ''' <summary>
    ''' Lazily builds one FieldsClass with no path prefix; for example Contacts.Fields.ContactDate
    ''' yields an operand named "ContactDate" for use in CriteriaOperator expressions.
    ''' </summary>
    Public Shared ReadOnly Property Fields() As FieldsClass
        Get
            If ReferenceEquals(_Fields, Nothing) Then
                _Fields = New FieldsClass()
            End If
            Return _Fields
        End Get
    End Property

    ''' <summary>
    ''' The name given to the second constructor becomes the prefix that GetNestedName adds, so New
    ''' FieldsClass("Contact").SMSResult names the path "Contact.SMSResult", while the parameterless
    ''' form gives plain "SMSResult".
    ''' </summary>
    Public Class FieldsClass
        Inherits PersistentBase.FieldsClass

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal propertyName As String)
            MyBase.New(propertyName)
        End Sub

        Public ReadOnly Property ContactTypeID() As OperandProperty
            Get
                Return New OperandProperty(GetNestedName(NameOf(ContactTypeID)))
            End Get
        End Property

        Public ReadOnly Property ContactDate() As OperandProperty
            Get
                Return New OperandProperty(GetNestedName(NameOf(ContactDate)))
            End Get
        End Property

        Public ReadOnly Property ContactTime() As OperandProperty
            Get
                Return New OperandProperty(GetNestedName(NameOf(ContactTime)))
            End Get
        End Property

        Public ReadOnly Property MessageDetail() As OperandProperty
            Get
                Return New OperandProperty(GetNestedName(NameOf(MessageDetail)))
            End Get
        End Property

        Public ReadOnly Property LetterID() As OperandProperty
            Get
                Return New OperandProperty(GetNestedName(NameOf(LetterID)))
            End Get
        End Property

        Public ReadOnly Property SMSMsgID() As OperandProperty
            Get
                Return New OperandProperty(GetNestedName(NameOf(SMSMsgID)))
            End Get
        End Property

        Public ReadOnly Property SMSSessionID() As OperandProperty
            Get
                Return New OperandProperty(GetNestedName(NameOf(SMSSessionID)))
            End Get
        End Property

        Public ReadOnly Property SMSResult() As OperandProperty
            Get
                Return New OperandProperty(GetNestedName(NameOf(SMSResult)))
            End Get
        End Property

        Public ReadOnly Property SMSProvider() As OperandProperty
            Get
                Return New OperandProperty(GetNestedName(NameOf(SMSProvider)))
            End Get
        End Property

        Public ReadOnly Property MessageMediaId() As OperandProperty
            Get
                Return New OperandProperty(GetNestedName(NameOf(MessageMediaId)))
            End Get
        End Property

        Public ReadOnly Property ContactGUID() As OperandProperty
            Get
                Return New OperandProperty(GetNestedName(NameOf(ContactGUID)))
            End Get
        End Property

        ''' <summary>
        ''' Returns Client's own FieldsClass with the prefix "Client", so members reached through it
        ''' name paths such as "Client.&lt;member&gt;" that criteria follow across the association.
        ''' </summary>
        Public ReadOnly Property Client() As Client.FieldsClass
            Get
                Return New Client.FieldsClass(GetNestedName(NameOf(Client)))
            End Get
        End Property

        Public ReadOnly Property DocumentLocation() As OperandProperty
            Get
                Return New OperandProperty(GetNestedName(NameOf(DocumentLocation)))
            End Get
        End Property

        Public ReadOnly Property TimeElapsed() As OperandProperty
            Get
                Return New OperandProperty(GetNestedName(NameOf(TimeElapsed)))
            End Get
        End Property

        Public ReadOnly Property ReminderAppointmentDate() As OperandProperty
            Get
                Return New OperandProperty(GetNestedName(NameOf(ReminderAppointmentDate)))
            End Get
        End Property

        Public ReadOnly Property AddedByUserID() As OperandProperty
            Get
                Return New OperandProperty(GetNestedName(NameOf(AddedByUserID)))
            End Get
        End Property
    End Class
End Class

''' <summary>
''' NonPersistent means XPO creates no table for this class and commits never write its instances.
''' Its data sits in public fields, so assigning them raises no change notifications; the Key
''' attribute on AppointmentGUID is what identifies each instance.
''' </summary>
<NonPersistent()> _
Public Class RemindersToSend
    Inherits XPLiteObject

    <DevExpress.Xpo.Key()> _
    Public AppointmentGUID As Guid
    Public ClientGUID As Guid
    Public AppointmentDate As DateTime
    Public AppointmentStartTime As DateTime
    Public LabelID As Integer
    Public PractitionerID As Integer
    Private Shared _Fields As FieldsClass

    ''' <summary>
    ''' Protected, so code outside this class and its subclasses cannot create instances with New.
    ''' </summary>
    Protected Sub New(ByVal session As Session)
        MyBase.New(session)
    End Sub

    ''' <summary>
    ''' Looks the Client up by ClientGUID in this object's Session on every read; GetObjectByKey
    ''' returns an instance the Session already holds or loads it from the database, and returns
    ''' Nothing when no Client has that key.
    ''' </summary>
    Public ReadOnly Property Client() As Client
        Get
            Dim ReturnValue As TaldaRo.Client
            ReturnValue = Session.GetObjectByKey(Of Client)(ClientGUID)
            Return ReturnValue
        End Get
    End Property

    ''' <summary>
    ''' Same lazy, shared FieldsClass pattern as in Contacts.
    ''' </summary>
    Public Shared ReadOnly Property Fields() As FieldsClass
        Get
            If ReferenceEquals(_Fields, Nothing) Then
                _Fields = New FieldsClass()
            End If
            Return _Fields
        End Get
    End Property

    Public Class FieldsClass
        Inherits PersistentBase.FieldsClass

        ''' <summary>
        ''' Field names as compile-time constants for places that need a constant rather than a
        ''' property; each matches a member name, and ClientFieldName names the Client lookup
        ''' property, which has no stored column behind it.
        ''' </summary>
        Public Const AppointmentGUIDFieldName As String = "AppointmentGUID"
        Public Const ClientGUIDFieldName As String = "ClientGUID"
        Public Const AppointmentDateFieldName As String = "AppointmentDate"
        Public Const AppointmentStartTimeFieldName As String = "AppointmentStartTime"
        Public Const LabelIDFieldName As String = "LabelID"
        Public Const PractitionerIDFieldName As String = "PractitionerID"
        Public Const ClientFieldName As String = "Client"

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal propertyName As String)
            MyBase.New(propertyName)
        End Sub

        Public ReadOnly Property AppointmentGUID() As OperandProperty
            Get
                Return New OperandProperty(GetNestedName(NameOf(AppointmentGUID)))
            End Get
        End Property

        Public ReadOnly Property ClientGUID() As OperandProperty
            Get
                Return New OperandProperty(GetNestedName(NameOf(ClientGUID)))
            End Get
        End Property

        Public ReadOnly Property AppointmentDate() As OperandProperty
            Get
                Return New OperandProperty(GetNestedName(NameOf(AppointmentDate)))
            End Get
        End Property

        Public ReadOnly Property AppointmentStartTime() As OperandProperty
            Get
                Return New OperandProperty(GetNestedName(NameOf(AppointmentStartTime)))
            End Get
        End Property

        Public ReadOnly Property LabelID() As OperandProperty
            Get
                Return New OperandProperty(GetNestedName(NameOf(LabelID)))
            End Get
        End Property

        Public ReadOnly Property PractitionerID() As OperandProperty
            Get
                Return New OperandProperty(GetNestedName(NameOf(PractitionerID)))
            End Get
        End Property

        ''' <summary>
        ''' Gives a "Client" prefix as in Contacts; here Client is the read-only lookup property,
        ''' not a mapped reference.
        ''' </summary>
        Public ReadOnly Property Client() As Client.FieldsClass
            Get
                Return New Client.FieldsClass(GetNestedName(NameOf(Client)))
            End Get
        End Property
    End Class
End Class

Public Class SMSCreditCodes
    Inherits XPLiteObject

    Private fSMSCreditCodeID As Integer
    Private fCreditCode As String
    Private Shared _Fields As FieldsClass

    ''' <summary>
    ''' Key(True) on an Integer makes the database assign the value on first save; until the object
    ''' is committed the property reads 0, so a new object cannot be told apart by this key before
    ''' then.
    ''' </summary>
    <DevExpress.Xpo.Key(True)> _
    Public Property SMSCreditCodeID() As Integer
        Get
            Return fSMSCreditCodeID
        End Get
        Set(ByVal value As Integer)
            SetPropertyValue(Of Integer)(NameOf(SMSCreditCodeID), fSMSCreditCodeID, value)
        End Set
    End Property

    ''' <summary>
    ''' The column is created 200 characters wide.
    ''' </summary>
    <DevExpress.Xpo.Size(200)> _
    Public Property CreditCode() As String
        Get
            Return fCreditCode
        End Get
        Set(ByVal value As String)
            SetPropertyValue(Of String)(NameOf(CreditCode), fCreditCode, value)
        End Set
    End Property

    Public Sub New(ByVal session As Session)
        MyBase.New(session)
    End Sub
    ''' <summary>
    ''' Only calls the base, so new instances start with key 0 and CreditCode Nothing until callers
    ''' set them.
    ''' </summary>
    Public Overrides Sub AfterConstruction()
        MyBase.AfterConstruction()
    End Sub

    ''' <summary>
    ''' Same lazy, shared FieldsClass pattern as the other classes; SMSCreditCodes.Fields.CreditCode
    ''' names "CreditCode".
    ''' </summary>
    Public Shared ReadOnly Property Fields() As FieldsClass
        Get
            If ReferenceEquals(_Fields, Nothing) Then
                _Fields = New FieldsClass()
            End If
            Return _Fields
        End Get
    End Property

    Public Class FieldsClass
        Inherits PersistentBase.FieldsClass

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal propertyName As String)
            MyBase.New(propertyName)
        End Sub

        Public ReadOnly Property SMSCreditCodeID() As OperandProperty
            Get
                Return New OperandProperty(GetNestedName(NameOf(SMSCreditCodeID)))
            End Get
        End Property

        Public ReadOnly Property CreditCode() As OperandProperty
            Get
                Return New OperandProperty(GetNestedName(NameOf(CreditCode)))
            End Get
        End Property
    End Class
End Class


End Namespace
