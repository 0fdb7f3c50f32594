' Maps four database tables to XPO persistent objects: tasks, template variables, database options
' and email addresses. Every class derives from XPLiteObject, and every setter goes through
' SetPropertyValue, so the owning Session sees each change before the object is saved. Task and
' Email point to a Client through named associations. Three of the classes expose a shared Fields
' object that builds typed criteria operands, so queries can name properties without string
' literals. Objects must be created with a Session, and AfterConstruction runs only for new
' objects, not for rows loaded from the database.
Imports DevExpress.Xpo
Imports DevExpress.Data.Filtering
Imports DevExpress.Xpo.DB
Namespace GarnoTor.TaldaRo

    ''' <summary>
    ''' Persistent task row. Its key is a Guid chosen on the client side, and it may link to a
    ''' Client.
    ''' </summary>
    Public Class Task


        Inherits XPLiteObject
        Private _taskGUID As Guid
        ''' <summary>
        ''' This key attribute does not ask XPO to generate the value, so the Guid assigned in
        ''' AfterConstruction is the one that gets stored.
        ''' </summary>
        <Key()>
        Public Property TaskGUID As Guid
            Get
                Return _taskGUID
            End Get
            Set(value As Guid)
                ' SetPropertyValue writes to the backing field by reference and raises change
                ' notification, which is how the session knows the object is modified.
                SetPropertyValue("TaskGUID", _taskGUID, value)
            End Set
        End Property

        Private _client As Client
        ''' <summary>
        ''' The association name must match the one on the collection at the Client end, or XPO
        ''' cannot pair the two sides.
        ''' </summary>
        <Association("Task-Client")>
        Public Property Client As Client
            Get
                Return _client
            End Get
            Set(value As Client)
                SetPropertyValue("Client", _client, value)
            End Set
        End Property

        Private _userIDs As String
        ''' <summary>
        ''' Limits the column to 256 characters. The string is stored as given, with no parsing
        ''' here.
        ''' </summary>
        <Size(256)>
        Public Property UserIDs As String
            Get
                Return _userIDs
            End Get
            Set(value As String)
                SetPropertyValue("UserIDs", _userIDs, value)
            End Set
        End Property

        Private _dateCreated As Date
        ''' <summary>
        ''' No default is assigned for DateDue, so a new task holds Date.MinValue until a caller
        ''' sets it.
        ''' </summary>
        Public Property DateCreated As Date
            Get
                Return _dateCreated
            End Get
            Set(value As Date)
                SetPropertyValue("DateCreated", _dateCreated, value)
            End Set
        End Property

        Private _dateDue As Date
        Public Property DateDue As Date
            Get
                Return _dateDue
            End Get
            Set(value As Date)
                SetPropertyValue("DateDue", _dateDue, value)
            End Set
        End Property

        ''' <summary>
        ''' Nothing here ties DateCompleted to Completed; callers must keep the two consistent
        ''' themselves.
        ''' </summary>
        Private _dateCompleted As Date
        Public Property DateCompleted As Date
            Get
                Return _dateCompleted
            End Get
            Set(value As Date)
                SetPropertyValue("DateCompleted", _dateCompleted, value)
            End Set
        End Property

        Private _createdByUserID As Integer
        ''' <summary>
        ''' Plain integer with no association, so it starts at 0 on a new task.
        ''' </summary>
        Public Property CreatedByUserID As Integer
            Get
                Return _createdByUserID
            End Get
            Set(value As Integer)
                SetPropertyValue("CreatedByUserID", _createdByUserID, value)
            End Set
        End Property

        Private _message As String
        ''' <summary>
        ''' Unlimited size makes XPO create a large text column instead of a length-limited one.
        ''' </summary>
        <Size(SizeAttribute.Unlimited)>
        Public Property Message As String
            Get
                Return _message
            End Get
            Set(value As String)
                SetPropertyValue("Message", _message, value)
            End Set
        End Property

        Private _completed As Boolean
        Public Property Completed As Boolean
            Get
                Return _completed
            End Get
            Set(value As Boolean)
                SetPropertyValue("Completed", _completed, value)
            End Set
        End Property

        Private _fileAttachment As String
        <Size(256)>
        Public Property FileAttachment As String
            Get
                Return _fileAttachment
            End Get
            Set(value As String)
                SetPropertyValue("FileAttachment", _fileAttachment, value)
            End Set
        End Property

        Private _privateTask As Boolean
        Public Property PrivateTask As Boolean
            Get
                Return _privateTask
            End Get
            Set(value As Boolean)
                SetPropertyValue("PrivateTask", _privateTask, value)
            End Set
        End Property

        Private _isSMSReply As Boolean
        ''' <summary>
        ''' Plain flag, set to False for new tasks in AfterConstruction.
        ''' </summary>
        Public Property IsSMSReply As Boolean
            Get
                Return _isSMSReply
            End Get
            Set(value As Boolean)
                SetPropertyValue("IsSMSReply", _isSMSReply, value)
            End Set
        End Property

        Private _contactGUID As Guid
        ''' <summary>
        ''' Stored as a bare Guid, not as an association, so no related object is loaded. It is
        ''' Guid.Empty until assigned.
        ''' </summary>
        Public Property ContactGUID As Guid
            Get
                Return _contactGUID
            End Get
            Set(value As Guid)
                SetPropertyValue("ContactGUID", _contactGUID, value)
            End Set
        End Property

        ''' <summary>
        ''' XPO calls this only when a task is first created, so loaded rows keep their stored
        ''' values. Today() has no time part, so a task made at 15:40 gets a DateCreated of midnight
        ''' on that day. The False assignments match the type defaults but are made explicit here.
        ''' </summary>
        Public Overrides Sub AfterConstruction()
            MyBase.AfterConstruction()
            Me.TaskGUID = Guid.NewGuid()
            Me.DateCreated = Today()
            Me.Completed = False
            Me.PrivateTask = False
            Me.IsSMSReply = False
        End Sub

        ''' <summary>
        ''' XPO uses this constructor both to create new tasks and to build objects from loaded
        ''' rows.
        ''' </summary>
        Public Sub New(ByVal session As Session)
            MyBase.New(session)
        End Sub

        ''' <summary>
        ''' Built on first access to Fields and reused after that. It holds no per-object state.
        ''' </summary>
        Shared _Fields As FieldsClass
        Public Shared ReadOnly Property Fields As FieldsClass
            Get
                If _Fields Is Nothing Then
                    _Fields = New FieldsClass()
                End If
                Return _Fields
            End Get
        End Property
        ''' <summary>
        ''' Builds criteria operands for Task. GetNestedName adds the path passed to the
        ''' constructor, so the root instance returns "DateDue", while a Task.FieldsClass created
        ''' with "Task" would return "Task.DateDue".
        ''' </summary>
        Public Class FieldsClass
            Inherits PersistentBase.FieldsClass
            ''' <summary>
            ''' Root constructor with no path prefix, used by the shared Fields instance.
            ''' </summary>
            Public Sub New()
            End Sub
            ''' <summary>
            ''' The given name becomes the prefix for every operand this instance returns, which
            ''' lets one class nest inside another.
            ''' </summary>
            Public Sub New(ByVal propertyName As String)
                MyBase.New(propertyName)
            End Sub
            Public ReadOnly Property TaskGUID As OperandProperty
                Get
                    ' Each access returns a new OperandProperty object; none is cached.
                    Return New OperandProperty(GetNestedName("TaskGUID"))
                End Get
            End Property

            ''' <summary>
            ''' Returns Client's own fields class, prefixed with "Client", so a criterion can reach
            ''' a property of the related client through the association path.
            ''' </summary>
            Public ReadOnly Property Client As Client.FieldsClass
                Get
                    Return New Client.FieldsClass(GetNestedName("Client"))
                End Get
            End Property
            Public ReadOnly Property UserIDs As OperandProperty
                Get
                    Return New OperandProperty(GetNestedName("UserIDs"))
                End Get
            End Property

            Public ReadOnly Property DateCreated As OperandProperty
                Get
                    Return New OperandProperty(GetNestedName("DateCreated"))
                End Get
            End Property

            Public ReadOnly Property DateDue As OperandProperty
                Get
                    Return New OperandProperty(GetNestedName("DateDue"))
                End Get
            End Property

            Public ReadOnly Property DateCompleted As OperandProperty
                Get
                    Return New OperandProperty(GetNestedName("DateCompleted"))
                End Get
            End Property

            Public ReadOnly Property CreatedByUserID As OperandProperty
                Get
                    Return New OperandProperty(GetNestedName("CreatedByUserID"))
                End Get
            End Property

            Public ReadOnly Property Message As OperandProperty
                Get
                    Return New OperandProperty(GetNestedName("Message"))
                End Get
            End Property

            Public ReadOnly Property Completed As OperandProperty
                Get
                    Return New OperandProperty(GetNestedName("Completed"))
                End Get
            End Property

            Public ReadOnly Property FileAttachment As OperandProperty
                Get
                    Return New OperandProperty(GetNestedName("FileAttachment"))
                End Get
            End Property

            Public ReadOnly Property PrivateTask As OperandProperty
                Get
                    Return New OperandProperty(GetNestedName("PrivateTask"))
                End Get
            End Property

            Public ReadOnly Property IsSMSReply As OperandProperty
                Get
                    Return New OperandProperty(GetNestedName("IsSMSReply"))
                End Get
            End Property

            Public ReadOnly Property ContactGUID As OperandProperty
                Get
                    Return New OperandProperty(GetNestedName("ContactGUID"))
                End Get
            End Property
        End Class
    End Class

#Region "Properties tables"
    ''' <summary>
    ''' Table of string pairs, each up to 50 characters, keyed by an integer that is generated
    ''' automatically.
    ''' </summary>
    Public Class TemplateVariables
        Inherits DevExpress.Xpo.XPLiteObject


        Dim fTemplateVariableID As Integer
        <KeyAttribute(True)> _
        Public Property TemplateVariableID() As Integer
            Get
                Return fTemplateVariableID
            End Get
            Set(ByVal value As Integer)
                SetPropertyValue(Of Integer)("TemplateVariableID", fTemplateVariableID, value)
            End Set
        End Property

        Dim fTemplateVariable As String
        <Size(50)> _
        Public Property TemplateVariable() As String
            Get
                Return fTemplateVariable
            End Get
            Set(ByVal value As String)
                SetPropertyValue(Of String)("TemplateVariable", fTemplateVariable, value)
            End Set
        End Property

        Dim fDatabaseField As String
        <Size(50)> _
        Public Property DatabaseField() As String
            Get
                Return fDatabaseField
            End Get
            Set(ByVal value As String)
                SetPropertyValue(Of String)("DatabaseField", fDatabaseField, value)
            End Set
        End Property


        Public Sub New(ByVal session As DevExpress.Xpo.Session)
            MyBase.New(session)
        End Sub
        ''' <summary>
        ''' Only calls the base method, so a new row starts with empty strings and ID 0.
        ''' </summary>
        Public Overrides Sub AfterConstruction()
            MyBase.AfterConstruction()
        End Sub

        Shared _Fields As FieldsClass
        Public Shared ReadOnly Property Fields As FieldsClass
            Get
                If _Fields Is Nothing Then
                    _Fields = New FieldsClass()
                End If
                Return _Fields
            End Get
        End Property
        ''' <summary>
        ''' Same pattern as Task.FieldsClass: each property returns an operand prefixed with the
        ''' path this instance was created with.
        ''' </summary>
        Public Class FieldsClass
            Inherits PersistentBase.FieldsClass
            Public Sub New()
            End Sub
            Public Sub New(ByVal propertyName As String)
                MyBase.New(propertyName)
            End Sub
            Public ReadOnly Property TemplateVariableID As OperandProperty
                Get
                    Return New OperandProperty(GetNestedName("TemplateVariableID"))
                End Get
            End Property

            Public ReadOnly Property TemplateVariable As OperandProperty
                Get
                    Return New OperandProperty(GetNestedName("TemplateVariable"))
                End Get
            End Property

            Public ReadOnly Property DatabaseField As OperandProperty
                Get
                    Return New OperandProperty(GetNestedName("DatabaseField"))
                End Get
            End Property
        End Class
    End Class

    Public Class DBOptions
        Inherits DevExpress.Xpo.XPLiteObject


        Dim fDBOptionID As Integer
        <KeyAttribute(True)> _
        Public Property DBOptionID() As Integer
            Get
                Return fDBOptionID
            End Get
            Set(ByVal value As Integer)
                SetPropertyValue(Of Integer)("DBOptionID", fDBOptionID, value)
            End Set
        End Property

        Dim fDBOption As String
        <Size(50)> _
        Public Property DBOption() As String
            Get
                Return fDBOption
            End Get
            Set(ByVal value As String)
                SetPropertyValue(Of String)("DBOption", fDBOption, value)
            End Set
        End Property

        Dim fDBOptionValue As String
        ''' <summary>
        ''' The value is held as text of at most 50 characters, whatever kind of setting it
        ''' represents.
        ''' </summary>
        <Size(50)> _
        Public Property DBOptionValue() As String
            Get
                Return fDBOptionValue
            End Get
            Set(ByVal value As String)
                SetPropertyValue(Of String)("DBOptionValue", fDBOptionValue, value)
            End Set
        End Property


        Public Sub New(ByVal session As DevExpress.Xpo.Session)
            MyBase.New(session)
        End Sub
        ''' <summary>
        ''' Adds no defaults, so new options start with null strings.
        ''' </summary>
        Public Overrides Sub AfterConstruction()
            MyBase.AfterConstruction()
        End Sub
    End Class

    ''' <summary>
    ''' Email address row that belongs to a Client through the "Client-Emails" association.
    ''' </summary>
    Public Class Email
        Inherits XPLiteObject

        Dim fEmailAddress As String
        <Size(50)> _
        Public Property EmailAddress() As String
            Get
                Return fEmailAddress
            End Get
            Set(ByVal value As String)
                SetPropertyValue(Of String)("EmailAddress", fEmailAddress, value)
            End Set
        End Property

        ''' <summary>
        ''' Only stores the flag. Nothing here limits a client to one primary address.
        ''' </summary>
        Dim fPrimaryEmail As Boolean
        Public Property PrimaryEmail() As Boolean
            Get
                Return fPrimaryEmail
            End Get
            Set(ByVal value As Boolean)
                SetPropertyValue(Of Boolean)("PrimaryEmail", fPrimaryEmail, value)
            End Set
        End Property

        Dim fEmailGUID As Guid
        <KeyAttribute(True)> _
        Public Property EmailGUID() As Guid
            Get
                Return fEmailGUID
            End Get
            Set(ByVal value As Guid)
                SetPropertyValue(Of Guid)("EmailGUID", fEmailGUID, value)
            End Set
        End Property

        Dim m_client As Client
        ''' <summary>
        ''' The reference is stored in a column named ClientGUID, not Client. The association name
        ''' must match the collection on Client.
        ''' </summary>
        <Persistent("ClientGUID"), DevExpress.Xpo.Association("Client-Emails")> _
        Public Property Client() As Client
            Get
                Return m_client
            End Get
            Set(ByVal value As Client)
                SetPropertyValue(Of Client)("Client", m_client, value)
            End Set
        End Property

        Public Sub New(ByVal session As DevExpress.Xpo.Session)
            MyBase.New(session)
        End Sub
        ''' <summary>
        ''' No defaults are set, so PrimaryEmail starts as False and Client as Nothing.
        ''' </summary>
        Public Overrides Sub AfterConstruction()
            MyBase.AfterConstruction()
        End Sub
        Shared _Fields As FieldsClass
        Public Shared ReadOnly Property Fields As FieldsClass
            Get
                If _Fields Is Nothing Then
                    _Fields = New FieldsClass()
                End If
                Return _Fields
            End Get
        End Property
        ''' <summary>
        ''' Operand builder for Email. Its Client member nests Client's fields under the "Client"
        ''' path in the same way as Task.
        ''' </summary>
        Public Class FieldsClass
            Inherits PersistentBase.FieldsClass
            Public Sub New()
            End Sub
            Public Sub New(ByVal propertyName As String)
                MyBase.New(propertyName)
            End Sub
            Public ReadOnly Property EmailAddress As OperandProperty
                Get
                    Return New OperandProperty(GetNestedName("EmailAddress"))
                End Get
            End Property

            Public ReadOnly Property PrimaryEmail As OperandProperty
                Get
                    Return New OperandProperty(GetNestedName("PrimaryEmail"))
                End Get
            End Property

            Public ReadOnly Property EmailGUID As OperandProperty
                Get
                    Return New OperandProperty(GetNestedName("EmailGUID"))
                End Get
            End Property

            ''' <summary>
            ''' The operand path uses the property name "Client", not the ClientGUID column name,
            ''' because criteria refer to members, not columns.
            ''' </summary>
            Public ReadOnly Property Client As Client.FieldsClass
                Get
                    Return New Client.FieldsClass(GetNestedName("Client"))
                End Get
            End Property
        End Class
    End Class
#End Region

End Namespace
