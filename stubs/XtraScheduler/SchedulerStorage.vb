' Stand-in for DevExpress XtraScheduler (SchedulerStorage and its parts), written from the calls in
' DORVARO's SchedulerDataStorage and FreeTime. A storage's items are read, each time Items is asked
' for, from the mapped members of the objects of its DataSource (any IEnumerable). A RecurrenceInfo
' value is kept as plain text and not expanded.
Imports System.ComponentModel

Namespace DevExpress.XtraScheduler

    Public Enum FieldValueType
        [Object]
        [String]
        [Integer]
        [Boolean]
        DateTime
    End Enum

    Public Class CustomFieldMapping
        Public Sub New(name As String, member As String, Optional valueType As FieldValueType = FieldValueType.Object)
            Me.Name = name
            Me.Member = member
            Me.ValueType = valueType
        End Sub
        Public ReadOnly Property Name As String
        Public ReadOnly Property Member As String
        Public ReadOnly Property ValueType As FieldValueType
    End Class

    Public Class AppointmentCustomFieldMapping
        Inherits CustomFieldMapping
        Public Sub New(name As String, member As String, Optional valueType As FieldValueType = FieldValueType.Object)
            MyBase.New(name, member, valueType)
        End Sub
    End Class

    Public Class ResourceCustomFieldMapping
        Inherits CustomFieldMapping
        Public Sub New(name As String, member As String, Optional valueType As FieldValueType = FieldValueType.Object)
            MyBase.New(name, member, valueType)
        End Sub
    End Class

    ''' <summary>Member names of the bound objects, by the appointment property each fills.</summary>
    Public Class AppointmentMappingInfo
        Public Property AllDay As String
        Public Property AppointmentId As String
        Public Property Description As String
        Public Property [End] As String
        Public Property Label As String
        Public Property Location As String
        Public Property RecurrenceInfo As String
        Public Property ReminderInfo As String
        Public Property ResourceId As String
        Public Property Start As String
        Public Property Status As String
        Public Property Subject As String
        Public Property [Type] As String
    End Class

    Public Class ResourceMappingInfo
        Public Property Caption As String
        Public Property Id As String
    End Class

    Public Class Appointment
        Public Property AllDay As Boolean
        Public Property AppointmentId As Object
        Public Property Description As String
        Public Property [End] As Date
        Public Property Label As Object
        Public Property Location As String
        Public Property RecurrenceInfo As String
        Public Property ReminderInfo As String
        Public Property ResourceId As Object
        Public Property Start As Date
        Public Property Status As Object
        Public Property Subject As String
        Public Property [Type] As Object
        Public ReadOnly Property CustomFields As New Dictionary(Of String, Object)
    End Class

    Public Class Resource
        Public Property Caption As String
        Public Property Id As Object
        Public ReadOnly Property CustomFields As New Dictionary(Of String, Object)
    End Class

    ''' <summary>Items of type T made from DataSource through Mappings (type M) and CustomFieldMappings.</summary>
    Public Class PersistentObjectStorage(Of T As New, M As New)
        Public Property DataSource As Object
        Public ReadOnly Property Mappings As New M
        Public ReadOnly Property CustomFieldMappings As New List(Of CustomFieldMapping)

        Public ReadOnly Property Items As List(Of T)
            Get
                ' Every read builds new Appointment or Resource objects from DataSource, so
                ' changing a property on one alters neither the bound objects nor what the next
                ' read returns. The real storage keeps its items and writes their edits back to
                ' the bound data source.
                Dim list As New List(Of T)
                If DataSource Is Nothing Then Return list
                For Each source As Object In CType(DataSource, IEnumerable)
                    Dim item As New T
                    For Each p In GetType(M).GetProperties()
                        Dim member As String = p.GetValue(Mappings)
                        If Not String.IsNullOrEmpty(member) Then CallByName(item, p.Name, CallType.Let, ReadMember(source, member))
                    Next
                    Dim fields As Dictionary(Of String, Object) = CallByName(item, "CustomFields", CallType.Get)
                    For Each f In CustomFieldMappings
                        fields(f.Name) = ReadMember(source, f.Member)
                    Next
                    list.Add(item)
                Next
                Return list
            End Get
        End Property

        Private Shared Function ReadMember(source As Object, member As String) As Object
            Dim value As Object = TypeDescriptor.GetProperties(source)(member).GetValue(source)
            Return If(IsDBNull(value), Nothing, value)
        End Function
    End Class

    Public Class AppointmentStorage
        Inherits PersistentObjectStorage(Of Appointment, AppointmentMappingInfo)
    End Class

    Public Class ResourceStorage
        Inherits PersistentObjectStorage(Of Resource, ResourceMappingInfo)
    End Class

    Public Class SchedulerStorage
        Inherits Component
        Implements ISupportInitialize

        Public Sub New()
        End Sub

        Public Sub New(container As IContainer)
            If container IsNot Nothing Then container.Add(Me)
        End Sub

        Public ReadOnly Property Appointments As New AppointmentStorage
        Public ReadOnly Property Resources As New ResourceStorage

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

End Namespace
