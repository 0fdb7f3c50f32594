Imports System.ComponentModel

Namespace GarnoTor
Partial Public Class MPSettings
    Inherits Component
    Implements System.Runtime.Serialization.ISerializable

    ''' <summary>
    ''' SMTPUseSSL, like every property in this part of the class, is a plain pass-through. The
    ''' getter returns the backing field and the setter overwrites it, with no validation, no change
    ''' notification and no side effect. The Description text is System.ComponentModel metadata that
    ''' designers such as a PropertyGrid display; it does not apply or enforce the default it
    ''' mentions.
    ''' </summary>
    <Description("Use Secure Sockets Layer - Default = False.  Is required if sending out via Google.")>
    Public Property SMTPUseSSL As Boolean
        Get
            Return _SMTPUseSSL
        End Get
        Set(value As Boolean)
            _SMTPUseSSL = value
        End Set
    End Property

    ''' <summary>
    ''' The username is stored exactly as given, including Nothing or an empty string. The setter
    ''' does not check that a password is also set, so pairing the two is left to the code that
    ''' reads them.
    ''' </summary>
    <Description("Username to be used if the SMTP service requires authentication. Default = '' ")>
    Public Property SMTPUsername() As String
        Get
            Return _SMTPUsername
        End Get
        Set(value As String)
            _SMTPUsername = value
        End Set
    End Property

    ''' <summary>
    ''' The password is kept as the same plain string the caller supplied. Nothing is hashed,
    ''' trimmed or checked here, and the getter hands back that identical value.
    ''' </summary>
    <Description("Password to be used if the SMTP service requires authentication. Default = '' ")>
    Public Property SMTPPassword() As String
        Get
            Return _SMTPPassword
        End Get
        Set(value As String)
            _SMTPPassword = value
        End Set
    End Property

    ''' <summary>
    ''' Any string is accepted, including one that is not a valid host name. A bad value only shows
    ''' up when something tries to connect with it.
    ''' </summary>
    <Description("The SMTP server to be used to send reminders.")>
    Public Property SMTPServer() As String
        Get
            Return _SMTPServer
        End Get
        Set(value As String)
            _SMTPServer = value
        End Set
    End Property

    ''' <summary>
    ''' The path is not checked for existence or for a .sdf extension when it is set, so a wrong
    ''' path is stored silently.
    ''' </summary>
    <Description("The full path to the Solo Database (.sdf) file.")>
    Public Property SoloDB() As String
        Get
            Return _SoloDB
        End Get
        Set(value As String)
            _SoloDB = value
        End Set
    End Property

    ''' <summary>
    ''' Any Integer is accepted, including zero or negative values, with no check against the
    ''' statuses that actually exist.
    ''' </summary>
    <Description("Default Appointment Status for new Appointments.")>
    Public Property StatusIDDefault() As Integer
        Get
            Return _StatusIDDefault
        End Get
        Set(value As Integer)
            _StatusIDDefault = value
        End Set
    End Property

    ''' <summary>
    ''' The folder path is not created, checked or normalised at set time, and a trailing separator
    ''' is kept or omitted exactly as given.
    ''' </summary>
    <Description("Path the folder where the sync logs are stored")>
    Public Property SyncLog() As String
        Get
            Return _SyncLog
        End Get
        Set(value As String)
            _SyncLog = value
        End Set
    End Property

    ''' <summary>
    ''' SyncP and SyncU are stored independently. Nothing in either setter ties them to
    ''' SyncTransport, so they keep their values even when another transport is chosen.
    ''' </summary>
    <Description("MPLive Web Sync only - Network Password")>
    Public Property SyncP() As String
        Get
            Return _SyncP
        End Get
        Set(value As String)
            _SyncP = value
        End Set
    End Property

    <Description("MPLive Web Sync only - Network Username")>
    Public Property SyncU() As String
        Get
            Return _SyncU
        End Get
        Set(value As String)
            _SyncU = value
        End Set
    End Property

    ''' <summary>
    ''' The transport is a free-text String rather than an enumeration. For example, "LAN" and "lan"
    ''' are stored as different values, so how they compare is decided only by the code that reads
    ''' this property.
    ''' </summary>
    <Description("Sync via LAN (internally or Hamachi), or WEB (http or MelreLio Live")>
    Public Property SyncTransport() As String
        Get
            Return _SyncTransport
        End Get
        Set(value As String)
            _SyncTransport = value
        End Set
    End Property

    <Description("Folder where letter templates are kept.")>
    Public Property TemplateLocation() As String
        Get
            Return _TemplateLocation
        End Get
        Set(value As String)
            _TemplateLocation = value
        End Set
    End Property

    ''' <summary>
    ''' The full file path is stored as given, and the file's existence is not checked until some
    ''' reader opens it.
    ''' </summary>
    <Description("Invoice Template for Third Party billers - Full path to file.")>
    Public Property ThirdPartyInvoiceFile() As String
        Get
            Return _ThirdPartyInvoiceFile
        End Get
        Set(value As String)
            _ThirdPartyInvoiceFile = value
        End Set
    End Property

    ''' <summary>
    ''' Zero and negative values pass through unchanged. Any code that divides an hour by this scale
    ''' must therefore guard against zero itself.
    ''' </summary>
    <Description("The divisions between the hours on the Time Ruler")>
    Public Property TimeRulerScale() As Decimal
        Get
            Return _TimeRulerScale
        End Get
        Set(value As Decimal)
            _TimeRulerScale = value
        End Set
    End Property

    <Description("Show the minutes (numerals) in the Time Ruler")>
    Public Property TimeRulerScaleShowMinutes() As Boolean
        Get
            Return _TimeRulerScaleShowMinutes
        End Get
        Set(value As Boolean)
            _TimeRulerScaleShowMinutes = value
        End Set
    End Property

    <Description("Use the colours defined in Products and Services to highlight the different Consultation 'Types'")>
    Public Property UseConsultTypeColours() As Boolean
        Get
            Return _UseConsultTypeColours
        End Get
        Set(value As Boolean)
            _UseConsultTypeColours = value
        End Set
    End Property

    <Description("Anonymous Usage Stats collected")>
    Public Property UsageStats() As Boolean
        Get
            Return _UsageStats
        End Get
        Set(value As Boolean)
            _UsageStats = value
        End Set
    End Property

    ''' <summary>
    ''' The Description describes a choice between two layouts, but the type is Integer and any
    ''' number is accepted. The mapping from numbers to layouts lives entirely with the readers of
    ''' this value.
    ''' </summary>
    <Description("Use a personal layout (clientdetailslayout.xml) or the Practice layout stored in the Network Documents folder (PracticeClientDetailsLayout.xml) and cached in the Users folder (tmpPracticeLayout.xml)")>
    Public Property UsePersonalClientLayout() As Integer
        Get
            Return _UsePersonalClientLayout
        End Get
        Set(value As Integer)
            _UsePersonalClientLayout = value
        End Set
    End Property

    ''' <summary>
    ''' The location number is stored without a range check. A value of 0 or one with no matching
    ''' location is kept as is.
    ''' </summary>
    <Description("The number of the Location the User has selected on the Main screen - used when creating new appointments and in Secure Messaging to define the Location the message is being sent from, and also in Invoicing.")>
    Public Property UserCurrentLocation() As Integer
        Get
            Return _UserCurrentLocation
        End Get
        Set(value As Integer)
            _UserCurrentLocation = value
        End Set
    End Property

    ''' <summary>
    ''' The address is not checked for email syntax; any string, including an empty one, is stored.
    ''' </summary>
    <Description("The users email address - used if the option to send the users email address is on when sending error reports.")>
    Public Property UserEmailAddress() As String
        Get
            Return _UserEmailAddress
        End Get
        Set(value As String)
            _UserEmailAddress = value
        End Set
    End Property

    ''' <summary>
    ''' The path is stored as given. Whether the numbered user folders really exist under it is not
    ''' checked here.
    ''' </summary>
    <Description("The default location where the User Files are kept. This is usually the MelreLio folder in Public\Shared Documents and is where the numbered user folders are found.")>
    Public Property UserFiles() As String
        Get
            Return _UserFiles
        End Get
        Set(value As String)
            _UserFiles = value
        End Set
    End Property

    ''' <summary>
    ''' A plain flag with no effect of its own. Logging code has to read it each time to decide how
    ''' much to write.
    ''' </summary>
    <Description("Sync Process - Verbose Logging = True will emit a large qty of information.")>
    Public Property VerboseLogging() As Boolean
        Get
            Return _VerboseLogging
        End Get
        Set(value As Boolean)
            _VerboseLogging = value
        End Set
    End Property

    ''' <summary>
    ''' The getter returns the stored text whatever DisplayInvoiceWatermark holds. Skipping the
    ''' watermark is up to the invoice code, not this property.
    ''' </summary>
    <Description("The Invoice Watermark Text - ignored if DisplayInvoiceWatermark is False.")>
    Public Property WatermarkText() As String
        Get
            Return _WatermarkText
        End Get
        Set(value As String)
            _WatermarkText = value
        End Set
    End Property

    ''' <summary>
    ''' The endpoint is kept as a String, not parsed as a Uri, so a malformed address is accepted
    ''' and only fails when used.
    ''' </summary>
    <Description("Sync Process - WEB Transport - location of the Web Service.")>
    Public Property WebServiceEndPoint() As String
        Get
            Return _WebServiceEndPoint
        End Get
        Set(value As String)
            _WebServiceEndPoint = value
        End Set
    End Property

    ''' <summary>
    ''' The full Date value is stored, including its date part. The setter does not compare it with
    ''' WorkHoursStart, so an end of 08:00 with a start of 09:00 is kept unchanged.
    ''' </summary>
    <Description("Default work hours end - used when 'Display Work Hours Only' is selected in the Appointment Book")>
    Public Property WorkHoursEnd() As Date
        Get
            Return _WorkHoursEnd
        End Get
        Set(value As Date)
            _WorkHoursEnd = value
        End Set
    End Property

    ''' <summary>
    ''' Only the time of day appears to matter for a work-hours start, but the setter keeps whatever
    ''' date component the caller passes.
    ''' </summary>
    <Description("Default work hours start - used when 'Display Work Hours Only' is selected in the Appointment Book")>
    Public Property WorkHoursStart() As Date
        Get
            Return _WorkHoursStart
        End Get
        Set(value As Date)
            _WorkHoursStart = value
        End Set
    End Property

    ''' <summary>
    ''' WorkWeekIncSunday and WorkWeekIncSaturday are independent flags. Either, both or neither may
    ''' be True, and no combination is rejected.
    ''' </summary>
    <Description("When True, the Work Week View in the Appointment Book will include Sunday")>
    Public Property WorkWeekIncSunday() As Boolean
        Get
            Return _WorkWeekIncSunday
        End Get
        Set(value As Boolean)
            _WorkWeekIncSunday = value
        End Set
    End Property

    <Description("When True, the Work Week View in the Appointment Book will include Saturday")>
    Public Property WorkWeekIncSaturday() As Boolean
        Get
            Return _WorkWeekIncSaturday
        End Get
        Set(value As Boolean)
            _WorkWeekIncSaturday = value
        End Set
    End Property

    ''' <summary>
    ''' The Description lists three fields, yet the setter accepts any Integer. A value such as 5 is
    ''' stored, and the Client Search form must handle it.
    ''' </summary>
    <Description("The default column field to apply filter when searching for a client record in the Client Search form. (Last Name, First Name, Phone)")>
    Public Property ClientSearchPreference() As Integer
        Get
            Return _ClientSearchPreference
        End Get
        Set(value As Integer)
            _ClientSearchPreference = value
        End Set
    End Property

    ''' <summary>
    ''' The format pattern is stored as text and not tried against a date here. An invalid pattern
    ''' is only discovered when an export applies it.
    ''' </summary>
    <Description("The default format applied to dates in MYOB export files")>
    Public Property MYOBExportDateFormat() As String
        Get
            Return _MYOBExportDateFormat
        End Get
        Set(value As String)
            _MYOBExportDateFormat = value
        End Set
    End Property

    ''' <summary>
    ''' CredentialsSet is Private, so only code inside MPSettings can read or change it. It carries
    ''' no Description attribute because designers never show it.
    ''' </summary>
    Private Property CredentialsSet() As Boolean
        Get
            Return _CredentialsSet
        End Get
        Set(value As Boolean)
            _CredentialsSet = value
        End Set
    End Property

    ''' <summary>
    ''' The thumbprint is stored exactly as typed, with no normalisation of case, spaces or hidden
    ''' characters. Any lookup against the certificate store has to match this exact text.
    ''' </summary>
    <Description("The installed certificate thumbprint for the HI Service")>
    Public Property HIServiceCertificateThumbprint() As String
        Get
            Return _HIServiceCertificateThumbprint
        End Get
        Set(value As String)
            _HIServiceCertificateThumbprint = value
        End Set
    End Property

    ''' <summary>
    ''' Same pass-through behaviour as the HI Service thumbprint; the two values are not compared or
    ''' linked.
    ''' </summary>
    <Description("The installed certificate thumbprint for the PCEHR Service")>
    Public Property PCEHRServiceCertificateThumbprint() As String
        Get
            Return _PCEHRServiceCertificateThumbprint
        End Get
        Set(value As String)
            _PCEHRServiceCertificateThumbprint = value
        End Set
    End Property

    ''' <summary>
    ''' The Description calls this a certificate file, so it holds a location string rather than a
    ''' thumbprint. It is not checked for existence when set.
    ''' </summary>
    <Description("The installed certificate file for the claiming.com Medicare Online Service")>
    Public Property MedicareCertificateLocation() As String
        Get
            Return _MedicareCertificateLocation
        End Get
        Set(value As String)
            _MedicareCertificateLocation = value
        End Set
    End Property

    ''' <summary>
    ''' Setting this flag only records the choice. Enabling or disabling the integration is done by
    ''' whatever code reads it.
    ''' </summary>
    <Description("Health Link integration is active")>
    Public Property HealthLinkActive() As Boolean
        Get
            Return _HealthLinkActive
        End Get
        Set(value As Boolean)
            _HealthLinkActive = value
        End Set
    End Property

    ''' <summary>
    ''' MedicalObjectsNameSpaceID and MedicalObjectsUniversalID are plain strings set separately,
    ''' and neither setter checks the other.
    ''' </summary>
    <Description("MO NameSpaceID is found in the Capricorn Configuration Editor > Practice Identifiers")>
    Public Property MedicalObjectsNameSpaceID() As String
        Get
            Return _MedicalObjectsNameSpaceID
        End Get
        Set(value As String)
            _MedicalObjectsNameSpaceID = value
        End Set
    End Property

    <Description("MO UniversalID is found in the Capricorn Configuration Editor > Practice Identifiers")>
    Public Property MedicalObjectsUniversalID() As String
        Get
            Return _MedicalObjectsUniversalID
        End Get
        Set(value As String)
            _MedicalObjectsUniversalID = value
        End Set
    End Property

    ''' <summary>
    ''' Either a computer name or an IP address is accepted as free text, with no format or
    ''' reachability check.
    ''' </summary>
    <Description("This is the Computer Name or IP Address of the Computer running Medical Objects for the Practice")>
    Public Property CapricornServerAddress() As String
        Get
            Return _CapricornServerAddress
        End Get
        Set(value As String)
            _CapricornServerAddress = value
        End Set
    End Property

    ''' <summary>
    ''' The port is a String, not an Integer. "2511" is kept as text, and a non-numeric value such
    ''' as "abc" is accepted too, so conversion and range checks fall to the code building the HTTP
    ''' address.
    ''' </summary>
    <Description("This is the HTTP port that Capricorn is listening on. Default is 2511. It can be found in the Capricorn Window in the title bar eg SV:63 HTTP:2511 PS 11636")>
    Public Property CapricornHTTPPort() As String
        Get
            Return _CapricornHTTPPort
        End Get
        Set(value As String)
            _CapricornHTTPPort = value
        End Set
    End Property

    ''' <summary>
    ''' The Description mentions "dev" and "V1", but any string is stored. Case and spelling are not
    ''' enforced.
    ''' </summary>
    <Description("This is the version of the claiming.com.au API in use. dev for testing, V1 for a live system")>
    Public Property ClaimingAPIVersion() As String
        Get
            Return _ClaimingAPIVersion
        End Get
        Set(value As String)
            _ClaimingAPIVersion = value
        End Set
    End Property

    ''' <summary>
    ''' The folder path is stored as given and is not created or checked for existence.
    ''' </summary>
    <Description("This is the folder where Body Chart images are stored")>
    Public Property BodyChartFolder() As String
        Get
            Return _BodyChartFolder
        End Get
        Set(value As String)
            _BodyChartFolder = value
        End Set
    End Property

    ''' <summary>
    ''' The two provider names in the Description are not enforced; any string, including a
    ''' misspelling, is stored.
    ''' </summary>
    <Description("SMSCentral or SMSGlobal")>
    Public Property SMSProvider() As String
        Get
            Return _SMSProvider
        End Get
        Set(value As String)
            _SMSProvider = value
        End Set
    End Property

    ''' <summary>
    ''' SMSCentralPassword and SMSCentralUsername are kept as given and are independent of
    ''' SMSProvider. They remain set even when another provider is selected.
    ''' </summary>
    <Description("SMS Central Password")>
    Public Property SMSCentralPassword() As String
        Get
            Return _SMSCentralPassword
        End Get
        Set(value As String)
            _SMSCentralPassword = value
        End Set
    End Property

    <Description("SMS Central Username or Email address used to sign in")>
    Public Property SMSCentralUsername() As String
        Get
            Return _SMSCentralUsername
        End Get
        Set(value As String)
            _SMSCentralUsername = value
        End Set
    End Property

    ''' <summary>
    ''' Stored verbatim like the other thumbprints, with no lookup against installed certificates at
    ''' set time.
    ''' </summary>
    <Description("The installed certificate thumbprint for ReferralNet")>
    Public Property ReferralNetCertificateThumbprint() As String
        Get
            Return _ReferralNetCertificateThumbprint
        End Get
        Set(value As String)
            _ReferralNetCertificateThumbprint = value
        End Set
    End Property

    ''' <summary>
    ''' Only a stored flag. Applying it when messages are sent is left to the SMS code.
    ''' </summary>
    <Description("SMS Central - Disable all Replies prevents replies to MelreLio or to the Number provided in the Header")>
    Public Property DisableAllReplies() As Boolean
        Get
            Return _DisableAllReplies
        End Get
        Set(value As Boolean)
            _DisableAllReplies = value
        End Set
    End Property

    ''' <summary>
    ''' This property and the online booking properties below it have no Description attribute, so
    ''' designers show them without help text. The period is an Integer with no unit stated in the
    ''' code, and zero or negative values are accepted.
    ''' </summary>
    Public Property OnlineAppointmentSyncPeriod() As Integer
        Get
            Return _OnlineAppointmentSyncPeriod
        End Get
        Set(value As Integer)
            _OnlineAppointmentSyncPeriod = value
        End Set
    End Property

    ''' <summary>
    ''' The four online booking strings are set independently, and nothing ties them together.
    ''' Changing the server therefore leaves the stored database, username and password as they
    ''' were.
    ''' </summary>
    Public Property OnlineBookingDatabase() As String
        Get
            Return _OnlineBookingDatabase
        End Get
        Set(value As String)
            _OnlineBookingDatabase = value
        End Set
    End Property

    ''' <summary>
    ''' The booking password is held as the plain string supplied and returned unchanged by the
    ''' getter.
    ''' </summary>
    Public Property OnlineBookingPassword() As String
        Get
            Return _OnlineBookingPassword
        End Get
        Set(value As String)
            _OnlineBookingPassword = value
        End Set
    End Property

    Public Property OnlineBookingServer() As String
        Get
            Return _OnlineBookingServer
        End Get
        Set(value As String)
            _OnlineBookingServer = value
        End Set
    End Property

    Public Property OnlineBookingUserName() As String
        Get
            Return _OnlineBookingUserName
        End Get
        Set(value As String)
            _OnlineBookingUserName = value
        End Set
    End Property

    ''' <summary>
    ''' Any Integer is accepted, with no unit or range imposed here, so readers must decide how to
    ''' treat zero or negative values.
    ''' </summary>
    Public Property OnlinePractitionerScheduleUpdate() As Integer
        Get
            Return _OnlinePractitionerScheduleUpdate
        End Get
        Set(value As Integer)
            _OnlinePractitionerScheduleUpdate = value
        End Set
    End Property

End Class
End Namespace
