' Maps one row of the ts_booking_bookings_slots table to an XPO object: a booking, its date, two
' numeric timestamps and two time-of-day values. Every instance, new or loaded, runs a scalar SQL
' query in its constructor to pick an id. Objects must therefore be created with a session that
' can reach that table.
Imports System
Imports DevExpress.Xpo.Metadata
Imports DevExpress.Data.Filtering
Imports DevExpress.Xpo
Namespace GarnoTor.timeslots
<Persistent("ts_booking_bookings_slots")> _
Public Class bookings_slots
    Inherits XPLiteObject

    Private fid As UInt32
    <Key()> _
    Public Property id() As UInt32
        Get
            Return fid
        End Get
        Set(ByVal value As UInt32)
            SetPropertyValue(Of UInt32)(nameOf(id), fid, value)
        End Set
    End Property
    Private fbooking_id As UInt32
    ''' <summary>
    ''' Makes a unique composite index on booking_id plus booking_date, so one booking can have only
    ''' one row per date.
    ''' </summary>
    <Indexed("booking_date", Name:="booking_id", Unique:=True)> _
    Public Property booking_id() As UInt32
        Get
            Return fbooking_id
        End Get
        Set(ByVal value As UInt32)
            SetPropertyValue(Of UInt32)(nameOf(booking_id), fbooking_id, value)
        End Set
    End Property
    Private fbooking_date As DateTime
    Public Property booking_date() As DateTime
        Get
            Return fbooking_date
        End Get
        Set(ByVal value As DateTime)
            SetPropertyValue(Of DateTime)(nameOf(booking_date), fbooking_date, value)
        End Set
    End Property
    Private fstart_ts As UInt32
    Public Property start_ts() As UInt32
        Get
            Return fstart_ts
        End Get
        Set(ByVal value As UInt32)
            SetPropertyValue(Of UInt32)(nameOf(start_ts), fstart_ts, value)
        End Set
    End Property
    Private fend_ts As UInt32
    Public Property end_ts() As UInt32
        Get
            Return fend_ts
        End Get
        Set(ByVal value As UInt32)
            SetPropertyValue(Of UInt32)(nameOf(end_ts), fend_ts, value)
        End Set
    End Property
    Public Sub New(ByVal session As DevExpress.Xpo.Session)
        MyBase.New(session)
        ' This constructor is used when an object is loaded from a persistent storage.
        ' Do not place any code here or place it only when necessary.
        Dim maxID As Integer = CInt(session.ExecuteScalar("Select Coalesce(Max(id), 0) From ts_booking_bookings_slots"))
        ' Coalesce returns 0 on an empty table, so the first id is 1; with a current maximum of
        ' 41, id becomes 42. The value goes through Integer, so it must stay within Int32 before
        ' conversion to UInt32.
        Me.id = CUInt(maxID + 1)
    End Sub
    Public Overrides Sub AfterConstruction()
        MyBase.AfterConstruction()
        ' Place here your initialization code.
    End Sub
    Private _start_time As DateTime
    ''' <summary>
    ''' Maps to a SQL time column, so only the time-of-day part of the DateTime is stored.
    ''' </summary>
    <DbType("time")> _
    Public Property start_time() As DateTime
        Get
            Return _start_time
        End Get
        Set(ByVal value As DateTime)
            SetPropertyValue("start_time", _start_time, value)
        End Set
    End Property
    Private _end_time As DateTime
    <DbType("time")> _
    Public Property end_time() As DateTime
        Get
            Return _end_time
        End Get
        Set(ByVal value As DateTime)
            SetPropertyValue("end_time", _end_time, value)
        End Set
    End Property
End Class
End Namespace
