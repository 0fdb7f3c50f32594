' Holds the application's configuration as a single component object. Its private fields cover
' database connections, messaging, scheduling display, invoicing, claims and online-booking
' options, and each starts at its type's default (False, 0, Nothing, Color.Empty or Date.MinValue)
' until assigned. The type is marked serializable and implements ISerializable, so formatters call
' its custom serialization routine instead of copying these fields by reflection. The two
' constructors leave objects in different states: the parameterless one creates the designer
' container and keeps the class-wide debug flag as it is, while the Boolean one sets that flag and
' creates no container.
Imports System.ComponentModel
Imports System.Runtime.Serialization
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Controls

Namespace GarnoTor
<Serializable()> _
Partial Public Class MPSettings
    Inherits Component
    Implements ISerializable ' Provides a custom serialization scheme for our business classes.

#Region "Declarations"

    ''' <summary>
    ''' Shared, so there is one value for the whole process, not one per object. Building any
    ''' instance with the Boolean constructor changes it for every MPSettings already created. The
    ''' parameterless constructor leaves it unchanged, so it stays False until some Boolean
    ''' construction sets it.
    ''' </summary>
    Private Shared DebugMode As Boolean

    Private _ApptCheckFreq As Integer
    Private _ArgusActive As Boolean
    Private _ArgusDatabaseComputerName As String
    Private _ArgusDatabaseLocation As String
    Private _ArgusPassword As String

    Private _CalendarTimespanDefault As Integer
    ''' <summary>
    ''' Color is a structure, so an unassigned value is Color.Empty rather than black, and code that
    ''' reads it before it is set gets an empty colour.
    ''' </summary>
    Private _CancelledAppointmentColor As System.Drawing.Color
    Private _CheckForUpdatesOnStartup As Boolean
    Private _ClientNameLastFirst As Boolean
    Private _ClientNotesDateTimeInsertion As String
    Private _ComputerSyncs As Boolean
    Private _CountryCode As Integer
    Private _DailyDocSync As Boolean
    Private _DailyDocSyncTime As String
    Private _DatabaseBackupLocation As String
    Private _DefaultBodyChart As String
    Private _DefaultFileSaveLocation As String
    Private _DefaultDateFormat As String
    Private _DictionaryLocation As String
    Private _DisplayInvoiceWatermark As Boolean
    Private _DisplayWorkHoursOnly As Boolean
    Private _Domain As String
    Private _DoNotPromptOnShutdown As Boolean
    Private _EnableScannerLogging As Boolean
    Private _FileUploadOnly As Boolean
    ''' <summary>
    ''' Stored as Double, so rate arithmetic uses binary floating point, and decimal amounts
    ''' calculated from it may need rounding before display.
    ''' </summary>
    Private _GSTRate As Double
    Private _IncludeEmailInErrorReports As Boolean
    Private _IncludeInactiveClientsInClientList As Boolean
    Private _IncludeOtherInTopN As Boolean
    Private _InstallLocation As String
    Private _InvoiceFile As String
    Private _InvoicesUseClientID As Boolean
    Private _InvoiceTemplateLocation As String
    Private _IsNetworkServer As Boolean
    Private _LastBackupDateTime As String
    Private _LocalDBName As String
    Private _LocalDBPassword As String
    Private _LocalDBUsername As String
    Private _LocalDocumentFolder As String
    Private _LocalSQLServer As String

    Private _MedicalObjectsActive As Boolean
    Private _MedicalObjectsDropFolder As String
    Private _myPracticeWebUsername As String
    Private _myPracticeWebPassword As String
    Private _NetworkDBName As String
    Private _NetworkDBPassword As String
    Private _NetworkDBUsername As String
    Private _NetworkSQLServer As String
    Private _NotificationSound As String

    Private _OutlookCalendarPath As String
    Private _OutlookSyncDaysBefore As Integer
    Private _OutlookSyncDaysAfter As Integer

    Private _PaymentAutoGenerate As Boolean
    Private _AutoClose3rdPartyInvoices As Boolean
    Private _PaymentReceiptPaperOrientationLandscape As Boolean
    Private _PaymentReceiptPaperSize As String
    Private _PaymentTemplate As String
    Private _PKICertificateEmail As String
    Private _PlayNotificationSound As Boolean
    Private _PracticeLogoFile As String
    Private _PracticeName As String
    Private _HolidayLocation As String
    Private _HolidayFile As String
    Private _ShowOutlookHolidaysInAppointmentBook As Boolean
    Private _PracticeHPIO As String
    Private _PracticeType As Integer
    Private _PreferredDocType As String
    Private _PreferredExcelSaveType As String
    Private _PsychDietCalculations As Boolean

    Private _ReferralNetActive As Boolean
    Private _ReferralNetID As String
    Private _ReferralNetPassword As String
    Private _ReferralNetOutgoingFolder As String
    Private _RemoteDocumentPath As String
    Private _RunStartupWizard As Boolean

    Private _ScannerName As String
    Private _SendErrorReport As Boolean
    Private _ShowAllDayAppointmentsInTimeCells As Boolean
    Private _ShowAppointmentBookOnStartup As Boolean
    Private _ShowApptNotesInApptBook As Boolean
    Private _ShowAvailablePractitionersOnly As Boolean

    Private _ShowBodyChart As Boolean
    Private _ShowClientDetailsOnStartup As Boolean
    Private _ShowClientImages As Boolean
    Private _ShowClientPhonesInApptBook As Boolean
    Private _ShowImagesInApptBook As Boolean
    Private _ShowInvoiceItemIDInDropdowns As Boolean
    Private _ShowLegendInStatsCharts As Boolean
    Private _ShowOutstandingBalance As Boolean
    Private _ShowReferralCount As Boolean
    Private _ShowTopN As Integer
    Private _Skin As String

    Private _SMSAUPassword As String
    Private _SMSAUUsername As String
    Private _SMSBalanceThreshold As Integer
    Private _SMSGlobalReplies As Integer
    Private _SMSHeader As String
    Private _SMTPTimeout As Integer
    Private _SMTPPort As Integer
    Private _SMTPUseSSL As Boolean
    Private _SMTPUsername As String
    Private _SMTPPassword As String
    Private _SMTPServer As String
    Private _SoloDB As String

    Private _StatusIDDefault As Integer
    Private _SyncLog As String
    Private _SyncP As String
    Private _SyncU As String
    Private _SyncTransport As String

    Private _TemplateLocation As String
    Private _ThirdPartyInvoiceFile As String
    ''' <summary>
    ''' Kept as Decimal rather than Double, so fractional scale values such as 0.25 are held
    ''' exactly.
    ''' </summary>
    Private _TimeRulerScale As Decimal
    Private _TimeRulerScaleShowMinutes As Boolean
    Private _UseConsultTypeColours As Boolean
    Private _UsageStats As Boolean
    Private _UsePersonalClientLayout As Integer
    Private _UserCurrentLocation As Integer
    Private _UserEmailAddress As String
    Private _UserFiles As String

    Private _VerboseLogging As Boolean

    Private _WatermarkText As String
    Private _WebServiceEndPoint As String
    ''' <summary>
    ''' Both work-hour bounds are Date values that default to Date.MinValue, midnight on 1 January
    ''' of year 1, until they are assigned. Comparisons made before assignment therefore see equal
    ''' start and end times.
    ''' </summary>
    Private _WorkHoursEnd As Date
    Private _WorkHoursStart As Date
    Private _WorkWeekIncSunday As Boolean
    Private _WorkWeekIncSaturday As Boolean

    Private _ClientSearchPreference As Integer
    Private _MYOBExportDateFormat As String

    ''' <summary>
    ''' Boolean with a False default, so a new instance reports no credentials until this is set
    ''' explicitly.
    ''' </summary>
    Private _CredentialsSet As Boolean

    'CLAIMS
    Private _HIServiceCertificateThumbprint As String
    Private _PCEHRServiceCertificateThumbprint As String
    Private _MedicareCertificateLocation As String

    'HEALTHLINK
    Private _HealthLinkActive As Boolean
    Private _MedicalObjectsNameSpaceID As String
    Private _MedicalObjectsUniversalID As String

    'CAPRICORN
    Private _CapricornServerAddress As String
    ''' <summary>
    ''' The port is stored as a String, unlike the Integer SMTP port, so converting it to a number
    ''' and checking its range happens wherever it is used.
    ''' </summary>
    Private _CapricornHTTPPort As String
    Private _ClaimingAPIVersion As String

    'Body charts
    Private _BodyChartFolder As String

    'SMS Provider
    Private _SMSProvider As String
    Private _SMSCentralPassword As String
    Private _SMSCentralUsername As String

    Private _ReferralNetCertificateThumbprint As String

    '12/7/2019 Disable all SMSCentral SMS replies from any client number
    Private _DisableAllReplies As Boolean

    'Online Bookings - Appointment sync period (hours)
    Private _OnlineAppointmentSyncPeriod As Integer

    'Online  Bookings - Local database details
    Private _OnlineBookingDatabase As String
    Private _OnlineBookingPassword As String
    Private _OnlineBookingServer As String
    Private _OnlineBookingUserName As String

    'Online Bookings - Scheduled AU practitioner download period (hours)
    Private _OnlinePractitionerScheduleUpdate As Integer

    'SMS NZ properties

    'Required by the Component Designer
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container
    End Sub

#End Region

    ''' <summary>
    ''' Used by designers and ordinary construction. It calls InitializeComponent, so components
    ''' holds a live Container that child components can be added to and that is available for
    ''' disposal.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Does not call InitializeComponent, so components stays Nothing for objects built this way.
    ''' Any code that adds to or disposes the container must allow for that case.
    ''' </summary>
    Public Sub New(ByVal Debug As Boolean)
        MyBase.New()
        ' Because the flag is shared, the most recent Boolean construction sets it for the whole
        ' process. For example, New MPSettings(True) followed by New MPSettings(False) leaves
        ' DebugMode False for both objects.
        DebugMode = Debug
    End Sub

End Class
End Namespace
