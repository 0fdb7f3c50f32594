' Stand-in for the XPO object-relational library: collections and views of persistent objects and
' their sorting (namespace DevExpress.Xpo). A collection loads on first use; Filter narrows it in memory.
Imports System.ComponentModel
Imports DevExpress.Data.Filtering
Imports DevExpress.Xpo.DB
Imports DevExpress.Xpo.Metadata

Namespace DevExpress.Xpo

    Public Enum SortDirection
        None
        Ascending
        Descending
    End Enum

    Public Class SortProperty
        Public Property [Property] As CriteriaOperator
        Public Property Direction As SortingDirection

        Public Sub New(propertyName As String, direction As SortingDirection)
            Me.New(New OperandProperty(propertyName), direction)
        End Sub

        Public Sub New([property] As CriteriaOperator, direction As SortingDirection)
            Me.Property = [property]
            Me.Direction = direction
        End Sub

        Public ReadOnly Property PropertyName As String
            Get
                Return If(TypeOf [Property] Is OperandProperty, DirectCast([Property], OperandProperty).PropertyName, [Property]?.ToString())
            End Get
        End Property

        Friend Shared Function Sort(Of T As PersistentBase)(items As List(Of T), sorting As IList(Of SortProperty)) As List(Of T)
            If sorting Is Nothing OrElse sorting.Count = 0 Then Return items
            Dim cmp = Comparer(Of Object).Create(Function(a, b) If(CriteriaEvaluator.CompareValues(a, b), 0))
            Dim ordered As IOrderedEnumerable(Of T) = Nothing
            For Each sp In sorting.Where(Function(s) s IsNot Nothing)
                Dim expr = sp.Property
                Dim keyOf As Func(Of T, Object) = Function(o) CriteriaEvaluator.Evaluate(expr, o)
                Dim desc = sp.Direction = SortingDirection.Descending
                If ordered Is Nothing Then
                    ordered = If(desc, items.OrderByDescending(keyOf, cmp), items.OrderBy(keyOf, cmp))
                Else
                    ordered = If(desc, ordered.ThenByDescending(keyOf, cmp), ordered.ThenBy(keyOf, cmp))
                End If
            Next
            Return If(ordered Is Nothing, items, ordered.ToList())
        End Function
    End Class

    ''' <summary>The objects of ObjectType that fit Criteria, loaded from its Session on first use.</summary>
    Public Class XPCollection
        Inherits Component
        Implements ISupportInitialize, IEnumerable

        Private _session As Session
        Private _objects As List(Of PersistentBase)
        Private ReadOnly _sorting As SortProperty()
        Private ReadOnly _owner As PersistentBase
        Private ReadOnly _ownerMember As XPMemberInfo

        Public Property ObjectType As Type
        Public Property Criteria As CriteriaOperator
        ''' <summary>At most this many objects are loaded (after sorting); 0 loads all.</summary>
        Public Property TopReturnedObjects As Integer
        ''' <summary>Narrows the loaded objects in memory; Nothing shows them all.</summary>
        Public Property Filter As CriteriaOperator

        Public Sub New()
        End Sub

        Public Sub New(container As IContainer)
            container.Add(Me)
        End Sub

        Friend Sub New(session As Session, objectType As Type, criteria As CriteriaOperator, sorting As SortProperty(), owner As PersistentBase, ownerMember As XPMemberInfo)
            _session = session
            Me.ObjectType = objectType
            Me.Criteria = criteria
            _sorting = sorting
            _owner = owner
            _ownerMember = ownerMember
        End Sub

        Public Property Session As Session
            Get
                Return If(_session, Session.DefaultSession)
            End Get
            Set(value As Session)
                _session = value
                _objects = Nothing
            End Set
        End Property

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

        ''' <summary>Loads again from the database on next use.</summary>
        Public Sub Reload()
            _objects = Nothing
        End Sub

        Private Function Loaded() As List(Of PersistentBase)
            If _objects Is Nothing Then
                If ObjectType Is Nothing OrElse (_owner IsNot Nothing AndAlso _owner.IsNewObject) Then
                    _objects = New List(Of PersistentBase)
                Else
                    _objects = Session.LoadObjects(XPClassInfo.GetInfo(ObjectType), Criteria, _sorting)
                    If TopReturnedObjects > 0 Then _objects = _objects.Take(TopReturnedObjects).ToList()
                End If
            End If
            Return _objects
        End Function

        Friend Function Visible() As List(Of PersistentBase)
            Return Loaded().Where(Function(o) Not o.IsDeletedObject AndAlso (Filter Is Nothing OrElse CriteriaEvaluator.Fit(Filter, o))).ToList()
        End Function

        Public ReadOnly Property Count As Integer
            Get
                Return Visible().Count
            End Get
        End Property

        Public Function [Object](index As Integer) As Object
            Return Visible()(index)
        End Function

        Default Public ReadOnly Property Item(index As Integer) As Object
            Get
                Return Visible()(index)
            End Get
        End Property

        ''' <summary>Adds an object; in an association collection its reference is pointed at the owner.</summary>
        Public Function Add(newObject As Object) As Integer
            Dim list = Loaded()
            If _ownerMember IsNot Nothing Then _ownerMember.SetValue(newObject, _owner)
            If Not list.Contains(DirectCast(newObject, PersistentBase)) Then list.Add(DirectCast(newObject, PersistentBase))
            Return list.IndexOf(DirectCast(newObject, PersistentBase))
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Visible().GetEnumerator()
        End Function

        Protected Overrides Sub Dispose(disposing As Boolean)
            _objects = Nothing
            MyBase.Dispose(disposing)
        End Sub
    End Class

    Public Class XPCollection(Of T)
        Inherits XPCollection
        Implements IEnumerable(Of T)

        Public Sub New(session As Session)
            Me.New(session, Nothing)
        End Sub

        Public Sub New(session As Session, criteria As CriteriaOperator, ParamArray sorting As SortProperty())
            MyBase.New(session, GetType(T), criteria, sorting, Nothing, Nothing)
        End Sub

        Friend Sub New(session As Session, criteria As CriteriaOperator, owner As PersistentBase, ownerMember As XPMemberInfo)
            MyBase.New(session, GetType(T), criteria, Nothing, owner, ownerMember)
        End Sub

        Default Public Shadows ReadOnly Property Item(index As Integer) As T
            Get
                Return DirectCast(MyBase.Item(index), T)
            End Get
        End Property

        Public Shadows Function GetEnumerator() As IEnumerator(Of T) Implements IEnumerable(Of T).GetEnumerator
            Return Visible().Cast(Of T)().GetEnumerator()
        End Function
    End Class

    ''' <summary>Chosen values (Properties) of the objects of a class that fit the criteria.</summary>
    Public Class XPView
        Implements IEnumerable

        Private ReadOnly _session As Session
        Private ReadOnly _classInfo As XPClassInfo
        Private _records As List(Of ViewRecord)

        Public Property Criteria As CriteriaOperator
        Public ReadOnly Property Properties As New ViewPropertiesCollection()

        Public Sub New(session As Session, objType As Type)
            _session = session
            _classInfo = XPClassInfo.GetInfo(objType)
        End Sub

        Public Property CriteriaString As String
            Get
                Return Criteria?.ToString()
            End Get
            Set(value As String)
                Criteria = CriteriaOperator.Parse(value)
                _records = Nothing
            End Set
        End Property

        Private Function Records() As List(Of ViewRecord)
            If _records Is Nothing Then
                Dim sorting = Properties.Where(Function(p) p.Sorting <> SortDirection.None).Select(Function(p) New SortProperty(p.Property, If(p.Sorting = SortDirection.Descending, SortingDirection.Descending, SortingDirection.Ascending))).ToList()
                ' Makes one record per loaded object and never reads ViewProperty.Group, so
                ' grouped properties do not merge rows as they do in XPO's XPView.
                _records = _session.LoadObjects(_classInfo, Criteria, sorting).Select(Function(o) New ViewRecord(Properties, Properties.Select(Function(p) CriteriaEvaluator.Evaluate(p.Property, o)).ToArray())).ToList()
            End If
            Return _records
        End Function

        Public ReadOnly Property Count As Integer
            Get
                Return Records().Count
            End Get
        End Property

        Default Public ReadOnly Property Item(index As Integer) As ViewRecord
            Get
                Return Records()(index)
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Records().GetEnumerator()
        End Function
    End Class

    Public Class ViewPropertiesCollection
        Inherits List(Of ViewProperty)
    End Class

    Public Class ViewProperty
        Public Property Name As String
        Public Property Sorting As SortDirection
        Public Property [Property] As CriteriaOperator
        Public Property Group As Boolean
        Public Property Fetch As Boolean

        Public Sub New(name As String, sorting As SortDirection, [property] As String, group As Boolean, fetch As Boolean)
            Me.Name = name
            Me.Sorting = sorting
            Me.Property = CriteriaOperator.Parse([property])
            Me.Group = group
            Me.Fetch = fetch
        End Sub
    End Class

    ''' <summary>One row of a view: its values by index or by property name.</summary>
    Public Class ViewRecord
        Private ReadOnly _properties As IList(Of ViewProperty)
        Private ReadOnly _values As Object()

        Friend Sub New(properties As IList(Of ViewProperty), values As Object())
            _properties = properties
            _values = values
        End Sub

        Default Public ReadOnly Property Item(index As Integer) As Object
            Get
                Return _values(index)
            End Get
        End Property

        Default Public ReadOnly Property Item(name As String) As Object
            Get
                Return _values(_properties.ToList().FindIndex(Function(p) p.Name = name))
            End Get
        End Property
    End Class

End Namespace
