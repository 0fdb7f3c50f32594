' Rebuilds an MPSettings component from a SerializationInfo bag, using the constructor signature
' that the runtime's ISerializable pattern calls when a serialized settings object is read back.
' Each setting is looked up by its own string key and converted to the property's type, so the
' keys must match those written when the object was serialized. Lookups are by name, so the order
' of the assignments does not matter. A key absent from the bag makes SerializationInfo throw,
' which stops the whole restore.
Imports System.ComponentModel
Imports System.Runtime.Serialization
Imports System.Security.Permissions
Imports System.Xml.Serialization
Imports DevExpress.XtraEditors


Namespace GarnoTor

Partial Public Class MPSettings
    Inherits Component
    Implements System.Runtime.Serialization.ISerializable

#Region "Declarations"


#End Region

#Region "Properties"

    ''' <summary>
    ''' The Description text is metadata only; it is what a PropertyGrid shows for the property and
    ''' has no effect on how the value is stored or restored.
    ''' </summary>
    <Description("Business ABN.")>
    Public Property ABN As String
    <Description("Allow multiple Appointments or overlapping Appointments to be added to a calendar.")>
    Public Property AllowConflictingAppointments As Boolean
    <Description("Allow a Confirmation Dialog Window to be shown whenever an appointment is changed from the Appointment Book View.")>
    Public Property AllowClientSearchResultInTwoRows As Boolean
    <Description("Allows results in the nClient Search window to be displayed in 2 rows. This prevents some columns from being hidden at the right-most area of the results view.")>
    Public Property AllowAppointmentChangeConfirmation As Boolean
    <Description("Allow Appointments to be added or edited that occured prior to the current date and time.")>
    Public Property AllowPostDatedAppointments As Boolean
    <Description("All Users of this computer can use Bp Allied")>
    Public Property AllUsers As Boolean
    ''' <summary>
    ''' Kept as a plain Integer with no range check here; its value comes back from the
    ''' "AppointmentDefaultDuration" key through GetInt32 in the constructor below.
    ''' </summary>
    <Description("Default duration for newly created appointments. This is used if no Duration has been specified in Products and Services.")>
    Public Property AppointmentDefaultDuration As Integer

#End Region

    ''' <summary>
    ''' Called by the formatter rather than by application code; info holds the name/value pairs
    ''' saved for one MPSettings instance. Every read below is mandatory, with no fallback default,
    ''' so any missing key raises a SerializationException and the caller never receives a partly
    ''' filled instance.
    ''' </summary>
    Public Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal ctxt As System.Runtime.Serialization.StreamingContext)

        ' The With block lets every read below reach info's methods through the leading dot.
        With info

            ' GetString converts the stored entry to String, so this setting is kept as free text
            ' and no particular format is enforced on load.
            ABN = .GetString("ABN")

            ' Typed getters such as GetBoolean pass the entry through the info's converter, so a
            ' stored value of another type is converted where possible and throws where it cannot
            ' be.
            AllowConflictingAppointments = .GetBoolean("AllowConflictingAppointments")

            AllowClientSearchResultInTwoRows = .GetBoolean("AllowClientSearchResultInTwoRows")

            AllowAppointmentChangeConfirmation = .GetBoolean("AllowAppointmentChangeConfirmation")

            AllowPostDatedAppointments = .GetBoolean("AllowPostDatedAppointments")

            AllUsers = .GetBoolean("AllUsers")

            ' GetInt32 yields the number as saved, so 30 stays 30; no unit conversion happens
            ' here.
            AppointmentDefaultDuration = .GetInt32("AppointmentDefaultDuration")

            ' GetValue returns Object, and the assignment converts it to the property's type at
            ' run time, so a stored value that cannot become an Integer fails here rather than
            ' later, when the setting is used.
            ApptCheckFreq = .GetValue("ApptCheckFreq", GetType(Integer))

            ArgusActive = .GetBoolean("ArgusActive")

            ArgusDatabaseComputerName = .GetString("ArgusDatabaseComputerName")

            ArgusDatabaseLocation = .GetString("ArgusDatabaseLocation")

            ArgusPassword = .GetString("ArgusPassword")

            CalendarTimespanDefault = .GetInt32("CalendarTimespanDefault")

            ' Colors have no typed getter, so GetValue with the Color type is used and the
            ' structure comes back as the formatter saved it.
            CancelledAppointmentColor = .GetValue("CancelledAppointmentColor", GetType(Drawing.Color))

            CheckForUpdatesOnStartup = .GetBoolean("CheckForUpdatesOnStartup")

            ClientNameLastFirst = .GetBoolean("ClientNameLastFirst")

            ClientNotesDateTimeInsertion = .GetString("ClientNotesDateTimeInsertion")

            ComputerSyncs = .GetBoolean("ComputerSyncs")

            CountryCode = .GetInt32("CountryCode")

            DailyDocSync = .GetString("DailyDocSync")

            DailyDocSyncTime = .GetString("DailyDocSyncTime")

            DatabaseBackupLocation = .GetString("DatabaseBackupLocation")

            DefaultBodyChart = .GetString("DefaultBodyChart")

            DefaultFileSaveLocation = .GetString("DefaultFileSaveLocation")

            DefaultDateFormat = .GetString("DefaultDateFormat")

            DictionaryLocation = .GetString("DictionaryLocation")

            DisplayInvoiceWatermark = .GetBoolean("DisplayInvoiceWatermark")

            DisplayWorkHoursOnly = .GetBoolean("DisplayWorkHoursOnly")

            Domain = .GetString("Domain")

            DoNotPromptOnShutdown = .GetBoolean("DoNotPromptOnShutdown")

            EnableScannerLogging = .GetBoolean("EnableScannerLogging")

            FileUploadOnly = .GetBoolean("FileUploadOnly")

            ' Read as Double, so a rate such as 0.1 keeps its fraction instead of being forced
            ' into a whole number.
            GSTRate = .GetDouble("GSTRate")

            IncludeEmailInErrorReports = .GetBoolean("IncludeEmailInErrorReports")

            IncludeInactiveClientsInClientList = .GetBoolean("IncludeInactiveClientsInClientList")

            IncludeOtherInTopN = .GetBoolean("IncludeOtherInTopN")

            InstallLocation = .GetString("InstallLocation")

            InvoiceFile = .GetString("InvoiceFile")

            InvoicesUseClientID = .GetBoolean("InvoicesUseClientID")

            InvoiceTemplateLocation = .GetString("InvoiceTemplateLocation")

            IsNetworkServer = .GetBoolean("IsNetworkServer")

            ' The last backup moment is restored as a string, not a DateTime, so its format is
            ' whatever text was saved.
            LastBackupDateTime = .GetString("LastBackupDateTime")

            ' Several string settings, this one included, are fetched with GetValue and the String
            ' type instead of GetString; both look up the same key, and here the Object result is
            ' converted on assignment.
            LocalDBName = .GetValue("LocalDBName", GetType(String))

            LocalDBPassword = .GetString("LocalDBPassword")

            LocalDBUsername = .GetString("LocalDBUsername")

            LocalDocumentFolder = .GetValue("LocalDocumentFolder", GetType(String))

            LocalSQLServer = .GetValue("LocalSQLServer", GetType(String))

            MedicalObjectsActive = .GetBoolean("MedicalObjectsActive")

            MedicalObjectsDropFolder = .GetString("MedicalObjectsDropFolder")

            MYOBExportDateFormat = .GetString("MYOBExportDateFormat")

            myPracticeWebPassword = .GetString("myPracticeWebPassword")

            myPracticeWebUsername = .GetString("myPracticeWebUsername")

            NetworkDBName = .GetString("NetworkDBName")

            NetworkDBPassword = .GetString("NetworkDBPassword")

            NetworkDBUsername = .GetString("NetworkDBUsername")

            NetworkSQLServer = .GetValue("NetworkSQLServer", GetType(String))

            NotificationSound = .GetString("NotificationSound")

            OutlookCalendarPath = .GetString("OutlookCalendarPath")

            ' The sync day counts are restored as strings, so any code that needs them as numbers
            ' must parse them itself.
            OutlookSyncDaysBefore = .GetString("OutlookSyncDaysBefore")

            OutlookSyncDaysAfter = .GetString("OutlookSyncDaysAfter")

            PaymentAutoGenerate = .GetBoolean("PaymentAutoGenerate")

            AutoClose3rdPartyInvoices = .GetBoolean("AutoClose3rdPartyInvoices")

            PaymentReceiptPaperOrientationLandscape = .GetBoolean("PaymentReceiptPaperOrientationLandscape")

            PaymentReceiptPaperSize = .GetString("PaymentReceiptPaperSize")

            PaymentTemplate = .GetString("PaymentTemplate")

            PlayNotificationSound = .GetBoolean("PlayNotificationSound")

            PKICertificateEmail = .GetString("PKICertificateEmail")

            PracticeLogoFile = .GetString("PracticeLogoFile")

            PracticeName = .GetString("PracticeName")

            HolidayLocation = .GetString("HolidayLocation")

            HolidayFile = .GetString("HolidayFile")

            ' Although the name reads like an on/off switch, this value is restored with GetString
            ' rather than GetBoolean.
            ShowOutlookHolidaysInAppointmentBook = .GetString("ShowOutlookHolidaysInAppointmentBook")

            PracticeHPIO = .GetString("PracticeHPIO")

            PracticeType = .GetInt32("PracticeType")

            PreferredDocType = .GetString("PreferredDocType")

            PreferredExcelSaveType = .GetString("PreferredExcelSaveType")

            PsychDietCalculations = .GetBoolean("PsychDietCalculations")

            ReferralNetActive = .GetBoolean("ReferralNetActive")

            ReferralNetID = .GetString("ReferralNetID")

            ReferralNetOutgoingFolder = .GetString("ReferralNetOutgoingFolder")

            ReferralNetPassword = .GetString("ReferralNetPassword")

            RemoteDocumentPath = .GetString("RemoteDocumentPath")

            RunStartupWizard = .GetBoolean("RunStartupWizard")

            ScannerName = .GetString("ScannerName")

            SendErrorReport = .GetBoolean("SendErrorReport")

            ShowAllDayAppointmentsInTimeCells = .GetBoolean("ShowAllDayAppointmentsInTimeCells")

            ShowAppointmentBookOnStartup = .GetBoolean("ShowAppointmentBookOnStartup")

            ShowApptNotesInApptBook = .GetBoolean("ShowApptNotesInApptBook")

            ShowAvailablePractitionersOnly = .GetBoolean("ShowAvailablePractitionersOnly")

            ShowBodyChart = .GetBoolean("ShowBodyChart")

            ShowClientDetailsOnStartup = .GetBoolean("ShowClientDetailsOnStartup")

            ShowClientImages = .GetBoolean("ShowClientImages")

            ShowClientPhonesInApptBook = .GetBoolean("ShowClientPhonesInApptBook")

            ShowImagesInApptBook = .GetBoolean("ShowImagesInApptBook")

            ShowInvoiceItemIDInDropdowns = .GetBoolean("ShowInvoiceItemIDInDropdowns")

            ShowLegendInStatsCharts = .GetBoolean("ShowLegendInStatsCharts")

            ShowOutstandingBalance = .GetBoolean("ShowOutstandingBalance")

            ShowReferralCount = .GetBoolean("ShowReferralCount")

            ' ShowTopN comes back as an Int32 count exactly as saved; nothing here limits it to a
            ' positive value.
            ShowTopN = .GetInt32("ShowTopN")

            Skin = .GetString("Skin")

            SMSAUPassword = .GetString("SMSAUPassword")

            SMSAUUsername = .GetString("SMSAUUsername")

            SMSBalanceThreshold = .GetInt32("SMSBalanceThreshold")

            SMSGlobalReplies = .GetInt32("SMSGlobalReplies")

            SMSHeader = .GetString("SMSHeader")

            SMTPServer = .GetString("SMTPServer")

            SMTPTimeout = .GetInt32("SMTPTimeout")

            SMTPPort = .GetInt32("SMTPPort")

            SMTPUseSSL = .GetBoolean("SMTPUseSSL")

            SMTPUsername = .GetString("SMTPUsername")

            SMTPPassword = .GetString("SMTPPassword")

            SoloDB = .GetString("SoloDB")

            StatusIDDefault = .GetInt32("StatusIDDefault")

            SyncLog = .GetString("SyncLog")

            SyncP = .GetValue("SyncP", GetType(String))

            SyncU = .GetValue("SyncU", GetType(String))

            SyncTransport = .GetString("SyncTransport")

            TemplateLocation = .GetString("TemplateLocation")

            ThirdPartyInvoiceFile = .GetString("ThirdPartyInvoiceFile")

            TimeRulerScale = .GetInt32("TimeRulerScale")

            TimeRulerScaleShowMinutes = .GetInt32("TimeRulerScaleShowMinutes")

            UseConsultTypeColours = .GetBoolean("UseConsultTypeColours")

            UsePersonalClientLayout = .GetBoolean("UsePersonalClientLayout")

            UserCurrentLocation = .GetInt32("UserCurrentLocation")

            UserEmailAddress = .GetString("UserEmailAddress")

            UserFiles = .GetString("UserFiles")

            VerboseLogging = .GetBoolean("VerboseLogging")

            WatermarkText = .GetString("WatermarkText")

            WebServiceEndPoint = .GetValue("WebServiceEndPoint", GetType(String))

            ' The work-hours bounds are restored as whole DateTime values through GetValue, and
            ' nothing here checks that the end falls after the start.
            WorkHoursEnd = .GetValue("WorkHoursEnd", GetType(DateTime))

            WorkHoursStart = .GetValue("WorkHoursStart", GetType(DateTime))

            WorkWeekIncSaturday = .GetBoolean("WorkWeekIncSaturday")

            WorkWeekIncSunday = .GetBoolean("WorkWeekIncSunday")

            ' GetInt16 converts the entry to a 16-bit integer, so a stored number outside -32768
            ' to 32767 cannot be converted and throws.
            ClientSearchPreference = .GetInt16("ClientSearchPreference")

            HIServiceCertificateThumbprint = .GetString("HIServiceCertificateThumbprint")

            PCEHRServiceCertificateThumbprint = .GetString("PCEHRServiceCertificateThumbprint")

            MedicareCertificateLocation = .GetString("MedicareCertificateLocation")

            ' Like the other flags kept as text, HealthLinkActive is read with GetString, not
            ' GetBoolean.
            HealthLinkActive = .GetString("HealthLinkActive")

            MedicalObjectsNameSpaceID = .GetString("MedicalObjectsNameSpaceID")

            MedicalObjectsUniversalID = .GetString("MedicalObjectsUniversalID")

            CapricornServerAddress = .GetString("CapricornServerAddress")

            CapricornHTTPPort = .GetString("CapricornHTTPPort")

            ClaimingAPIVersion = .GetString("ClaimingAPIVersion")

            BodyChartFolder = .GetString("BodyChartFolder")

            SMSProvider = .GetString("SMSProvider")

            SMSCentralPassword = .GetString("SMSCentralPassword")

            SMSCentralUsername = .GetString("SMSCentralUsername")

            ReferralNetCertificateThumbprint = .GetString("ReferralNetCertificateThumbprint")

            DisableAllReplies = .GetBoolean("DisableAllReplies")

            ' The period is restored as a bare Int32 with no unit attached, so its meaning rests
            ' on whichever code reads the property.
            OnlineAppointmentSyncPeriod = .GetInt32("OnlineAppointmentSyncPeriod")

            OnlineBookingDatabase = .GetString("OnlineBookingDatabase")

            OnlineBookingPassword = .GetString("OnlineBookingPassword")

            OnlineBookingServer = .GetString("OnlineBookingServer")

            OnlineBookingUserName = .GetString("OnlineBookingUserName")

            OnlinePractitionerScheduleUpdate = .GetInt32("OnlinePractitionerScheduleUpdate")

            MessageMediaUsername = .GetString("MessageMediaUsername")

            ' This is the last read in the block. A key present in the saved data but not read
            ' here is simply ignored, while a key read here but missing from the saved data stops
            ' the restore.
            MessageMediaCheckReplies = .GetBoolean("MessageMediaCheckReplies")

        End With
    End Sub

End Class
End Namespace
