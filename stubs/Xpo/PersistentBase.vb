' Stand-in for the XPO object-relational library: the base of persistent classes (namespace
' DevExpress.Xpo). An object belongs to one Session; it knows whether it is new, loading or deleted.
Imports DevExpress.Data.Filtering
Imports DevExpress.Xpo.Metadata

Namespace DevExpress.Xpo

    Public MustInherit Class PersistentBase
        Private ReadOnly _session As Session
        Private _isLoading As Boolean
        Friend IsNewObject As Boolean
        Friend IsDeletedObject As Boolean
        ''' <summary>Column values as last read from or written to the database.</summary>
        Friend Stored As Dictionary(Of XPColumn, Object)
        ''' <summary>References not loaded yet: member name and the key it points at.</summary>
        Friend ReadOnly PendingReferences As New Dictionary(Of XPMemberInfo, Object)
        Private ReadOnly _collections As New Dictionary(Of String, XPCollection)

        Protected Sub New()
            Me.New(Session.DefaultSession)
        End Sub

        Protected Sub New(session As Session)
            _session = session
            If session IsNot Nothing AndAlso session.TakeLoadingFlag() Then
                _isLoading = True
            Else
                IsNewObject = True
                session?.Track(Me)
                AfterConstruction()
            End If
        End Sub

        Protected Sub New(session As Session, classInfo As XPClassInfo)
            Me.New(session)
        End Sub

        Public ReadOnly Property Session As Session
            Get
                Return _session
            End Get
        End Property

        ''' <summary>True while the object is being filled from a row.</summary>
        Public ReadOnly Property IsLoading As Boolean
            Get
                Return _isLoading
            End Get
        End Property

        Friend Sub EndLoading()
            _isLoading = False
        End Sub

        Public ReadOnly Property IsDeleted As Boolean
            Get
                Return IsDeletedObject
            End Get
        End Property

        Public ReadOnly Property ClassInfo As XPClassInfo
            Get
                Return XPClassInfo.GetInfo(Me.GetType())
            End Get
        End Property

        ''' <summary>The key value (a pending reference's key is read without loading it).</summary>
        Friend ReadOnly Property KeyValue As Object
            Get
                Return ClassInfo.RequireKey().GetValue(Me)
            End Get
        End Property

        ''' <summary>Runs for objects created in code only, never for loaded ones.</summary>
        Public Overridable Sub AfterConstruction()
        End Sub

        ''' <summary>Stores the new value; the object is then saved with it (changes are found against the stored row).</summary>
        Protected Function SetPropertyValue(Of T)(propertyName As String, ByRef propertyValueHolder As T, newValue As T) As Boolean
            If Object.Equals(propertyValueHolder, newValue) Then Return False
            propertyValueHolder = newValue
            Dim pending = PendingReferences.Keys.FirstOrDefault(Function(m) m.Name = propertyName)
            If pending IsNot Nothing AndAlso Not _isLoading Then PendingReferences.Remove(pending)
            Return True
        End Function

        Protected Function SetPropertyValue(propertyName As String, ByRef propertyValueHolder As Object, newValue As Object) As Boolean
            Return SetPropertyValue(Of Object)(propertyName, propertyValueHolder, newValue)
        End Function

        ''' <summary>The objects of T whose reference of the same association points at this object.</summary>
        Protected Function GetCollection(Of T)(propertyName As String) As XPCollection(Of T)
            Dim c As XPCollection = Nothing
            If Not _collections.TryGetValue(propertyName, c) Then
                Dim prop = Me.GetType().GetProperty(propertyName)
                Dim assoc = prop?.GetCustomAttributes(GetType(AssociationAttribute), True).Cast(Of AssociationAttribute)().FirstOrDefault()
                If assoc Is Nothing Then Throw New InvalidOperationException(Me.GetType().Name & "." & propertyName & " has no Association attribute.")
                Dim other = XPClassInfo.GetInfo(GetType(T)).Members.FirstOrDefault(Function(m) m.AssociationName = assoc.Name AndAlso m.ReferenceType IsNot Nothing AndAlso m.ReferenceType.IsInstanceOfType(Me))
                If other Is Nothing Then Throw New InvalidOperationException("No reference of " & GetType(T).Name & " has the association " & assoc.Name & ".")
                c = New XPCollection(Of T)(_session, New BinaryOperator(other.Name, Me), Me, other)
                _collections(propertyName) = c
            End If
            Return DirectCast(c, XPCollection(Of T))
        End Function

        Public Function Evaluate(expression As CriteriaOperator) As Object
            Return CriteriaEvaluator.Evaluate(expression, Me)
        End Function

        Public Function Evaluate(expression As String) As Object
            Return Evaluate(CriteriaOperator.Parse(expression))
        End Function

        Public Overridable Sub Save()
            _session.Save(Me)
        End Sub

        Public Overridable Sub Delete()
            _session.Delete(Me)
        End Sub

        ''' <summary>Builds property paths for criteria (the generated Fields classes inherit it).</summary>
        Public Class FieldsClass
            Private ReadOnly _prefix As String

            Public Sub New()
                _prefix = ""
            End Sub

            Public Sub New(propertyName As String)
                _prefix = propertyName
            End Sub

            Protected Function GetNestedName(propertyName As String) As String
                Return If(String.IsNullOrEmpty(_prefix), propertyName, _prefix & "." & propertyName)
            End Function
        End Class
    End Class

    ''' <summary>A persistent class with its own key and nothing stored beside its members.</summary>
    Public MustInherit Class XPLiteObject
        Inherits PersistentBase

        Protected Sub New()
            MyBase.New()
        End Sub

        Protected Sub New(session As Session)
            MyBase.New(session)
        End Sub

        Protected Sub New(session As Session, classInfo As XPClassInfo)
            MyBase.New(session, classInfo)
        End Sub
    End Class

End Namespace
