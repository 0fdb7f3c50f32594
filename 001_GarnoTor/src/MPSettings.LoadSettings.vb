' Fills the settings object's properties from stored values read through GetRegistryValue, one
' setting at a time, with a fallback default for each. Values held in encrypted form go through
' CryptorEngine.Decrypt unless the stored value is empty. A few settings are built from ones read
' earlier, so the order of reads matters: the sync log folder depends on the local document
' folder, and the body chart folder depends on the default body chart path. LoadSettings returns
' True only when every read succeeds. On any exception it shows a message box and returns False.
Imports DevExpress.Xpo
Imports DevExpress.Xpo.DB
Imports System.ComponentModel
Imports System.Runtime.Serialization
Imports System.Security.Cryptography
Imports System.IO
Imports Microsoft.Win32
Imports DORVARO.MPSettings

Namespace GarnoTor
Partial Public Class MPSettings

    Inherits Component
    Implements ISerializable

#Region "Load Settings..."

    ''' <summary>
    ''' Reads every setting in a single Try block and returns whether all of them loaded. Nothing is
    ''' rolled back on failure. Properties assigned before an exception keep their new values, and
    ''' properties after it keep whatever they held before the call.
    ''' </summary>
    Public Function LoadSettings() As Boolean

        ' Stays False unless control reaches the end of the Try block. The result therefore means
        ' that every read and conversion completed, not merely that some value was found.
        Dim foundRegistry As Boolean = False
        Try
            ' Each call passes an empty first argument, the value name, the default to use when
            ' nothing is stored, and False. The returned value is converted to the target
            ' property's type on assignment. A stored value that cannot be converted throws, which
            ' ends the whole load through the outer Catch.
            ABN = GetRegistryValue("", "ABN", "", False)

            AllowConflictingAppointments = GetRegistryValue("", "AllowConflictingAppointments", True, False)
            AllowClientSearchResultInTwoRows = GetRegistryValue("", "AllowClientSearchResultInTwoRows", True, False)
            AllowAppointmentChangeConfirmation = GetRegistryValue("", "AllowAppointmentChangeConfirmation", True, False)
            AllowPostDatedAppointments = GetRegistryValue("", "AllowPostDatedAppointments", True, False)
            AllUsers = GetRegistryValue("", "AllUsers", True, False)

            AppointmentDefaultDuration = GetRegistryValue("", "AppointmentDefaultDuration", 30, False)
            ApptCheckFreq = GetRegistryValue("", "ApptCheckFreq", 30, False)
            ArgusActive = GetRegistryValue("", "ArgusActive", False, False)
            ArgusDatabaseComputerName = GetRegistryValue("", "ArgusDatabaseComputerName", "(local)", False)
            ArgusDatabaseLocation = GetRegistryValue("", "ArgusDatabaseLocation", "", False)
            ' Pattern for encrypted secrets: the value is read once to test for empty and again to
            ' decrypt it. An empty stored value yields an empty property, so Decrypt is never
            ' handed an empty string. A stored value that fails to decrypt throws, which aborts
            ' the load.
            If GetRegistryValue("", "ArgusPassword", "", False).Equals(String.Empty) Then
                ArgusPassword = ""
            Else
                ArgusPassword = CryptorEngine.Decrypt(CType(GetRegistryValue("", "ArgusPassword", "", False), String), True, "")
            End If
            CalendarTimespanDefault = GetRegistryValue("", "CalendarTimespanDefault", "0", False)
            ' The default is a Color, and the result needs an explicit CType to Color. A stored
            ' value that cannot be turned into a Color throws here.
            CancelledAppointmentColor = CType(GetRegistryValue("", "CancelledAppointmentColor", Drawing.Color.Red, False), System.Drawing.Color)
            CheckForUpdatesOnStartup = GetRegistryValue("", "CheckForUpdatesOnStartup", True, False)
            ClientNameLastFirst = GetRegistryValue("", "ClientNameLastFirst", False, False)
            ClientNotesDateTimeInsertion = GetRegistryValue("", "ClientNotesDateTimeInsertion", "0", False)
            ComputerSyncs = GetRegistryValue("", "ComputerSyncs", False, False)
            CountryCode = GetRegistryValue("", "CountryCode", 61, False)
            DailyDocSync = GetRegistryValue("", "DailyDocSync", True, False)
            DailyDocSyncTime = GetRegistryValue("", "DailyDocSyncTime", "1:00 pm", False)
            DatabaseBackupLocation = GetRegistryValue("", "DatabaseBackupLocation", "", False)
            DefaultBodyChart = GetRegistryValue("", "DefaultBodyChart", "", False)
            DefaultFileSaveLocation = GetRegistryValue("", "DefaultFileSaveLocation", "", False)
            DefaultDateFormat = GetRegistryValue("", "DefaultDateFormat", "dd-MMM-yyyy", False)
            DictionaryLocation = GetRegistryValue("", "DictionaryLocation", "", False)
            DisplayInvoiceWatermark = GetRegistryValue("", "DisplayInvoiceWatermark", False, False)
            DisplayWorkHoursOnly = GetRegistryValue("", "DisplayWorkHoursOnly", True, False)
            ' The default is evaluated at load time, so on a machine with no stored value Domain
            ' becomes that computer's name.
            Domain = GetRegistryValue("", "Domain", My.Computer.Name, False)
            DoNotPromptOnShutdown = GetRegistryValue("", "DoNotPromptOnShutdown", False, False)
            EnableScannerLogging = GetRegistryValue("", "EnableScannerLogging", False, False)
            FileUploadOnly = GetRegistryValue("", "FileUploadOnly", True, False)
            GSTRate = GetRegistryValue("", "GSTRate", 10, False)
            IncludeEmailInErrorReports = GetRegistryValue("", "IncludeEmailInErrorReports", True, False)
            IncludeInactiveClientsInClientList = GetRegistryValue("", "IncludeInactiveClientsInClientList", False, False)
            IncludeOtherInTopN = GetRegistryValue("", "IncludeOtherInTopN", True, False)
            InstallLocation = GetRegistryValue("", "InstallLocation", "", False)
            InvoiceFile = GetRegistryValue("", "InvoiceFile", "", False)
            InvoicesUseClientID = GetRegistryValue("", "InvoicesUseClientID", False, False)
            InvoiceTemplateLocation = GetRegistryValue("", "InvoiceTemplateLocation", "", False)
            IsNetworkServer = GetRegistryValue("", "IsNetworkServer", False, False)
            LastBackupDateTime = GetRegistryValue("", "LastBackupDateTime", "1/01/2000", False)
            LocalDBName = GetRegistryValue("", "LocalDBName", "Solo Practice", False)
            ' CStr with String.IsNullOrEmpty treats a missing (Nothing) value the same as an empty
            ' one. Unlike most secrets, an empty local database password falls back to a built-in
            ' default credential rather than to an empty string.
            If String.IsNullOrEmpty(CStr(GetRegistryValue("", "LocalDBPassword", "", False))) Then
                LocalDBPassword = "<DB_PASSWORD>"
            Else
                LocalDBPassword = CryptorEngine.Decrypt(CType(GetRegistryValue("", "LocalDBPassword", "", False), String), True, "")
            End If
            ' The username is stored as plain text, not encrypted. Like the password, an empty
            ' value falls back to a built-in default rather than an empty string.
            If String.IsNullOrEmpty(CStr(GetRegistryValue("", "LocalDBUsername", "", False))) Then
                LocalDBUsername = "devuser"
            Else
                LocalDBUsername = CStr(GetRegistryValue("", "LocalDBUsername", "", False))
            End If
            LocalDocumentFolder = GetRegistryValue("", "LocalDocumentFolder", "", False)
            LocalSQLServer = GetRegistryValue("", "LocalSQLServer", "(local)", False)
            ' Must come after LocalDocumentFolder is read, because its default is built from that
            ' folder. For example, a document folder of C:\Docs gives C:\Docs\SyncLog. An empty
            ' document folder gives the relative path SyncLog, which resolves against the
            ' process's current directory.
            SyncLog = GetRegistryValue("", "SyncLog", Path.Combine(LocalDocumentFolder, "SyncLog"), False)

            '2017-09-06  Correct possible errors if the SyncLog is incorrect or invalid.
            Try
                ' Creating the folder up front means later log writes have a directory to go to.
                ' An invalid or inaccessible path throws here instead of at some later write.
                If Not My.Computer.FileSystem.DirectoryExists(SyncLog) Then My.Computer.FileSystem.CreateDirectory(SyncLog)
            Catch ex As Exception
                ' Falls back to a SyncLog folder under the current user's application data. If
                ' creating that folder also throws, the exception escapes this inner Try and the
                ' outer Catch makes LoadSettings return False.
                SyncLog = Path.Combine(My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData, "SyncLog")
                If Not My.Computer.FileSystem.DirectoryExists(SyncLog) Then My.Computer.FileSystem.CreateDirectory(SyncLog)
            End Try

            MedicalObjectsActive = GetRegistryValue("", "MedicalObjectsActive", False, False)
            MedicalObjectsDropFolder = GetRegistryValue("", "MedicalObjectsDropFolder", "", False)
            MYOBExportDateFormat = GetRegistryValue("", "MYOBExportDateFormat", "dd-MMM-yyyy", False)
            ' The property name and the stored value name differ, so a rename of either must keep
            ' this mapping. The encrypted-secret pattern applies as above.
            If GetRegistryValue("", "VellaLixWebPassword", "", False).Equals(String.Empty) Then
                myPracticeWebPassword = ""
            Else
                myPracticeWebPassword = CryptorEngine.Decrypt(CType(GetRegistryValue("", "VellaLixWebPassword", "", False), String), True, "")
            End If
            ' Registry value names are case-insensitive, so "vellaLixWebUsername" and
            ' "VellaLixWebPassword" are matched regardless of their differing capitalisation.
            myPracticeWebUsername = GetRegistryValue("", "vellaLixWebUsername", "", False)
            NetworkDBName = GetRegistryValue("", "NetworkDBName", "Solo Practice", False)
            ' Same fallback as the local database: an empty stored password or username becomes a
            ' built-in default credential. Here the test is .Equals(String.Empty) on the returned
            ' value rather than String.IsNullOrEmpty.
            If GetRegistryValue("", "NetworkDBPassword", "", False).Equals(String.Empty) Then
                NetworkDBPassword = "<DB_PASSWORD>"
            Else
                NetworkDBPassword = CryptorEngine.Decrypt(CType(GetRegistryValue("", "NetworkDBPassword", "", False), String), True, "")
            End If
            If GetRegistryValue("", "NetworkDBUsername", "", False).Equals(String.Empty) Then
                NetworkDBUsername = "devuser"
            Else
                NetworkDBUsername = GetRegistryValue("", "NetworkDBUsername", "", False)
            End If
            NetworkSQLServer = GetRegistryValue("", "NetworkSQLServer", "(local)", False)
            NotificationSound = GetRegistryValue("", "NotificationSound", "", False)
            OutlookCalendarPath = GetRegistryValue("", "OutlookCalendarPath", "", False)
            OutlookSyncDaysAfter = GetRegistryValue("", "OutlookSyncDaysAfter", 30, False)
            OutlookSyncDaysBefore = GetRegistryValue("", "OutlookSyncDaysBefore", 7, False)

            ' AutoClose3rdPartyInvoices sits among the payment settings but has its own stored
            ' value name and default False, independent of PaymentAutoGenerate.
            PaymentAutoGenerate = GetRegistryValue("", "PaymentAutoGenerate", True, False)
            AutoClose3rdPartyInvoices = GetRegistryValue("", "AutoClose3rdPartyInvoices", False, False)
            PaymentReceiptPaperOrientationLandscape = GetRegistryValue("", "PaymentReceiptPaperOrientationLandscape", False, False)
            PaymentReceiptPaperSize = GetRegistryValue("", "PaymentReceiptPaperSize", "A4", False)
            PaymentTemplate = GetRegistryValue("", "PaymentTemplate", "", False)

            PlayNotificationSound = GetRegistryValue("", "PlayNotificationSound", True, False)
            PKICertificateEmail = GetRegistryValue("", "PKICertificateEmail", "", False)
            PracticeLogoFile = GetRegistryValue("", "PracticeLogoFile", "", False)
            PracticeName = GetRegistryValue("", "PracticeName", "", False)

            ' The holiday properties are stored under names prefixed with PublicHoliday, so the
            ' property and value names differ.
            HolidayLocation = GetRegistryValue("", "PublicHolidayLocation", "", False)
            HolidayFile = GetRegistryValue("", "PublicHolidayFile", "", False)
            ShowOutlookHolidaysInAppointmentBook = GetRegistryValue("", "ShowOutlookHolidaysInAppointmentBook", False, False)

            PracticeHPIO = GetRegistryValue("", "PracticeHPIO", "", False)
            PracticeType = GetRegistryValue("", "PracticeType", "3", False)
            PreferredDocType = GetRegistryValue("", "PreferredDocType", "acrobat", False)
            PreferredExcelSaveType = GetRegistryValue("", "PreferredExcelSaveType", "excel", False)
            PsychDietCalculations = GetRegistryValue("", "PsychDietCalculations", False, False)
            ReferralNetActive = GetRegistryValue("", "ReferralNetActive", False, False)
            ReferralNetID = GetRegistryValue("", "ReferralNetID", "", False)
            ReferralNetOutgoingFolder = GetRegistryValue("", "ReferralNetOutgoingFolder", "", False)
            If GetRegistryValue("", "ReferralNetPassword", "", False).Equals(String.Empty) Then
                ReferralNetPassword = ""
            Else
                ReferralNetPassword = CryptorEngine.Decrypt(CType(GetRegistryValue("", "ReferralNetPassword", "", False), String), True, "")
            End If
            RemoteDocumentPath = GetRegistryValue("", "RemoteDocumentPath", "", False)

            RunStartupWizard = GetRegistryValue("", "RunStartupWizard", True, False)
            ScannerName = GetRegistryValue("", "ScannerName", "", False)
            SendErrorReport = GetRegistryValue("", "SendErrorReport", True, False)
            ShowAllDayAppointmentsInTimeCells = GetRegistryValue("", "ShowAllDayAppointmentsInTimeCells", False, False)
            ShowAppointmentBookOnStartup = GetRegistryValue("", "ShowAppointmentBookOnStartup", True, False)
            ShowApptNotesInApptBook = GetRegistryValue("", "ShowApptNotesInApptBook", False, False)
            ShowAvailablePractitionersOnly = GetRegistryValue("", "ShowAvailablePractitionersOnly", False, False)
            ShowBodyChart = GetRegistryValue("", "ShowBodyChart", False, False)
            ShowClientDetailsOnStartup = GetRegistryValue("", "ShowClientDetailsOnStartup", False, False)
            ShowClientImages = GetRegistryValue("", "ShowClientImages", False, False)
            ShowClientPhonesInApptBook = GetRegistryValue("", "ShowClientPhonesInApptBook", False, False)
            ShowImagesInApptBook = GetRegistryValue("", "ShowImagesInApptBook", True, False)
            ShowInvoiceItemIDInDropdowns = GetRegistryValue("", "ShowInvoiceItemIDInDropdowns", False, False)
            ShowLegendInStatsCharts = GetRegistryValue("", "ShowLegendInStatsCharts", True, False)
            ShowOutstandingBalance = GetRegistryValue("", "ShowOutstandingBalance", False, False)
            ShowReferralCount = GetRegistryValue("", "ShowReferralCount", True, False)
            ' ShowTopN takes an integer default of 1, while IncludeOtherInTopN above is a separate
            ' Boolean read earlier.
            ShowTopN = GetRegistryValue("", "ShowTopN", 1, False)
            Skin = GetRegistryValue("", "Skin", "DevExpress Style", False)
            If GetRegistryValue("", "SMSAUPassword", "", False).Equals(String.Empty) Then
                SMSAUPassword = ""
            Else
                SMSAUPassword = CryptorEngine.Decrypt(CType(GetRegistryValue("", "SMSAUPassword", "", False), String), True, "")
            End If
            If GetRegistryValue("", "SMSAUUsername", "", False).Equals(String.Empty) Then
                SMSAUUsername = ""
            Else
                ' Unlike SMTPUsername and SMSCentralUsername, this username is stored encrypted
                ' and is decrypted the same way as the passwords.
                SMSAUUsername = CryptorEngine.Decrypt(CType(GetRegistryValue("", "SMSAUUsername", "", False), String), True, "")
            End If
            SMSBalanceThreshold = GetRegistryValue("", "SMSBalanceThreshold", 10, False)
            SMSGlobalReplies = GetRegistryValue("", "SMSGlobalReplies", 0, False)
            SMSHeader = GetRegistryValue("", "SMSHeader", "Solo Practice", False)
            If GetRegistryValue("", "SMTPPassword", "", False).Equals(String.Empty) Then
                SMTPPassword = ""
            Else
                SMTPPassword = CryptorEngine.Decrypt(CType(GetRegistryValue("", "SMTPPassword", "", False), String), True, "")
            End If
            SMTPUsername = GetRegistryValue("", "SMTPUsername", "", False)
            SMTPPort = GetRegistryValue("", "SMTPPort", 25, False)
            SMTPUseSSL = GetRegistryValue("", "SMTPUseSSL", False, False)
            SMTPTimeout = GetRegistryValue("", "SMTPTimeout", 15, False)
            SMTPServer = GetRegistryValue("", "SMTPServer", "", False)
            SoloDB = GetRegistryValue("", "SoloDB", "", False)
            StatusIDDefault = GetRegistryValue("", "StatusIDDefault", 2, False)
            ' Both sync credentials, SyncP and SyncU, are stored encrypted. Each stays empty when
            ' nothing is stored.
            If GetRegistryValue("", "SyncP", "", False).Equals(String.Empty) Then
                SyncP = ""
            Else
                SyncP = CryptorEngine.Decrypt(CType(GetRegistryValue("", "SyncP", "", False), String), True, "")
            End If
            If GetRegistryValue("", "SyncU", "", False).Equals(String.Empty) Then
                SyncU = ""
            Else
                SyncU = CryptorEngine.Decrypt(CType(GetRegistryValue("", "SyncU", "", False), String), True, "")
            End If
            SyncTransport = GetRegistryValue("", "SyncTransport", "", False)

            TemplateLocation = GetRegistryValue("", "TemplateLocation", "", False)

            ThirdPartyInvoiceFile = GetRegistryValue("", "ThirdPartyInvoiceFile", "", False)
            TimeRulerScale = GetRegistryValue("", "TimeRulerScale", 15, False)
            TimeRulerScaleShowMinutes = GetRegistryValue("", "TimeRulerScaleShowMinutes", False, False)
            UseConsultTypeColours = GetRegistryValue("", "UseConsultTypeColours", True, False)
            ' UsageStats is stored under the value name UseAnalytics.
            UsageStats = GetRegistryValue("", "UseAnalytics", True, False)
            UsePersonalClientLayout = GetRegistryValue("", "UsePersonalClientLayout", 1, False)
            UserCurrentLocation = GetRegistryValue("", "UserCurrentLocation", 0, False)
            UserEmailAddress = GetRegistryValue("", "UserEmailAddress", "", False)
            UserFiles = GetRegistryValue("", "UserFiles", "", False)
            VerboseLogging = GetRegistryValue("", "VerboseLogging", False, False)
            WatermarkText = GetRegistryValue("", "WatermarkText", "MyHealth Objects Synchronisation", False)

            ' The built-in endpoint is used only when no endpoint value is stored.
            WebServiceEndPoint = GetRegistryValue("", "WebServiceEndPoint", "http://webservice.example/MPOABService/MPOABService.asmx", False)

            WorkHoursStart = GetRegistryValue("", "WorkHoursStart", "7:00 AM", False)
            WorkHoursEnd = GetRegistryValue("", "WorkHoursEnd", "7:00 PM", False)
            WorkWeekIncSaturday = GetRegistryValue("", "WorkWeekIncSaturday", False, False)
            WorkWeekIncSunday = GetRegistryValue("", "WorkWeekIncSunday", False, False)

            ClientSearchPreference = GetRegistryValue("", "ClientSearchPreference", 0, False)
            HIServiceCertificateThumbprint = GetRegistryValue("", "HIServiceCertificateThumbprint", "", False)

            PCEHRServiceCertificateThumbprint = GetRegistryValue("", "PCEHRServiceCertificateThumbprint", "", False)
            MedicareCertificateLocation = GetRegistryValue("", "MedicareCertificateLocation", "", False)
            HealthLinkActive = GetRegistryValue("", "HealthLinkActive", False, False)
            MedicalObjectsNameSpaceID = GetRegistryValue("", "MedicalObjectsNameSpaceID", "", False)
            MedicalObjectsUniversalID = GetRegistryValue("", "MedicalObjectsUniversalID", "", False)

            CapricornServerAddress = GetRegistryValue("", "CapricornServerAddress", "", False)
            ' The HTTP port default is the string 8080, not an integer. Its final type depends on
            ' the CapricornHTTPPort property it is assigned to.
            CapricornHTTPPort = GetRegistryValue("", "CapricornHTTPPort", "8080", False)
            ClaimingAPIVersion = GetRegistryValue("", "ClaimingAPIVersion", "1.0.0.7", False)

            ' BodyChartFolder is not stored itself but derived from DefaultBodyChart, which must
            ' already be loaded. An empty chart path falls back to the application's startup
            ' folder.
            If DefaultBodyChart.Equals(String.Empty) Then
                BodyChartFolder = Application.StartupPath
            Else
                ' Takes the folder part of the chart file's path. For example, C:\Charts\front.png
                ' gives C:\Charts. A malformed path throws and aborts the load.
                BodyChartFolder = My.Computer.FileSystem.GetFileInfo(DefaultBodyChart).DirectoryName
            End If

            SMSProvider = GetRegistryValue("", "SMSProvider", "SolMate", False)
            If GetRegistryValue("", "SMSCentralPassword", "", False).Equals(String.Empty) Then
                SMSCentralPassword = ""
            Else
                SMSCentralPassword = CryptorEngine.Decrypt(CType(GetRegistryValue("", "SMSCentralPassword", "", False), String), True, "")
            End If
            SMSCentralUsername = GetRegistryValue("", "SMSCentralUsername", "", False)

            ' This is the only read that passes True as the last argument to GetRegistryValue; all
            ' other reads pass False.
            ReferralNetCertificateThumbprint = GetRegistryValue("", "ReferralNetCertificateThumbprint", "", True)

            DisableAllReplies = GetRegistryValue("", "DisableAllReplies", False, False)

            OnlineAppointmentSyncPeriod = GetRegistryValue("", "OnlineAppointmentSyncPeriod", 10, False)
            OnlineBookingDatabase = GetRegistryValue("", "OnlineBookingDatabase", "", False)
            ' The online booking password is read as stored and assigned without going through
            ' CryptorEngine.Decrypt.
            OnlineBookingPassword = GetRegistryValue("", "OnlineBookingPassword", "", False)
            OnlineBookingServer = GetRegistryValue("", "OnlineBookingServer", "", False)
            OnlineBookingUserName = GetRegistryValue("", "OnlineBookingUserName", "", False)
            OnlinePractitionerScheduleUpdate = GetRegistryValue("", "OnlinePractitionerScheduleUpdate", 6, False)
            MessageMediaUsername = GetRegistryValue("", "MessageMediaUsername", "", False)
            MessageMediaCheckReplies = GetRegistryValue("", "MessageMediaCheckReplies", False, False)

            ' Reached only after every read, decryption, conversion and folder creation above has
            ' completed without an exception.
            foundRegistry = True
        Catch ex As Exception
            ' Shows the exception message and stack trace in a modal message box, so the call does
            ' not return until the user dismisses it. It then reports failure to the caller.
            MsgBox(ex.Message & vbCrLf & ex.StackTrace)
            foundRegistry = False
        End Try
        ' The caller gets False both when a read or conversion throws and when folder creation
        ' fails, with no way to tell these cases apart from the return value.
        Return foundRegistry
    End Function

#End Region
End Class
End Namespace
