' Maps ts_booking_prices, one price per calendar per date, keyed by a compound structure of
' calendar_id and date. Each row also holds two numeric timestamps and a decimal price. Unlike
' options, no Indexed attribute is declared on the key.
Imports System
Imports DevExpress.Xpo.Metadata
Imports DevExpress.Data.Filtering
Imports DevExpress.Xpo
Namespace GarnoTor.timeslots
<Persistent("ts_booking_prices")> _
Public Class prices
    Inherits XPLiteObject
    ''' <summary>
    ''' XPO persists the key structure's members as the columns calendar_id and date, so together
    ''' they identify the row; date1 keeps its time part unless callers strip it.
    ''' </summary>
    <Persistent(), Key()> _
    Public CompoundKey1 As CompoundKey1Struct
    Public Structure CompoundKey1Struct
        <PersistentAttribute("calendar_id")> _
        Public Property calendar_id As UInt32
        <PersistentAttribute("date")> _
        Public Property date1 As DateTime
    End Structure

    ''' <summary>
    ''' start_ts and end_ts are unsigned 32-bit numbers, so negative values cannot be stored.
    ''' </summary>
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
    Private fprice As Decimal
    Public Property price() As Decimal
        Get
            Return fprice
        End Get
        Set(ByVal value As Decimal)
            SetPropertyValue(Of Decimal)(nameOf(price), fprice, value)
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
