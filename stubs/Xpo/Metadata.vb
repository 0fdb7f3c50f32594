' Stand-in for the XPO object-relational library: what is known of a persistent class, its table,
' key and columns (namespace DevExpress.Xpo.Metadata), read from the class by reflection.
Imports System.Reflection
Imports DevExpress.Xpo

Namespace DevExpress.Xpo.Metadata

    ''' <summary>One member of a persistent class and the column(s) that store it.</summary>
    Public Class XPMemberInfo
        Public ReadOnly Property Name As String
        Public ReadOnly Property MemberType As Type
        Friend ReadOnly Member As MemberInfo
        Friend IsKey, AutoGenerate As Boolean
        Friend AssociationName As String
        ''' <summary>The stored columns: one, or one per member of a key structure.</summary>
        Friend ReadOnly Columns As New List(Of XPColumn)

        Friend Sub New(m As MemberInfo)
            Member = m
            Name = m.Name
            MemberType = If(TypeOf m Is PropertyInfo, DirectCast(m, PropertyInfo).PropertyType, DirectCast(m, FieldInfo).FieldType)
        End Sub

        ''' <summary>The referenced persistent class, or Nothing for a plain value.</summary>
        Public ReadOnly Property ReferenceType As Type
            Get
                Return If(MemberType.IsSubclassOf(GetType(PersistentBase)), MemberType, Nothing)
            End Get
        End Property

        Public Function GetValue(obj As Object) As Object
            Return GetMember(Member, obj)
        End Function

        Public Sub SetValue(obj As Object, value As Object)
            SetMember(Member, obj, value)
        End Sub

        Friend Shared Function GetMember(m As MemberInfo, obj As Object) As Object
            If TypeOf m Is PropertyInfo Then Return DirectCast(m, PropertyInfo).GetValue(obj, Nothing)
            Return DirectCast(m, FieldInfo).GetValue(obj)
        End Function

        ''' <summary>Sets a member of a boxed structure in place (typed ValueType, so the box is not copied).</summary>
        Friend Shared Sub SetPart(m As MemberInfo, box As ValueType, value As Object)
            If TypeOf m Is PropertyInfo Then
                DirectCast(m, PropertyInfo).SetValue(box, value, Nothing)
            Else
                DirectCast(m, FieldInfo).SetValue(box, value)
            End If
        End Sub

        Friend Shared Sub SetMember(m As MemberInfo, obj As Object, value As Object)
            If TypeOf m Is PropertyInfo Then
                DirectCast(m, PropertyInfo).SetValue(obj, value, Nothing)
            Else
                DirectCast(m, FieldInfo).SetValue(obj, value)
            End If
        End Sub
    End Class

    ''' <summary>One column: the member itself, or a member (Part) of the structure the member holds.</summary>
    Friend Class XPColumn
        Friend Name As String
        Friend Owner As XPMemberInfo
        Friend Part As MemberInfo
        Friend ValueType As Type
        Friend Size As Integer = 100
        Friend DbTypeName As String
    End Class

    ''' <summary>A persistent class: its table, members and key.</summary>
    Public Class XPClassInfo
        Private Shared ReadOnly Cache As New Dictionary(Of Type, XPClassInfo)

        Public ReadOnly Property ClassType As Type
        Public ReadOnly Property TableName As String
        Public ReadOnly Property IsPersistent As Boolean
        Public ReadOnly Property Members As New List(Of XPMemberInfo)
        Public ReadOnly Property KeyProperty As XPMemberInfo

        Friend ReadOnly Property Columns As IEnumerable(Of XPColumn)
            Get
                Return Members.SelectMany(Function(m) m.Columns)
            End Get
        End Property

        Friend ReadOnly Property IsIdentity As Boolean
            Get
                Return KeyProperty IsNot Nothing AndAlso KeyProperty.AutoGenerate AndAlso KeyProperty.MemberType IsNot GetType(Guid)
            End Get
        End Property

        Public Shared Function GetInfo(t As Type) As XPClassInfo
            SyncLock Cache
                Dim ci As XPClassInfo = Nothing
                If Not Cache.TryGetValue(t, ci) Then
                    ci = New XPClassInfo(t)
                    Cache(t) = ci
                End If
                Return ci
            End SyncLock
        End Function

        Private Sub New(t As Type)
            ClassType = t
            Dim pa = t.GetCustomAttribute(Of PersistentAttribute)(True)
            TableName = If(pa IsNot Nothing AndAlso Not String.IsNullOrEmpty(pa.MapTo), pa.MapTo, t.Name)
            IsPersistent = t.GetCustomAttribute(Of NonPersistentAttribute)(False) Is Nothing
            ' Base classes first, each level's members in declaration order.
            Dim levels As New List(Of Type)
            Dim lt = t
            While lt IsNot Nothing AndAlso lt IsNot GetType(XPLiteObject) AndAlso lt IsNot GetType(PersistentBase) AndAlso lt IsNot GetType(Object)
                levels.Insert(0, lt)
                lt = lt.BaseType
            End While
            Const flags = BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.DeclaredOnly
            For Each level In levels
                For Each m As MemberInfo In level.GetFields(flags).Cast(Of MemberInfo)().Concat(level.GetProperties(flags)).OrderBy(Function(x) x.MetadataToken)
                    If IsStored(m) Then AddMember(m)
                Next
            Next
        End Sub

        Private Shared Function IsStored(m As MemberInfo) As Boolean
            If m.GetCustomAttribute(Of NonPersistentAttribute)() IsNot Nothing OrElse m.GetCustomAttribute(Of PersistentAliasAttribute)() IsNot Nothing Then Return False
            Dim isPublic As Boolean
            If TypeOf m Is PropertyInfo Then
                Dim p = DirectCast(m, PropertyInfo)
                ' A read-only property is never stored in this stub, even when it has a Persistent
                ' attribute, because this check returns before that attribute is looked at; XPO
                ' itself writes the value of a read-only property marked Persistent to its column.
                If Not p.CanRead OrElse Not p.CanWrite OrElse p.GetIndexParameters().Length > 0 Then Return False
                isPublic = p.GetGetMethod() IsNot Nothing AndAlso p.GetSetMethod() IsNot Nothing
            Else
                Dim f = DirectCast(m, FieldInfo)
                If f.IsInitOnly OrElse f.IsLiteral Then Return False
                isPublic = f.IsPublic
            End If
            Return isPublic OrElse m.GetCustomAttribute(Of PersistentAttribute)() IsNot Nothing
        End Function

        Private Sub AddMember(m As MemberInfo)
            Dim mi As New XPMemberInfo(m)
            Dim key = m.GetCustomAttribute(Of KeyAttribute)()
            If key IsNot Nothing Then
                mi.IsKey = True
                mi.AutoGenerate = key.AutoGenerate
                _KeyProperty = mi
            End If
            mi.AssociationName = m.GetCustomAttribute(Of AssociationAttribute)()?.Name
            If IsStructure(mi.MemberType) Then
                ' A key structure: each of its members is a column of its own.
                For Each part As MemberInfo In mi.MemberType.GetFields(BindingFlags.Instance Or BindingFlags.Public).Cast(Of MemberInfo)().Concat(mi.MemberType.GetProperties(BindingFlags.Instance Or BindingFlags.Public)).OrderBy(Function(x) x.MetadataToken)
                    If TypeOf part Is PropertyInfo AndAlso Not DirectCast(part, PropertyInfo).CanWrite Then Continue For
                    Dim c = NewColumn(part, mi)
                    c.Part = part
                    c.ValueType = If(TypeOf part Is PropertyInfo, DirectCast(part, PropertyInfo).PropertyType, DirectCast(part, FieldInfo).FieldType)
                    mi.Columns.Add(c)
                Next
            Else
                Dim c = NewColumn(m, mi)
                c.ValueType = mi.MemberType
                mi.Columns.Add(c)
            End If
            Members.Add(mi)
        End Sub

        Private Shared Function NewColumn(m As MemberInfo, owner As XPMemberInfo) As XPColumn
            Dim pa = m.GetCustomAttribute(Of PersistentAttribute)()
            Dim c As New XPColumn With {.Owner = owner, .Name = If(pa IsNot Nothing AndAlso Not String.IsNullOrEmpty(pa.MapTo), pa.MapTo, m.Name)}
            Dim sa = m.GetCustomAttribute(Of SizeAttribute)()
            If sa IsNot Nothing Then c.Size = sa.Size
            c.DbTypeName = m.GetCustomAttribute(Of DbTypeAttribute)()?.DbColumnTypeName
            Return c
        End Function

        Friend Shared Function IsStructure(t As Type) As Boolean
            Return t.IsValueType AndAlso Not t.IsPrimitive AndAlso Not t.IsEnum AndAlso Nullable.GetUnderlyingType(t) Is Nothing AndAlso
                t IsNot GetType(Decimal) AndAlso t IsNot GetType(DateTime) AndAlso t IsNot GetType(Guid) AndAlso t IsNot GetType(TimeSpan) AndAlso t IsNot GetType(DateTimeOffset)
        End Function

        Public Function FindMember(name As String) As XPMemberInfo
            Return Members.FirstOrDefault(Function(m) String.Equals(m.Name, name, StringComparison.OrdinalIgnoreCase))
        End Function

        Friend Function RequireKey() As XPMemberInfo
            If KeyProperty Is Nothing Then Throw New InvalidOperationException("The class " & ClassType.FullName & " has no member marked Key.")
            Return KeyProperty
        End Function

        ''' <summary>The type the key of this class is stored as (used by references to it).</summary>
        Friend ReadOnly Property KeyColumnType As Type
            Get
                Return RequireKey().Columns(0).ValueType
            End Get
        End Property
    End Class

    ''' <summary>The persistent classes a data layer is meant for.</summary>
    Public Class ReflectionDictionary
        Friend ReadOnly Classes As New List(Of XPClassInfo)

        Public Function CollectClassInfos(ParamArray types As Type()) As XPClassInfo()
            Dim infos = types.Select(Function(t) XPClassInfo.GetInfo(t)).ToArray()
            Classes.AddRange(infos.Where(Function(ci) Not Classes.Contains(ci)))
            Return infos
        End Function
    End Class

End Namespace
