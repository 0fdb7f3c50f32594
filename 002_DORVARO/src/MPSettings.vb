' Holds the local SQL Server connection settings as a designer component, filling them from
' registry values with fallbacks and carrying them through custom serialization. LoadSettings
' reads each of the four properties through the shared GetRegistryValue. GetRegistryValue asks
' Config for the raw text, passing both key paths, and converts it by a type name. GetObjectData
' and the serialization constructor write and read the same four entry names from the private
' constants, so both sides must stay in step.
Imports System.ComponentModel
Imports System.Runtime.Serialization

<Serializable()> _
Partial Public Class MPSettings
    Inherits System.ComponentModel.Component
    Implements ISerializable

    ''' <summary>
    ''' Backing fields for the key paths. An empty value means not yet filled, and the shared
    ''' properties below fill it on first read.
    ''' </summary>
    Private Shared _STR_REGKEY_USER As String = ""
    Private Shared _STR_REGKEY_APP As String = ""

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Deserialization constructor that reads the entries GetObjectData wrote, under the same
    ''' constant names; unlike the default constructor it does not call InitializeComponent.
    ''' </summary>
    Public Sub New(ByVal info As SerializationInfo, ByVal ctxt As StreamingContext)
        LocalDBName = info.GetValue(STR_LocalDBName, GetType(String))
        LocalDBPassword = info.GetString(STR_LocalDBPassword)
        LocalDBUsername = info.GetString(STR_LocalDBUsername)
        LocalSQLServer = info.GetValue(STR_LocalSQLServer, GetType(String))
    End Sub

    <Description("SQL Database Name for the database on this computer:  Default - myPractice")> Property LocalDBName As String
    <Description("SQL Database Password for the database on this computer")> Property LocalDBPassword As String
    <Description("SQL Database Username for the database on this computer")> Property LocalDBUsername As String
    <Description("The SQL Server Instance name for the Database Server on this computer. Default .\MP")> Property LocalSQLServer As String
    Private Property CredentialsSet As Boolean

    Public Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
        info.AddValue(STR_LocalDBName, LocalDBName)
        info.AddValue(STR_LocalDBPassword, LocalDBPassword)
        info.AddValue(STR_LocalDBUsername, LocalDBUsername)
        info.AddValue(STR_LocalSQLServer, LocalSQLServer)
    End Sub

    ''' <summary>
    ''' Returns True once all four properties are set. Any exception is shown in a message box with
    ''' its stack trace and yields False, leaving properties set before the failure in place.
    ''' </summary>
    Public Function LoadSettings() As Boolean
        Dim Result As Boolean = False
        Try
            LocalDBName = GetRegistryValue(STR, STR_LocalDBName, "myPractice")
            ' An empty or missing password entry gets the built-in value, while a stored one goes
            ' through Config.Decrypt before use.
            If String.IsNullOrEmpty(GetRegistryValue(STR, STR_LocalDBPassword, "")) Then
                LocalDBPassword = "<LOCAL_DB_PASSWORD>"
            Else
                LocalDBPassword = Config.Decrypt(GetRegistryValue(STR, STR_LocalDBPassword, ""), True)
            End If
            If String.IsNullOrEmpty(GetRegistryValue(STR, STR_LocalDBUsername, "")) Then
                LocalDBUsername = "myPracticeApp"
            Else
                LocalDBUsername = GetRegistryValue(STR, STR_LocalDBUsername, "")
            End If
            LocalSQLServer = GetRegistryValue(STR, STR_LocalSQLServer, ".\MP")
            Result = True
        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & ex.StackTrace)
            Result = False
        End Try
        Return Result
    End Function

    ''' <summary>
    ''' Empty or missing text returns DefaultValue unconverted, whatever SystemType says. For
    ''' "Boolean", text such as "Yes" matches after lowercasing and gives True, while unmatched text
    ''' like "maybe" falls out of the Select and returns String.Empty. "Integer" and "Decimal" use
    ''' CInt and CDec, which throw on text that does not parse.
    ''' </summary>
    Public Shared Function GetRegistryValue(ByVal SystemType As String, ByVal KeyToRetrieve As String, ByVal DefaultValue As Object, Optional ByVal UserSetting As Boolean = False) As Object
        Dim Value As String = Config.GetRegistryValue(STR_REGKEY_USER, STR_REGKEY_APP, KeyToRetrieve, UserSetting)
        If Not String.IsNullOrEmpty(Value) Then
            Select Case SystemType
                Case STR
                    Return Value
                Case "Boolean"
                    Select Case Value.ToLower()
                        Case "true", "yes", "1"
                            Return True
                        Case "false", "no", "0"
                            Return False
                    End Select
                Case "Integer"
                    Return CInt(Value)
                Case "Decimal"
                    Return CDec(Value)
                Case Else
                    Return Value
            End Select
        Else
            Return DefaultValue
        End If
        Return String.Empty
    End Function

    ''' <summary>
    ''' Key path for per-user values, set from a fixed string on first read and passed to Config
    ''' alongside the machine path.
    ''' </summary>
    Public Shared ReadOnly Property STR_REGKEY_USER As String
        Get
            If String.IsNullOrEmpty(_STR_REGKEY_USER) Then _STR_REGKEY_USER = "HKEY_CURRENT_USER\Software\symeLin\myPractice"
            Return _STR_REGKEY_USER
        End Get
    End Property

    Public Shared ReadOnly Property STR_REGKEY_APP As String
        Get
            If String.IsNullOrEmpty(_STR_REGKEY_APP) Then _STR_REGKEY_APP = "HKEY_LOCAL_MACHINE\Software\symeLin\myPractice"
            Return _STR_REGKEY_APP
        End Get
    End Property

    Private Const STR As String = "String"
    Private Const STR_LocalDBName As String = "LocalDBName"
    Private Const STR_LocalSQLServer As String = "LocalSQLServer"
    Private Const STR_LocalDBPassword As String = "LocalDBPassword"
    Private Const STR_LocalDBUsername As String = "LocalDBUsername"

End Class
