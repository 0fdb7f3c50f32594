' Maps ts_booking_options, a per-calendar key/value settings table. A row is identified by
' calendar_id plus a key string of up to 255 characters, held in a compound key structure. Text
' fields hold a value, description and label, with tab_id and order as extra numeric columns.
' Reading a setting means filtering by both parts of the compound key.
Imports System
Imports DevExpress.Xpo.Metadata
Imports DevExpress.Data.Filtering
Imports DevExpress.Xpo

Namespace GarnoTor.timeslots
<Persistent("ts_booking_options")> _
Public Class options
    Inherits XPLiteObject

    Private ftab_id As Byte
    ''' <summary>
    ''' A non-unique index, so many options can share a tab_id.
    ''' </summary>
    <Indexed(Name:="tab_id")> _
    Public Property tab_id() As Byte
        Get
            Return ftab_id
        End Get
        Set(ByVal value As Byte)
            SetPropertyValue(Of Byte)(nameOf(tab_id), ftab_id, value)
        End Set
    End Property
    ''' <summary>
    ''' XPO maps the structure's members to the columns calendar_id and key, and the index named
    ''' PRIMARY makes each calendar/key pair unique.
    ''' </summary>
    <Persistent(), Indexed(Name:="PRIMARY", Unique:=True), Key()> _
    Public CompoundKey1 As CompoundKey1Struct
    Public Structure CompoundKey1Struct
        <PersistentAttribute("calendar_id")> _
        Public Property calendar_id As UInt32
        <PersistentAttribute("key"), Size(255)> _
        Public Property key As String
    End Structure
    Private fvalue As String
    ''' <summary>
    ''' Unlimited size maps to a large text column instead of a sized varchar.
    ''' </summary>
    <Size(SizeAttribute.Unlimited)> _
    Public Property value() As String
        Get
            Return fvalue
        End Get
        Set(ByVal value As String)
            SetPropertyValue(Of String)("value", fvalue, value)
        End Set
    End Property
    Private fdescription As String
    <Size(SizeAttribute.Unlimited)> _
    Public Property description() As String
        Get
            Return fdescription
        End Get
        Set(ByVal value As String)
            SetPropertyValue(Of String)(nameOf(description), fdescription, value)
        End Set
    End Property
    Private flabel As String
    <Size(SizeAttribute.Unlimited)> _
    Public Property label() As String
        Get
            Return flabel
        End Get
        Set(ByVal value As String)
            SetPropertyValue(Of String)(nameOf(label), flabel, value)
        End Set
    End Property
    Private forder As UInt32
    Public Property order() As UInt32
        Get
            Return forder
        End Get
        Set(ByVal value As UInt32)
            SetPropertyValue(Of UInt32)(nameOf(order), forder, value)
        End Set
    End Property
    Public Sub New(ByVal session As DevExpress.Xpo.Session)
        MyBase.New(session)
        ' This constructor is used when an object is loaded from a persistent storage.
        ' Do not place any code here or place it only when necessary.
    End Sub
    Public Overrides Sub AfterConstruction()
        MyBase.AfterConstruction()
        ' Place here your initialization code.
    End Sub
End Class
End Namespace
