' Maps each row of the ts_booking_users table to a persistent object through DevExpress XPO. Each
' property keeps its value in a private field and sends writes through SetPropertyValue, so the
' owning Session sees the change and saves it on commit. Attributes on the properties set the key,
' column lengths and indexes.
Imports DevExpress.Xpo
Imports DevExpress.Data.Filtering

Namespace GarnoTor.timeslots
#Region "ts_booking_users"
<Persistent("ts_booking_users")> _
Public Class users
    Inherits XPLiteObject
    Private fid As UInteger
    ''' <summary>
    ''' XPLiteObject supplies no key of its own, so this attribute makes id the primary key that XPO
    ''' needs to map the class.
    ''' </summary>
    <Key> _
    Public Property id() As UInteger
        Get
            Return fid
        End Get
        Set(ByVal value As UInteger)
            SetPropertyValue(Of UInteger)(NameOf(id), fid, value)
        End Set
    End Property
    Private frole_id As UInteger
    <Indexed(Name:="role_id")> _
    Public Property role_id() As UInteger
        Get
            Return frole_id
        End Get
        Set(ByVal value As UInteger)
            SetPropertyValue(Of UInteger)(NameOf(role_id), frole_id, value)
        End Set
    End Property
    Private fsession_id As String
    ''' <summary>
    ''' Unique index, so no two rows can hold the same session_id; Size(32) limits the column to 32
    ''' characters.
    ''' </summary>
    <Size(32), Indexed(Name:="session_id", Unique:=True)> _
    Public Property session_id() As String
        Get
            Return fsession_id
        End Get
        Set(ByVal value As String)
            SetPropertyValue(Of String)(NameOf(session_id), fsession_id, value)
        End Set
    End Property
    Private fusername As String
    ''' <summary>
    ''' Usernames must be unique across the table and are limited to 50 characters.
    ''' </summary>
    <Size(50), Indexed(Name:="username", Unique:=True)> _
    Public Property username() As String
        Get
            Return fusername
        End Get
        Set(ByVal value As String)
            SetPropertyValue(Of String)(NameOf(username), fusername, value)
        End Set
    End Property
    Private fpassword As String
    <Size(40)> _
    Public Property password() As String
        Get
            Return fpassword
        End Get
        Set(ByVal value As String)
            SetPropertyValue(Of String)(NameOf(password), fpassword, value)
        End Set
    End Property
    Private fcreated As Date
    Public Property created() As Date
        Get
            Return fcreated
        End Get
        Set(ByVal value As Date)
            SetPropertyValue(Of Date)(NameOf(created), fcreated, value)
        End Set
    End Property
    Private flast_login As Date
    Public Property last_login() As Date
        Get
            Return flast_login
        End Get
        Set(ByVal value As Date)
            SetPropertyValue(Of Date)(NameOf(last_login), flast_login, value)
        End Set
    End Property
    ''' <summary>
    ''' The object belongs to the given Session, which tracks its changes and saves them.
    ''' </summary>
    Public Sub New(ByVal session As Session)
        MyBase.New(session)
    End Sub
    ''' <summary>
    ''' XPO calls this only for objects newly created in code, not for rows loaded from the
    ''' database, so defaults for new users belong here.
    ''' </summary>
    Public Overrides Sub AfterConstruction()
        MyBase.AfterConstruction()
    End Sub
End Class
#End Region
End Namespace
