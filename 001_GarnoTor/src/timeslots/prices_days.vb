Imports System
Imports DevExpress.Xpo.Metadata
Imports DevExpress.Data.Filtering
Imports DevExpress.Xpo
Namespace GarnoTor.timeslots
''' <summary>
''' Day price per calendar.
''' </summary>
<Persistent("ts_booking_prices_days")> _
Public Class prices_days
    Inherits XPLiteObject
    Public Structure CompoundKey1Struct
        <PersistentAttribute("calendar_id")> _
        Public Property calendar_id As UInt32
    End Structure
    ''' <summary>
    ''' The key holds calendar_id only, so each calendar has at most one row here. Saving a second
    ''' row for the same calendar fails.
    ''' </summary>
    <Key, Persistent()> _
    Public CompoundKey1 As CompoundKey1Struct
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
