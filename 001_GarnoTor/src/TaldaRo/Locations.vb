' Maps one database record per location to an XPO persistent object, so a Session can load, edit
' and save it with typed properties. Each property keeps its value in a private backing field and
' writes through SetPropertyValue, which lets the session track changes before a commit. The
' nested FieldsClass builds OperandProperty criteria operands from the same property names, so
' filters stay valid when a property is renamed. The shared Fields instance is the usual entry
' point for building those criteria.
Imports DevExpress.Xpo
Imports DevExpress.Data.Filtering

Namespace GarnoTor.TaldaRo
''' <summary>
''' Derives from XPLiteObject, so objects get no optimistic-locking field and no deferred deletion;
''' a delete removes the row.
''' </summary>
Public Class Locations
    Inherits XPLiteObject
    Private fLocationID As Integer
    ''' <summary>
    ''' The key has no AutoGenerate setting, so XPO will not assign it; the caller must give
    ''' LocationID a unique value before the first save.
    ''' </summary>
    <Key>
    Public Property LocationID() As Integer
        Get
            Return fLocationID
        End Get
        Set(ByVal value As Integer)
            ' SetPropertyValue compares the old and new values and, only when they differ, stores
            ' the value and raises the change notification the session uses to mark the object
            ' modified.
            SetPropertyValue(nameof(LocationID), fLocationID, value)
        End Set
    End Property
    Private fLocation As String
    ''' <summary>
    ''' Size fixes the column length XPO uses when it creates or updates the schema; without it a
    ''' string column would get the XPO default length.
    ''' </summary>
    <Size(50)>
    Public Property Location() As String
        Get
            Return fLocation
        End Get
        Set(ByVal value As String)
            SetPropertyValue(nameof(Location), fLocation, value)
        End Set
    End Property
    Private fLocationAddressLine1 As String
    <Size(200)>
    Public Property LocationAddressLine1() As String
        Get
            Return fLocationAddressLine1
        End Get
        Set(ByVal value As String)
            SetPropertyValue(nameof(LocationAddressLine1), fLocationAddressLine1, value)
        End Set
    End Property
    Private fLocationAddressLine2 As String
    <Size(200)>
    Public Property LocationAddressLine2() As String
        Get
            Return fLocationAddressLine2
        End Get
        Set(ByVal value As String)
            SetPropertyValue(nameof(LocationAddressLine2), fLocationAddressLine2, value)
        End Set
    End Property
    Private fLocationPhone As String
    ''' <summary>
    ''' A length of 14 characters sizes the column for this property and for the fax number below.
    ''' </summary>
    <Size(14)>
    Public Property LocationPhone() As String
        Get
            Return fLocationPhone
        End Get
        Set(ByVal value As String)
            SetPropertyValue(nameof(LocationPhone), fLocationPhone, value)
        End Set
    End Property
    Private fLocationEmail As String
    <Size(50)>
    Public Property LocationEmail() As String
        Get
            Return fLocationEmail
        End Get
        Set(ByVal value As String)
            SetPropertyValue(nameof(LocationEmail), fLocationEmail, value)
        End Set
    End Property
    Private fLocationFax As String
    <Size(14)>
    Public Property LocationFax() As String
        Get
            Return fLocationFax
        End Get
        Set(ByVal value As String)
            SetPropertyValue(nameof(LocationFax), fLocationFax, value)
        End Set
    End Property
    Private fLocationColour As Integer
    ''' <summary>
    ''' Integer properties carry no Size attribute because their column type is fixed by the data
    ''' type.
    ''' </summary>
    Public Property LocationColour() As Integer
        Get
            Return fLocationColour
        End Get
        Set(ByVal value As Integer)
            SetPropertyValue(nameof(LocationColour), fLocationColour, value)
        End Set
    End Property
    Private fLocationNextInvoiceNumber As Integer
    Public Property LocationNextInvoiceNumber() As Integer
        Get
            Return fLocationNextInvoiceNumber
        End Get
        Set(ByVal value As Integer)
            SetPropertyValue(nameof(LocationNextInvoiceNumber), fLocationNextInvoiceNumber, value)
        End Set
    End Property
    Private fLocationNextPaymentNumber As Integer
    Public Property LocationNextPaymentNumber() As Integer
        Get
            Return fLocationNextPaymentNumber
        End Get
        Set(ByVal value As Integer)
            SetPropertyValue(nameof(LocationNextPaymentNumber), fLocationNextPaymentNumber, value)
        End Set
    End Property
    ''' <summary>
    ''' A plain Guid value column, not a reference to another persistent object, so XPO creates no
    ''' association; a new object starts with Guid.Empty.
    ''' </summary>
    Private fPostcodeGUID As System.Guid
    Public Property PostcodeGUID() As System.Guid
        Get
            Return fPostcodeGUID
        End Get
        Set(ByVal value As System.Guid)
            SetPropertyValue(nameof(PostcodeGUID), fPostcodeGUID, value)
        End Set
    End Property
    Private fLocationInactive As Boolean
    Public Property LocationInactive() As Boolean
        Get
            Return fLocationInactive
        End Get
        Set(ByVal value As Boolean)
            SetPropertyValue(nameof(LocationInactive), fLocationInactive, value)
        End Set
    End Property
    Private fLocationAbbreviation As String
    ''' <summary>
    ''' A three-character column, so a longer value will not fit when saved.
    ''' </summary>
    <Size(3)>
    Public Property LocationAbbreviation() As String
        Get
            Return fLocationAbbreviation
        End Get
        Set(ByVal value As String)
            SetPropertyValue(nameof(LocationAbbreviation), fLocationAbbreviation, value)
        End Set
    End Property
    ''' <summary>
    ''' XPO calls this constructor with the owning Session when it creates or loads an object, so
    ''' every instance is bound to one session.
    ''' </summary>
    Public Sub New(ByVal session As Session)
        MyBase.New(session)
    End Sub
    ''' <summary>
    ''' XPO runs AfterConstruction only for newly created objects, not for ones loaded from the
    ''' database, so defaults for new records belong here.
    ''' </summary>
    Public Overrides Sub AfterConstruction()
        MyBase.AfterConstruction()
    End Sub
    Shared _Fields As FieldsClass
    Public Shared ReadOnly Property Fields() As FieldsClass
        Get
            ' The Fields instance is built on first access and the same instance is returned after
            ' that.
            If ReferenceEquals(_Fields, Nothing) Then
                _Fields = New FieldsClass()
            End If
            Return _Fields
        End Get
    End Property
    ''' <summary>
    ''' Each property returns a fresh OperandProperty for use in CriteriaOperator expressions, such
    ''' as comparing Locations.Fields.LocationInactive to False.
    ''' </summary>
    Public Class FieldsClass
        Inherits PersistentBase.FieldsClass
        Public Sub New()
            MyBase.New()
        End Sub
        ''' <summary>
        ''' Passing a property name makes this instance describe a path through a reference;
        ''' GetNestedName then prefixes that name to each field.
        ''' </summary>
        Public Sub New(ByVal propertyName As String)
            MyBase.New(propertyName)
        End Sub
        Public ReadOnly Property LocationID() As OperandProperty
            Get
                ' With the parameterless constructor this yields the operand "LocationID"; an
                ' instance built with "Site" would yield "Site.LocationID".
                Return New OperandProperty(GetNestedName(nameof(TaldaRo.Locations.LocationID)))
            End Get
        End Property
        Public ReadOnly Property Location() As OperandProperty
            Get
                Return New OperandProperty(GetNestedName(nameof(TaldaRo.Locations.Location)))
            End Get
        End Property
        Public ReadOnly Property LocationAddressLine1() As OperandProperty
            Get
                Return New OperandProperty(GetNestedName(nameof(TaldaRo.Locations.LocationAddressLine1)))
            End Get
        End Property
        Public ReadOnly Property LocationAddressLine2() As OperandProperty
            Get
                Return New OperandProperty(GetNestedName(nameof(TaldaRo.Locations.LocationAddressLine2)))
            End Get
        End Property
        Public ReadOnly Property LocationPhone() As OperandProperty
            Get
                Return New OperandProperty(GetNestedName(nameof(TaldaRo.Locations.LocationPhone)))
            End Get
        End Property
        Public ReadOnly Property LocationEmail() As OperandProperty
            Get
                Return New OperandProperty(GetNestedName(nameof(TaldaRo.Locations.LocationEmail)))
            End Get
        End Property
        Public ReadOnly Property LocationFax() As OperandProperty
            Get
                Return New OperandProperty(GetNestedName(nameof(TaldaRo.Locations.LocationFax)))
            End Get
        End Property
        Public ReadOnly Property LocationColour() As OperandProperty
            Get
                Return New OperandProperty(GetNestedName(nameof(TaldaRo.Locations.LocationColour)))
            End Get
        End Property
        Public ReadOnly Property LocationNextInvoiceNumber() As OperandProperty
            Get
                Return New OperandProperty(GetNestedName(nameof(TaldaRo.Locations.LocationNextInvoiceNumber)))
            End Get
        End Property
        Public ReadOnly Property LocationNextPaymentNumber() As OperandProperty
            Get
                Return New OperandProperty(GetNestedName(nameof(TaldaRo.Locations.LocationNextPaymentNumber)))
            End Get
        End Property
        Public ReadOnly Property PostcodeGUID() As OperandProperty
            Get
                Return New OperandProperty(GetNestedName(nameof(TaldaRo.Locations.PostcodeGUID)))
            End Get
        End Property
        Public ReadOnly Property LocationInactive() As OperandProperty
            Get
                Return New OperandProperty(GetNestedName(nameof(TaldaRo.Locations.LocationInactive)))
            End Get
        End Property
        Public ReadOnly Property LocationAbbreviation() As OperandProperty
            Get
                ' Like the other operands, this one takes its name from nameof, so renaming the
                ' persistent property renames the criteria operand too.
                Return New OperandProperty(GetNestedName(nameof(TaldaRo.Locations.LocationAbbreviation)))
            End Get
        End Property
    End Class
End Class
End Namespace
