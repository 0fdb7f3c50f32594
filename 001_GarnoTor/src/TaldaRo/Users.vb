' Maps one record to a database table through DevExpress XPO, holding name, login, printer,
' contact, banking, template and account settings as persistent properties. Every setter goes
' through SetPropertyValue with the property's name, so the owning session sees the change and
' treats the object as modified until it is saved. New objects get SendDailyTaskList set to False
' in AfterConstruction, while objects loaded from storage keep their stored values. The nested
' FieldsClass, reached through the shared Fields property, turns property names into criteria
' operands for typed queries, either bare or under a path prefix for use through a reference.
#Region "Users"
Imports GarnoTor.Basic_Functions
Imports DevExpress.Xpo
Imports DevExpress.Data.Filtering
Namespace GarnoTor.TaldaRo
    ''' <summary>
    ''' Derives from XPLiteObject, the XPO base that adds no optimistic-locking column and no
    ''' deferred-deletion column, so the mapped table needs only the columns declared below and a
    ''' delete removes the row outright.
    ''' </summary>
    Public Class Users
        Inherits XPLiteObject


        ''' <summary>
        ''' Backing field for the key; like every other backing field here it is written only
        ''' through SetPropertyValue in the setter, never directly, so change tracking is not
        ''' bypassed.
        ''' </summary>
        Private fUserID As Integer
        ''' <summary>
        ''' Key marks UserID as the primary key, and without AutoGenerate XPO does not produce a
        ''' value, so code creating a new object has to assign a distinct UserID before the first
        ''' save or the insert will collide with an existing row.
        ''' </summary>
        <Key()>
        Public Property UserID() As Integer
            Get
                Return fUserID
            End Get
            Set(ByVal value As Integer)
                ' The name string must match the property name exactly, because XPO uses it to
                ' raise the change notification and flag this object as modified; assigning a
                ' value equal to the current one changes nothing.
                SetPropertyValue(Of Integer)("UserID", fUserID, value)
            End Set
        End Property


        ''' <summary>
        ''' Backing field for the first name; Nothing until assigned on a new object.
        ''' </summary>
        Private fUserFirstname As String
        ''' <summary>
        ''' Size sets the width of the mapped text column, 40 characters here and for the last name,
        ''' 50 for most other text properties and 10 for the BSB field.
        ''' </summary>
        <Size(40)> _
        Public Property UserFirstname() As String
            Get
                Return fUserFirstname
            End Get
            Set(ByVal value As String)
                SetPropertyValue(Of String)("UserFirstname", fUserFirstname, value)
            End Set
        End Property


        Private fUserLastName As String
        <Size(40)> _
        Public Property UserLastName() As String
            Get
                Return fUserLastName
            End Get
            Set(ByVal value As String)
                SetPropertyValue(Of String)("UserLastName", fUserLastName, value)
            End Set
        End Property

        ''' <summary>
        ''' Read-only and without a setter, so XPO does not persist it; it is rebuilt from the two
        ''' name properties on each read. String.Format treats Nothing as an empty string, so a
        ''' first name of Ann with no last name gives "Ann " with a trailing space, and both names
        ''' unset give a single space.
        ''' </summary>
        ReadOnly Property UserFirstLastName As String
            Get
                Return String.Format("{0} {1}", UserFirstname, UserLastName)
            End Get
        End Property

        ''' <summary>
        ''' Date is a value type, so on a new object this and the other Date properties below hold
        ''' Date.MinValue until assigned, not Nothing; code that checks whether a date was set has
        ''' to compare against that value.
        ''' </summary>
        Private fLastLoggedOn As Date
        Public Property LastLoggedOn() As Date
            Get
                Return fLastLoggedOn
            End Get
            Set(ByVal value As Date)
                SetPropertyValue(Of Date)("LastLoggedOn", fLastLoggedOn, value)
            End Set
        End Property


        ''' <summary>
        ''' Ordinary persistent Date; nothing in this class updates it on save, so it only changes
        ''' when some caller assigns it.
        ''' </summary>
        Private fUsersTimestamp As Date
        Public Property UsersTimestamp() As Date
            Get
                Return fUsersTimestamp
            End Get
            Set(ByVal value As Date)
                SetPropertyValue(Of Date)("UsersTimestamp", fUsersTimestamp, value)
            End Set
        End Property


        ''' <summary>
        ''' Same pattern as the other dates: unset reads as Date.MinValue.
        ''' </summary>
        Private fUserDateOfBirth As Date
        Public Property UserDateOfBirth() As Date
            Get
                Return fUserDateOfBirth
            End Get
            Set(ByVal value As Date)
                SetPropertyValue(Of Date)("UserDateOfBirth", fUserDateOfBirth, value)
            End Set
        End Property


        Private fUserDateCreated As Date
        Public Property UserDateCreated() As Date
            Get
                Return fUserDateCreated
            End Get
            Set(ByVal value As Date)
                SetPropertyValue(Of Date)("UserDateCreated", fUserDateCreated, value)
            End Set
        End Property


        ''' <summary>
        ''' Stored as a plain string in a 50-character column; this class does not transform the
        ''' value on the way in or out.
        ''' </summary>
        Private fUserPassword As String
        <Size(50)> _
        Public Property UserPassword() As String
            Get
                Return fUserPassword
            End Get
            Set(ByVal value As String)
                SetPropertyValue(Of String)("UserPassword", fUserPassword, value)
            End Set
        End Property


        ''' <summary>
        ''' Holds a printer name as text up to 50 characters; the class does not check that the
        ''' named printer exists.
        ''' </summary>
        Private fDefaultA4Printer As String
        <Size(50)> _
        Public Property DefaultA4Printer() As String
            Get
                Return fDefaultA4Printer
            End Get
            Set(ByVal value As String)
                SetPropertyValue(Of String)("DefaultA4Printer", fDefaultA4Printer, value)
            End Set
        End Property


        ''' <summary>
        ''' Second printer setting, kept separately from the A4 printer so each can be chosen on its
        ''' own.
        ''' </summary>
        Private fDefaultLabelPrinter As String
        <Size(50)> _
        Public Property DefaultLabelPrinter() As String
            Get
                Return fDefaultLabelPrinter
            End Get
            Set(ByVal value As String)
                SetPropertyValue(Of String)("DefaultLabelPrinter", fDefaultLabelPrinter, value)
            End Set
        End Property


        Private fUserEmailAddress As String
        <Size(50)> _
        Public Property UserEmailAddress() As String
            Get
                Return fUserEmailAddress
            End Get
            Set(ByVal value As String)
                SetPropertyValue(Of String)("UserEmailAddress", fUserEmailAddress, value)
            End Set
        End Property


        ''' <summary>
        ''' Flag stored with the record; this class only persists it and does not act on it during
        ''' login.
        ''' </summary>
        Private fMustChangePasswordAtLogin As Boolean
        Public Property MustChangePasswordAtLogin() As Boolean
            Get
                Return fMustChangePasswordAtLogin
            End Get
            Set(ByVal value As Boolean)
                SetPropertyValue(Of Boolean)("MustChangePasswordAtLogin", fMustChangePasswordAtLogin, value)
            End Set
        End Property


        ''' <summary>
        ''' Plain integer column, not an XPO reference, so no association or related object is
        ''' loaded and XPO does not check that the number matches another row.
        ''' </summary>
        Private fAccessLevelID As Integer
        Public Property AccessLevelID() As Integer
            Get
                Return fAccessLevelID
            End Get
            Set(ByVal value As Integer)
                SetPropertyValue(Of Integer)("AccessLevelID", fAccessLevelID, value)
            End Set
        End Property


        ''' <summary>
        ''' Stored independently of AccessLevelID; nothing here keeps the two consistent, so each
        ''' can be changed without the other.
        ''' </summary>
        Private fIsAdmin As Boolean
        Public Property IsAdmin() As Boolean
            Get
                Return fIsAdmin
            End Get
            Set(ByVal value As Boolean)
                SetPropertyValue(Of Boolean)("IsAdmin", fIsAdmin, value)
            End Set
        End Property


        Private fPractitionerQualifications1 As String
        <Size(50)> _
        Public Property PractitionerQualifications1() As String
            Get
                Return fPractitionerQualifications1
            End Get
            Set(ByVal value As String)
                SetPropertyValue(Of String)("PractitionerQualifications1", fPractitionerQualifications1, value)
            End Set
        End Property


        Private fPractitionerQualifications2 As String
        <Size(50)> _
        Public Property PractitionerQualifications2() As String
            Get
                Return fPractitionerQualifications2
            End Get
            Set(ByVal value As String)
                SetPropertyValue(Of String)("PractitionerQualifications2", fPractitionerQualifications2, value)
            End Set
        End Property


        ''' <summary>
        ''' Persisted flag; the class does not block use of a record whose flag is False, and a new
        ''' object starts with False until set.
        ''' </summary>
        Private fUserEnabled As Boolean
        Public Property UserEnabled() As Boolean
            Get
                Return fUserEnabled
            End Get
            Set(ByVal value As Boolean)
                SetPropertyValue(Of Boolean)("UserEnabled", fUserEnabled, value)
            End Set
        End Property


        ''' <summary>
        ''' Guid value type, so a new object reads Guid.Empty here until a value is assigned.
        ''' </summary>
        Private fUserTitleGUID As Guid
        Public Property UserTitleGUID() As Guid
            Get
                Return fUserTitleGUID
            End Get
            Set(ByVal value As Guid)
                SetPropertyValue(Of Guid)("UserTitleGUID", fUserTitleGUID, value)
            End Set
        End Property


        ''' <summary>
        ''' Text up to 50 characters, stored as entered with no format check in this class.
        ''' </summary>
        Private fUserABN As String
        <Size(50)> _
        Public Property UserABN() As String
            Get
                Return fUserABN
            End Get
            Set(ByVal value As String)
                SetPropertyValue(Of String)("UserABN", fUserABN, value)
            End Set
        End Property


        ''' <summary>
        ''' Narrowest text column in the class at 10 characters.
        ''' </summary>
        Private fUserBankBSB As String
        <Size(10)> _
        Public Property UserBankBSB() As String
            Get
                Return fUserBankBSB
            End Get
            Set(ByVal value As String)
                SetPropertyValue(Of String)("UserBankBSB", fUserBankBSB, value)
            End Set
        End Property


        Private fUserBankBranch As String
        <Size(50)> _
        Public Property UserBankBranch() As String
            Get
                Return fUserBankBranch
            End Get
            Set(ByVal value As String)
                SetPropertyValue(Of String)("UserBankBranch", fUserBankBranch, value)
            End Set
        End Property


        Private fUserBankAccountNumber As String
        <Size(50)> _
        Public Property UserBankAccountNumber() As String
            Get
                Return fUserBankAccountNumber
            End Get
            Set(ByVal value As String)
                SetPropertyValue(Of String)("UserBankAccountNumber", fUserBankAccountNumber, value)
            End Set
        End Property


        Private fUserBankAccountName As String
        <Size(50)> _
        Public Property UserBankAccountName() As String
            Get
                Return fUserBankAccountName
            End Get
            Set(ByVal value As String)
                SetPropertyValue(Of String)("UserBankAccountName", fUserBankAccountName, value)
            End Set
        End Property


        ''' <summary>
        ''' This flag and the one below are stored next to the per-record ABN and bank fields;
        ''' nothing in this class switches between the two sets of values based on them.
        ''' </summary>
        Private fUserUseBusinessABN As Boolean
        Public Property UserUseBusinessABN() As Boolean
            Get
                Return fUserUseBusinessABN
            End Get
            Set(ByVal value As Boolean)
                SetPropertyValue(Of Boolean)("UserUseBusinessABN", fUserUseBusinessABN, value)
            End Set
        End Property


        Private fUserUseBusinessBankingDetails As Boolean
        Public Property UserUseBusinessBankingDetails() As Boolean
            Get
                Return fUserUseBusinessBankingDetails
            End Get
            Set(ByVal value As Boolean)
                SetPropertyValue(Of Boolean)("UserUseBusinessBankingDetails", fUserUseBusinessBankingDetails, value)
            End Set
        End Property


        Private fUserArgusEmailAddress As String
        <Size(50)> _
        Public Property UserArgusEmailAddress() As String
            Get
                Return fUserArgusEmailAddress
            End Get
            Set(ByVal value As String)
                SetPropertyValue(Of String)("UserArgusEmailAddress", fUserArgusEmailAddress, value)
            End Set
        End Property


        Private fUserReferralNetAccount As String
        <Size(50)> _
        Public Property UserReferralNetAccount() As String
            Get
                Return fUserReferralNetAccount
            End Get
            Set(ByVal value As String)
                SetPropertyValue(Of String)("UserReferralNetAccount", fUserReferralNetAccount, value)
            End Set
        End Property


        ''' <summary>
        ''' Has no Size attribute, so XPO maps it with its default string column size rather than
        ''' the 50 used by the neighbouring text properties.
        ''' </summary>
        Private fWindowsUserLogon As String
        Public Property WindowsUserLogon() As String
            Get
                Return fWindowsUserLogon
            End Get
            Set(ByVal value As String)
                SetPropertyValue(Of String)("WindowsUserLogon", fWindowsUserLogon, value)
            End Set
        End Property


        ''' <summary>
        ''' Text up to 50 characters, stored as given by the setter.
        ''' </summary>
        Private fUserReferralNetAccountPassword As String
        <Size(50)> _
        Public Property UserReferralNetAccountPassword() As String
            Get
                Return fUserReferralNetAccountPassword
            End Get
            Set(ByVal value As String)
                SetPropertyValue(Of String)("UserReferralNetAccountPassword", fUserReferralNetAccountPassword, value)
            End Set
        End Property


        Private fUserArgusPassword As String
        <Size(50)> _
        Public Property UserArgusPassword() As String
            Get
                Return fUserArgusPassword
            End Get
            Set(ByVal value As String)
                SetPropertyValue(Of String)("UserArgusPassword", fUserArgusPassword, value)
            End Set
        End Property


        ''' <summary>
        ''' Integer template identifier with no object reference; this property and the next default
        ''' to 0 on a new object.
        ''' </summary>
        Private fUserSMSTemplate As Integer
        Public Property UserSMSTemplate() As Integer
            Get
                Return fUserSMSTemplate
            End Get
            Set(ByVal value As Integer)
                SetPropertyValue(Of Integer)("UserSMSTemplate", fUserSMSTemplate, value)
            End Set
        End Property


        Private fUserEmailTemplate As Integer
        Public Property UserEmailTemplate() As Integer
            Get
                Return fUserEmailTemplate
            End Get
            Set(ByVal value As Integer)
                SetPropertyValue(Of Integer)("UserEmailTemplate", fUserEmailTemplate, value)
            End Set
        End Property


        Private fUserMedicalObjectsID As String
        <Size(50)> _
        Public Property UserMedicalObjectsID() As String
            Get
                Return fUserMedicalObjectsID
            End Get
            Set(ByVal value As String)
                SetPropertyValue(Of String)("UserMedicalObjectsID", fUserMedicalObjectsID, value)
            End Set
        End Property

        ''' <summary>
        ''' XPO calls this constructor both when loading a row and when code creates a new object in
        ''' a session; the session passed here owns the object, and changes are saved through it.
        ''' </summary>
        Public Sub New(ByVal session As Session)
            MyBase.New(session)
            ' This constructor is used when an object is loaded from a persistent storage.
            ' Do not place any code here or place it only when the IsLoading property is false,
            ' or as an alternative, move your initialization code into the AfterConstruction method.
        End Sub
        ''' <summary>
        ''' XPO runs AfterConstruction only for objects created in code, not for objects loaded from
        ''' storage, so initial values set here never overwrite stored data.
        ''' </summary>
        Public Overrides Sub AfterConstruction()
            MyBase.AfterConstruction()
            ' Place here your initialization code.
            SendDailyTaskList = False
        End Sub
        ''' <summary>
        ''' Declared after the constructors but persisted like the fields above; its setter uses
        ''' NameOf so the change notification name follows the property if it is renamed, unlike the
        ''' string literals used elsewhere.
        ''' </summary>
        Private _sendDailyTaskList As Boolean
        Public Property SendDailyTaskList As Boolean
            Get
                Return _sendDailyTaskList
            End Get
            Set(value As Boolean)
                ' NameOf(SendDailyTaskList) evaluates to "SendDailyTaskList" at compile time, the
                ' same name the FieldsClass operand below resolves to.
                SetPropertyValue(Of Boolean)(NameOf(SendDailyTaskList), _sendDailyTaskList, value)
            End Set
        End Property

        ''' <summary>
        ''' Shared across all instances; created on first access and then reused for every later
        ''' read of Fields.
        ''' </summary>
        Private Shared _Fields As FieldsClass
        Public Shared ReadOnly Property Fields As FieldsClass
            Get
                ' First read finds no instance and builds one with the parameterless constructor,
                ' so its operands carry bare property names with no path prefix.
                If Object.ReferenceEquals(_Fields, Nothing) Then
                    _Fields = New FieldsClass()
                End If
                Return _Fields
            End Get
        End Property
        ''' <summary>
        ''' Builds typed criteria operands for the persistent properties, so queries can be written
        ''' against property names without typing them as strings at each call site.
        ''' </summary>
        Public Class FieldsClass
            Inherits PersistentBase.FieldsClass
            ''' <summary>
            ''' No prefix: operands produced by this instance name the properties directly, such as
            ''' "UserID".
            ''' </summary>
            Public Sub New()
            End Sub
            ''' <summary>
            ''' The prefix is a path to this class from another object; GetNestedName joins it to
            ''' each property name, so a prefix of Owner makes UserID resolve to "Owner.UserID" for
            ''' criteria evaluated through that reference.
            ''' </summary>
            Public Sub New(ByVal propertyName As String)
                MyBase.New(propertyName)
            End Sub
            ''' <summary>
            ''' Each read creates a new OperandProperty rather than caching one; with the XPO
            ''' criteria operators, Users.Fields.UserID = 5 yields a criteria comparing the UserID
            ''' column with 5.
            ''' </summary>
            Public ReadOnly Property UserID As OperandProperty
                Get
                    ' The literal here must match the persistent property name, otherwise the
                    ' resulting criteria names a column that does not exist and fails when
                    ' evaluated.
                    Return New OperandProperty(GetNestedName("UserID"))
                End Get
            End Property
            Public ReadOnly Property UserFirstname As OperandProperty
                Get
                    Return New OperandProperty(GetNestedName("UserFirstname"))
                End Get
            End Property
            Public ReadOnly Property UserLastName As OperandProperty
                Get
                    Return New OperandProperty(GetNestedName("UserLastName"))
                End Get
            End Property
            Public ReadOnly Property LastLoggedOn As OperandProperty
                Get
                    Return New OperandProperty(GetNestedName("LastLoggedOn"))
                End Get
            End Property
            Public ReadOnly Property UsersTimestamp As OperandProperty
                Get
                    Return New OperandProperty(GetNestedName("UsersTimestamp"))
                End Get
            End Property
            Public ReadOnly Property UserDateOfBirth As OperandProperty
                Get
                    Return New OperandProperty(GetNestedName("UserDateOfBirth"))
                End Get
            End Property
            Public ReadOnly Property UserDateCreated As OperandProperty
                Get
                    Return New OperandProperty(GetNestedName("UserDateCreated"))
                End Get
            End Property
            ''' <summary>
            ''' Produces an operand for the stored password column, so criteria can compare against
            ''' it like any other text field.
            ''' </summary>
            Public ReadOnly Property UserPassword As OperandProperty
                Get
                    Return New OperandProperty(GetNestedName("UserPassword"))
                End Get
            End Property
            Public ReadOnly Property DefaultA4Printer As OperandProperty
                Get
                    Return New OperandProperty(GetNestedName("DefaultA4Printer"))
                End Get
            End Property
            Public ReadOnly Property DefaultLabelPrinter As OperandProperty
                Get
                    Return New OperandProperty(GetNestedName("DefaultLabelPrinter"))
                End Get
            End Property
            Public ReadOnly Property UserEmailAddress As OperandProperty
                Get
                    Return New OperandProperty(GetNestedName("UserEmailAddress"))
                End Get
            End Property
            Public ReadOnly Property MustChangePasswordAtLogin As OperandProperty
                Get
                    Return New OperandProperty(GetNestedName("MustChangePasswordAtLogin"))
                End Get
            End Property
            ''' <summary>
            ''' Compares as a plain integer column, since AccessLevelID is not a reference property.
            ''' </summary>
            Public ReadOnly Property AccessLevelID As OperandProperty
                Get
                    Return New OperandProperty(GetNestedName("AccessLevelID"))
                End Get
            End Property
            Public ReadOnly Property IsAdmin As OperandProperty
                Get
                    Return New OperandProperty(GetNestedName("IsAdmin"))
                End Get
            End Property
            Public ReadOnly Property PractitionerQualifications1 As OperandProperty
                Get
                    Return New OperandProperty(GetNestedName("PractitionerQualifications1"))
                End Get
            End Property
            Public ReadOnly Property PractitionerQualifications2 As OperandProperty
                Get
                    Return New OperandProperty(GetNestedName("PractitionerQualifications2"))
                End Get
            End Property
            Public ReadOnly Property UserEnabled As OperandProperty
                Get
                    Return New OperandProperty(GetNestedName("UserEnabled"))
                End Get
            End Property
            ''' <summary>
            ''' Criteria on this operand compare Guid values, and unassigned records hold
            ''' Guid.Empty.
            ''' </summary>
            Public ReadOnly Property UserTitleGUID As OperandProperty
                Get
                    Return New OperandProperty(GetNestedName("UserTitleGUID"))
                End Get
            End Property
            Public ReadOnly Property UserABN As OperandProperty
                Get
                    Return New OperandProperty(GetNestedName("UserABN"))
                End Get
            End Property
            Public ReadOnly Property UserBankBSB As OperandProperty
                Get
                    Return New OperandProperty(GetNestedName("UserBankBSB"))
                End Get
            End Property
            Public ReadOnly Property UserBankBranch As OperandProperty
                Get
                    Return New OperandProperty(GetNestedName("UserBankBranch"))
                End Get
            End Property
            Public ReadOnly Property UserBankAccountNumber As OperandProperty
                Get
                    Return New OperandProperty(GetNestedName("UserBankAccountNumber"))
                End Get
            End Property
            Public ReadOnly Property UserBankAccountName As OperandProperty
                Get
                    Return New OperandProperty(GetNestedName("UserBankAccountName"))
                End Get
            End Property
            Public ReadOnly Property UserUseBusinessABN As OperandProperty
                Get
                    Return New OperandProperty(GetNestedName("UserUseBusinessABN"))
                End Get
            End Property
            Public ReadOnly Property UserUseBusinessBankingDetails As OperandProperty
                Get
                    Return New OperandProperty(GetNestedName("UserUseBusinessBankingDetails"))
                End Get
            End Property
            Public ReadOnly Property UserArgusEmailAddress As OperandProperty
                Get
                    Return New OperandProperty(GetNestedName("UserArgusEmailAddress"))
                End Get
            End Property
            Public ReadOnly Property UserReferralNetAccount As OperandProperty
                Get
                    Return New OperandProperty(GetNestedName("UserReferralNetAccount"))
                End Get
            End Property
            Public ReadOnly Property WindowsUserLogon As OperandProperty
                Get
                    Return New OperandProperty(GetNestedName("WindowsUserLogon"))
                End Get
            End Property
            Public ReadOnly Property UserReferralNetAccountPassword As OperandProperty
                Get
                    Return New OperandProperty(GetNestedName("UserReferralNetAccountPassword"))
                End Get
            End Property
            Public ReadOnly Property UserArgusPassword As OperandProperty
                Get
                    Return New OperandProperty(GetNestedName("UserArgusPassword"))
                End Get
            End Property
            Public ReadOnly Property UserSMSTemplate As OperandProperty
                Get
                    Return New OperandProperty(GetNestedName("UserSMSTemplate"))
                End Get
            End Property
            Public ReadOnly Property UserEmailTemplate As OperandProperty
                Get
                    Return New OperandProperty(GetNestedName("UserEmailTemplate"))
                End Get
            End Property
            Public ReadOnly Property UserMedicalObjectsID As OperandProperty
                Get
                    Return New OperandProperty(GetNestedName("UserMedicalObjectsID"))
                End Get
            End Property
            ''' <summary>
            ''' Operand for the property declared with NameOf above; it follows the same nested-name
            ''' rule as the others.
            ''' </summary>
            Public ReadOnly Property SendDailyTaskList As OperandProperty
                Get
                    ' The qualified NameOf evaluates to just "SendDailyTaskList", so GetNestedName
                    ' receives the same bare name as the literals used by the other operands.
                    Return New OperandProperty(GetNestedName(NameOf(TaldaRo.Users.SendDailyTaskList)))
                End Get
            End Property
        End Class
    End Class
End Namespace
#End Region
