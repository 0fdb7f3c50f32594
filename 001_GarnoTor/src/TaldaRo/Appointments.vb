' Maps one appointment row to an XPO persistent object. Each value lives in a private backing
' field, and every setter goes through SetPropertyValue so XPO records the change and raises
' change notifications before a session commit writes it. The row is keyed by a Guid that XPO
' generates, and it links to its owning Client through a reference stored in the ClientGUID
' column. A nested FieldsClass, reached through the shared Fields property, returns criteria
' operands built from member-name strings, so queries can refer to members without bare string
' literals. Objects are created with a Session passed to the constructor and are tracked by that
' session.
Option Explicit On

Imports DevExpress.Xpo

Namespace GarnoTor.TaldaRo

    ''' <summary>
    ''' Deriving from XPLiteObject rather than XPObject means XPO adds no optimistic-lock or
    ''' deferred-deletion columns. The table therefore holds only the members declared here, XPO's
    ''' own lock field does not detect concurrent edits, and deleting an object removes its row.
    ''' </summary>
    Public Class Appointments
        Inherits DevExpress.Xpo.XPLiteObject

#Region "Declarations"

        ''' <summary>
        ''' These backing fields hold the in-memory values. Code in this class should change them
        ''' only through SetPropertyValue, because a direct assignment is not seen by XPO and is not
        ''' saved.
        ''' </summary>
        Private fAppointmentCreated As Date
        Private fAppointmentCreatedBy As Integer
        Private fReminderSent As Boolean
        Private fClientHasArrived As Boolean
        Private fAppointmentNotes As String
        Private fAppointmentConfirmationLetter As Boolean
        Private fAppointmentStartTime As Date
        Private fAppointmentDate As Date
        Private fAppointmentEndTime As Date
        Private fPractitionerID As Integer
        Private fRecurrenceInfo As String
        Private fReminderInfo As String
        Private fAppointmentConfirmationLetterDate As Date
        Private fAppointmentConfirmationLetterSent As Boolean
        Private fAllDay As Boolean
        Private fStatusID As Integer
        Private fLabelID As Integer
        Private fTypeID As Integer
        Private fAppointmentCancelled As Boolean
        Private fAppointmentTypeID As Integer
        Private fAppointmentGUID As Guid
        Private fAppointmentReferralGUID As Guid
        Private fOutlookEntryID As String
        Private fCancellationReasonGUID As Guid
        Private fAppointmentItemGUID As Guid
        Private fAppointmentGLGUID As Guid
        Private fAppointmentInvoiced As Boolean
        Private fAppointmentLastUpdated As Date
#End Region

#Region "Public Properties"

        ''' <summary>
        ''' Nothing in this class fills the creation date, not even AfterConstruction, so whoever
        ''' creates an appointment sets it.
        ''' </summary>
        Public Property AppointmentCreated() As Date
            Get
                Return fAppointmentCreated
            End Get
            Set(ByVal value As Date)
                ' In Visual Basic, Date is System.DateTime, so the Of DateTime type argument
                ' matches the Date field passed ByRef. SetPropertyValue compares the old and new
                ' values and only updates the field and notifies XPO when they differ.
                SetPropertyValue(Of DateTime)("AppointmentCreated", fAppointmentCreated, value)
            End Set
        End Property

        Public Property AppointmentCreatedBy() As Integer
            Get
                Return fAppointmentCreatedBy
            End Get
            Set(ByVal value As Integer)
                SetPropertyValue(Of Integer)("AppointmentCreatedBy", fAppointmentCreatedBy, value)
            End Set
        End Property

        Public Property ReminderSent() As Boolean
            Get
                Return fReminderSent
            End Get
            Set(ByVal value As Boolean)
                SetPropertyValue(Of Boolean)("ReminderSent", fReminderSent, value)
            End Set
        End Property

        Public Property ClientHasArrived() As Boolean
            Get
                Return fClientHasArrived
            End Get
            Set(ByVal value As Boolean)
                SetPropertyValue(Of Boolean)("ClientHasArrived", fClientHasArrived, value)
            End Set
        End Property

        ''' <summary>
        ''' Size(-1) makes XPO create an unlimited-length text column for notes when it builds or
        ''' updates the schema, instead of its default 100-character string column.
        ''' </summary>
        <Size(-1)>
        Public Property AppointmentNotes() As String
            Get
                Return fAppointmentNotes
            End Get
            Set(ByVal value As String)
                SetPropertyValue(Of String)("AppointmentNotes", fAppointmentNotes, value)
            End Set
        End Property

        Public Property AppointmentConfirmationLetter() As Boolean
            Get
                Return fAppointmentConfirmationLetter
            End Get
            Set(ByVal value As Boolean)
                SetPropertyValue(Of Boolean)("AppointmentConfirmationLetter", fAppointmentConfirmationLetter, value)
            End Set
        End Property

        Public Property AppointmentStartTime() As Date
            Get
                Return fAppointmentStartTime
            End Get
            Set(ByVal value As Date)
                SetPropertyValue(Of DateTime)("AppointmentStartTime", fAppointmentStartTime, value)
            End Set
        End Property

        Public Property AppointmentDate() As Date
            Get
                Return fAppointmentDate
            End Get
            Set(ByVal value As Date)
                SetPropertyValue(Of DateTime)("AppointmentDate", fAppointmentDate, value)
            End Set
        End Property

        Public Property AppointmentEndTime() As Date
            Get
                Return fAppointmentEndTime
            End Get
            Set(ByVal value As Date)
                SetPropertyValue(Of DateTime)("AppointmentEndTime", fAppointmentEndTime, value)
            End Set
        End Property

        Public Property PractitionerID() As Integer
            Get
                Return fPractitionerID
            End Get
            Set(ByVal value As Integer)
                SetPropertyValue(Of Integer)("PractitionerID", fPractitionerID, value)
            End Set
        End Property

        ''' <summary>
        ''' This is unlimited length like the notes column. The recurrence text is stored as an
        ''' opaque string, and nothing in this class parses or validates it.
        ''' </summary>
        <Size(-1)>
        Public Property RecurrenceInfo() As String
            Get
                Return fRecurrenceInfo
            End Get
            Set(ByVal value As String)
                SetPropertyValue(Of String)("RecurrenceInfo", fRecurrenceInfo, value)
            End Set
        End Property

        ''' <summary>
        ''' This is also an unlimited-length column, stored as given without interpretation by this
        ''' class.
        ''' </summary>
        <Size(-1)>
        Public Property ReminderInfo() As String
            Get
                Return fReminderInfo
            End Get
            Set(ByVal value As String)
                SetPropertyValue(Of String)("ReminderInfo", fReminderInfo, value)
            End Set
        End Property

        Public Property AppointmentConfirmationLetterDate() As Date
            Get
                Return fAppointmentConfirmationLetterDate
            End Get
            Set(ByVal value As Date)
                SetPropertyValue(Of DateTime)("AppointmentConfirmationLetterDate", fAppointmentConfirmationLetterDate, value)
            End Set
        End Property

        Public Property AppointmentConfirmationLetterSent() As Boolean
            Get
                Return fAppointmentConfirmationLetterSent
            End Get
            Set(ByVal value As Boolean)
                SetPropertyValue(Of Boolean)("AppointmentConfirmationLetterSent", fAppointmentConfirmationLetterSent, value)
            End Set
        End Property

        Public Property AllDay() As Boolean
            Get
                Return fAllDay
            End Get
            Set(ByVal value As Boolean)
                SetPropertyValue(Of Boolean)("AllDay", fAllDay, value)
            End Set
        End Property

        Public Property StatusID() As Integer
            Get
                Return fStatusID
            End Get
            Set(ByVal value As Integer)
                SetPropertyValue(Of Integer)("StatusID", fStatusID, value)
            End Set
        End Property

        Public Property LabelID() As Integer
            Get
                Return fLabelID
            End Get
            Set(ByVal value As Integer)
                SetPropertyValue(Of Integer)("LabelID", fLabelID, value)
            End Set
        End Property

        Public Property TypeID() As Integer
            Get
                Return fTypeID
            End Get
            Set(ByVal value As Integer)
                SetPropertyValue(Of Integer)("TypeID", fTypeID, value)
            End Set
        End Property

        Public Property AppointmentCancelled() As Boolean
            Get
                Return fAppointmentCancelled
            End Get
            Set(ByVal value As Boolean)
                SetPropertyValue(Of Boolean)("AppointmentCancelled", fAppointmentCancelled, value)
            End Set
        End Property

        Public Property AppointmentTypeID() As Integer
            Get
                Return fAppointmentTypeID
            End Get
            Set(ByVal value As Integer)
                SetPropertyValue(Of Integer)("AppointmentTypeID", fAppointmentTypeID, value)
            End Set
        End Property

        ''' <summary>
        ''' Key(True) makes AppointmentGUID the primary key and tells XPO to generate its value for
        ''' new objects, so callers normally do not assign it.
        ''' </summary>
        <Key(True)>
        Public Property AppointmentGUID() As Guid
            Get
                Return fAppointmentGUID
            End Get
            Set(ByVal value As Guid)
                SetPropertyValue(Of Guid)("AppointmentGUID", fAppointmentGUID, value)
            End Set
        End Property

        Public Property AppointmentReferralGUID() As Guid
            Get
                Return fAppointmentReferralGUID
            End Get
            Set(ByVal value As Guid)
                SetPropertyValue(Of Guid)("AppointmentReferralGUID", fAppointmentReferralGUID, value)
            End Set
        End Property

        ''' <summary>
        ''' Size(256) limits the column XPO generates for this value to 256 characters.
        ''' </summary>
        <Size(256)>
        Public Property OutlookEntryID() As String
            Get
                Return fOutlookEntryID
            End Get
            Set(ByVal value As String)
                SetPropertyValue(Of String)("OutlookEntryID", fOutlookEntryID, value)
            End Set
        End Property

        Public Property CancellationReasonGUID() As Guid
            Get
                Return fCancellationReasonGUID
            End Get
            Set(ByVal value As Guid)
                SetPropertyValue(Of Guid)("CancellationReasonGUID", fCancellationReasonGUID, value)
            End Set
        End Property

        Public Property AppointmentItemGUID() As Guid
            Get
                Return fAppointmentItemGUID
            End Get
            Set(ByVal value As Guid)
                SetPropertyValue(Of Guid)("AppointmentItemGUID", fAppointmentItemGUID, value)
            End Set
        End Property

        Public Property AppointmentGLGUID() As Guid
            Get
                Return fAppointmentGLGUID
            End Get
            Set(ByVal value As Guid)
                SetPropertyValue(Of Guid)("AppointmentGLGUID", fAppointmentGLGUID, value)
            End Set
        End Property

        Public Property AppointmentInvoiced() As Boolean
            Get
                Return fAppointmentInvoiced
            End Get
            Set(ByVal value As Boolean)
                SetPropertyValue(Of Boolean)("AppointmentInvoiced", fAppointmentInvoiced, value)
            End Set
        End Property

        Public Property AppointmentLastUpdated() As Date
            Get
                Return fAppointmentLastUpdated
            End Get
            Set(ByVal value As Date)
                ' Nothing here refreshes this timestamp automatically on save, so code that edits
                ' an appointment must set it explicitly.
                SetPropertyValue(Of DateTime)("AppointmentLastUpdated", fAppointmentLastUpdated, value)
            End Set
        End Property

        ''' <summary>
        ''' Persistent("ClientGUID") stores the reference in a column of that name holding the
        ''' client's key. XPO pairs this reference with a collection marked with the same
        ''' association name, so renaming the string breaks that pairing. NoForeignKey stops schema
        ''' updates from creating a database constraint, so the database itself will not reject a
        ''' ClientGUID that matches no client.
        ''' </summary>
        <Persistent("ClientGUID"), Association("Client-Appointments"), NoForeignKey()>
        Public Property Client() As Client
            Get
                Return m_client
            End Get
            Set(ByVal value As Client)
                SetPropertyValue(Of Client)("Client", m_client, value)
            End Set
        End Property

        ''' <summary>
        ''' This holds the referenced Client. On a newly constructed appointment it is Nothing until
        ''' assigned through the Client property.
        ''' </summary>
        Private m_client As Client

        ''' <summary>
        ''' NonPersistent means no column exists for this value. It is recomputed on every read and
        ''' cannot be used in criteria that XPO sends to the database.
        ''' </summary>
        <NonPersistent()>
        Public ReadOnly Property ClientFirstLastName() As String
            Get
                ' Client must be assigned before this is read, since both parts are taken from it.
                ' For example, first name X and last name Y give "X Y". A first name of Nothing
                ' yields a leading space, because String.Format renders Nothing as empty text.
                Return String.Format("{0} {1}", Me.Client.FirstName, Me.Client.LastName)
            End Get
        End Property

#End Region

#Region "Constructor"
        ''' <summary>
        ''' XPO requires this constructor. Both new appointments and ones loaded from the database
        ''' are built through it, with the session that will track them.
        ''' </summary>
        Public Sub New(ByVal session As DevExpress.Xpo.Session)
            MyBase.New(session)
        End Sub

        ''' <summary>
        ''' XPO calls AfterConstruction only for newly created objects, not for ones loaded from the
        ''' database. Defaults for new appointments therefore belong after the base call here.
        ''' </summary>
        Public Overrides Sub AfterConstruction()
            MyBase.AfterConstruction()
        End Sub

#End Region

#Region "Field Upgrades"

        '(Optipnal) - Constantize field names to enable checks and refactoring:  
        Private Shared _Fields As FieldsClass
        ''' <summary>
        ''' The instance is created on first use and reused afterwards. FieldsClass holds no state
        ''' of its own beyond an empty path, so a duplicate instance created by simultaneous first
        ''' calls would produce the same operands.
        ''' </summary>
        Public Shared ReadOnly Property Fields() As FieldsClass
            Get
                ' ReferenceEquals tests for a missing instance without relying on any overloaded
                ' equality.
                If Object.ReferenceEquals(_Fields, Nothing) Then _Fields = New FieldsClass()
                Return _Fields
            End Get
        End Property

        ''' <summary>
        ''' Each property in this class returns an OperandProperty that names one member, so
        ''' criteria can refer to members through these properties instead of string literals.
        ''' Inheriting PersistentBase.FieldsClass supplies GetNestedName and the optional path
        ''' prefix.
        ''' </summary>
        Public Class FieldsClass
            Inherits PersistentBase.FieldsClass

            ''' <summary>
            ''' The parameterless form has no prefix, so the operands name members of Appointments
            ''' directly.
            ''' </summary>
            Public Sub New()
                ' NOP.
            End Sub

            ''' <summary>
            ''' The property name given here becomes a path prefix that GetNestedName joins with
            ''' each member name. For example, an instance built with "Client" would turn "LastName"
            ''' into "Client.LastName", which lets criteria reach through a reference.
            ''' </summary>
            Public Sub New(ByVal propertyName As String)
                MyBase.New(propertyName)
            End Sub

#Region "Constants For Fields"
            Public ReadOnly Property AppointmentCreated() As DevExpress.Data.Filtering.OperandProperty
                Get
                    ' The string must match the persistent property name exactly. A new
                    ' OperandProperty is built on every read, so a caller may keep or combine the
                    ' result without affecting later calls.
                    Return New DevExpress.Data.Filtering.OperandProperty(GetNestedName("AppointmentCreated"))
                End Get
            End Property
            Public ReadOnly Property AppointmentCreatedBy() As DevExpress.Data.Filtering.OperandProperty
                Get
                    Return New DevExpress.Data.Filtering.OperandProperty(GetNestedName("AppointmentCreatedBy"))
                End Get
            End Property
            Public ReadOnly Property ReminderSent() As DevExpress.Data.Filtering.OperandProperty
                Get
                    Return New DevExpress.Data.Filtering.OperandProperty(GetNestedName("ReminderSent"))
                End Get
            End Property
            Public ReadOnly Property ClientHasArrived() As DevExpress.Data.Filtering.OperandProperty
                Get
                    Return New DevExpress.Data.Filtering.OperandProperty(GetNestedName("ClientHasArrived"))
                End Get
            End Property
            Public ReadOnly Property AppointmentNotes() As DevExpress.Data.Filtering.OperandProperty
                Get
                    Return New DevExpress.Data.Filtering.OperandProperty(GetNestedName("AppointmentNotes"))
                End Get
            End Property
            Public ReadOnly Property AppointmentConfirmationLetter() As DevExpress.Data.Filtering.OperandProperty
                Get
                    Return New DevExpress.Data.Filtering.OperandProperty(GetNestedName("AppointmentConfirmationLetter"))
                End Get
            End Property
            Public ReadOnly Property AppointmentPhoneReminder() As DevExpress.Data.Filtering.OperandProperty
                Get
                    Return New DevExpress.Data.Filtering.OperandProperty(GetNestedName("AppointmentPhoneReminder"))
                End Get
            End Property
            Public ReadOnly Property AppointmentPhoneReminderSent() As DevExpress.Data.Filtering.OperandProperty
                Get
                    Return New DevExpress.Data.Filtering.OperandProperty(GetNestedName("AppointmentPhoneReminderSent"))
                End Get
            End Property
            Public ReadOnly Property AppointmentEmailReminder() As DevExpress.Data.Filtering.OperandProperty
                Get
                    Return New DevExpress.Data.Filtering.OperandProperty(GetNestedName("AppointmentEmailReminder"))
                End Get
            End Property
            Public ReadOnly Property AppointmentEmailReminderSent() As DevExpress.Data.Filtering.OperandProperty
                Get
                    Return New DevExpress.Data.Filtering.OperandProperty(GetNestedName("AppointmentEmailReminderSent"))
                End Get
            End Property
            Public ReadOnly Property AppointmentSMSReminderSent() As DevExpress.Data.Filtering.OperandProperty
                Get
                    Return New DevExpress.Data.Filtering.OperandProperty(GetNestedName("AppointmentSMSReminderSent"))
                End Get
            End Property
            Public ReadOnly Property AppointmentStartTime() As DevExpress.Data.Filtering.OperandProperty
                Get
                    Return New DevExpress.Data.Filtering.OperandProperty(GetNestedName("AppointmentStartTime"))
                End Get
            End Property
            Public ReadOnly Property AppointmentDate() As DevExpress.Data.Filtering.OperandProperty
                Get
                    Return New DevExpress.Data.Filtering.OperandProperty(GetNestedName("AppointmentDate"))
                End Get
            End Property
            Public ReadOnly Property AppointmentSMSReminder() As DevExpress.Data.Filtering.OperandProperty
                Get
                    Return New DevExpress.Data.Filtering.OperandProperty(GetNestedName("AppointmentSMSReminder"))
                End Get
            End Property
            Public ReadOnly Property AppointmentEndTime() As DevExpress.Data.Filtering.OperandProperty
                Get
                    Return New DevExpress.Data.Filtering.OperandProperty(GetNestedName("AppointmentEndTime"))
                End Get
            End Property
            Public ReadOnly Property PractitionerID() As DevExpress.Data.Filtering.OperandProperty
                Get
                    Return New DevExpress.Data.Filtering.OperandProperty(GetNestedName("PractitionerID"))
                End Get
            End Property
            Public ReadOnly Property RecurrenceInfo() As DevExpress.Data.Filtering.OperandProperty
                Get
                    Return New DevExpress.Data.Filtering.OperandProperty(GetNestedName("RecurrenceInfo"))
                End Get
            End Property
            Public ReadOnly Property ReminderInfo() As DevExpress.Data.Filtering.OperandProperty
                Get
                    Return New DevExpress.Data.Filtering.OperandProperty(GetNestedName("ReminderInfo"))
                End Get
            End Property
            Public ReadOnly Property AppointmentConfirmationLetterDate() As DevExpress.Data.Filtering.OperandProperty
                Get
                    Return New DevExpress.Data.Filtering.OperandProperty(GetNestedName("AppointmentConfirmationLetterDate"))
                End Get
            End Property
            Public ReadOnly Property AppointmentConfirmationLetterSent() As DevExpress.Data.Filtering.OperandProperty
                Get
                    Return New DevExpress.Data.Filtering.OperandProperty(GetNestedName("AppointmentConfirmationLetterSent"))
                End Get
            End Property
            Public ReadOnly Property AllDay() As DevExpress.Data.Filtering.OperandProperty
                Get
                    Return New DevExpress.Data.Filtering.OperandProperty(GetNestedName("AllDay"))
                End Get
            End Property
            Public ReadOnly Property StatusID() As DevExpress.Data.Filtering.OperandProperty
                Get
                    Return New DevExpress.Data.Filtering.OperandProperty(GetNestedName("StatusID"))
                End Get
            End Property
            Public ReadOnly Property LabelID() As DevExpress.Data.Filtering.OperandProperty
                Get
                    Return New DevExpress.Data.Filtering.OperandProperty(GetNestedName("LabelID"))
                End Get
            End Property
            Public ReadOnly Property TypeID() As DevExpress.Data.Filtering.OperandProperty
                Get
                    Return New DevExpress.Data.Filtering.OperandProperty(GetNestedName("TypeID"))
                End Get
            End Property
            Public ReadOnly Property AppointmentCancelled() As DevExpress.Data.Filtering.OperandProperty
                Get
                    Return New DevExpress.Data.Filtering.OperandProperty(GetNestedName("AppointmentCancelled"))
                End Get
            End Property
            Public ReadOnly Property AppointmentTypeID() As DevExpress.Data.Filtering.OperandProperty
                Get
                    Return New DevExpress.Data.Filtering.OperandProperty(GetNestedName("AppointmentTypeID"))
                End Get
            End Property
            Public ReadOnly Property AppointmentGUID() As DevExpress.Data.Filtering.OperandProperty
                Get
                    ' This operand names the key property, so criteria on it select appointments
                    ' by their generated Guid.
                    Return New DevExpress.Data.Filtering.OperandProperty(GetNestedName("AppointmentGUID"))
                End Get
            End Property
            Public ReadOnly Property ClientGUID() As DevExpress.Data.Filtering.OperandProperty
                Get
                    ' Criteria use member names rather than column names. This operand is
                    ' therefore named ClientGUID but refers to the Client reference property,
                    ' whose column happens to be ClientGUID.
                    Return New DevExpress.Data.Filtering.OperandProperty(GetNestedName("Client"))
                End Get
            End Property
            Public ReadOnly Property AppointmentReferralGUID() As DevExpress.Data.Filtering.OperandProperty
                Get
                    Return New DevExpress.Data.Filtering.OperandProperty(GetNestedName("AppointmentReferralGUID"))
                End Get
            End Property
            Public ReadOnly Property OutlookEntryID() As DevExpress.Data.Filtering.OperandProperty
                Get
                    Return New DevExpress.Data.Filtering.OperandProperty(GetNestedName("OutlookEntryID"))
                End Get
            End Property
            Public ReadOnly Property CancellationReasonGUID() As DevExpress.Data.Filtering.OperandProperty
                Get
                    Return New DevExpress.Data.Filtering.OperandProperty(GetNestedName("CancellationReasonGUID"))
                End Get
            End Property
            Public ReadOnly Property AppointmentItemGUID() As DevExpress.Data.Filtering.OperandProperty
                Get
                    Return New DevExpress.Data.Filtering.OperandProperty(GetNestedName("AppointmentItemGUID"))
                End Get
            End Property
            Public ReadOnly Property AppointmentGLGUID() As DevExpress.Data.Filtering.OperandProperty
                Get
                    Return New DevExpress.Data.Filtering.OperandProperty(GetNestedName("AppointmentGLGUID"))
                End Get
            End Property
            Public ReadOnly Property AppointmentInvoiced() As DevExpress.Data.Filtering.OperandProperty
                Get
                    Return New DevExpress.Data.Filtering.OperandProperty(GetNestedName("AppointmentInvoiced"))
                End Get
            End Property
            Public ReadOnly Property AppointmentLastUpdated() As DevExpress.Data.Filtering.OperandProperty
                Get
                    ' Only the string is checked here, not the property itself. Renaming a
                    ' persistent property means updating its string in this class too, or criteria
                    ' built from the operand will name a member that no longer exists.
                    Return New DevExpress.Data.Filtering.OperandProperty(GetNestedName("AppointmentLastUpdated"))
                End Get
            End Property
#End Region

        End Class
#End Region

    End Class
End Namespace
