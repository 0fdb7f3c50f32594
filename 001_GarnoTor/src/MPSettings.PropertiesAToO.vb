' Holds the application's user-editable configuration values whose names run from A to O, exposed
' as plain read/write properties on a designer-capable component. Each property only returns or
' stores a private field with the same name prefixed by an underscore. No getter computes
' anything, and no setter validates, converts, clamps or raises a change event, so whatever a
' caller assigns is exactly what later readers get back. The Description attribute on each
' property supplies the help text that a PropertyGrid or similar designer shows when that property
' is selected. Option Strict Off applies to the whole file and permits implicit narrowing
' conversions and late binding within it.
Option Strict Off

Imports DevExpress.Data.Utils
Imports System.Data.SqlClient
Imports System.Diagnostics.Eventing.Reader
Imports System.IO
Imports System.Security.AccessControl
Imports System.Security.Principal

Namespace GarnoTor
Partial Public Class MPSettings
    Inherits System.ComponentModel.Component

#Region "Properties"

    ''' <summary>
    ''' The setter accepts any Integer, including zero or a negative number, and stores it
    ''' unchanged; nothing here enforces a minimum interval or converts seconds to milliseconds.
    ''' </summary>
    <System.ComponentModel.Description("Network version - Bp Allied will check the Server database for new appointments every ""x"" seconds.")>
    Public Property ApptCheckFreq As Integer
        Get
            Return _ApptCheckFreq
        End Get
        Set(value As Integer)
            _ApptCheckFreq = value
        End Set
    End Property

    ''' <summary>
    ''' Only the flag is stored; setting it True does not check that the Argus computer name,
    ''' location or password properties below have been filled in.
    ''' </summary>
    <System.ComponentModel.Description("Argus integration is Active - allows users to select to send messages from the Letter Editor via Argus")>
    Public Property ArgusActive As Boolean
        Get
            Return _ArgusActive
        End Get
        Set(value As Boolean)
            _ArgusActive = value
        End Set
    End Property

    ''' <summary>
    ''' Stored verbatim with no lookup or reachability check, so a wrong computer name is only
    ''' noticed by code that later uses it.
    ''' </summary>
    <System.ComponentModel.Description("The Computer Name that hosts the Argus Database")>
    Public Property ArgusDatabaseComputerName As String
        Get
            Return _ArgusDatabaseComputerName
        End Get
        Set(value As String)
            _ArgusDatabaseComputerName = value
        End Set
    End Property

    ''' <summary>
    ''' No path normalisation or existence test happens on assignment; a trailing separator or a
    ''' missing share is kept exactly as entered.
    ''' </summary>
    <System.ComponentModel.Description("The Network path to the Argus Database")>
    Public Property ArgusDatabaseLocation As String
        Get
            Return _ArgusDatabaseLocation
        End Get
        Set(value As String)
            _ArgusDatabaseLocation = value
        End Set
    End Property

    ''' <summary>
    ''' Held as a plain string and handed back unchanged by the getter, with no transformation in
    ''' either direction.
    ''' </summary>
    <System.ComponentModel.Description("The Password used to access the Argus DatabaseBackupLocation")>
    Public Property ArgusPassword As String
        Get
            Return _ArgusPassword
        End Get
        Set(value As String)
            _ArgusPassword = value
        End Set
    End Property

    ''' <summary>
    ''' The codes are not in view-size order, because Work Week is 3 and Month is 2. The setter
    ''' accepts any Integer, so a value such as 4 or -1 is stored just like a listed code.
    ''' </summary>
    <System.ComponentModel.Description("Day = 0, Week=1, Work Week=3, Month=2 Calendar Views.")>
    Public Property CalendarTimespanDefault As Integer
        Get
            Return _CalendarTimespanDefault
        End Get
        Set(value As Integer)
            _CalendarTimespanDefault = value
        End Set
    End Property

    ''' <summary>
    ''' System.Drawing.Color is a structure, so assignment and the getter both copy the value;
    ''' changing the setting means assigning a new Color rather than altering a returned one.
    ''' </summary>
    <System.ComponentModel.Description("The Colour used to define Cancelled Appointments in the Calendar")>
    Public Property CancelledAppointmentColor As System.Drawing.Color
        Get
            Return _CancelledAppointmentColor
        End Get
        Set(value As System.Drawing.Color)
            _CancelledAppointmentColor = value
        End Set
    End Property

    ''' <summary>
    ''' Only the Boolean is kept here; this property performs no network access itself.
    ''' </summary>
    <System.ComponentModel.Description("Check the Bp Allied website for any updates when the program starts - If an update is found a notification message is shown in the system tray")>
    Public Property CheckForUpdatesOnStartup As Boolean
        Get
            Return _CheckForUpdatesOnStartup
        End Get
        Set(value As Boolean)
            _CheckForUpdatesOnStartup = value
        End Set
    End Property

    ''' <summary>
    ''' A display preference only; the stored client data is not reordered by setting this flag.
    ''' </summary>
    <System.ComponentModel.Description("Show the Clients in 'Last Name', 'First Name' order")>
    Public Property ClientNameLastFirst As Boolean
        Get
            Return _ClientNameLastFirst
        End Get
        Set(value As Boolean)
            _ClientNameLastFirst = value
        End Set
    End Property

    ''' <summary>
    ''' The setter does not check that the text contains the {0} placeholder; a string without it,
    ''' or with extra braces, is stored and returned unchanged.
    ''' </summary>
    <System.ComponentModel.Description("Right click in any Consultation text box and this string will be entered. the '{0}' will be replaced with the Current Date and Time")>
    Public Property ClientNotesDateTimeInsertion As String
        Get
            Return _ClientNotesDateTimeInsertion
        End Get
        Set(value As String)
            _ClientNotesDateTimeInsertion = value
        End Set
    End Property

    ''' <summary>
    ''' Independent of IsNetworkServer, because neither setter reads or resets the other flag, so
    ''' both can be True at once.
    ''' </summary>
    <System.ComponentModel.Description("This Computer Syncs with a Server - this can be a Bp Allied Live server or any other Remote computer that acts as a Server for the Practice Note - Sync Transport and the appropriate Network Database connection options must also be set")>
    Public Property ComputerSyncs As Boolean
        Get
            Return _ComputerSyncs
        End Get
        Set(value As Boolean)
            _ComputerSyncs = value
        End Set
    End Property

    ''' <summary>
    ''' Any Integer is accepted with no range or format check, so the value is not limited to two
    ''' digits here.
    ''' </summary>
    <System.ComponentModel.Description("Country Code - 2 digit ISO code")>
    Public Property CountryCode As Integer
        Get
            Return _CountryCode
        End Get
        Set(value As Integer)
            _CountryCode = value
        End Set
    End Property

    ''' <summary>
    ''' This switch and DailyDocSyncTime are set separately; enabling it does not require a time to
    ''' have been supplied.
    ''' </summary>
    <System.ComponentModel.Description("Network Version Only - a full check of all documents will be carried out between the Client and Server at the designated time.")>
    Public Property DailyDocSync As Boolean
        Get
            Return _DailyDocSync
        End Get
        Set(value As Boolean)
            _DailyDocSync = value
        End Set
    End Property

    ''' <summary>
    ''' Kept as a String rather than a time type, so no parsing happens on assignment and malformed
    ''' text is stored as is.
    ''' </summary>
    <System.ComponentModel.Description("Network Version Only - a full check of all documents will be carried out between the Client and Server at the selected time, and any missing documents will be synchronised.")>
    Public Property DailyDocSyncTime As String
        Get
            Return _DailyDocSyncTime
        End Get
        Set(value As String)
            _DailyDocSyncTime = value
        End Set
    End Property

    ''' <summary>
    ''' The location is stored without testing that it exists or is writable.
    ''' </summary>
    <System.ComponentModel.Description("Database Backup Location - Network or Local location for database and document backups.")>
    Public Property DatabaseBackupLocation As String
        Get
            Return _DatabaseBackupLocation
        End Get
        Set(value As String)
            _DatabaseBackupLocation = value
        End Set
    End Property

    ''' <summary>
    ''' Holds an image reference as text; the file is not opened or checked when the value is
    ''' assigned.
    ''' </summary>
    <System.ComponentModel.Description("Body Chart Image to be loaded in the editor for each new consultation.")>
    Public Property DefaultBodyChart As String
        Get
            Return _DefaultBodyChart
        End Get
        Set(value As String)
            _DefaultBodyChart = value
        End Set
    End Property

    ''' <summary>
    ''' Stored as given, with no check that the folder exists.
    ''' </summary>
    <System.ComponentModel.Description("By default files are saved from the letter editor to this selected location")>
    Public Property DefaultFileSaveLocation As String
        Get
            Return _DefaultFileSaveLocation
        End Get
        Set(value As String)
            _DefaultFileSaveLocation = value
        End Set
    End Property

    ''' <summary>
    ''' No check is made that the text is a valid date format string; an invalid pattern is accepted
    ''' and returned unchanged.
    ''' </summary>
    <System.ComponentModel.Description("By default, this date format will be used when merging letters")>
    Public Property DefaultDateFormat As String
        Get
            Return _DefaultDateFormat
        End Get
        Set(value As String)
            _DefaultDateFormat = value
        End Set
    End Property


    ''' <summary>
    ''' The setter does not test read/write access or existence; the string is stored exactly as
    ''' passed.
    ''' </summary>
    <System.ComponentModel.Description("Dictionary File Location - can be a Local or Network location.  All users must have read/write access to the location")>
    Public Property DictionaryLocation As String
        Get
            Return _DictionaryLocation
        End Get
        Set(value As String)
            _DictionaryLocation = value
        End Set
    End Property

    ''' <summary>
    ''' Only the Boolean is stored here; it does not change the watermark text itself.
    ''' </summary>
    <System.ComponentModel.Description("Show the Watermark Text on the Invoice background")>
    Public Property DisplayInvoiceWatermark As Boolean
        Get
            Return _DisplayInvoiceWatermark
        End Get
        Set(value As Boolean)
            _DisplayInvoiceWatermark = value
        End Set
    End Property

    ''' <summary>
    ''' Only the flag is kept; the work-hour range it refers to is not stored by this property.
    ''' </summary>
    <System.ComponentModel.Description("Display the selected work hours and not the full 24hr day in the Appointment Book")>
    Public Property DisplayWorkHoursOnly As Boolean
        Get
            Return _DisplayWorkHoursOnly
        End Get
        Set(value As Boolean)
            _DisplayWorkHoursOnly = value
        End Set
    End Property

    ''' <summary>
    ''' No default is substituted by the getter; it returns whatever was last assigned, including
    ''' Nothing.
    ''' </summary>
    <System.ComponentModel.Description("Network Domain for MPLive customers - Default - MYPRACTICELIVE")>
    Public Property Domain As String
        Get
            Return _Domain
        End Get
        Set(value As String)
            _Domain = value
        End Set
    End Property

    ''' <summary>
    ''' A plain flag; nothing here runs or skips a backup.
    ''' </summary>
    <System.ComponentModel.Description("Don't prompt the user to backup when shutting down")>
    Public Property DoNotPromptOnShutdown As Boolean
        Get
            Return _DoNotPromptOnShutdown
        End Get
        Set(value As Boolean)
            _DoNotPromptOnShutdown = value
        End Set
    End Property

    ''' <summary>
    ''' Only the switch is stored; this property does not open or write any log.
    ''' </summary>
    <System.ComponentModel.Description("Log all scanner events - Default - False")>
    Public Property EnableScannerLogging As Boolean
        Get
            Return _EnableScannerLogging
        End Get
        Set(value As Boolean)
            _EnableScannerLogging = value
        End Set
    End Property

    ''' <summary>
    ''' True and False select between two sync directions, and only the flag is recorded here.
    ''' </summary>
    <System.ComponentModel.Description("Upload new documents to the server when created. Default - True. If 'False' all documents from the Server will be synchronised down to the client.")>
    Public Property FileUploadOnly As Boolean
        Get
            Return _FileUploadOnly
        End Get
        Set(value As Boolean)
            _FileUploadOnly = value
        End Set
    End Property

    ''' <summary>
    ''' Stored as a Double with no rounding or range check, so a negative or very large rate is kept
    ''' as given.
    ''' </summary>
    <System.ComponentModel.Description("GST Rate to be applied to designated Products and Services")>
    Public Property GSTRate As Double
        Get
            Return _GSTRate
        End Get
        Set(value As Double)
            _GSTRate = value
        End Set
    End Property

    ''' <summary>
    ''' A preference flag only; no email address is read or stored by this property.
    ''' </summary>
    <System.ComponentModel.Description("Include the Users email address in any Error Reports sent to Bp Allied")>
    Public Property IncludeEmailInErrorReports As Boolean
        Get
            Return _IncludeEmailInErrorReports
        End Get
        Set(value As Boolean)
            _IncludeEmailInErrorReports = value
        End Set
    End Property

    ''' <summary>
    ''' Affects list contents elsewhere; client records are not changed by setting it.
    ''' </summary>
    <System.ComponentModel.Description("Show Inactive/deceased clients in the Client dropdown lists")>
    Public Property IncludeInactiveClientsInClientList As Boolean
        Get
            Return _IncludeInactiveClientsInClientList
        End Get
        Set(value As Boolean)
            _IncludeInactiveClientsInClientList = value
        End Set
    End Property

    ''' <summary>
    ''' Example: with Top 4 and this flag True, a chart would show four values plus one grouped
    ''' remainder; only the flag is stored here.
    ''' </summary>
    <System.ComponentModel.Description("Include 'other' values in any Analysis Chart. eg. show Top 4 values, then group all 'Others' together")>
    Public Property IncludeOtherInTopN As Boolean
        Get
            Return _IncludeOtherInTopN
        End Get
        Set(value As Boolean)
            _IncludeOtherInTopN = value
        End Set
    End Property

    ''' <summary>
    ''' Stored as text; the setter does not confirm that the executable is present at this location.
    ''' </summary>
    <System.ComponentModel.Description("The location where myPractice.exe resides for this installation")>
    Public Property InstallLocation As String
        Get
            Return _InstallLocation
        End Get
        Set(value As String)
            _InstallLocation = value
        End Set
    End Property

    ''' <summary>
    ''' Kept separate from InvoiceTemplateLocation; the two strings are not combined or
    ''' cross-checked on assignment.
    ''' </summary>
    <System.ComponentModel.Description("The default Invoice Template")>
    Public Property InvoiceFile As String
        Get
            Return _InvoiceFile
        End Get
        Set(value As String)
            _InvoiceFile = value
        End Set
    End Property

    ''' <summary>
    ''' Only the display choice is stored; no client identifiers are looked up here.
    ''' </summary>
    <System.ComponentModel.Description("Use the ClientID in the Invoice Item list instead of the Client Name")>
    Public Property InvoicesUseClientID As Boolean
        Get
            Return _InvoicesUseClientID
        End Get
        Set(value As Boolean)
            _InvoicesUseClientID = value
        End Set
    End Property

    ''' <summary>
    ''' No existence check is made; a missing folder is stored like any other path.
    ''' </summary>
    <System.ComponentModel.Description("The location of the Invoice Templates")>
    Public Property InvoiceTemplateLocation As String
        Get
            Return _InvoiceTemplateLocation
        End Get
        Set(value As String)
            _InvoiceTemplateLocation = value
        End Set
    End Property

    ''' <summary>
    ''' Can be set together with ComputerSyncs, since neither setter touches the other's field.
    ''' </summary>
    <System.ComponentModel.Description("This computer is the Bp Allied Network Server for the Practice")>
    Public Property IsNetworkServer As Boolean
        Get
            Return _IsNetworkServer
        End Get
        Set(value As Boolean)
            _IsNetworkServer = value
        End Set
    End Property

    ''' <summary>
    ''' Held as a String rather than a DateTime, so any text is accepted and no parsing or culture
    ''' conversion happens here.
    ''' </summary>
    <System.ComponentModel.Description("Date and Time that the system on this computer was last backed up.")>
    Public Property LastBackupDateTime As String
        Get
            Return _LastBackupDateTime
        End Get
        Set(value As String)
            _LastBackupDateTime = value
        End Set
    End Property

    ''' <summary>
    ''' The name, password, username and server instance for the local database are four independent
    ''' properties; no connection string is built or tested in this file.
    ''' </summary>
    <System.ComponentModel.Description("SQL Database Name for the database on this computer:  Default - myPractice")>
    Public Property LocalDBName As String
        Get
            Return _LocalDBName
        End Get
        Set(value As String)
            _LocalDBName = value
        End Set
    End Property

    ''' <summary>
    ''' Returned exactly as stored, with no encoding applied by the getter or setter.
    ''' </summary>
    <System.ComponentModel.Description("SQL Database Password for the database on this computer")>
    Public Property LocalDBPassword As String
        Get
            Return _LocalDBPassword
        End Get
        Set(value As String)
            _LocalDBPassword = value
        End Set
    End Property

    ''' <summary>
    ''' Accepts any string, including Nothing, without validation.
    ''' </summary>
    <System.ComponentModel.Description("SQL Database Username for the database on this computer")>
    Public Property LocalDBUsername As String
        Get
            Return _LocalDBUsername
        End Get
        Set(value As String)
            _LocalDBUsername = value
        End Set
    End Property

    ''' <summary>
    ''' Stored as given; the folder is not created or checked on assignment.
    ''' </summary>
    <System.ComponentModel.Description("Location where Documents are saved on this Computer")>
    Public Property LocalDocumentFolder As String
        Get
            Return _LocalDocumentFolder
        End Get
        Set(value As String)
            _LocalDocumentFolder = value
        End Set
    End Property

    ''' <summary>
    ''' In a Visual Basic string literal the backslash is an ordinary character, so a value like
    ''' ".\MP" needs no escaping.
    ''' </summary>
    <System.ComponentModel.Description("The SQL Server Instance name for the Database Server on this computer. Default .\MP")>
    Public Property LocalSQLServer As String
        Get
            Return _LocalSQLServer
        End Get
        Set(value As String)
            _LocalSQLServer = value
        End Set
    End Property

    ''' <summary>
    ''' Stored independently of MedicalObjectsDropFolder; enabling it does not require a folder to
    ''' be set.
    ''' </summary>
    <System.ComponentModel.Description("Medical Objects integration is active")>
    Public Property MedicalObjectsActive As Boolean
        Get
            Return _MedicalObjectsActive
        End Get
        Set(value As Boolean)
            _MedicalObjectsActive = value
        End Set
    End Property

    ''' <summary>
    ''' No existence or permission check is made when the folder path is assigned.
    ''' </summary>
    <System.ComponentModel.Description("The folder where documents are dropped for sending via Medical Objects")>
    Public Property MedicalObjectsDropFolder As String
        Get
            Return _MedicalObjectsDropFolder
        End Get
        Set(value As String)
            _MedicalObjectsDropFolder = value
        End Set
    End Property

    ''' <summary>
    ''' Kept independently of the web password below; neither setter validates the pair.
    ''' </summary>
    <System.ComponentModel.Description("Login (Username) for the myPractice Website")>
    Public Property myPracticeWebUsername As String
        Get
            Return _myPracticeWebUsername
        End Get
        Set(value As String)
            _myPracticeWebUsername = value
        End Set
    End Property

    ''' <summary>
    ''' Returned unchanged by the getter; no login is attempted when it is set.
    ''' </summary>
    <System.ComponentModel.Description("Password for the Bp Allied Website")>
    Public Property myPracticeWebPassword As String
        Get
            Return _myPracticeWebPassword
        End Get
        Set(value As String)
            _myPracticeWebPassword = value
        End Set
    End Property

    ''' <summary>
    ''' Mirrors LocalDBName for the server-side database; the two names are stored separately and
    ''' may differ.
    ''' </summary>
    <System.ComponentModel.Description("SQL Database Name for the database on the Network Server:  Default - myPractice")>
    Public Property NetworkDBName As String
        Get
            Return _NetworkDBName
        End Get
        Set(value As String)
            _NetworkDBName = value
        End Set
    End Property

    ''' <summary>
    ''' Stored as given, independent of the local database password.
    ''' </summary>
    <System.ComponentModel.Description("SQL Database Password for the database on teh Network Server")>
    Public Property NetworkDBPassword As String
        Get
            Return _NetworkDBPassword
        End Get
        Set(value As String)
            _NetworkDBPassword = value
        End Set
    End Property

    ''' <summary>
    ''' Accepts any string; nothing compares it with LocalDBUsername.
    ''' </summary>
    <System.ComponentModel.Description("SQL Database Username for the database on teh Network Server")>
    Public Property NetworkDBUsername As String
        Get
            Return _NetworkDBUsername
        End Get
        Set(value As String)
            _NetworkDBUsername = value
        End Set
    End Property

    ''' <summary>
    ''' The &lt;SERVERNAME&gt; placeholder is not substituted here; whatever text is assigned,
    ''' placeholder included, is stored and returned as is.
    ''' </summary>
    <System.ComponentModel.Description("The SQL Server Instance name for the Database Server on teh Network Server computer. Default <SERVERNAME>\MP (replace <SERVERNAME> with your servers name or IP Address)")>
    Public Property NetworkSQLServer As String
        Get
            Return _NetworkSQLServer
        End Get
        Set(value As String)
            _NetworkSQLServer = value
        End Set
    End Property

    ''' <summary>
    ''' Holds the sound reference as text; nothing is played or loaded when it is assigned.
    ''' </summary>
    <System.ComponentModel.Description("The notification sound played when a popup message is delivered")>
    Public Property NotificationSound As String
        Get
            Return _NotificationSound
        End Get
        Set(value As String)
            _NotificationSound = value
        End Set
    End Property

    ''' <summary>
    ''' Stored verbatim; no export runs and no calendar is looked up when the value changes.
    ''' </summary>
    <System.ComponentModel.Description("The Outlook Calendar that is exported to outlook when the Export button is pressed")>
    Public Property OutlookCalendarPath As String
        Get
            Return _OutlookCalendarPath
        End Get
        Set(value As String)
            _OutlookCalendarPath = value
        End Set
    End Property

#End Region

End Class
End Namespace
