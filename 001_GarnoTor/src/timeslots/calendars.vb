Imports System
Imports DevExpress.Xpo.Metadata
Imports DevExpress.Data.Filtering
Imports DevExpress.Xpo
Namespace GarnoTor.timeslots
<Persistent("ts_booking_calendars")> _
Public Class calendars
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
    Private fuser_id As UInt32
    ''' <summary>
    ''' This index is not unique, so one user can own several calendars. Lookups by user rely on it.
    ''' </summary>
    <Indexed(Name:="user_id")> _
    Public Property user_id() As UInt32
        Get
            Return fuser_id
        End Get
        Set(ByVal value As UInt32)
            SetPropertyValue(Of UInt32)(nameOf(user_id), fuser_id, value)
        End Set
    End Property
    Private fcalendar_title As String
    ''' <summary>
    ''' Titles longer than 255 characters do not fit the column.
    ''' </summary>
    <Size(255)> _
    Public Property calendar_title() As String
        Get
            Return fcalendar_title
        End Get
        Set(ByVal value As String)
            SetPropertyValue(Of String)(nameOf(calendar_title), fcalendar_title, value)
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
