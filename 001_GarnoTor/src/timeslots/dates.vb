' Maps the ts_booking_dates table, one settings row per calendar and day. Each row holds slot
' length, slot limit, opening hours, a lunch break, a price and a day-off flag. The times are kept
' as short strings, not DateTime values, so any parsing or format checks happen in the code that
' reads them.
Imports System
Imports DevExpress.Xpo.Metadata
Imports DevExpress.Data.Filtering
Imports DevExpress.Xpo
Namespace GarnoTor.timeslots
<Persistent("ts_booking_dates")> _
Public Class dates
    Inherits XPLiteObject
    Private fid As UInt32
    <Key> _
    Public Property id() As UInt32
        Get
            Return fid
        End Get
        Set(ByVal value As UInt32)
            SetPropertyValue(Of UInt32)(nameOf(id), fid, value)
        End Set
    End Property
    Private fcalendar_id As UInt32
    ''' <summary>
    ''' Makes a unique composite index on calendar_id and date1, so saving a second row for the same
    ''' calendar and date fails at the database.
    ''' </summary>
    <Indexed("date1", Name:="calendar_id", Unique:=True)> _
    Public Property calendar_id() As UInt32
        Get
            Return fcalendar_id
        End Get
        Set(ByVal value As UInt32)
            SetPropertyValue(Of UInt32)(nameOf(calendar_id), fcalendar_id, value)
        End Set
    End Property
    Private fdate1 As DateTime
    ''' <summary>
    ''' The property is named date1 but maps to the column "date".
    ''' </summary>
    <Persistent("date")> _
    Public Property date1() As DateTime
        Get
            Return fdate1
        End Get
        Set(ByVal value As DateTime)
            ' The literal must match the property name date1, not the column name, for change
            ' tracking to work.
            SetPropertyValue(Of DateTime)("date1", fdate1, value)
        End Set
    End Property
    Private fslot_length As UInt16
    Public Property slot_length() As UInt16
        Get
            Return fslot_length
        End Get
        Set(ByVal value As UInt16)
            SetPropertyValue(Of UInt16)(nameOf(slot_length), fslot_length, value)
        End Set
    End Property
    ''' <summary>
    ''' UInt16 limits both slot fields to 0 to 65535.
    ''' </summary>
    Private fslot_limit As UInt16
    Public Property slot_limit() As UInt16
        Get
            Return fslot_limit
        End Get
        Set(ByVal value As UInt16)
            SetPropertyValue(Of UInt16)(nameOf(slot_limit), fslot_limit, value)
        End Set
    End Property
    Private flunch_break_start As String
    ''' <summary>
    ''' Holds at most 10 characters, which fits a clock string such as "12:30".
    ''' </summary>
    <Size(10)>
    Public Property lunch_break_start() As String
        Get
            Return flunch_break_start
        End Get
        Set(ByVal value As String)
            SetPropertyValue(Of String)(nameOf(lunch_break_start), flunch_break_start, value)
        End Set
    End Property
    Private flunch_break_end As String
    <Size(10)>
    Public Property lunch_break_end() As String
        Get
            Return flunch_break_end
        End Get
        Set(ByVal value As String)
            SetPropertyValue(Of String)(nameOf(lunch_break_end), flunch_break_end, value)
        End Set
    End Property
    Private fprice As Decimal
    Public Property price() As Decimal
        Get
            Return fprice
        End Get
        Set(ByVal value As Decimal)
            SetPropertyValue(Of Decimal)(nameOf(price), fprice, value)
        End Set
    End Property

    Public Sub New(ByVal session As Session)
        MyBase.New(session)
        ' This constructor is used when an object is loaded from a persistent storage.
        ' Do not place any code here or place it only when necessary.
    End Sub
    Public Overrides Sub AfterConstruction()
        MyBase.AfterConstruction()
        ' Place here your initialization code.
    End Sub
    ''' <summary>
    ''' Unlike bookings_slots, start and end times here are free strings with no DbType, so stored
    ''' format is not enforced.
    ''' </summary>
    Private _start_time As String
    Public Property start_time() As String
        Get
            Return _start_time
        End Get
        Set(ByVal value As String)
            SetPropertyValue("start_time", _start_time, value)
        End Set
    End Property

    Private _end_time As String
    Public Property end_time() As String
        Get
            Return _end_time
        End Get
        Set(ByVal value As String)
            SetPropertyValue("end_time", _end_time, value)
        End Set
    End Property

    Private _is_dayoff As String
    ''' <summary>
    ''' This attribute does not assign the field, so a new object holds Nothing here until the
    ''' property is set.
    ''' </summary>
    <System.ComponentModel.DefaultValue("F")>
    Public Property is_dayoff() As String
        Get
            Return _is_dayoff
        End Get
        Set(ByVal value As String)
            SetPropertyValue("is_dayoff", _is_dayoff, value)
        End Set
    End Property

End Class
End Namespace
