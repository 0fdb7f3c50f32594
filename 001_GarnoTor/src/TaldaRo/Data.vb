' Maps four database tables (phone numbers, phone types, postcodes and state regions) to XPO
' persistent classes built on XPLiteObject. Each property keeps its value in a private field and
' writes through SetPropertyValue, so the owning Session sees the change and saves it on commit.
' Each class also exposes a shared Fields object whose nested FieldsClass builds typed
' OperandProperty paths for criteria, and these can chain into related classes. Only Phone.Client
' is a real association; the other cross-table links are plain GUID or integer columns that
' callers must match themselves.
Imports DevExpress.Xpo
Imports DevExpress.Data.Filtering

Namespace GarnoTor.TaldaRo

    ''' <summary>
    ''' One phone number, owned by a Client through the Client-Phones association and stored in the
    ''' table XPO derives from the class name.
    ''' </summary>
    Public Class Phone
        Inherits XPLiteObject

        Dim fPhoneNo As String
        ''' <summary>
        ''' Size(15) caps the column at 15 characters, so longer numbers cannot be stored in full.
        ''' </summary>
        <Size(15)> Public Property PhoneNo() As String
            Get
                Return fPhoneNo
            End Get
            Set(ByVal value As String)
                ' SetPropertyValue takes the property name, not a column name, and assigns the
                ' field by reference, raising a change notice only when the value differs.
                SetPropertyValue("PhoneNo", fPhoneNo, value)
            End Set
        End Property

        Dim fPhoneExtension As String
        <Size(15)> Public Property PhoneExtension() As String
            Get
                Return fPhoneExtension
            End Get
            Set(ByVal value As String)
                SetPropertyValue("PhoneExtension", fPhoneExtension, value)
            End Set
        End Property

        ''' <summary>
        ''' Stored as a flag on each row, so nothing here stops several phones of one client from
        ''' being marked primary.
        ''' </summary>
        Dim fPrimaryPhone As Boolean
        Public Property PrimaryPhone() As Boolean
            Get
                Return fPrimaryPhone
            End Get
            Set(ByVal value As Boolean)
                SetPropertyValue("PrimaryPhone", fPrimaryPhone, value)
            End Set
        End Property

        Dim fPhoneGUID As Guid
        ''' <summary>
        ''' Key(True) makes XPO generate the GUID for a new object, so callers normally leave it
        ''' unset.
        ''' </summary>
        <Key(True)> Public Property PhoneGUID() As Guid
            Get
                Return fPhoneGUID
            End Get
            Set(ByVal value As Guid)
                SetPropertyValue("PhoneGUID", fPhoneGUID, value)
            End Set
        End Property

        Private m_client As Client
        ''' <summary>
        ''' The reference is saved in a ClientGUID column, and XPO pairs it with the collection on
        ''' the other class that carries the same association name, so setting it also updates that
        ''' collection.
        ''' </summary>
        <Persistent("ClientGUID"),
            Association("Client-Phones")>
        Public Property Client() As Client
            Get
                Return m_client
            End Get
            Set(ByVal Value As Client)
                SetPropertyValue("Client", m_client, Value)
            End Set
        End Property

        Dim fPhoneTypeGUID As Guid
        ''' <summary>
        ''' Holds a PhoneType's key as a bare Guid rather than a reference, so XPO neither loads nor
        ''' checks the matching PhoneType; queries must compare it with PhoneType.PhoneTypeGUID
        ''' explicitly.
        ''' </summary>
        Public Property PhoneTypeGUID() As Guid
            Get
                Return fPhoneTypeGUID
            End Get
            Set(ByVal value As Guid)
                SetPropertyValue("PhoneTypeGUID", fPhoneTypeGUID, value)
            End Set
        End Property

        'aka... telephonetypeguid... mobile, home, work, fax whatever

        Dim fPhoneNotes As String
        ''' <summary>
        ''' Unlimited size maps the column to the provider's large-text type instead of a bounded
        ''' string.
        ''' </summary>
        <Size(SizeAttribute.Unlimited)> Public Property PhoneNotes() As String
            Get
                Return fPhoneNotes
            End Get
            Set(ByVal value As String)
                SetPropertyValue("PhoneNotes", fPhoneNotes, value)
            End Set
        End Property

        ''' <summary>
        ''' XPO uses this constructor both to create objects in a session and to load existing rows.
        ''' </summary>
        Public Sub New(ByVal session As Session)
            MyBase.New(session)
        End Sub

        ''' <summary>
        ''' XPO calls this only for newly created objects, not for loaded ones, so defaults for new
        ''' phones belong here, after the base call.
        ''' </summary>
        Public Overrides Sub AfterConstruction()
            MyBase.AfterConstruction()
        End Sub

        Private Shared _Fields As FieldsClass
        ''' <summary>
        ''' Built on first access and then reused, giving root-level paths such as "PhoneNo" for
        ''' criteria like Phone.Fields.PhoneNo = "123".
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
        ''' Shadows hides the base FieldsClass so the shared Fields property returns this typed
        ''' version.
        ''' </summary>
        Public Shadows Class FieldsClass
            Inherits PersistentBase.FieldsClass

            ''' <summary>
            ''' With no prefix, GetNestedName returns the bare property name.
            ''' </summary>
            Public Sub New()
                MyBase.New()
            End Sub

            ''' <summary>
            ''' The given name becomes the prefix; Client.FieldsClass("Client") makes its members
            ''' yield paths like "Client.SomeProperty".
            ''' </summary>
            Public Sub New(ByVal propertyName As String)
                MyBase.New(propertyName)
            End Sub

            Public ReadOnly Property PhoneNo() As OperandProperty
                Get
                    Return New OperandProperty(GetNestedName("PhoneNo"))
                End Get
            End Property

            Public ReadOnly Property PhoneExtension() As OperandProperty
                Get
                    Return New OperandProperty(GetNestedName("PhoneExtension"))
                End Get
            End Property

            Public ReadOnly Property PrimaryPhone() As OperandProperty
                Get
                    Return New OperandProperty(GetNestedName("PrimaryPhone"))
                End Get
            End Property

            Public ReadOnly Property PhoneGUID() As OperandProperty
                Get
                    Return New OperandProperty(GetNestedName("PhoneGUID"))
                End Get
            End Property

            ''' <summary>
            ''' Returns the Client class's own FieldsClass prefixed with "Client", so criteria can
            ''' reach through the association, for example Phone.Fields.Client.&lt;member&gt;.
            ''' </summary>
            Public ReadOnly Property Client() As Global.GarnoTor.TaldaRo.Client.FieldsClass
                Get
                    Return New Global.GarnoTor.TaldaRo.Client.FieldsClass(GetNestedName("Client"))
                End Get
            End Property

            Public ReadOnly Property PhoneTypeGUID() As OperandProperty
                Get
                    Return New OperandProperty(GetNestedName("PhoneTypeGUID"))
                End Get
            End Property

            Public ReadOnly Property PhoneNotes() As OperandProperty
                Get
                    Return New OperandProperty(GetNestedName("PhoneNotes"))
                End Get
            End Property
        End Class
    End Class

    ''' <summary>
    ''' Lookup of phone categories whose GUID key is what Phone.PhoneTypeGUID stores.
    ''' </summary>
    Public Class PhoneType
        Inherits XPLiteObject

        Dim fPhoneType_ As String
        ''' <summary>
        ''' The column keeps the name PhoneType while the property is PhoneType_, so criteria and
        ''' SetPropertyValue use "PhoneType_" and SQL sees "PhoneType".
        ''' </summary>
        <Size(20), Persistent("PhoneType")>
        Public Property PhoneType_() As String
            Get
                Return fPhoneType_
            End Get
            Set(ByVal value As String)
                SetPropertyValue("PhoneType_", fPhoneType_, value)
            End Set
        End Property

        Dim fIsMobilePhoneType As Boolean
        ''' <summary>
        ''' Marks which categories count as mobile; callers find mobile phones by checking this flag
        ''' on the type that a Phone's PhoneTypeGUID matches.
        ''' </summary>
        Public Property IsMobilePhoneType() As Boolean
            Get
                Return fIsMobilePhoneType
            End Get
            Set(ByVal value As Boolean)
                SetPropertyValue("IsMobilePhoneType", fIsMobilePhoneType, value)
            End Set
        End Property

        Dim fPhoneTypeGUID As Guid
        <Key(True)> Public Property PhoneTypeGUID() As Guid
            Get
                Return fPhoneTypeGUID
            End Get
            Set(ByVal value As Guid)
                SetPropertyValue("PhoneTypeGUID", fPhoneTypeGUID, value)
            End Set
        End Property

        Public Sub New(ByVal session As Session)
            MyBase.New(session)
        End Sub

        ''' <summary>
        ''' Runs only for newly created phone types.
        ''' </summary>
        Public Overrides Sub AfterConstruction()
            MyBase.AfterConstruction()
        End Sub

        Private Shared _Fields As FieldsClass
        ''' <summary>
        ''' Same lazy shared pattern as Phone.Fields; each access builds a new OperandProperty.
        ''' </summary>
        Public Shared ReadOnly Property Fields() As FieldsClass
            Get
                If ReferenceEquals(_Fields, Nothing) Then
                    _Fields = New FieldsClass()
                End If
                Return _Fields
            End Get
        End Property

        Public Shadows Class FieldsClass
            Inherits PersistentBase.FieldsClass

            Public Sub New()
                MyBase.New()
            End Sub

            Public Sub New(ByVal propertyName As String)
                MyBase.New(propertyName)
            End Sub

            ''' <summary>
            ''' Uses the property name PhoneType_, not the column name PhoneType.
            ''' </summary>
            Public ReadOnly Property PhoneType_() As OperandProperty
                Get
                    Return New OperandProperty(GetNestedName("PhoneType_"))
                End Get
            End Property

            Public ReadOnly Property IsMobilePhoneType() As OperandProperty
                Get
                    Return New OperandProperty(GetNestedName("IsMobilePhoneType"))
                End Get
            End Property

            Public ReadOnly Property PhoneTypeGUID() As OperandProperty
                Get
                    Return New OperandProperty(GetNestedName("PhoneTypeGUID"))
                End Get
            End Property
        End Class
    End Class

    ''' <summary>
    ''' One suburb and postcode pair, tied to a state by an integer StateID.
    ''' </summary>
    Public Class Postcode
        Inherits XPLiteObject

        Dim fSuburb As String
        ''' <summary>
        ''' Fifty characters at most, enforced by the column size.
        ''' </summary>
        <Size(50)> Public Property Suburb() As String
            Get
                Return fSuburb
            End Get
            Set(ByVal value As String)
                SetPropertyValue("Suburb", fSuburb, value)
            End Set
        End Property

        Dim fStateID As Integer
        ''' <summary>
        ''' Matches StateRegion.StateID by value only; with no association, XPO neither loads the
        ''' region nor stops an unknown ID.
        ''' </summary>
        Public Property StateID() As Integer
            Get
                Return fStateID
            End Get
            Set(ByVal value As Integer)
                SetPropertyValue("StateID", fStateID, value)
            End Set
        End Property


        Dim fPostcode_ As String
        ''' <summary>
        ''' Kept as a string of up to 10 characters, so leading zeros survive; the column is named
        ''' Postcode and the property Postcode_.
        ''' </summary>
        <Size(10), Persistent("Postcode")>
        Public Property Postcode_() As String
            Get
                Return fPostcode_
            End Get
            Set(ByVal value As String)
                SetPropertyValue("Postcode_", fPostcode_, value)
            End Set
        End Property

        Dim fPostcodeGUID As Guid
        ''' <summary>
        ''' The GUID key is generated by XPO, so two rows may share a postcode and differ only in
        ''' suburb.
        ''' </summary>
        <Key(True)> Public Property PostcodeGUID() As Guid
            Get
                Return fPostcodeGUID
            End Get
            Set(ByVal value As Guid)
                SetPropertyValue("PostcodeGUID", fPostcodeGUID, value)
            End Set
        End Property

        Public Sub New(ByVal session As Session)
            MyBase.New(session)
        End Sub

        ''' <summary>
        ''' Runs only for new postcodes; nothing is defaulted beyond the base class.
        ''' </summary>
        Public Overrides Sub AfterConstruction()
            MyBase.AfterConstruction()
        End Sub

        Private Shared _Fields As FieldsClass
        Public Shared ReadOnly Property Fields() As FieldsClass
            Get
                If ReferenceEquals(_Fields, Nothing) Then
                    _Fields = New FieldsClass()
                End If
                Return _Fields
            End Get
        End Property

        ''' <summary>
        ''' Criteria paths for Postcode; a Postcode_ path compares the string value.
        ''' </summary>
        Public Shadows Class FieldsClass
            Inherits PersistentBase.FieldsClass

            Public Sub New()
                MyBase.New()
            End Sub

            Public Sub New(ByVal propertyName As String)
                MyBase.New(propertyName)
            End Sub

            Public ReadOnly Property Suburb() As OperandProperty
                Get
                    Return New OperandProperty(GetNestedName("Suburb"))
                End Get
            End Property

            Public ReadOnly Property StateID() As OperandProperty
                Get
                    Return New OperandProperty(GetNestedName("StateID"))
                End Get
            End Property

            Public ReadOnly Property Postcode_() As OperandProperty
                Get
                    Return New OperandProperty(GetNestedName("Postcode_"))
                End Get
            End Property

            Public ReadOnly Property PostcodeGUID() As OperandProperty
                Get
                    Return New OperandProperty(GetNestedName("PostcodeGUID"))
                End Get
            End Property
        End Class

    End Class

    ''' <summary>
    ''' Region lookup keyed by an integer rather than a GUID, unlike the other classes.
    ''' </summary>
    Public Class StateRegion
        Inherits XPLiteObject

        Dim fStateID As Integer
        ''' <summary>
        ''' Key(True) on an Integer makes XPO rely on the database to assign the value when the row
        ''' is first saved, so a new region has no usable ID before commit.
        ''' </summary>
        <Key(True)> Public Property StateID() As Integer
            Get
                Return fStateID
            End Get
            Set(ByVal value As Integer)
                SetPropertyValue("StateID", fStateID, value)
            End Set
        End Property

        Dim fStateRegion_ As String
        ''' <summary>
        ''' The property is StateRegion_ and the column StateRegion; with no Size attribute, XPO's
        ''' default string length applies.
        ''' </summary>
        <Persistent("StateRegion")>
        Public Property StateRegion_() As String
            Get
                Return fStateRegion_
            End Get
            Set(ByVal value As String)
                SetPropertyValue("StateRegion_", fStateRegion_, value)
            End Set
        End Property

        Public Sub New(ByVal session As Session)
            MyBase.New(session)
        End Sub

        ''' <summary>
        ''' Runs only for newly created regions.
        ''' </summary>
        Public Overrides Sub AfterConstruction()
            MyBase.AfterConstruction()
        End Sub

        Private Shared _Fields As FieldsClass
        ''' <summary>
        ''' Lazy shared instance like the others, used in criteria such as
        ''' StateRegion.Fields.StateID = 3.
        ''' </summary>
        Public Shared ReadOnly Property Fields() As FieldsClass
            Get
                If ReferenceEquals(_Fields, Nothing) Then
                    _Fields = New FieldsClass()
                End If
                Return _Fields
            End Get
        End Property

        Public Shadows Class FieldsClass
            Inherits PersistentBase.FieldsClass

            Public Sub New()
                MyBase.New()
            End Sub

            Public Sub New(ByVal propertyName As String)
                MyBase.New(propertyName)
            End Sub

            Public ReadOnly Property StateID() As OperandProperty
                Get
                    Return New OperandProperty(GetNestedName("StateID"))
                End Get
            End Property

            ''' <summary>
            ''' Path "StateRegion_", the property name rather than the column name.
            ''' </summary>
            Public ReadOnly Property StateRegion_() As OperandProperty
                Get
                    Return New OperandProperty(GetNestedName("StateRegion_"))
                End Get
            End Property
        End Class

    End Class

End Namespace
