' Stand-in for the XPO object-relational library: the attributes that map classes and members to
' tables and columns (namespace DevExpress.Xpo). Written from the project's callers.
Namespace DevExpress.Xpo

    ''' <summary>Marks the key member. AutoGenerate: an identity column for integers, a new Guid for Guids.</summary>
    <AttributeUsage(AttributeTargets.Property Or AttributeTargets.Field)>
    Public NotInheritable Class KeyAttribute
        Inherits Attribute
        Public ReadOnly Property AutoGenerate As Boolean
        Public Sub New()
        End Sub
        Public Sub New(autoGenerate As Boolean)
            Me.AutoGenerate = autoGenerate
        End Sub
    End Class

    ''' <summary>Names the table of a class or the column of a member; on a non-public member, makes it persistent.</summary>
    <AttributeUsage(AttributeTargets.Class Or AttributeTargets.Property Or AttributeTargets.Field)>
    Public NotInheritable Class PersistentAttribute
        Inherits Attribute
        Public ReadOnly Property MapTo As String
        Public Sub New()
        End Sub
        Public Sub New(mapTo As String)
            Me.MapTo = mapTo
        End Sub
    End Class

    ''' <summary>A class without a table, or a member without a column.</summary>
    <AttributeUsage(AttributeTargets.Class Or AttributeTargets.Property Or AttributeTargets.Field)>
    Public NotInheritable Class NonPersistentAttribute
        Inherits Attribute
    End Class

    ''' <summary>Column size of a string member; Unlimited gives the large text type.</summary>
    <AttributeUsage(AttributeTargets.Property Or AttributeTargets.Field)>
    Public NotInheritable Class SizeAttribute
        Inherits Attribute
        Public Const Unlimited As Integer = -1
        Public ReadOnly Property Size As Integer
        Public Sub New(size As Integer)
            Me.Size = size
        End Sub
    End Class

    ''' <summary>Pairs a reference member with the collection of the other class by name.</summary>
    <AttributeUsage(AttributeTargets.Property Or AttributeTargets.Field)>
    Public NotInheritable Class AssociationAttribute
        Inherits Attribute
        Public ReadOnly Property Name As String
        Public ReadOnly Property ElementType As Type
        Public Sub New(name As String)
            Me.Name = name
        End Sub
        Public Sub New(name As String, elementType As Type)
            Me.Name = name
            Me.ElementType = elementType
        End Sub
    End Class

    ''' <summary>No foreign-key constraint for a reference (none is ever created here).</summary>
    <AttributeUsage(AttributeTargets.Property Or AttributeTargets.Field)>
    Public NotInheritable Class NoForeignKeyAttribute
        Inherits Attribute
    End Class

    ''' <summary>An index on the member (with more columns named); kept as metadata, not created.</summary>
    <AttributeUsage(AttributeTargets.Property Or AttributeTargets.Field)>
    Public NotInheritable Class IndexedAttribute
        Inherits Attribute
        Public ReadOnly Property AdditionalFields As String()
        Public Property Name As String
        Public Property Unique As Boolean
        Public Sub New(ParamArray additionalFields As String())
            Me.AdditionalFields = additionalFields
        End Sub
    End Class

    ''' <summary>Indexes of a class; kept as metadata, not created.</summary>
    <AttributeUsage(AttributeTargets.Class)>
    Public NotInheritable Class IndicesAttribute
        Inherits Attribute
        Public ReadOnly Property Indices As String()
        Public Sub New(ParamArray indices As String())
            Me.Indices = indices
        End Sub
    End Class

    ''' <summary>A read-only member computed from another one; it has no column.</summary>
    <AttributeUsage(AttributeTargets.Property)>
    Public NotInheritable Class PersistentAliasAttribute
        Inherits Attribute
        Public ReadOnly Property AliasExpression As String
        Public Sub New(aliasExpression As String)
            Me.AliasExpression = aliasExpression
        End Sub
    End Class

    ''' <summary>The database type written for the column when it is created.</summary>
    <AttributeUsage(AttributeTargets.Property Or AttributeTargets.Field)>
    Public NotInheritable Class DbTypeAttribute
        Inherits Attribute
        Public ReadOnly Property DbColumnTypeName As String
        Public Sub New(dbColumnTypeName As String)
            Me.DbColumnTypeName = dbColumnTypeName
        End Sub
    End Class

End Namespace
