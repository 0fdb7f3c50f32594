' Stand-in for the criteria language of the XPO object-relational library (namespace
' DevExpress.Data.Filtering): criteria objects, a parser for their text, and an in-memory evaluator
' over persistent objects (property paths go through references).
Imports System.Globalization
Imports System.Reflection
Imports DevExpress.Xpo
Imports DevExpress.Xpo.Metadata

Namespace DevExpress.Data.Filtering

    ''' <summary>
    ''' Unlike XPO's CriteriaOperator, which also overloads And, Or and Not so that criteria objects
    ''' can be combined in code, this stub class offers only Parse. Comparisons are built here only
    ''' through OperandProperty's operators or the operator constructors.
    ''' </summary>
    Public MustInherit Class CriteriaOperator
        ''' <summary>Reads criteria text; each ? takes the next parameter.</summary>
        Public Shared Function Parse(criteria As String, ParamArray parameters As Object()) As CriteriaOperator
            If String.IsNullOrWhiteSpace(criteria) Then Return Nothing
            ' The text read here is a subset of XPO's criteria language. Functions, In, Between,
            ' Like and any arithmetic other than a leading minus end in a FormatException here,
            ' where XPO parses them.
            Return New CriteriaParser(criteria, parameters).ParseAll()
        End Function
    End Class

    Public Class OperandValue
        Inherits CriteriaOperator
        Public Property Value As Object

        Public Sub New(value As Object)
            Me.Value = value
        End Sub

        Public Overrides Function ToString() As String
            Return DbValues.Show(Value)
        End Function
    End Class

    Public Class OperandProperty
        Inherits CriteriaOperator
        Public Property PropertyName As String

        Public Sub New(propertyName As String)
            Me.PropertyName = propertyName
        End Sub

        Public Function IsNull() As UnaryOperator
            Return New UnaryOperator(UnaryOperatorType.IsNull, Me)
        End Function

        Public Function IsNotNull() As UnaryOperator
            Return New UnaryOperator(UnaryOperatorType.Not, IsNull())
        End Function

        Public Shared Operator =(left As OperandProperty, right As Object) As BinaryOperator
            Return New BinaryOperator(left, right, BinaryOperatorType.Equal)
        End Operator

        Public Shared Operator <>(left As OperandProperty, right As Object) As BinaryOperator
            Return New BinaryOperator(left, right, BinaryOperatorType.NotEqual)
        End Operator

        Public Shared Operator >(left As OperandProperty, right As Object) As BinaryOperator
            Return New BinaryOperator(left, right, BinaryOperatorType.Greater)
        End Operator

        Public Shared Operator <(left As OperandProperty, right As Object) As BinaryOperator
            Return New BinaryOperator(left, right, BinaryOperatorType.Less)
        End Operator

        Public Shared Operator >=(left As OperandProperty, right As Object) As BinaryOperator
            Return New BinaryOperator(left, right, BinaryOperatorType.GreaterOrEqual)
        End Operator

        Public Shared Operator <=(left As OperandProperty, right As Object) As BinaryOperator
            Return New BinaryOperator(left, right, BinaryOperatorType.LessOrEqual)
        End Operator

        Public Overrides Function ToString() As String
            Return "[" & PropertyName & "]"
        End Function
    End Class

    ''' <summary>
    ''' Only the six comparisons are defined here. XPO's enum also has arithmetic and bitwise
    ''' members such as Plus, Minus, Multiply and BitwiseAnd, which this stub can neither hold nor
    ''' evaluate.
    ''' </summary>
    Public Enum BinaryOperatorType
        Equal
        NotEqual
        Greater
        Less
        LessOrEqual
        GreaterOrEqual
    End Enum

    Public Class BinaryOperator
        Inherits CriteriaOperator
        Private Shared ReadOnly Symbols As String() = {"=", "<>", ">", "<", "<=", ">="}
        Public Property LeftOperand As CriteriaOperator
        Public Property RightOperand As CriteriaOperator
        Public Property OperatorType As BinaryOperatorType

        ''' <summary>The right side may be a criteria object or a plain value.</summary>
        Public Sub New(leftOperand As CriteriaOperator, rightOperand As Object, type As BinaryOperatorType)
            Me.LeftOperand = leftOperand
            Me.RightOperand = If(TryCast(rightOperand, CriteriaOperator), New OperandValue(rightOperand))
            OperatorType = type
        End Sub

        Public Sub New(propertyName As String, value As Object, type As BinaryOperatorType)
            Me.New(New OperandProperty(propertyName), value, type)
        End Sub

        Public Sub New(propertyName As String, value As Object)
            Me.New(propertyName, value, BinaryOperatorType.Equal)
        End Sub

        Public Overrides Function ToString() As String
            Return LeftOperand.ToString() & " " & Symbols(OperatorType) & " " & RightOperand.ToString()
        End Function
    End Class

    Public Enum GroupOperatorType
        [And]
        [Or]
    End Enum

    Public Class GroupOperator
        Inherits CriteriaOperator
        Public Property OperatorType As GroupOperatorType
        Public ReadOnly Property Operands As New List(Of CriteriaOperator)

        Public Sub New(type As GroupOperatorType, ParamArray operands As CriteriaOperator())
            OperatorType = type
            Me.Operands.AddRange(operands)
        End Sub

        Public Overrides Function ToString() As String
            Return "(" & String.Join(If(OperatorType = GroupOperatorType.And, " And ", " Or "), Operands) & ")"
        End Function
    End Class

    ''' <summary>
    ''' XPO's enum also has Plus and BitwiseNot, which this stub lacks.
    ''' </summary>
    Public Enum UnaryOperatorType
        [Not]
        IsNull
        Minus
    End Enum

    Public Class UnaryOperator
        Inherits CriteriaOperator
        Public Property OperatorType As UnaryOperatorType
        Public Property Operand As CriteriaOperator

        Public Sub New(type As UnaryOperatorType, operand As CriteriaOperator)
            OperatorType = type
            Me.Operand = operand
        End Sub

        Public Overrides Function ToString() As String
            Select Case OperatorType
                Case UnaryOperatorType.Not : Return "Not (" & Operand.ToString() & ")"
                Case UnaryOperatorType.IsNull : Return Operand.ToString() & " Is Null"
                Case Else : Return "-" & Operand.ToString()
            End Select
        End Function
    End Class

    Public Enum Aggregate
        Exists
        Count
        Max
        Min
        Avg
        Sum
    End Enum

    ''' <summary>An aggregate over a collection property (e.g. the Count of its objects that fit a condition).</summary>
    Public Class AggregateOperand
        Inherits CriteriaOperator
        Public Property CollectionProperty As OperandProperty
        Public Property AggregatedExpression As CriteriaOperator
        Public Property AggregateType As Aggregate
        Public Property Condition As CriteriaOperator

        Public Sub New(collectionProperty As String, aggregatedExpression As String, aggregateType As Aggregate, condition As CriteriaOperator)
            Me.CollectionProperty = New OperandProperty(collectionProperty)
            Me.AggregatedExpression = CriteriaOperator.Parse(aggregatedExpression)
            Me.AggregateType = aggregateType
            Me.Condition = condition
        End Sub

        Public Sub New(collectionProperty As String, aggregateType As Aggregate, condition As CriteriaOperator)
            Me.New(collectionProperty, Nothing, aggregateType, condition)
        End Sub

        Public Sub New(collectionProperty As String, aggregatedExpression As String, aggregateType As Aggregate)
            Me.New(collectionProperty, aggregatedExpression, aggregateType, Nothing)
        End Sub

        Public Overrides Function ToString() As String
            Return CollectionProperty.ToString() & "[" & If(Condition?.ToString(), "") & "]." & AggregateType.ToString() & "(" & If(AggregatedExpression?.ToString(), "") & ")"
        End Function
    End Class

    ''' <summary>Reads criteria text: Or/||, And/&amp;&amp;, Not/!, = == &lt;&gt; != &lt; &lt;= &gt; &gt;=, Is [Not] Null,
    ''' properties (Name, [Name], paths A.B), 'text', numbers, True/False/Null, #date#, {guid}, ? parameters.</summary>
    Friend Class CriteriaParser
        Private ReadOnly _tokens As New List(Of String)
        Private ReadOnly _parameters As Object()
        Private _pos, _nextParameter As Integer
        Private ReadOnly _text As String

        Friend Sub New(text As String, parameters As Object())
            _text = text
            _parameters = If(parameters, New Object() {})
            Dim i = 0
            While i < text.Length
                Dim ch = text(i)
                If Char.IsWhiteSpace(ch) Then
                    i += 1
                    Continue While
                End If
                Dim start = i
                Dim close = If(ch = "'"c, "'"c, If(ch = "["c, "]"c, If(ch = "#"c, "#"c, If(ch = "{"c, "}"c, ChrW(0)))))
                If close <> ChrW(0) Then
                    i += 1
                    While i < text.Length AndAlso Not (text(i) = close AndAlso Not (close = "'"c AndAlso i + 1 < text.Length AndAlso text(i + 1) = "'"c))
                        i += If(close = "'"c AndAlso text(i) = "'"c, 2, 1)
                    End While
                    If i >= text.Length Then Throw Fail("unclosed " & ch)
                    i += 1
                ElseIf Char.IsLetterOrDigit(ch) OrElse ch = "_"c OrElse (ch = "."c AndAlso i + 1 < text.Length AndAlso Char.IsDigit(text(i + 1))) Then
                    While i < text.Length AndAlso (Char.IsLetterOrDigit(text(i)) OrElse text(i) = "_"c OrElse text(i) = "."c)
                        i += 1
                    End While
                ElseIf i + 1 < text.Length AndAlso {"<=", ">=", "<>", "!=", "==", "&&", "||"}.Contains(text.Substring(i, 2)) Then
                    i += 2
                ElseIf "=<>()!-?".Contains(ch) Then
                    i += 1
                Else
                    Throw Fail("unexpected " & ch)
                End If
                _tokens.Add(text.Substring(start, i - start))
            End While
        End Sub

        Private Function Fail(what As String) As FormatException
            Return New FormatException("Criteria """ & _text & """: " & what)
        End Function

        Private Function Peek() As String
            Return If(_pos < _tokens.Count, _tokens(_pos), "")
        End Function

        Private Function Accept(ParamArray words As String()) As Boolean
            If words.Any(Function(w) String.Equals(w, Peek(), StringComparison.OrdinalIgnoreCase)) Then
                _pos += 1
                Return True
            End If
            Return False
        End Function

        Friend Function ParseAll() As CriteriaOperator
            Dim c = ParseOr()
            If _pos < _tokens.Count Then Throw Fail("unexpected " & Peek())
            Return c
        End Function

        Private Function ParseOr() As CriteriaOperator
            Dim c = ParseAnd()
            While Accept("Or", "||")
                c = New GroupOperator(GroupOperatorType.Or, c, ParseAnd())
            End While
            Return c
        End Function

        Private Function ParseAnd() As CriteriaOperator
            Dim c = ParseNot()
            While Accept("And", "&&")
                c = New GroupOperator(GroupOperatorType.And, c, ParseNot())
            End While
            Return c
        End Function

        Private Function ParseNot() As CriteriaOperator
            If Accept("Not", "!") Then Return New UnaryOperator(UnaryOperatorType.Not, ParseNot())
            Return ParseComparison()
        End Function

        Private Function ParseComparison() As CriteriaOperator
            Dim left = ParsePrimary()
            If Accept("Is") Then
                Dim negate = Accept("Not")
                If Not Accept("Null") Then Throw Fail("Null expected after Is")
                Dim isNull As CriteriaOperator = New UnaryOperator(UnaryOperatorType.IsNull, left)
                Return If(negate, New UnaryOperator(UnaryOperatorType.Not, isNull), isNull)
            End If
            Dim ops = {"=", "<>", ">", "<", "<=", ">=", "==", "!="}
            Dim k = Array.IndexOf(ops, Peek())
            If k < 0 Then Return left
            _pos += 1
            Return New BinaryOperator(left, ParsePrimary(), CType(If(k = 6, 0, If(k = 7, 1, k)), BinaryOperatorType))
        End Function

        Private Function ParsePrimary() As CriteriaOperator
            Dim t = Peek()
            If t = "" Then Throw Fail("unexpected end")
            _pos += 1
            Dim inv = CultureInfo.InvariantCulture
            Select Case True
                Case t = "("
                    Dim c = ParseOr()
                    If Not Accept(")") Then Throw Fail(") expected")
                    Return c
                Case t = "-"
                    Return New UnaryOperator(UnaryOperatorType.Minus, ParsePrimary())
                Case t = "?"
                    If _nextParameter >= _parameters.Length Then Throw Fail("too few parameters")
                    _nextParameter += 1
                    Return New OperandValue(_parameters(_nextParameter - 1))
                Case t(0) = "'"c
                    Return New OperandValue(t.Substring(1, t.Length - 2).Replace("''", "'"))
                Case t(0) = "#"c
                    Return New OperandValue(DateTime.Parse(t.Trim("#"c), inv))
                Case t(0) = "{"c
                    Return New OperandValue(New Guid(t.Trim("{"c, "}"c)))
                Case t(0) = "["c
                    Return New OperandProperty(t.Substring(1, t.Length - 2))
                Case Char.IsDigit(t(0)) OrElse t(0) = "."c
                    ' The suffix is only stripped, so 5L stays an Integer and 1.5f becomes a
                    ' Decimal. XPO instead types a literal by its suffix: L gives Long, f gives
                    ' Single and m gives Decimal.
                    Dim n = t.TrimEnd("m"c, "M"c, "f"c, "F"c, "l"c, "L"c)
                    If n.Contains(".") Then Return New OperandValue(Decimal.Parse(n, inv))
                    Dim l = Long.Parse(n, inv)
                    Return New OperandValue(If(l >= Integer.MinValue AndAlso l <= Integer.MaxValue, CObj(CInt(l)), l))
                Case t.Equals("True", StringComparison.OrdinalIgnoreCase)
                    Return New OperandValue(True)
                Case t.Equals("False", StringComparison.OrdinalIgnoreCase)
                    Return New OperandValue(False)
                Case t.Equals("Null", StringComparison.OrdinalIgnoreCase)
                    Return New OperandValue(Nothing)
                Case Char.IsLetter(t(0)) OrElse t(0) = "_"c
                    Return New OperandProperty(t)
            End Select
            Throw Fail("unexpected " & t)
        End Function
    End Class

    ''' <summary>Evaluates criteria against one object, comparing values with type conversion
    ''' (a Guid or date with its text, numbers of any type, booleans with 0/1, objects by key).</summary>
    Friend Module CriteriaEvaluator

        Public Function Fit(criteria As CriteriaOperator, obj As Object) As Boolean
            Dim v = Evaluate(criteria, obj)
            Return TypeOf v Is Boolean AndAlso CBool(v)
        End Function

        Public Function Evaluate(criteria As CriteriaOperator, obj As Object) As Object
            Select Case True
                Case criteria Is Nothing
                    Return Nothing
                Case TypeOf criteria Is OperandValue
                    Return DirectCast(criteria, OperandValue).Value
                Case TypeOf criteria Is OperandProperty
                    Return ResolvePath(obj, DirectCast(criteria, OperandProperty).PropertyName)
                Case TypeOf criteria Is BinaryOperator
                    Dim b = DirectCast(criteria, BinaryOperator)
                    Dim c = CompareValues(Evaluate(b.LeftOperand, obj), Evaluate(b.RightOperand, obj))
                    Select Case b.OperatorType
                        Case BinaryOperatorType.Equal : Return c = 0
                        Case BinaryOperatorType.NotEqual : Return Not c.HasValue OrElse c <> 0
                        Case BinaryOperatorType.Greater : Return c > 0
                        Case BinaryOperatorType.Less : Return c < 0
                        Case BinaryOperatorType.GreaterOrEqual : Return c >= 0
                        Case Else : Return c <= 0
                    End Select
                Case TypeOf criteria Is GroupOperator
                    Dim g = DirectCast(criteria, GroupOperator)
                    If g.OperatorType = GroupOperatorType.And Then Return g.Operands.All(Function(o) Fit(o, obj))
                    Return g.Operands.Any(Function(o) Fit(o, obj))
                Case TypeOf criteria Is UnaryOperator
                    Dim u = DirectCast(criteria, UnaryOperator)
                    Select Case u.OperatorType
                        Case UnaryOperatorType.Not : Return Not Fit(u.Operand, obj)
                        Case UnaryOperatorType.IsNull
                            Dim v = Evaluate(u.Operand, obj)
                            Return v Is Nothing OrElse TypeOf v Is DBNull
                        Case Else : Return -Convert.ToDecimal(Evaluate(u.Operand, obj), CultureInfo.InvariantCulture)
                    End Select
                Case TypeOf criteria Is AggregateOperand
                    Return EvaluateAggregate(DirectCast(criteria, AggregateOperand), obj)
            End Select
            Throw New NotSupportedException(criteria.GetType().Name)
        End Function

        Private Function EvaluateAggregate(a As AggregateOperand, obj As Object) As Object
            Dim items = DirectCast(Evaluate(a.CollectionProperty, obj), IEnumerable).Cast(Of Object)().Where(Function(o) a.Condition Is Nothing OrElse Fit(a.Condition, o)).ToList()
            If a.AggregateType = Aggregate.Exists Then Return items.Count > 0
            If a.AggregateType = Aggregate.Count Then Return items.Count
            Dim values = items.Select(Function(o) Evaluate(a.AggregatedExpression, o)).Where(Function(v) v IsNot Nothing).ToList()
            If values.Count = 0 Then Return Nothing
            Select Case a.AggregateType
                Case Aggregate.Min : Return values.Aggregate(Function(x, y) If(CompareValues(y, x) < 0, y, x))
                Case Aggregate.Max : Return values.Aggregate(Function(x, y) If(CompareValues(y, x) > 0, y, x))
                Case Aggregate.Sum : Return values.Sum(Function(v) Convert.ToDecimal(v, CultureInfo.InvariantCulture))
                Case Else : Return values.Average(Function(v) Convert.ToDecimal(v, CultureInfo.InvariantCulture))
            End Select
        End Function

        ''' <summary>A member path from an object; a reference not loaded yet gives its key when that is all the path needs.</summary>
        Public Function ResolvePath(obj As Object, path As String) As Object
            Dim parts = path.Split("."c)
            Dim cur = obj
            For i = 0 To parts.Length - 1
                If cur Is Nothing Then Return Nothing
                Dim name = parts(i)
                Dim m As XPMemberInfo = Nothing
                Dim pb = TryCast(cur, PersistentBase)
                If pb IsNot Nothing Then
                    Dim ci = pb.ClassInfo
                    m = ci.FindMember(name)
                    Dim pending As Object = Nothing
                    If m IsNot Nothing AndAlso pb.PendingReferences.TryGetValue(m, pending) Then
                        If i = parts.Length - 1 OrElse (i = parts.Length - 2 AndAlso IsKeyName(XPClassInfo.GetInfo(m.ReferenceType), parts(i + 1))) Then Return pending
                        pb.Session.ResolveReferences(pb)
                    End If
                    If m Is Nothing AndAlso IsKeyName(ci, name) Then m = ci.KeyProperty
                End If
                If m IsNot Nothing Then
                    cur = m.GetValue(cur)
                Else
                    Const flags = BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.IgnoreCase
                    Dim p = cur.GetType().GetProperty(name, flags)
                    Dim f = If(p Is Nothing, cur.GetType().GetField(name, flags), Nothing)
                    If p Is Nothing AndAlso f Is Nothing Then Throw New InvalidOperationException("The property " & name & " of " & cur.GetType().Name & " does not exist (criteria path " & path & ").")
                    cur = If(p IsNot Nothing, p.GetValue(cur, Nothing), f.GetValue(cur))
                End If
            Next
            Return cur
        End Function

        ''' <summary>Oid names the key of a class that has no member of that name.</summary>
        Private Function IsKeyName(ci As XPClassInfo, name As String) As Boolean
            Return ci.KeyProperty IsNot Nothing AndAlso (name.Equals(ci.KeyProperty.Name, StringComparison.OrdinalIgnoreCase) OrElse
                (name.Equals("Oid", StringComparison.OrdinalIgnoreCase) AndAlso ci.FindMember(name) Is Nothing))
        End Function

        Private Function Normalize(v As Object) As Object
            If TypeOf v Is DBNull Then Return Nothing
            If TypeOf v Is PersistentBase Then Return DirectCast(v, PersistentBase).KeyValue
            If TypeOf v Is [Enum] Then Return Convert.ToInt64(v)
            If TypeOf v Is Char Then Return v.ToString()
            Return v
        End Function

        Private Function IsNumber(v As Object) As Boolean
            Return TypeOf v Is Byte OrElse TypeOf v Is SByte OrElse TypeOf v Is Short OrElse TypeOf v Is UShort OrElse TypeOf v Is Integer OrElse
                TypeOf v Is UInteger OrElse TypeOf v Is Long OrElse TypeOf v Is ULong OrElse TypeOf v Is Decimal OrElse TypeOf v Is Single OrElse TypeOf v Is Double
        End Function

        ''' <summary>Order of two values, Nothing when they cannot be compared (a Null against a value, text that is no value of the other's type).</summary>
        Public Function CompareValues(a As Object, b As Object) As Integer?
            a = Normalize(a)
            b = Normalize(b)
            If a Is Nothing OrElse b Is Nothing Then Return If(a Is Nothing AndAlso b Is Nothing, 0, CType(Nothing, Integer?))
            Try
                If TypeOf a Is String AndAlso Not TypeOf b Is String Then a = FromDb(a, b.GetType())
                If TypeOf b Is String AndAlso Not TypeOf a Is String Then b = FromDb(b, a.GetType())
                If TypeOf a Is Boolean AndAlso IsNumber(b) Then a = If(CBool(a), 1, 0)
                If TypeOf b Is Boolean AndAlso IsNumber(a) Then b = If(CBool(b), 1, 0)
                If IsNumber(a) AndAlso IsNumber(b) Then
                    If TypeOf a Is Double OrElse TypeOf a Is Single OrElse TypeOf b Is Double OrElse TypeOf b Is Single Then Return Convert.ToDouble(a).CompareTo(Convert.ToDouble(b))
                    Return Convert.ToDecimal(a).CompareTo(Convert.ToDecimal(b))
                End If
                If TypeOf a Is String Then Return String.Compare(CStr(a), CStr(b), StringComparison.OrdinalIgnoreCase)
                If a.GetType() IsNot b.GetType() Then b = FromDb(b, a.GetType())
                Return DirectCast(a, IComparable).CompareTo(b)
            Catch ex As Exception When TypeOf ex Is FormatException OrElse TypeOf ex Is InvalidCastException OrElse TypeOf ex Is OverflowException
                Return Nothing
            End Try
        End Function
    End Module

End Namespace
