' Writes the application settings into a SerializationInfo as name/value pairs when the settings
' component is serialized, and exposes the daily document sync time as separate hour and minute
' integers. GetObjectData reads each property at the moment it is called, so the stored values are
' whatever the properties hold at that point. The two read-only properties at the end work out
' their values from the DailyDocSyncTime string each time they are read and hold no state of their
' own. Because of that they get no entries here; only the source string is written out.
Namespace GarnoTor
Partial Public Class MPSettings
    Inherits System.ComponentModel.Component
    Implements System.Runtime.Serialization.ISerializable

    ''' <summary>
    ''' These auto-implemented properties are declared in this part of the partial class, and
    ''' GetObjectData writes them at the end of its list under keys with the same names.
    ''' </summary>
    Public Property MessageMediaUsername As String
    Public Property MessageMediaCheckReplies As Boolean

    'Add value for the ABN (Needed for GST on fees) to MPSettings.
    'Add value for Auto Close Thirdparty invoices set.
    Public Overloads Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
        ' Each call stores one value under a string key that matches its property name exactly,
        ' including case. SerializationInfo retrieves values by name, so the order of these calls
        ' does not affect reading. Renaming a key means data written earlier has nothing stored
        ' under the new name. Adding the same key twice throws a SerializationException, so a new
        ' setting needs a key that is not already used in this list.
        info.AddValue("ABN", ABN)
        info.AddValue("AllowConflictingAppointments", AllowConflictingAppointments)
        info.AddValue("AllowClientSearchResultInTwoRows", AllowClientSearchResultInTwoRows)
        info.AddValue("AllowAppointmentChangeConfirmation", AllowAppointmentChangeConfirmation)
        info.AddValue("AllowPostDatedAppointments", AllowPostDatedAppointments)
        info.AddValue("AllUsers", AllUsers)
        info.AddValue("AppointmentDefaultDuration", AppointmentDefaultDuration)
        info.AddValue("ApptCheckFreq", ApptCheckFreq)
        info.AddValue("ArgusActive", ArgusActive)
        info.AddValue("ArgusDatabaseComputerName", ArgusDatabaseComputerName)
        info.AddValue("ArgusDatabaseLocation", ArgusDatabaseLocation)
        info.AddValue("ArgusPassword", ArgusPassword)
        info.AddValue("CalendarTimespanDefault", CalendarTimespanDefault)
        info.AddValue("CancelledAppointmentColor", CancelledAppointmentColor)
        info.AddValue("CheckForUpdatesOnStartup", CheckForUpdatesOnStartup)
        info.AddValue("ClientNameLastFirst", ClientNameLastFirst)
        info.AddValue("ClientNotesDateTimeInsertion", ClientNotesDateTimeInsertion)
        info.AddValue("ComputerSyncs", ComputerSyncs)
        info.AddValue("CountryCode", CountryCode)
        info.AddValue("DailyDocSync", DailyDocSync)
        ' Only the raw string is written. DailyDocSyncTimeHour and DailyDocSyncTimeMinute below
        ' are derived from it when read, so a saved value in a different format would only show up
        ' as a failure when those properties are read.
        info.AddValue("DailyDocSyncTime", DailyDocSyncTime)
        info.AddValue("DatabaseBackupLocation", DatabaseBackupLocation)
        info.AddValue("DefaultBodyChart", DefaultBodyChart)
        info.AddValue("DefaultFileSaveLocation", DefaultFileSaveLocation)
        info.AddValue("DefaultDateFormat", DefaultDateFormat)
        info.AddValue("DictionaryLocation", DictionaryLocation)
        info.AddValue("DisplayInvoiceWatermark", DisplayInvoiceWatermark)
        info.AddValue("DisplayWorkHoursOnly", DisplayWorkHoursOnly)
        info.AddValue("Domain", Domain)
        info.AddValue("DoNotPromptOnShutdown", DoNotPromptOnShutdown)
        info.AddValue("EnableScannerLogging", EnableScannerLogging)
        info.AddValue("FileUploadOnly", FileUploadOnly)
        info.AddValue("GSTRate", GSTRate)
        info.AddValue("IncludeEmailInErrorReports", IncludeEmailInErrorReports)
        info.AddValue("IncludeInactiveClientsInClientList", IncludeInactiveClientsInClientList)
        info.AddValue("IncludeOtherInTopN", IncludeOtherInTopN)
        info.AddValue("InstallLocation", InstallLocation)
        info.AddValue("InvoiceFile", InvoiceFile)
        info.AddValue("InvoicesUseClientID", InvoicesUseClientID)
        info.AddValue("InvoiceTemplateLocation", InvoiceTemplateLocation)
        info.AddValue("IsNetworkServer", IsNetworkServer)
        info.AddValue("LastBackupDateTime", LastBackupDateTime)
        info.AddValue("LocalDBName", LocalDBName)
        info.AddValue("LocalDBPassword", LocalDBPassword)
        info.AddValue("LocalDBUsername", LocalDBUsername)
        info.AddValue("LocalDocumentFolder", LocalDocumentFolder)
        info.AddValue("LocalSQLServer", LocalSQLServer)
        info.AddValue("MedicalObjectsActive", MedicalObjectsActive)
        info.AddValue("MedicalObjectsDropFolder", MedicalObjectsDropFolder)
        info.AddValue("MYOBExportDateFormat", MYOBExportDateFormat)
        ' This key keeps the lower-case leading letter of the property it mirrors. Changing its
        ' case gives a different key, because names are compared exactly.
        info.AddValue("myPracticeWebPassword", myPracticeWebPassword)
        info.AddValue("myPracticeWebUsername", myPracticeWebUsername)
        info.AddValue("NetworkDBName", NetworkDBName)
        info.AddValue("NetworkDBPassword", NetworkDBPassword)
        info.AddValue("NetworkDBUsername", NetworkDBUsername)
        info.AddValue("NetworkSQLServer", NetworkSQLServer)
        info.AddValue("NotificationSound", NotificationSound)
        info.AddValue("OutlookCalendarPath", OutlookCalendarPath)
        info.AddValue("OutlookSyncDaysAfter", OutlookSyncDaysAfter)
        info.AddValue("OutlookSyncDaysBefore", OutlookSyncDaysBefore)
        info.AddValue("PaymentAutoGenerate", PaymentAutoGenerate)
        ' This entry sits among the Payment keys rather than in name order. That does no harm,
        ' because lookup is by name.
        info.AddValue("AutoClose3rdPartyInvoices", AutoClose3rdPartyInvoices)
        info.AddValue("PaymentReceiptPaperOrientationLandscape", PaymentReceiptPaperOrientationLandscape)
        info.AddValue("PaymentReceiptPaperSize", PaymentReceiptPaperSize)
        info.AddValue("PaymentTemplate", PaymentTemplate)
        info.AddValue("PKICertificateEmail", PKICertificateEmail)
        info.AddValue("PlayNotificationSound", PlayNotificationSound)
        info.AddValue("PreferredDocType", PreferredDocType)
        info.AddValue("PreferredExcelSaveType", PreferredExcelSaveType)
        info.AddValue("PracticeLogoFile", PracticeLogoFile)
        info.AddValue("PracticeName", PracticeName)
        info.AddValue("HolidayLocation", HolidayLocation)
        info.AddValue("HolidayFile", HolidayFile)
        info.AddValue("ShowOutlookHolidaysInAppointmentBook", ShowOutlookHolidaysInAppointmentBook)
        info.AddValue("PracticeHPIO", PracticeHPIO)
        info.AddValue("PracticeType", PracticeType)
        info.AddValue("PsychDietCalculations", PsychDietCalculations)
        info.AddValue("ReferralNetActive", ReferralNetActive)
        info.AddValue("ReferralNetID", ReferralNetID)
        info.AddValue("ReferralNetOutgoingFolder", ReferralNetOutgoingFolder)
        info.AddValue("ReferralNetPassword", ReferralNetPassword)
        info.AddValue("RemoteDocumentPath", RemoteDocumentPath)
        info.AddValue("RunStartupWizard", RunStartupWizard)
        info.AddValue("ScannerName", ScannerName)
        info.AddValue("SendErrorReport", SendErrorReport)
        info.AddValue("ShowAllDayAppointmentsInTimeCells", ShowAllDayAppointmentsInTimeCells)
        info.AddValue("ShowAppointmentBookOnStartup", ShowAppointmentBookOnStartup)
        info.AddValue("ShowApptNotesInApptBook", ShowApptNotesInApptBook)
        info.AddValue("ShowBodyChart", ShowBodyChart)
        info.AddValue("ShowAvailablePractitionersOnly", ShowAvailablePractitionersOnly)
        info.AddValue("ShowClientDetailsOnStartup", ShowClientDetailsOnStartup)
        info.AddValue("ShowClientImages", ShowClientImages)
        info.AddValue("ShowClientPhonesInApptBook", ShowClientPhonesInApptBook)
        info.AddValue("ShowImagesInApptBook", ShowImagesInApptBook)
        info.AddValue("ShowInvoiceItemIDInDropdowns", ShowInvoiceItemIDInDropdowns)
        info.AddValue("ShowLegendInStatsCharts", ShowLegendInStatsCharts)
        info.AddValue("ShowOutstandingBalance", ShowOutstandingBalance)
        info.AddValue("ShowReferralCount", ShowReferralCount)
        info.AddValue("ShowTopN", ShowTopN)
        info.AddValue("Skin", Skin)
        info.AddValue("SMSAUPassword", SMSAUPassword)
        info.AddValue("SMSAUUsername", SMSAUUsername)
        info.AddValue("SMSBalanceThreshold", SMSBalanceThreshold)
        info.AddValue("SMSGlobalReplies", SMSGlobalReplies)
        info.AddValue("SMSHeader", SMSHeader)
        info.AddValue("SMTPTimeout", SMTPTimeout)
        info.AddValue("SMTPPort", SMTPPort)
        info.AddValue("SMTPUseSSL", SMTPUseSSL)
        info.AddValue("SMTPUsername", SMTPUsername)
        info.AddValue("SMTPPassword", SMTPPassword)
        info.AddValue("SMTPServer", SMTPServer)
        info.AddValue("SoloDB", SoloDB)
        info.AddValue("StatusIDDefault", StatusIDDefault)
        info.AddValue("SyncLog", SyncLog)
        info.AddValue("SyncP", SyncP)
        info.AddValue("SyncTransport", SyncTransport)
        info.AddValue("SyncU", SyncU)
        info.AddValue("TemplateLocation", TemplateLocation)
        info.AddValue("ThirdPartyInvoiceFile", ThirdPartyInvoiceFile)
        info.AddValue("TimeRulerScale", TimeRulerScale)
        info.AddValue("TimeRulerScaleShowMinutes", TimeRulerScaleShowMinutes)
        info.AddValue("UseConsultTypeColours", UseConsultTypeColours)
        info.AddValue("UsageStats", UsageStats)
        info.AddValue("UsePersonalClientLayout", UsePersonalClientLayout)
        info.AddValue("UserCurrentLocation", UserCurrentLocation)
        info.AddValue("UserEmailAddress", UserEmailAddress)
        info.AddValue("UserFiles", UserFiles)
        info.AddValue("VerboseLogging", VerboseLogging)
        info.AddValue("WatermarkText", WatermarkText)
        info.AddValue("WebServiceEndPoint", WebServiceEndPoint)
        info.AddValue("WorkHoursEnd", WorkHoursEnd)
        info.AddValue("WorkHoursStart", WorkHoursStart)
        info.AddValue("WorkWeekIncSaturday", WorkWeekIncSaturday)
        info.AddValue("WorkWeekIncSunday", WorkWeekIncSunday)
        ' The entries from here down are not in alphabetical order, and their position likewise
        ' has no effect on how the values are found.
        info.AddValue("ClientSearchPreference", ClientSearchPreference)
        info.AddValue("HIServiceCertificateThumbprint", HIServiceCertificateThumbprint)
        info.AddValue("PCEHRServiceCertificateThumbprint", PCEHRServiceCertificateThumbprint)
        info.AddValue("MedicareCertificateLocation", MedicareCertificateLocation)
        info.AddValue("HealthLinkActive", HealthLinkActive)
        info.AddValue("MedicalObjectsNameSpaceID", MedicalObjectsNameSpaceID)
        info.AddValue("MedicalObjectsUniversalID", MedicalObjectsUniversalID)
        info.AddValue("CapricornServerAddress", CapricornServerAddress)
        info.AddValue("CapricornHTTPPort", CapricornHTTPPort)
        info.AddValue("ClaimingAPIVersion", ClaimingAPIVersion)
        info.AddValue("BodyChartFolder", BodyChartFolder)
        info.AddValue("SMSProvider", SMSProvider)
        info.AddValue("SMSCentralPassword", SMSCentralPassword)
        info.AddValue("SMSCentralUsername", SMSCentralUsername)
        info.AddValue("ReferralNetCertificateThumbprint", ReferralNetCertificateThumbprint)
        info.AddValue("DisableAllReplies", DisableAllReplies)
        ' These two read the properties declared at the top of this part, so their values are
        ' written out along with the rest of the settings.
        info.AddValue("MessageMediaUsername", MessageMediaUsername)
        info.AddValue("MessageMediaCheckReplies", MessageMediaCheckReplies)
    End Sub

    'used for the scheduler
    Public ReadOnly Property DailyDocSyncTimeHour As Integer
        Get
            ' The string is split on the colon and the first piece becomes an Integer through the
            ' language's implicit string conversion, so "18:30" gives 18 and "7:05" gives 7. A
            ' string with no colon still yields an hour here, because the whole text is the first
            ' piece. A null string throws, and text that is not a number fails the conversion.
            Return DailyDocSyncTime.Split(":")(0)
        End Get
    End Property
    ''' <summary>
    ''' This property parses the same DailyDocSyncTime string as the hour property above, so any
    ''' change to the expected time format has to suit both.
    ''' </summary>
    Public ReadOnly Property DailyDocSyncTimeMinute As Integer
        Get
            ' This takes the second piece after the colon. "18:30" gives 30, and "7:05" gives 5
            ' because the conversion drops the leading zero. A value that includes seconds, such
            ' as "18:30:00", still gives 30 and ignores the rest. A string without a colon has no
            ' second piece, so indexing it throws IndexOutOfRangeException.
            Return DailyDocSyncTime.Split(":")(1)
        End Get
    End Property
End Class
End Namespace
