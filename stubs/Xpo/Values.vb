' Stand-in for the XPO object-relational library: conversions between member values and the values
' a database takes or gives back (typed, or as text: a Guid as its text, a date as text, a bit as 0/1).
Imports System.Globalization
Imports DevExpress.Xpo.Metadata

Namespace DevExpress.Xpo

    Friend Module DbValues

        ''' <summary>A value as it is sent to the database: references as their key, no unsigned types, year 1 as NULL.</summary>
        Public Function ToDb(value As Object) As Object
            If value Is Nothing OrElse TypeOf value Is DBNull Then Return DBNull.Value
            If TypeOf value Is PersistentBase Then Return ToDb(DirectCast(value, PersistentBase).KeyValue)
            If TypeOf value Is [Enum] Then Return Convert.ToInt32(value)
            If TypeOf value Is DateTime AndAlso CDate(value) = DateTime.MinValue Then Return DBNull.Value
            If TypeOf value Is UInt16 Then Return CInt(DirectCast(value, UInt16))
            If TypeOf value Is UInt32 Then Return CLng(DirectCast(value, UInt32))
            If TypeOf value Is UInt64 Then Return CDec(DirectCast(value, UInt64))
            If TypeOf value Is SByte Then Return CShort(DirectCast(value, SByte))
            If TypeOf value Is Char Then Return value.ToString()
            Return value
        End Function

        ''' <summary>A value read from the database, converted to the type of the member that takes it.</summary>
        Public Function FromDb(raw As Object, target As Type) As Object
            If raw Is Nothing OrElse TypeOf raw Is DBNull Then Return If(target.IsValueType, Activator.CreateInstance(target), Nothing)
            Dim t = If(Nullable.GetUnderlyingType(target), target)
            If t.IsInstanceOfType(raw) Then Return raw
            Dim inv = CultureInfo.InvariantCulture
            If t Is GetType(Guid) Then
                If TypeOf raw Is Byte() Then Return New Guid(DirectCast(raw, Byte()))
                Return New Guid(raw.ToString())
            ElseIf t Is GetType(DateTime) Then
                If TypeOf raw Is TimeSpan Then Return New DateTime(DirectCast(raw, TimeSpan).Ticks)
                If TypeOf raw Is DateTimeOffset Then Return DirectCast(raw, DateTimeOffset).DateTime
                Return DateTime.Parse(raw.ToString(), inv)
            ElseIf t Is GetType(TimeSpan) Then
                If TypeOf raw Is DateTime Then Return CDate(raw).TimeOfDay
                Return TimeSpan.Parse(raw.ToString(), inv)
            ElseIf t Is GetType(Boolean) Then
                If TypeOf raw Is String Then
                    Dim s = raw.ToString().Trim()
                    Return s = "1" OrElse s.Equals("true", StringComparison.OrdinalIgnoreCase)
                End If
                Return Convert.ToDecimal(raw, inv) <> 0
            ElseIf t.IsEnum Then
                Return [Enum].ToObject(t, Convert.ToInt64(raw, inv))
            ElseIf t Is GetType(String) Then
                If TypeOf raw Is DateTime Then Return CDate(raw).ToString("yyyy-MM-dd HH:mm:ss.fff", inv)
                Return Convert.ToString(raw, inv)
            ElseIf t Is GetType(Char) Then
                Return raw.ToString()(0)
            End If
            Return Convert.ChangeType(raw, t, inv)
        End Function

        ''' <summary>The text of a criteria value, for messages.</summary>
        Public Function Show(v As Object) As String
            If v Is Nothing Then Return "Null"
            If TypeOf v Is String OrElse TypeOf v Is Guid OrElse TypeOf v Is DateTime Then Return "'" & Convert.ToString(v, CultureInfo.InvariantCulture).Replace("'", "''") & "'"
            Return Convert.ToString(v, CultureInfo.InvariantCulture)
        End Function

    End Module

End Namespace
