' Stand-in for the XPO object-relational library: sessions and units of work (namespace
' DevExpress.Xpo). A session keeps one object per key (identity map), loads rows with a plain
' SELECT and picks matching objects in memory; a Session writes at Save, a UnitOfWork at CommitChanges.
Imports System.Reflection
Imports DevExpress.Data.Filtering
Imports DevExpress.Xpo.DB
Imports DevExpress.Xpo.Metadata

Namespace DevExpress.Xpo

    Public Class Session
        Implements IDisposable

        Private ReadOnly _dataLayer As IDataLayer
        Private _loadingFlag As Boolean
        Private ReadOnly _identity As New Dictionary(Of Type, Dictionary(Of Object, PersistentBase))
        Friend ReadOnly NewObjects As New List(Of PersistentBase)

        ''' <summary>True: a reference whose row is missing loads as Nothing instead of failing.</summary>
        Public Shared Property GlobalSuppressExceptionOnReferredObjectAbsentInDataStore As Boolean

        ''' <summary>The session of XpoDefault.Session, made on first use.</summary>
        Public Shared ReadOnly Property DefaultSession As Session
            Get
                If XpoDefault.Session Is Nothing Then XpoDefault.Session = New Session()
                Return XpoDefault.Session
            End Get
        End Property

        ''' <summary>A session on XpoDefault.DataLayer (as it is when the session first reaches the database).</summary>
        Public Sub New()
        End Sub

        Public Sub New(layer As IDataLayer)
            _dataLayer = layer
        End Sub

        Public ReadOnly Property DataLayer As IDataLayer
            Get
                Return If(_dataLayer, XpoDefault.DataLayer)
            End Get
        End Property

        Friend ReadOnly Property Layer As SqlDataLayer
            Get
                If DataLayer Is Nothing Then Throw New InvalidOperationException("The session has no data layer: set XpoDefault.DataLayer or pass one.")
                Return DirectCast(DataLayer, SqlDataLayer)
            End Get
        End Property

        Friend Function TakeLoadingFlag() As Boolean
            Dim f = _loadingFlag
            _loadingFlag = False
            Return f
        End Function

        Friend Sub Track(obj As PersistentBase)
            NewObjects.Add(obj)
        End Sub

        ''' <summary>The objects that the next save writes: here, the new ones not yet written.</summary>
        Public Function GetObjectsToSave() As ICollection
            Return NewObjects.ToList()
        End Function

        Private Function Map(t As Type) As Dictionary(Of Object, PersistentBase)
            Dim m As Dictionary(Of Object, PersistentBase) = Nothing
            If Not _identity.TryGetValue(t, m) Then
                m = New Dictionary(Of Object, PersistentBase)
                _identity(t) = m
            End If
            Return m
        End Function

        Friend ReadOnly Property LoadedObjects As IEnumerable(Of PersistentBase)
            Get
                Return _identity.Values.SelectMany(Function(m) m.Values).ToList()
            End Get
        End Property

#Region "Loading"
        Private Function CreateLoading(t As Type) As PersistentBase
            _loadingFlag = True
            Try
                Return DirectCast(Activator.CreateInstance(t, BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic, Nothing, New Object() {Me}, Nothing), PersistentBase)
            Finally
                _loadingFlag = False
            End Try
        End Function

        ''' <summary>The value of a member read from a row, or False when the row lacks its column(s).</summary>
        Private Shared Function ReadMember(m As XPMemberInfo, rs As RowSet, row As Object(), ByRef value As Object) As Boolean
            If m.Columns(0).Part Is Nothing Then
                Dim i = rs.IndexOf(m.Columns(0).Name)
                If i < 0 Then Return False
                value = FromDb(row(i), If(m.ReferenceType Is Nothing, m.MemberType, XPClassInfo.GetInfo(m.ReferenceType).KeyColumnType))
                Return True
            End If
            Dim box = DirectCast(Activator.CreateInstance(m.MemberType), ValueType)
            For Each c In m.Columns
                Dim i = rs.IndexOf(c.Name)
                If i < 0 Then Return False
                XPMemberInfo.SetPart(c.Part, box, FromDb(row(i), c.ValueType))
            Next
            value = box
            Return True
        End Function

        Private Shared Sub Fill(obj As PersistentBase, ci As XPClassInfo, rs As RowSet, row As Object())
            For Each m In ci.Members
                Dim v As Object = Nothing
                If Not ReadMember(m, rs, row, v) Then Continue For
                If m.ReferenceType Is Nothing Then
                    m.SetValue(obj, v)
                ElseIf v IsNot Nothing Then
                    obj.PendingReferences(m) = v
                End If
            Next
            obj.EndLoading()
        End Sub

        ''' <summary>The object of a row: the one this session already has for its key, else a new one filled from the row.</summary>
        Private Function Materialize(ci As XPClassInfo, rs As RowSet, row As Object()) As PersistentBase
            Dim key As Object = Nothing
            ReadMember(ci.RequireKey(), rs, row, key)
            Dim obj As PersistentBase = Nothing
            If key IsNot Nothing AndAlso Map(ci.ClassType).TryGetValue(key, obj) Then Return obj
            obj = CreateLoading(ci.ClassType)
            Fill(obj, ci, rs, row)
            obj.Stored = Snapshot(ci, obj)
            If key IsNot Nothing Then Map(ci.ClassType)(key) = obj
            Return obj
        End Function

        ''' <summary>Loads the references of an object handed out (each through this session's identity map).</summary>
        Friend Sub ResolveReferences(obj As PersistentBase)
            While obj.PendingReferences.Count > 0
                Dim m = obj.PendingReferences.Keys.First()
                Dim key = obj.PendingReferences(m)
                obj.PendingReferences.Remove(m)
                Dim target = GetObjectByKey(m.ReferenceType, key)
                If target Is Nothing Then
                    If Not GlobalSuppressExceptionOnReferredObjectAbsentInDataStore Then
                        Throw New KeyNotFoundException(String.Format("{0}.{1}: no {2} with the key {3}.", obj.GetType().Name, m.Name, m.ReferenceType.Name, key))
                    End If
                    ' The column keeps its key unless the member is set.
                    obj.Stored(m.Columns(0)) = DBNull.Value
                Else
                    m.SetValue(obj, target)
                End If
            End While
        End Sub

        ''' <summary>The objects of a class (new or deleted ones of this session aside) that fit the criteria, sorted.</summary>
        Friend Function LoadObjects(ci As XPClassInfo, criteria As CriteriaOperator, sorting As IList(Of SortProperty)) As List(Of PersistentBase)
            If Not ci.IsPersistent Then Throw New InvalidOperationException(ci.ClassType.Name & " is not persistent.")
            Layer.EnsureTable(ci)
            Dim rs = Layer.Read("SELECT * FROM " & Layer.Q(ci.TableName))
            Dim objs = rs.Rows.Select(Function(r) Materialize(ci, rs, r)).Distinct().Where(Function(o) Not o.IsDeletedObject).ToList()
            If criteria IsNot Nothing Then objs = objs.Where(Function(o) CriteriaEvaluator.Fit(criteria, o)).ToList()
            objs = SortProperty.Sort(objs, sorting)
            objs.ForEach(AddressOf ResolveReferences)
            Return objs
        End Function

        Public Function GetObjectByKey(Of T)(id As Object) As T
            Return DirectCast(GetObjectByKey(GetType(T), id), T)
        End Function

        Public Function GetObjectByKey(classType As Type, id As Object) As Object
            If id Is Nothing Then Return Nothing
            Dim ci = XPClassInfo.GetInfo(classType)
            Dim km = ci.RequireKey()
            If km.Columns(0).Part Is Nothing Then id = FromDb(id, km.MemberType)
            Dim obj As PersistentBase = Nothing
            If Not Map(classType).TryGetValue(id, obj) Then
                Layer.EnsureTable(ci)
                Dim rs = Layer.Read("SELECT * FROM " & Layer.Q(ci.TableName) & KeyWhere(ci, 0), Nothing, KeyValues(km, id))
                If rs.Rows.Count = 0 Then Return Nothing
                obj = Materialize(ci, rs, rs.Rows(0))
            End If
            If obj.IsDeletedObject Then Return Nothing
            ResolveReferences(obj)
            Return obj
        End Function

        Public Function FindObject(Of T)(criteria As CriteriaOperator) As T
            Return LoadObjects(XPClassInfo.GetInfo(GetType(T)), criteria, Nothing).Cast(Of T)().FirstOrDefault()
        End Function

        ''' <summary>All objects of T, to be queried with LINQ (in memory).</summary>
        Public Function Query(Of T)() As IQueryable(Of T)
            Return LoadObjects(XPClassInfo.GetInfo(GetType(T)), Nothing, Nothing).Cast(Of T)().AsQueryable()
        End Function

        ''' <summary>Objects of T filled from the rows of the given SQL, columns matched to members by name.</summary>
        Public Function GetObjectsFromQuery(Of T)(sql As String) As List(Of T)
            Dim ci = XPClassInfo.GetInfo(GetType(T))
            Dim rs = Layer.Read(sql)
            Dim result As New List(Of T)
            For Each row In rs.Rows
                Dim obj = CreateLoading(GetType(T))
                Fill(obj, ci, rs, row)
                ResolveReferences(obj)
                result.Add(DirectCast(CObj(obj), T))
            Next
            Return result
        End Function
#End Region

#Region "Given SQL"
        Public Function ExecuteScalar(sql As String) As Object
            Return Layer.Scalar(sql)
        End Function

        Public Function ExecuteScalar(sql As String, parameterNames As String(), parameterValues As Object()) As Object
            Return Layer.Scalar(sql, parameterNames, parameterValues)
        End Function

        Public Function ExecuteNonQuery(sql As String) As Integer
            Return Layer.NonQuery(sql)
        End Function

        Public Function ExecuteNonQuery(sql As String, parameterNames As String(), parameterValues As Object()) As Integer
            Return Layer.NonQuery(sql, parameterNames, parameterValues)
        End Function

        Public Function ExecuteQuery(sql As String) As SelectedData
            Return ExecuteQuery(sql, Nothing, Nothing)
        End Function

        Public Function ExecuteQuery(sql As String, parameterNames As String(), parameterValues As Object()) As SelectedData
            Return New SelectedData(New SelectStatementResult(Layer.Read(sql, parameterNames, parameterValues).Rows))
        End Function

        ''' <summary>ResultSet(0) has a row per column (name, type name); ResultSet(1) has the data.</summary>
        Public Function ExecuteQueryWithMetadata(sql As String) As SelectedData
            Return ExecuteQueryWithMetadata(sql, Nothing, Nothing)
        End Function

        Public Function ExecuteQueryWithMetadata(sql As String, parameterNames As String(), parameterValues As Object()) As SelectedData
            Dim rs = Layer.Read(sql, parameterNames, parameterValues)
            Dim meta = rs.Names.Select(Function(n, i) New Object() {n, rs.Types(i).Name})
            Return New SelectedData(New SelectStatementResult(meta), New SelectStatementResult(rs.Rows))
        End Function
#End Region

#Region "Saving"
        ''' <summary>Writes the object now (a UnitOfWork waits for CommitChanges).</summary>
        Public Overridable Sub Save(obj As Object)
            Dim pb = DirectCast(obj, PersistentBase)
            If pb.IsDeletedObject Then Return
            If pb.IsNewObject Then Insert(pb) Else Update(pb)
        End Sub

        ''' <summary>Deletes the object's row now (a UnitOfWork waits for CommitChanges).</summary>
        Public Overridable Sub Delete(obj As Object)
            Dim pb = DirectCast(obj, PersistentBase)
            pb.IsDeletedObject = True
            NewObjects.Remove(pb)
            If Not pb.IsNewObject Then Remove(pb)
        End Sub

        Private Function Snapshot(ci As XPClassInfo, obj As PersistentBase) As Dictionary(Of XPColumn, Object)
            Return ci.Columns.ToDictionary(Function(c) c, Function(c) ColumnValue(obj, c))
        End Function

        Private Shared Function ColumnValue(obj As PersistentBase, c As XPColumn) As Object
            Dim v As Object = Nothing
            If Not obj.PendingReferences.TryGetValue(c.Owner, v) Then
                v = c.Owner.GetValue(obj)
                If c.Part IsNot Nothing Then v = XPMemberInfo.GetMember(c.Part, v)
            End If
            Return ToDb(v)
        End Function

        Private Function KeyWhere(ci As XPClassInfo, first As Integer) As String
            Return " WHERE " & String.Join(" AND ", ci.RequireKey().Columns.Select(Function(c, i) Layer.Q(c.Name) & " = @p" & (first + i)))
        End Function

        Private Shared Function KeyValues(km As XPMemberInfo, key As Object) As List(Of Object)
            Return km.Columns.Select(Function(c) ToDb(If(c.Part Is Nothing, key, XPMemberInfo.GetMember(c.Part, key)))).ToList()
        End Function

        Friend Sub Insert(obj As PersistentBase)
            If Not obj.IsNewObject Then Return
            Dim ci = obj.ClassInfo
            Dim km = ci.RequireKey()
            Layer.EnsureTable(ci)
            ' New objects it refers to are written first.
            For Each m In ci.Members.Where(Function(x) x.ReferenceType IsNot Nothing)
                Dim target = TryCast(m.GetValue(obj), PersistentBase)
                If target IsNot Nothing AndAlso target.Session Is Me AndAlso target.IsNewObject Then Insert(target)
            Next
            If km.AutoGenerate AndAlso km.MemberType Is GetType(Guid) AndAlso Guid.Empty.Equals(km.GetValue(obj)) Then km.SetValue(obj, Guid.NewGuid())
            Dim cols = ci.Columns.Where(Function(c) Not (ci.IsIdentity AndAlso c.Owner.IsKey)).ToList()
            Dim sql = "INSERT INTO " & Layer.Q(ci.TableName) &
                If(cols.Count = 0, If(Layer.IsMySql, " () VALUES ()", " DEFAULT VALUES"),
                   " (" & String.Join(", ", cols.Select(Function(c) Layer.Q(c.Name))) & ") VALUES (" & String.Join(", ", cols.Select(Function(c, i) "@p" & i)) & ")")
            Dim values = cols.Select(Function(c) ColumnValue(obj, c)).ToList()
            If ci.IsIdentity Then
                km.SetValue(obj, FromDb(Layer.Scalar(sql & Layer.IdentitySelect, Nothing, values), km.MemberType))
            Else
                Layer.NonQuery(sql, Nothing, values)
            End If
            obj.IsNewObject = False
            NewObjects.Remove(obj)
            Map(ci.ClassType)(obj.KeyValue) = obj
            obj.Stored = Snapshot(ci, obj)
        End Sub

        ''' <summary>Writes the columns that differ from the stored row.</summary>
        Friend Sub Update(obj As PersistentBase)
            If obj.IsNewObject OrElse obj.IsDeletedObject OrElse obj.Stored Is Nothing Then Return
            Dim ci = obj.ClassInfo
            Dim changed = ci.Columns.Where(Function(c) Not c.Owner.IsKey AndAlso Not Object.Equals(ColumnValue(obj, c), obj.Stored(c))).ToList()
            If changed.Count = 0 Then Return
            Layer.EnsureTable(ci)
            Dim keyCols = ci.RequireKey().Columns
            Dim values = changed.Select(Function(c) ColumnValue(obj, c)).Concat(keyCols.Select(Function(c) obj.Stored(c))).ToList()
            Layer.NonQuery("UPDATE " & Layer.Q(ci.TableName) & " SET " & String.Join(", ", changed.Select(Function(c, i) Layer.Q(c.Name) & " = @p" & i)) & KeyWhere(ci, changed.Count), Nothing, values)
            obj.Stored = Snapshot(ci, obj)
        End Sub

        Friend Sub Remove(obj As PersistentBase)
            Dim ci = obj.ClassInfo
            Layer.EnsureTable(ci)
            Layer.NonQuery("DELETE FROM " & Layer.Q(ci.TableName) & KeyWhere(ci, 0), Nothing, ci.RequireKey().Columns.Select(Function(c) obj.Stored(c)).ToList())
            Map(ci.ClassType).Remove(obj.KeyValue)
        End Sub
#End Region

        Public Overridable Sub Dispose() Implements IDisposable.Dispose
            _identity.Clear()
            NewObjects.Clear()
        End Sub
    End Class

    ''' <summary>A session that writes nothing until CommitChanges: then inserts, updates and deletes together.</summary>
    Public Class UnitOfWork
        Inherits Session

        Private ReadOnly _deleted As New List(Of PersistentBase)

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(layer As IDataLayer)
            MyBase.New(layer)
        End Sub

        ''' <summary>
        ''' The body is empty, so the argument is ignored and nothing is written or marked. XPO's
        ''' UnitOfWork.Save marks the object to be written at CommitChanges. Here CommitChanges
        ''' finds its work without Save: it inserts each object still in NewObjects and updates each
        ''' object in the identity map whose columns differ from its stored row, whether or not Save
        ''' was called for it.
        ''' </summary>
        Public Overrides Sub Save(obj As Object)
        End Sub

        Public Overrides Sub Delete(obj As Object)
            Dim pb = DirectCast(obj, PersistentBase)
            pb.IsDeletedObject = True
            NewObjects.Remove(pb)
            If Not pb.IsNewObject Then _deleted.Add(pb)
        End Sub

        Public Sub CommitChanges()
            For Each obj In NewObjects.ToList()
                Insert(obj)
            Next
            For Each obj In LoadedObjects
                Update(obj)
            Next
            For Each obj In _deleted
                Remove(obj)
            Next
            _deleted.Clear()
        End Sub
    End Class

End Namespace
