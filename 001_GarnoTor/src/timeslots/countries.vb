Imports System
Imports DevExpress.Xpo.Metadata
Imports DevExpress.Data.Filtering
Imports DevExpress.Xpo
Namespace GarnoTor.timeslots
''' <summary>
''' Lookup list of countries. The key is assigned by the caller, not generated, so each new row
''' needs a distinct id before saving.
''' </summary>
<Persistent("ts_booking_countries")> _
Public Class countries
    Inherits DevExpress.Xpo.XPLiteObject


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
    Private fcountry_title As String
    ''' <summary>
    ''' Country titles are limited to 255 characters.
    ''' </summary>
    <Size(255)> _
    Public Property country_title() As String
        Get
            Return fcountry_title
        End Get
        Set(ByVal value As String)
            SetPropertyValue(Of String)(nameOf(country_title), fcountry_title, value)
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
End Class
End Namespace
