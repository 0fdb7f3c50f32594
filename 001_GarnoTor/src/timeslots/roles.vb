Imports DevExpress.Xpo
Imports DevExpress.Data.Filtering

Namespace GarnoTor.timeslots
#Region "ts_booking_roles"
''' <summary>
''' Maps to the ts_booking_roles table with only the key and role columns below persisted. The Byte
''' key limits ids to 0 through 255.
''' </summary>
<Persistent("ts_booking_roles")> _
Public Class roles
    Inherits XPLiteObject
    Private fid As Byte
    <Key> _
    Public Property id() As Byte
        Get
            Return fid
        End Get
        Set(ByVal value As Byte)
            SetPropertyValue(Of Byte)(NameOf(id), fid, value)
        End Set
    End Property
    Private frole As String
    ''' <summary>
    ''' Size(255) sets the mapped column length. The setter neither trims nor rejects longer text.
    ''' </summary>
    <Size(255)> _
    Public Property role() As String
        Get
            Return frole
        End Get
        Set(ByVal value As String)
            SetPropertyValue(Of String)(NameOf(role), frole, value)
        End Set
    End Property
    Public Sub New(ByVal session As Session)
        MyBase.New(session)
    End Sub
    Public Overrides Sub AfterConstruction()
        MyBase.AfterConstruction()
    End Sub
End Class
#End Region
End Namespace
