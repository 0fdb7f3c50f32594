' Maps one user record to a database row through the DevExpress XPO object-relational layer, with
' UserID as the hand-assigned key. Each persistent property keeps its value in a private field and
' writes it through SetPropertyValue, so the owning Session is told of each change and can save
' the record later. AfterConstruction fills first-save defaults only for objects created in code,
' not for rows loaded from the database. The nested FieldsClass, reached through the shared Fields
' property, turns property names into OperandProperty values for building CriteriaOperator
' queries, including paths that reach Users through a referencing object.
Imports System.ComponentModel
Imports DevExpress.Xpo
Imports DevExpress.Xpo.Metadata
Imports DevExpress.Data.Filtering

''' <summary>
''' Derives from XPLiteObject rather than XPObject, so there is no built-in object id column and
''' identity rests on UserID alone. The name string passed to each SetPropertyValue call must match
''' the property it sits in, because XPO reports the change under that name.
''' </summary>
Public Class Users
    Inherits XPLiteObject


    ''' <summary>
    ''' Binds the object to the given Session, which tracks it, loads it and saves it. Use this
    ''' constructor in normal code so the object lives in the same session or unit of work as the
    ''' records it is used with.
    ''' </summary>
    Public Sub New(ByVal session As Session)
        MyBase.New(session)
    End Sub

    ''' <summary>
    ''' Attaches the object to XPO's process-wide default session instead of a caller-supplied one.
    ''' Objects from different sessions should not reference each other, so code that works with an
    ''' explicit Session or UnitOfWork should call the other constructor.
    ''' </summary>
    Public Sub New
    MyBase.New(DevExpress.Xpo.Session.DefaultSession)
End Sub
    ''' <summary>
    ''' XPO calls this only when a new object is constructed in code, not when an existing row is
    ''' loaded, so the values below are defaults for a first save and never overwrite stored data.
    ''' Each assignment goes through the property setter, so the session sees them as changes of the
    ''' new object.
    ''' </summary>
    Public Overrides Sub AfterConstruction()
    ' The base call runs first so XPO's own initialisation is complete before the defaults are
    ' written through the setters.
    MyBase.AfterConstruction
    ' A new user starts enabled and with both business flags on, meaning business banking details
    ' and the business ABN are selected until a caller clears them.
    Me.UserUseBusinessBankingDetails = true
    Me.UserEnabled = true
    Me.UserUseBusinessABN = true
    ' Empty strings rather than Nothing, so the first save writes empty name columns instead of
    ' nulls; UserFirstLastName for a brand-new record is then a single space.
    Me.UserFirstname = ""
    Me.UserLastName = ""
    ' Today carries the local date with a midnight time part, so two users created at different
    ' hours of the same day get equal UserDateCreated values.
    Me.UserDateCreated = Today
    ' Every new user starts with RoleID 2 until a caller assigns another value; nothing in this
    ' class checks the number against anything.
    Me.RoleID = 2
    ' Every new record receives this same literal as its UserPassword, and it remains until a
    ' caller assigns a different value. MustChangePasswordAtLogin is not set here, so it stays at
    ' False.
    Me.UserPassword = "0mUEMG226anRWwLQZQzUZL=="
    ' A fresh Guid per new object gives each user a distinct iCalID; loaded rows keep their stored
    ' value because this method does not run for them.
    Me.iCalID = Guid.NewGuid()
    ' Calendar sync, the daily task list and appointment-change e-mail all start off.
    ' OnlineBookingEnabled is not assigned here and so also starts at the Boolean default of
    ' False.
    Me.GoogleSyncEnabled = False
    Me.SendDailyTaskList = False
    Me.IsAllowSendEmailOnAppointmentChanges = False
End Sub
    Dim fUserID As Integer
    ''' <summary>
    ''' KeyAttribute with no argument leaves AutoGenerate off, so XPO does not create UserID values.
    ''' A value must be assigned before a new object is saved, and two objects given the same number
    ''' collide on the key.
    ''' </summary>
    <DevExpress.Xpo.KeyAttribute()> _
    Public Property UserID() As Integer
        Get
            ' Getters return the backing field directly with no lookup or lazy loading, so reading
            ' a property never touches the database.
            Return fUserID
        End Get
        Set(ByVal value As Integer)
            ' SetPropertyValue writes the field by reference and raises XPO's change notification
            ' when the value actually differs, which lets the session mark the object as modified.
            ' Assigning the field directly would skip that notification.
            SetPropertyValue("UserID", fUserID, value)
        End Set
    End Property

    ''' <summary>
    ''' Guid properties that AfterConstruction does not set, such as this one, hold Guid.Empty on a
    ''' new object.
    ''' </summary>
    Dim fUserTitleGUID As Global.System.Guid
    Public Property UserTitleGUID() As Global.System.Guid
        Get
            Return fUserTitleGUID
        End Get
        Set(ByVal value As Global.System.Guid)
            SetPropertyValue("UserTitleGUID", fUserTitleGUID, value)
        End Set
    End Property

    Dim fUserFirstname As String
    ''' <summary>
    ''' SizeAttribute(40) sets the column width XPO uses when it creates or updates the schema. The
    ''' setter itself does not check length, so a 41-character first name is passed on to the
    ''' database unchanged.
    ''' </summary>
    <DevExpress.Xpo.SizeAttribute(40)> _
    Public Property UserFirstname() As String
        Get
            Return fUserFirstname
        End Get
        Set(ByVal value As String)
            SetPropertyValue("UserFirstname", fUserFirstname, value)
        End Set
    End Property

    Dim fUserLastName As String
    <DevExpress.Xpo.SizeAttribute(40)> _
    Public Property UserLastName() As String
        Get
            Return fUserLastName
        End Get
        Set(ByVal value As String)
            SetPropertyValue("UserLastName", fUserLastName, value)
        End Set
    End Property

    ''' <summary>
    ''' Date properties not assigned in AfterConstruction, including LastLoggedOn, UsersTimestamp
    ''' and UserDateOfBirth, start at Date's default value, DateTime.MinValue, on a new object.
    ''' </summary>
    Dim fLastLoggedOn As Date
    Public Property LastLoggedOn() As Date
        Get
            Return fLastLoggedOn
        End Get
        Set(ByVal value As Date)
            SetPropertyValue("LastLoggedOn", fLastLoggedOn, value)
        End Set
    End Property

    Dim fUsersTimestamp As Date
    Public Property UsersTimestamp() As Date
        Get
            Return fUsersTimestamp
        End Get
        Set(ByVal value As Date)
            SetPropertyValue("UsersTimestamp", fUsersTimestamp, value)
        End Set
    End Property

    Dim fUserDateOfBirth As Date
    Public Property UserDateOfBirth() As Date
        Get
            Return fUserDateOfBirth
        End Get
        Set(ByVal value As Date)
            SetPropertyValue("UserDateOfBirth", fUserDateOfBirth, value)
        End Set
    End Property

    Dim fUserDateCreated As Date
    Public Property UserDateCreated() As Date
        Get
            Return fUserDateCreated
        End Get
        Set(ByVal value As Date)
            SetPropertyValue("UserDateCreated", fUserDateCreated, value)
        End Set
    End Property

    ''' <summary>
    ''' UserPassword is stored as whatever string the caller sets, within a 50-character column;
    ''' this class applies no transformation to it on read or write.
    ''' </summary>
    Dim fUserPassword As String
    <DevExpress.Xpo.SizeAttribute(50)> _
    Public Property UserPassword() As String
        Get
            Return fUserPassword
        End Get
        Set(ByVal value As String)
            SetPropertyValue("UserPassword", fUserPassword, value)
        End Set
    End Property

    Dim fDefaultA4Printer As String
    <DevExpress.Xpo.SizeAttribute(50)> _
    Public Property DefaultA4Printer() As String
        Get
            Return fDefaultA4Printer
        End Get
        Set(ByVal value As String)
            SetPropertyValue("DefaultA4Printer", fDefaultA4Printer, value)
        End Set
    End Property

    Dim fDefaultLabelPrinter As String
    <DevExpress.Xpo.SizeAttribute(50)> _
    Public Property DefaultLabelPrinter() As String
        Get
            Return fDefaultLabelPrinter
        End Get
        Set(ByVal value As String)
            SetPropertyValue("DefaultLabelPrinter", fDefaultLabelPrinter, value)
        End Set
    End Property

    ''' <summary>
    ''' The e-mail address is a free string of up to 50 characters; no format check is made here, so
    ''' an empty or malformed value is stored as given.
    ''' </summary>
    Dim fUserEmailAddress As String
    <DevExpress.Xpo.SizeAttribute(50)> _
    Public Property UserEmailAddress() As String
        Get
            Return fUserEmailAddress
        End Get
        Set(ByVal value As String)
            SetPropertyValue("UserEmailAddress", fUserEmailAddress, value)
        End Set
    End Property

    ''' <summary>
    ''' MustChangePasswordAtLogin is a stored flag only; nothing in this class reads it or acts on
    ''' it.
    ''' </summary>
    Dim fMustChangePasswordAtLogin As Boolean
    Public Property MustChangePasswordAtLogin() As Boolean
        Get
            Return fMustChangePasswordAtLogin
        End Get
        Set(ByVal value As Boolean)
            SetPropertyValue("MustChangePasswordAtLogin", fMustChangePasswordAtLogin, value)
        End Set
    End Property

    ''' <summary>
    ''' RoleID is a plain integer column, not an XPO reference property, so no related object is
    ''' loaded and this class makes no check that the number exists elsewhere.
    ''' </summary>
    Dim fRoleID As Integer
    Public Property RoleID() As Integer
        Get
            Return fRoleID
        End Get
        Set(ByVal value As Integer)
            SetPropertyValue("RoleID", fRoleID, value)
        End Set
    End Property

    ''' <summary>
    ''' The two qualification strings are independent 50-character columns; neither is required, and
    ''' both start as Nothing on a new object.
    ''' </summary>
    Dim fPractitionerQualifications1 As String
    <DevExpress.Xpo.SizeAttribute(50)> _
    Public Property PractitionerQualifications1() As String
        Get
            Return fPractitionerQualifications1
        End Get
        Set(ByVal value As String)
            SetPropertyValue("PractitionerQualifications1", fPractitionerQualifications1, value)
        End Set
    End Property

    Dim fPractitionerQualifications2 As String
    <DevExpress.Xpo.SizeAttribute(50)> _
    Public Property PractitionerQualifications2() As String
        Get
            Return fPractitionerQualifications2
        End Get
        Set(ByVal value As String)
            SetPropertyValue("PractitionerQualifications2", fPractitionerQualifications2, value)
        End Set
    End Property

    Dim fUserEnabled As Boolean
    Public Property UserEnabled() As Boolean
        Get
            Return fUserEnabled
        End Get
        Set(ByVal value As Boolean)
            SetPropertyValue("UserEnabled", fUserEnabled, value)
        End Set
    End Property

    ''' <summary>
    ''' No SizeAttribute here, so XPO gives the column its default string size of 100 characters;
    ''' the same holds for GoogleLogin, GooglePwd and GCalId below.
    ''' </summary>
    Dim fuserABN As String
    Public Property UserABN() As String
        Get
              Return fuserABN
        End Get
        Set(value As String)
            SetPropertyValue("UserABN", fuserABN, value)
        End Set
    End Property

    ''' <summary>
    ''' UserBankBSB gets a 10-character column, narrower than the 50 characters given to the other
    ''' bank fields that follow.
    ''' </summary>
    Dim _userBankBSB As String
    <DevExpress.Xpo.SizeAttribute(10)>
    Public Property UserBankBSB() As String
        Get
            Return _userBankBSB
        End Get
        Set(ByVal value As String)
            SetPropertyValue("UserBankBSB", _userBankBSB, value)
        End Set
    End Property

    Dim _userBankBranch As String
    <DevExpress.Xpo.SizeAttribute(50)>
    Public Property UserBankBranch() As String
        Get
            Return _userBankBranch
        End Get
        Set(ByVal value As String)
            SetPropertyValue("UserBankBranch", _userBankBranch, value)
        End Set
    End Property

    Dim _userBankAccountNumber As String
    <DevExpress.Xpo.SizeAttribute(50)>
    Public Property UserBankAccountNumber() As String
        Get
            Return _userBankAccountNumber
        End Get
        Set(ByVal value As String)
            SetPropertyValue("UserBankAccountNumber", _userBankAccountNumber, value)
        End Set
    End Property

    Dim _userBankAccountName As String
    <DevExpress.Xpo.SizeAttribute(50)>
    Public Property UserBankAccountName() As String
        Get
            Return _userBankAccountName
        End Get
        Set(ByVal value As String)
            SetPropertyValue("UserBankAccountName", _userBankAccountName, value)
        End Set
    End Property

    ''' <summary>
    ''' This flag and UserUseBusinessABN are only stored here; which set of details is used is
    ''' decided by callers, and both default to True in AfterConstruction.
    ''' </summary>
    Dim _userUseBusinessBankingDetails As Boolean
    Public Property UserUseBusinessBankingDetails() As Boolean
        Get
            Return _userUseBusinessBankingDetails
        End Get
        Set(ByVal value As Boolean)
            SetPropertyValue("UserUseBusinessBankingDetails", _userUseBusinessBankingDetails, value)
        End Set
    End Property

    Dim _userUseBusinessABN As Boolean
    Public Property UserUseBusinessABN() As Boolean
        Get
            Return _userUseBusinessABN
        End Get
        Set(ByVal value As Boolean)
            SetPropertyValue("UserUseBusinessABN", _userUseBusinessABN, value)
        End Set
    End Property

    ''' <summary>
    ''' The account and password strings from here down are stored as given, each in a 50-character
    ''' column; this class neither validates nor transforms them.
    ''' </summary>
    Dim _userArgusEmailAddress As String
    <DevExpress.Xpo.SizeAttribute(50)> _
    Public Property UserArgusEmailAddress() As String
        Get
            Return _userArgusEmailAddress
        End Get
        Set(ByVal value As String)
            SetPropertyValue("UserArgusEmailAddress", _userArgusEmailAddress, value)
        End Set
    End Property

    Dim _userReferralNetAccount As String
    <DevExpress.Xpo.SizeAttribute(50)> _
    Public Property UserReferralNetAccount() As String
        Get
            Return _userReferralNetAccount
        End Get
        Set(ByVal value As String)
            SetPropertyValue("UserReferralNetAccount", _userReferralNetAccount, value)
        End Set
    End Property

    ''' <summary>
    ''' WindowsUserLogon has a 100-character column, the widest explicit size in this class.
    ''' </summary>
    Dim _windowsUserLogon As String
    <DevExpress.Xpo.SizeAttribute(100)>
    Public Property WindowsUserLogon() As String
        Get
            Return _windowsUserLogon
        End Get
        Set(ByVal value As String)
            SetPropertyValue("WindowsUserLogon", _windowsUserLogon, value)
        End Set
    End Property

    Dim _userReferralNetAccountPassword As String
    <DevExpress.Xpo.SizeAttribute(50)> _
    Public Property UserReferralNetAccountPassword() As String
        Get
            Return _userReferralNetAccountPassword
        End Get
        Set(ByVal value As String)
            SetPropertyValue("UserReferralNetAccountPassword", _userReferralNetAccountPassword, value)
        End Set
    End Property

    Dim _userMedicalObjectsID As String
    <DevExpress.Xpo.SizeAttribute(50)> _
    Public Property UserMedicalObjectsID() As String
        Get
            Return _userMedicalObjectsID
        End Get
        Set(ByVal value As String)
            SetPropertyValue("UserMedicalObjectsID", _userMedicalObjectsID, value)
        End Set
    End Property

    ''' <summary>
    ''' 16-character column. In FieldsClass the criteria operand for this property is exposed under
    ''' the member name UserHealthCareProviderID, not UserHealthProviderID.
    ''' </summary>
    Dim _userHealthProviderID As String
    <DevExpress.Xpo.SizeAttribute(16)> _
    Public Property UserHealthProviderID() As String
        Get
            Return _userHealthProviderID
        End Get
        Set(ByVal value As String)
            SetPropertyValue("UserHealthProviderID", _userHealthProviderID, value)
        End Set
    End Property

    Dim _userHealthProviderIDStatus As String
    <DevExpress.Xpo.SizeAttribute(50)>
    Public Property UserHealthProviderIDStatus() As String
        Get
            Return _userHealthProviderIDStatus
        End Get
        Set(ByVal value As String)
            SetPropertyValue("UserHealthProviderIDStatus", _userHealthProviderIDStatus, value)
        End Set
    End Property

    Dim _userArgusPassword As String
    <DevExpress.Xpo.SizeAttribute(50)> _
    Public Property UserArgusPassword() As String
        Get
            Return _userArgusPassword
        End Get
        Set(ByVal value As String)
            SetPropertyValue("UserArgusPassword", _userArgusPassword, value)
        End Set
    End Property

    ''' <summary>
    ''' Template numbers are plain integers with no reference mapping; a new user holds 0 in both
    ''' UserSMSTemplate and UserEmailTemplate because AfterConstruction does not set them.
    ''' </summary>
    Dim _userSMSTemplate As Integer
    Public Property UserSMSTemplate() As Integer
        Get
            Return _userSMSTemplate
        End Get
        Set(ByVal value As Integer)
            SetPropertyValue("UserSMSTemplate", _userSMSTemplate, value)
        End Set
    End Property

    Dim _userEmailTemplate As Integer
    Public Property UserEmailTemplate() As Integer
        Get
            Return _userEmailTemplate
        End Get
        Set(ByVal value As Integer)
            SetPropertyValue("UserEmailTemplate", _userEmailTemplate, value)
        End Set
    End Property

    ''' <summary>
    ''' Set once for each new object in AfterConstruction; assigning another Guid through this
    ''' setter replaces the identifier stored for the user.
    ''' </summary>
    Dim _iCalID As Global.System.Guid
    Public Property iCalID() As Global.System.Guid
        Get
            Return _iCalID
        End Get
        Set(ByVal value As Global.System.Guid)
            SetPropertyValue("iCalID", _iCalID, value)
        End Set
    End Property

    ''' <summary>
    ''' Login, password and calendar id are stored as given with the default 100-character column,
    ''' and none is set in AfterConstruction, so all start as Nothing.
    ''' </summary>
    Dim _googleLogin As String
    Public Property GoogleLogin() As String
        Get
            Return _googleLogin
        End Get
        Set(ByVal value As String)
            SetPropertyValue("GoogleLogin", _googleLogin, value)
        End Set
    End Property

    Dim _googlePwd As String
    Public Property GooglePwd() As String
        Get
            Return _googlePwd
        End Get
        Set(ByVal value As String)
            SetPropertyValue("GooglePwd", _googlePwd, value)
        End Set
    End Property

    Dim _gCalId As String
    Public Property GCalId() As String
        Get
            Return _gCalId
        End Get
        Set(ByVal value As String)
            SetPropertyValue("GCalId", _gCalId, value)
        End Set
    End Property

    ''' <summary>
    ''' Neither sync time is written by this class; both start at DateTime.MinValue on a new object
    ''' until the caller records a sync.
    ''' </summary>
    Dim _lastGoogleSyncTime As Date
    Public Property LastGoogleSyncTime() As Date
        Get
            Return _lastGoogleSyncTime
        End Get
        Set(ByVal value As Date)
            SetPropertyValue("LastGoogleSyncTime", _lastGoogleSyncTime, value)
        End Set
    End Property

    Dim _lastGoogleEventTime As Date
    Public Property LastGoogleEventTime() As Date
        Get
            Return _lastGoogleEventTime
        End Get
        Set(ByVal value As Date)
            SetPropertyValue("LastGoogleEventTime", _lastGoogleEventTime, value)
        End Set
    End Property

    ''' <summary>
    ''' Starts False for new users through AfterConstruction; the flag is stored only, and nothing
    ''' in this class checks the related login fields when it is switched on.
    ''' </summary>
    Dim _googleSyncEnabled As Boolean
    Public Property GoogleSyncEnabled() As Boolean
        Get
            Return _googleSyncEnabled
        End Get
        Set(ByVal value As Boolean)
            SetPropertyValue("GoogleSyncEnabled", _googleSyncEnabled, value)
        End Set
    End Property

    ''' <summary>
    ''' GSyncDaysPrev and GSyncDaysFwd start at 0 on a new object, and no range is enforced here, so
    ''' a negative value is stored as given.
    ''' </summary>
    Dim _gSyncDaysPrev As Integer
    Public Property GSyncDaysPrev() As Integer
        Get
            Return _gSyncDaysPrev
        End Get
        Set(ByVal value As Integer)
            SetPropertyValue("GSyncDaysPrev", _gSyncDaysPrev, value)
        End Set
    End Property

    Dim _gSyncDaysFwd As Integer
    Public Property GSyncDaysFwd() As Integer
        Get
            Return _gSyncDaysFwd
        End Get
        Set(ByVal value As Integer)
            SetPropertyValue("GSyncDaysFwd", _gSyncDaysFwd, value)
        End Set
    End Property

    ''' <summary>
    ''' Defaults to False for new users through AfterConstruction; this class only stores the
    ''' choice.
    ''' </summary>
    Dim _isAllowSendEmailOnAppointmentChanges As Boolean
    Public Property IsAllowSendEmailOnAppointmentChanges() As Boolean
        Get
            Return _isAllowSendEmailOnAppointmentChanges
        End Get
        Set(ByVal value As Boolean)
            SetPropertyValue("IsAllowSendEmailOnAppointmentChanges", _isAllowSendEmailOnAppointmentChanges, value)
        End Set
    End Property


    ''' <summary>
    ''' NonPersistent keeps XPO from mapping a column for this property, so the value is computed on
    ''' every read and never saved or loaded.
    ''' </summary>
    <NonPersistent()>
    Public ReadOnly Property UserFirstLastName() As String
        Get
            ' Joins first and last name with one space: "Ann" and "Lee" give "Ann Lee". A Nothing
            ' or empty part still leaves the space, so "Ann" with an empty last name gives "Ann ",
            ' and a new record gives " ".
            Return String.Format("{0} {1}", UserFirstname, UserLastName)
        End Get
    End Property

    ''' <summary>
    ''' These three properties declare their backing field after the property, which VB allows; the
    ''' explicit Of Boolean or Of Integer picks the same SetPropertyValue overload the other setters
    ''' get by inference.
    ''' </summary>
    Public Property SendDailyTaskList() As Boolean
        Get
            Return _sendDailyTaskList
        End Get
        Set(ByVal value As Boolean)
            SetPropertyValue(Of Boolean)("SendDailyTaskList", _sendDailyTaskList, value)
        End Set
    End Property
    Dim _sendDailyTaskList As Boolean

    ''' <summary>
    ''' Not set in AfterConstruction, so a new user starts with online booking off and a default
    ''' duration of 0.
    ''' </summary>
    Public Property OnlineBookingEnabled() As Boolean
        Get
            Return _onlineBookingEnabled
        End Get
        Set(ByVal value As Boolean)
            SetPropertyValue(Of Boolean)("OnlineBookingEnabled", _onlineBookingEnabled, value)
        End Set
    End Property
    Dim _onlineBookingEnabled As Boolean

    ''' <summary>
    ''' The duration is a plain integer; this class fixes no unit and enforces no minimum, so 0 or
    ''' negative values are stored as given.
    ''' </summary>
    Public Property OnlineBookingDefaultDuration() As Integer
        Get
            Return _onlineBookingDefaultDuration
        End Get
        Set(ByVal value As Integer)
            SetPropertyValue(Of Integer)("OnlineBookingDefaultDuration", _onlineBookingDefaultDuration, value)
        End Set
    End Property
    Dim _onlineBookingDefaultDuration As Integer


    ''' <summary>
    ''' Holds the single FieldsClass instance handed out by Fields; it is created on first use
    ''' rather than when the class loads.
    ''' </summary>
    Shared _Fields As FieldsClass

    ''' <summary>
    ''' Shadows hides the Fields member inherited from the XPO base, so Users.Fields returns this
    ''' class's FieldsClass with its Users-specific operands. The first call builds the instance and
    ''' later calls return that same one.
    ''' </summary>
    Public Shared Shadows ReadOnly Property Fields() As FieldsClass
        Get
            ' ReferenceEquals tests for Nothing without going through any equality operator a type
            ' might define.
            If ReferenceEquals(_Fields, Nothing) Then
                _Fields = New FieldsClass()
            End If

            Return _Fields
        End Get
    End Property
    ''' <summary>
    ''' Supplies typed operands for Users properties, so query code can write
    ''' Users.Fields.UserEnabled = True and get a CriteriaOperator through DevExpress's operator
    ''' overloads instead of spelling property names in strings.
    ''' </summary>
    Public Class FieldsClass
        Inherits DevExpress.Xpo.PersistentBase.FieldsClass

        ''' <summary>
        ''' The constants are plain strings, and the compiler does not compare them with the
        ''' property declarations above; renaming a property needs the matching constant edited as
        ''' well, or criteria built from it will name a property that does not exist on Users.
        ''' </summary>
        Public Const UserIDFieldName As String = "UserID"
        Public Const UserTitleGUIDFieldName As String = "UserTitleGUID"
        Public Const UserFirstnameFieldName As String = "UserFirstname"
        Public Const UserLastNameFieldName As String = "UserLastName"
        Public Const LastLoggedOnFieldName As String = "LastLoggedOn"
        Public Const UsersTimestampFieldName As String = "UsersTimestamp"
        Public Const UserDateOfBirthFieldName As String = "UserDateOfBirth"
        Public Const UserDateCreatedFieldName As String = "UserDateCreated"
        Public Const UserPasswordFieldName As String = "UserPassword"
        Public Const DefaultA4PrinterFieldName As String = "DefaultA4Printer"
        Public Const DefaultLabelPrinterFieldName As String = "DefaultLabelPrinter"
        Public Const UserEmailAddressFieldName As String = "UserEmailAddress"
        Public Const MustChangePasswordAtLoginFieldName As String = "MustChangePasswordAtLogin"
        Public Const RoleIDFieldName As String = "RoleID"
        Public Const PractitionerQualifications1FieldName As String = "PractitionerQualifications1"
        Public Const PractitionerQualifications2FieldName As String = "PractitionerQualifications2"
        Public Const UserEnabledFieldName As String = "UserEnabled"
        Public Const UserABNFieldName As String = "UserABN"
        Public Const UserBankBSBFieldName As String = "UserBankBSB"
        Public Const UserBankBranchFieldName As String = "UserBankBranch"
        Public Const UserBankAccountNumberFieldName As String = "UserBankAccountNumber"
        Public Const UserBankAccountNameFieldName As String = "UserBankAccountName"
        Public Const UserUseBusinessBankingDetailsFieldName As String = "UserUseBusinessBankingDetails"
        Public Const UserUseBusinessABNFieldName As String = "UserUseBusinessABN"
        Public Const UserArgusEmailAddressFieldName As String = "UserArgusEmailAddress"
        Public Const UserReferralNetAccountFieldName As String = "UserReferralNetAccount"
        Public Const WindowsUserLogonFieldName As String = "WindowsUserLogon"
        Public Const UserReferralNetAccountPasswordFieldName As String = "UserReferralNetAccountPassword"
        Public Const UserMedicalObjectsIDFieldName As String = "UserMedicalObjectsID"
        Public Const UserArgusPasswordFieldName As String = "UserArgusPassword"
        Public Const UserSMSTemplateFieldName As String = "UserSMSTemplate"
        Public Const UserEmailTemplateFieldName As String = "UserEmailTemplate"
        Public Const iCalIDFieldName As String = "iCalID"
        Public Const GoogleLoginFieldName As String = "GoogleLogin"
        Public Const GooglePwdFieldName As String = "GooglePwd"
        Public Const GCalIdFieldName As String = "GCalId"
        Public Const LastGoogleSyncTimeFieldName As String = "LastGoogleSyncTime"
        Public Const LastGoogleEventTimeFieldName As String = "LastGoogleEventTime"
        Public Const GoogleSyncEnabledFieldName As String = "GoogleSyncEnabled"
        Public Const GSyncDaysPrevFieldName As String = "GSyncDaysPrev"
        Public Const GSyncDaysFwdFieldName As String = "GSyncDaysFwd"
        Public Const IsAllowSendEmailOnAppointmentChangesFieldName As String = "IsAllowSendEmailOnAppointmentChanges"
        Public Const UserFirstLastNameFieldName As String = "UserFirstLastName"
        Public Const SendDailyTaskListFieldName As String = "SendDailyTaskList"
        Public Const OnlineBookingEnabledFieldName As String = "OnlineBookingEnabled"
        Public Const OnlineBookingDefaultDurationFieldName As String = "OnlineBookingDefaultDuration"
        Public Const UnEncryptedPWFieldName As String = "UnEncryptedPW"
        Public Const UnEncryptedGooglePWFieldName As String = "UnEncryptedGooglePW"

        ''' <summary>
        ''' Root instance: GetNestedName returns each field name unchanged, so UserID here yields
        ''' the operand "UserID".
        ''' </summary>
        Public Sub New()
        End Sub

        ''' <summary>
        ''' Prefixed instance: with propertyName "Owner", GetNestedName joins the prefix and the
        ''' field name, so UserID yields "Owner.UserID". This lets another class's criteria reach
        ''' Users properties through a reference property.
        ''' </summary>
        Public Sub New(ByVal propertyName As String)
            MyBase.New(propertyName)
        End Sub


        ''' <summary>
        ''' Each getter builds a new OperandProperty on every read, so operands taken from the
        ''' shared instance can be combined into criteria without sharing state.
        ''' </summary>
        Public ReadOnly Property UserID() As DevExpress.Data.Filtering.OperandProperty
            Get
                Return New DevExpress.Data.Filtering.OperandProperty(MyBase.GetNestedName(UserIDFieldName))
            End Get
        End Property
        Public ReadOnly Property UserTitleGUID() As DevExpress.Data.Filtering.OperandProperty
            Get
                Return New DevExpress.Data.Filtering.OperandProperty(MyBase.GetNestedName(UserTitleGUIDFieldName))
            End Get
        End Property
        Public ReadOnly Property UserFirstname() As DevExpress.Data.Filtering.OperandProperty
            Get
                Return New DevExpress.Data.Filtering.OperandProperty(MyBase.GetNestedName(UserFirstnameFieldName))
            End Get
        End Property
        Public ReadOnly Property UserLastName() As DevExpress.Data.Filtering.OperandProperty
            Get
                Return New DevExpress.Data.Filtering.OperandProperty(MyBase.GetNestedName(UserLastNameFieldName))
            End Get
        End Property
        Public ReadOnly Property LastLoggedOn() As DevExpress.Data.Filtering.OperandProperty
            Get
                Return New DevExpress.Data.Filtering.OperandProperty(MyBase.GetNestedName(LastLoggedOnFieldName))
            End Get
        End Property
        Public ReadOnly Property UsersTimestamp() As DevExpress.Data.Filtering.OperandProperty
            Get
                Return New DevExpress.Data.Filtering.OperandProperty(MyBase.GetNestedName(UsersTimestampFieldName))
            End Get
        End Property
        Public ReadOnly Property UserDateOfBirth() As DevExpress.Data.Filtering.OperandProperty
            Get
                Return New DevExpress.Data.Filtering.OperandProperty(MyBase.GetNestedName(UserDateOfBirthFieldName))
            End Get
        End Property
        Public ReadOnly Property UserDateCreated() As DevExpress.Data.Filtering.OperandProperty
            Get
                Return New DevExpress.Data.Filtering.OperandProperty(MyBase.GetNestedName(UserDateCreatedFieldName))
            End Get
        End Property
        Public ReadOnly Property UserPassword() As DevExpress.Data.Filtering.OperandProperty
            Get
                Return New DevExpress.Data.Filtering.OperandProperty(MyBase.GetNestedName(UserPasswordFieldName))
            End Get
        End Property
        Public ReadOnly Property DefaultA4Printer() As DevExpress.Data.Filtering.OperandProperty
            Get
                Return New DevExpress.Data.Filtering.OperandProperty(MyBase.GetNestedName(DefaultA4PrinterFieldName))
            End Get
        End Property
        Public ReadOnly Property DefaultLabelPrinter() As DevExpress.Data.Filtering.OperandProperty
            Get
                Return New DevExpress.Data.Filtering.OperandProperty(MyBase.GetNestedName(DefaultLabelPrinterFieldName))
            End Get
        End Property
        Public ReadOnly Property UserEmailAddress() As DevExpress.Data.Filtering.OperandProperty
            Get
                Return New DevExpress.Data.Filtering.OperandProperty(MyBase.GetNestedName(UserEmailAddressFieldName))
            End Get
        End Property
        Public ReadOnly Property MustChangePasswordAtLogin() As DevExpress.Data.Filtering.OperandProperty
            Get
                Return New DevExpress.Data.Filtering.OperandProperty(MyBase.GetNestedName(MustChangePasswordAtLoginFieldName))
            End Get
        End Property
        Public ReadOnly Property RoleID() As DevExpress.Data.Filtering.OperandProperty
            Get
                Return New DevExpress.Data.Filtering.OperandProperty(MyBase.GetNestedName(RoleIDFieldName))
            End Get
        End Property
        Public ReadOnly Property PractitionerQualifications1() As DevExpress.Data.Filtering.OperandProperty
            Get
                Return New DevExpress.Data.Filtering.OperandProperty(MyBase.GetNestedName(PractitionerQualifications1FieldName))
            End Get
        End Property
        Public ReadOnly Property PractitionerQualifications2() As DevExpress.Data.Filtering.OperandProperty
            Get
                Return New DevExpress.Data.Filtering.OperandProperty(MyBase.GetNestedName(PractitionerQualifications2FieldName))
            End Get
        End Property
        Public ReadOnly Property UserEnabled() As DevExpress.Data.Filtering.OperandProperty
            Get
                Return New DevExpress.Data.Filtering.OperandProperty(MyBase.GetNestedName(UserEnabledFieldName))
            End Get
        End Property
        Public ReadOnly Property UserABN() As DevExpress.Data.Filtering.OperandProperty
            Get
                Return New DevExpress.Data.Filtering.OperandProperty(MyBase.GetNestedName(UserABNFieldName))
            End Get
        End Property
        Public ReadOnly Property UserBankBSB() As DevExpress.Data.Filtering.OperandProperty
            Get
                Return New DevExpress.Data.Filtering.OperandProperty(MyBase.GetNestedName(UserBankBSBFieldName))
            End Get
        End Property
        Public ReadOnly Property UserBankBranch() As DevExpress.Data.Filtering.OperandProperty
            Get
                Return New DevExpress.Data.Filtering.OperandProperty(MyBase.GetNestedName(UserBankBranchFieldName))
            End Get
        End Property
        Public ReadOnly Property UserBankAccountNumber() As DevExpress.Data.Filtering.OperandProperty
            Get
                Return New DevExpress.Data.Filtering.OperandProperty(MyBase.GetNestedName(UserBankAccountNumberFieldName))
            End Get
        End Property
        Public ReadOnly Property UserBankAccountName() As DevExpress.Data.Filtering.OperandProperty
            Get
                Return New DevExpress.Data.Filtering.OperandProperty(MyBase.GetNestedName(UserBankAccountNameFieldName))
            End Get
        End Property
        Public ReadOnly Property UserUseBusinessBankingDetails() As DevExpress.Data.Filtering.OperandProperty
            Get
                Return New DevExpress.Data.Filtering.OperandProperty(MyBase.GetNestedName(UserUseBusinessBankingDetailsFieldName))
            End Get
        End Property
        Public ReadOnly Property UserUseBusinessABN() As DevExpress.Data.Filtering.OperandProperty
            Get
                Return New DevExpress.Data.Filtering.OperandProperty(MyBase.GetNestedName(UserUseBusinessABNFieldName))
            End Get
        End Property
        Public ReadOnly Property UserArgusEmailAddress() As DevExpress.Data.Filtering.OperandProperty
            Get
                Return New DevExpress.Data.Filtering.OperandProperty(MyBase.GetNestedName(UserArgusEmailAddressFieldName))
            End Get
        End Property
        Public ReadOnly Property UserReferralNetAccount() As DevExpress.Data.Filtering.OperandProperty
            Get
                Return New DevExpress.Data.Filtering.OperandProperty(MyBase.GetNestedName(UserReferralNetAccountFieldName))
            End Get
        End Property
        Public ReadOnly Property WindowsUserLogon() As DevExpress.Data.Filtering.OperandProperty
            Get
                Return New DevExpress.Data.Filtering.OperandProperty(MyBase.GetNestedName(WindowsUserLogonFieldName))
            End Get
        End Property
        Public ReadOnly Property UserReferralNetAccountPassword() As DevExpress.Data.Filtering.OperandProperty
            Get
                Return New DevExpress.Data.Filtering.OperandProperty(MyBase.GetNestedName(UserReferralNetAccountPasswordFieldName))
            End Get
        End Property
        Public ReadOnly Property UserMedicalObjectsID() As DevExpress.Data.Filtering.OperandProperty
            Get
                Return New DevExpress.Data.Filtering.OperandProperty(MyBase.GetNestedName(UserMedicalObjectsIDFieldName))
            End Get
        End Property
        Public ReadOnly Property UserArgusPassword() As DevExpress.Data.Filtering.OperandProperty
            Get
                Return New DevExpress.Data.Filtering.OperandProperty(MyBase.GetNestedName(UserArgusPasswordFieldName))
            End Get
        End Property
        ''' <summary>
        ''' Uses a string literal rather than a constant, and the member name differs from the
        ''' property it points at: reading UserHealthCareProviderID yields the operand
        ''' "UserHealthProviderID".
        ''' </summary>
        Public ReadOnly Property UserHealthCareProviderID() As DevExpress.Data.Filtering.OperandProperty
            Get
                Return New DevExpress.Data.Filtering.OperandProperty(MyBase.GetNestedName("UserHealthProviderID"))
            End Get
        End Property
        Public ReadOnly Property UserSMSTemplate() As DevExpress.Data.Filtering.OperandProperty
            Get
                Return New DevExpress.Data.Filtering.OperandProperty(MyBase.GetNestedName(UserSMSTemplateFieldName))
            End Get
        End Property
        Public ReadOnly Property UserEmailTemplate() As DevExpress.Data.Filtering.OperandProperty
            Get
                Return New DevExpress.Data.Filtering.OperandProperty(MyBase.GetNestedName(UserEmailTemplateFieldName))
            End Get
        End Property
        Public ReadOnly Property iCalID() As DevExpress.Data.Filtering.OperandProperty
            Get
                Return New DevExpress.Data.Filtering.OperandProperty(MyBase.GetNestedName(iCalIDFieldName))
            End Get
        End Property
        Public ReadOnly Property GoogleLogin() As DevExpress.Data.Filtering.OperandProperty
            Get
                Return New DevExpress.Data.Filtering.OperandProperty(MyBase.GetNestedName(GoogleLoginFieldName))
            End Get
        End Property
        Public ReadOnly Property GooglePwd() As DevExpress.Data.Filtering.OperandProperty
            Get
                Return New DevExpress.Data.Filtering.OperandProperty(MyBase.GetNestedName(GooglePwdFieldName))
            End Get
        End Property
        Public ReadOnly Property GCalId() As DevExpress.Data.Filtering.OperandProperty
            Get
                Return New DevExpress.Data.Filtering.OperandProperty(MyBase.GetNestedName(GCalIdFieldName))
            End Get
        End Property
        Public ReadOnly Property LastGoogleSyncTime() As DevExpress.Data.Filtering.OperandProperty
            Get
                Return New DevExpress.Data.Filtering.OperandProperty(MyBase.GetNestedName(LastGoogleSyncTimeFieldName))
            End Get
        End Property
        Public ReadOnly Property LastGoogleEventTime() As DevExpress.Data.Filtering.OperandProperty
            Get
                Return New DevExpress.Data.Filtering.OperandProperty(MyBase.GetNestedName(LastGoogleEventTimeFieldName))
            End Get
        End Property
        Public ReadOnly Property GoogleSyncEnabled() As DevExpress.Data.Filtering.OperandProperty
            Get
                Return New DevExpress.Data.Filtering.OperandProperty(MyBase.GetNestedName(GoogleSyncEnabledFieldName))
            End Get
        End Property
        Public ReadOnly Property GSyncDaysPrev() As DevExpress.Data.Filtering.OperandProperty
            Get
                Return New DevExpress.Data.Filtering.OperandProperty(MyBase.GetNestedName(GSyncDaysPrevFieldName))
            End Get
        End Property
        Public ReadOnly Property GSyncDaysFwd() As DevExpress.Data.Filtering.OperandProperty
            Get
                Return New DevExpress.Data.Filtering.OperandProperty(MyBase.GetNestedName(GSyncDaysFwdFieldName))
            End Get
        End Property
        Public ReadOnly Property IsAllowSendEmailOnAppointmentChanges() As DevExpress.Data.Filtering.OperandProperty
            Get
                Return New DevExpress.Data.Filtering.OperandProperty(MyBase.GetNestedName(IsAllowSendEmailOnAppointmentChangesFieldName))
            End Get
        End Property
        ''' <summary>
        ''' The operand names the computed UserFirstLastName property, which has no column behind it
        ''' because of its NonPersistent attribute.
        ''' </summary>
        Public ReadOnly Property UserFirstLastName() As DevExpress.Data.Filtering.OperandProperty
            Get
                Return New DevExpress.Data.Filtering.OperandProperty(MyBase.GetNestedName(UserFirstLastNameFieldName))
            End Get
        End Property
        Public ReadOnly Property SendDailyTaskList() As DevExpress.Data.Filtering.OperandProperty
            Get
                Return New DevExpress.Data.Filtering.OperandProperty(MyBase.GetNestedName(SendDailyTaskListFieldName))
            End Get
        End Property
        Public ReadOnly Property OnlineBookingEnabled() As DevExpress.Data.Filtering.OperandProperty
            Get
                Return New DevExpress.Data.Filtering.OperandProperty(MyBase.GetNestedName(OnlineBookingEnabledFieldName))
            End Get
        End Property
        Public ReadOnly Property OnlineBookingDefaultDuration() As DevExpress.Data.Filtering.OperandProperty
            Get
                Return New DevExpress.Data.Filtering.OperandProperty(MyBase.GetNestedName(OnlineBookingDefaultDurationFieldName))
            End Get
        End Property
        ''' <summary>
        ''' Like every other member, this only wraps its constant in an OperandProperty; the name is
        ''' passed through GetNestedName and is not checked against the properties declared in
        ''' Users.
        ''' </summary>
        Public ReadOnly Property UnEncryptedPW() As DevExpress.Data.Filtering.OperandProperty
            Get
                Return New DevExpress.Data.Filtering.OperandProperty(MyBase.GetNestedName(UnEncryptedPWFieldName))
            End Get
        End Property
        Public ReadOnly Property UnEncryptedGooglePW() As DevExpress.Data.Filtering.OperandProperty
            Get
                Return New DevExpress.Data.Filtering.OperandProperty(MyBase.GetNestedName(UnEncryptedGooglePWFieldName))
            End Get
        End Property
    End Class
End Class
