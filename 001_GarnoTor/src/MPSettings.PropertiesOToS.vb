' Holds one group of the program's settings as properties on a Component that also implements
' ISerializable. Every property here is a plain pass-through: the getter returns a private field
' and the setter overwrites it. No accessor validates, converts or raises a change notification,
' so callers may read and write in any order and the last write wins. Each property carries a
' System.ComponentModel DescriptionAttribute, which designers and property grids show as help
' text. That text is metadata only: the ranges and defaults it names are not enforced by these
' accessors.
Imports System.ComponentModel
Imports DevExpress.Utils
Imports DevExpress.Xpo
Imports System.Security.Cryptography

Namespace GarnoTor
Partial Public Class MPSettings
    Inherits System.ComponentModel.Component
    Implements System.Runtime.Serialization.ISerializable

#Region "Properties"

    ''' <summary>
    ''' Any Integer is accepted, including zero or negatives; the value is returned exactly as last
    ''' assigned, with no clamping to a sensible day count.
    ''' </summary>
    <Description("Number of days in the past to retrieve when exporting to Outlook")>
    Public Property OutlookSyncDaysBefore As Integer
        Get
            Return _OutlookSyncDaysBefore
        End Get
        Set(value As Integer)
            _OutlookSyncDaysBefore = value
        End Set
    End Property

    ''' <summary>
    ''' Pairs with OutlookSyncDaysBefore to describe a date window, but the two are stored
    ''' independently and neither setter checks the other.
    ''' </summary>
    <Description("Number of days in the future to retrieve when exporting to Outlook")>
    Public Property OutlookSyncDaysAfter As Integer
        Get
            Return _OutlookSyncDaysAfter
        End Get
        Set(value As Integer)
            _OutlookSyncDaysAfter = value
        End Set
    End Property

    ''' <summary>
    ''' Stored as a flag only; assigning it creates nothing by itself, so it matters only to code
    ''' that reads it afterwards.
    ''' </summary>
    <Description("Autogenerate a Payment Record when an Invoice is created")>
    Public Property PaymentAutoGenerate As Boolean
        Get
            Return _PaymentAutoGenerate
        End Get
        Set(value As Boolean)
            _PaymentAutoGenerate = value
        End Set
    End Property

    ''' <summary>
    ''' Same pass-through pattern as PaymentAutoGenerate; True and False are the only states, with
    ''' no separate unset value.
    ''' </summary>
    <Description("Auto-close a 3rd-Party Invoice when it is created")>
    Public Property AutoClose3rdPartyInvoices As Boolean
        Get
            Return _AutoClose3rdPartyInvoices
        End Get
        Set(value As Boolean)
            _AutoClose3rdPartyInvoices = value
        End Set
    End Property

    ''' <summary>
    ''' True means landscape and False portrait, per the description; the accessor simply keeps the
    ''' Boolean.
    ''' </summary>
    <Description("Payment Receipt - Landscape (True), Portrait (False)")>
    Public Property PaymentReceiptPaperOrientationLandscape As Boolean
        Get
            Return _PaymentReceiptPaperOrientationLandscape
        End Get
        Set(value As Boolean)
            _PaymentReceiptPaperOrientationLandscape = value
        End Set
    End Property

    ''' <summary>
    ''' A free-form string rather than a paper-size type, so any text, including Nothing or an empty
    ''' string, is stored; the getter applies no A5 fallback of its own.
    ''' </summary>
    <Description("Paper size for Receipt - default A5")>
    Public Property PaymentReceiptPaperSize As String
        Get
            Return _PaymentReceiptPaperSize
        End Get
        Set(value As String)
            _PaymentReceiptPaperSize = value
        End Set
    End Property

    ''' <summary>
    ''' Holds a path or file name as given; the setter does not check that the file exists.
    ''' </summary>
    <Description("Default Payment Template file")>
    Public Property PaymentTemplate As String
        Get
            Return _PaymentTemplate
        End Get
        Set(value As String)
            _PaymentTemplate = value
        End Set
    End Property

    ''' <summary>
    ''' Stored verbatim; no format check is made on the address.
    ''' </summary>
    <Description("Email address used to verify the PKI Certificate for Medicare/Secure Messaging")>
    Public Property PKICertificateEmail As String
        Get
            Return _PKICertificateEmail
        End Get
        Set(value As String)
            _PKICertificateEmail = value
        End Set
    End Property

    <Description("Play the Notification Sound when a popup is shown")>
    Public Property PlayNotificationSound As Boolean
        Get
            Return _PlayNotificationSound
        End Get
        Set(value As Boolean)
            _PlayNotificationSound = value
        End Set
    End Property

    ''' <summary>
    ''' Meant to be a full path, but the accessor neither resolves relative paths nor checks that
    ''' the file is there.
    ''' </summary>
    <Description("The full file path to the Practice Logo used if merging it into an Invoice Template")>
    Public Property PracticeLogoFile As String
        Get
            Return _PracticeLogoFile
        End Get
        Set(value As String)
            _PracticeLogoFile = value
        End Set
    End Property

    ''' <summary>
    ''' Returned exactly as set, so leading or trailing spaces carry through to any merge that uses
    ''' it.
    ''' </summary>
    <Description("The Practice Name - used when merging Invoice Templates, Letters, Reminders")>
    Public Property PracticeName As String
        Get
            Return _PracticeName
        End Get
        Set(value As String)
            _PracticeName = value
        End Set
    End Property

    ''' <summary>
    ''' The accessor does no trimming or case folding, so any filtering sees the exact stored text.
    ''' </summary>
    <Description("Holiday Location - used to filter locations on holidays imported from Outlook")>
    Public Property HolidayLocation As String
        Get
            Return _HolidayLocation
        End Get
        Set(value As String)
            _HolidayLocation = value
        End Set
    End Property

    ''' <summary>
    ''' Path string stored unchanged, with no existence or format check.
    ''' </summary>
    <Description("Holiday File Path - used to locate the path/file of Ourlook's holiday data")>
    Public Property HolidayFile As String
        Get
            Return _HolidayFile
        End Get
        Set(value As String)
            _HolidayFile = value
        End Set
    End Property

    ''' <summary>
    ''' Only the flag is held here; assigning it does not refresh any display.
    ''' </summary>
    <Description("Show Outlook Holidays - If true, MelreLio will display the holidays from Outlook")>
    Public Property ShowOutlookHolidaysInAppointmentBook As Boolean
        Get
            Return _ShowOutlookHolidaysInAppointmentBook
        End Get
        Set(value As Boolean)
            _ShowOutlookHolidaysInAppointmentBook = value
        End Set
    End Property

    ''' <summary>
    ''' Kept as a String rather than a number, so leading zeros survive; the setter does not check
    ''' the identifier's length or digits.
    ''' </summary>
    <Description("The Health Provider Identifier for the practice (HPI-O) - required for HI and PCEHR service integration")>
    Public Property PracticeHPIO As String
        Get
            Return _PracticeHPIO
        End Get
        Set(value As String)
            _PracticeHPIO = value
        End Set
    End Property

    ''' <summary>
    ''' The description maps codes 1 to 12 to kinds of practice, but the setter accepts any Integer,
    ''' so 0 or 99 is stored as is and readers must cope with codes outside that list.
    ''' </summary>
    <Description("Numeric Practice Type 1 Dietitian 2 Diabetes 3 Exercise 4 Physiotherapist 5 Psychologist 6 Cosmetic 7 Massage 8 Speech 9 Chiro 10 Other 11 Oral Surgeon12 Psychologist - ATAPS")>
    Public Property PracticeType As Integer
        Get
            Return _PracticeType
        End Get
        Set(value As Integer)
            _PracticeType = value
        End Set
    End Property

    ''' <summary>
    ''' A string rather than an enum, as is PreferredExcelSaveType below, so an unknown type name is
    ''' stored without complaint.
    ''' </summary>
    <Description("Preferred Document Type used when saving a document to the Client Record or file system")>
    Public Property PreferredDocType As String
        Get
            Return _PreferredDocType
        End Get
        Set(value As String)
            _PreferredDocType = value
        End Set
    End Property

    <Description("Preferred Excel Format Type used when saving an Excel document to the Client Record or file system")>
    Public Property PreferredExcelSaveType As String
        Get
            Return _PreferredExcelSaveType
        End Get
        Set(value As String)
            _PreferredExcelSaveType = value
        End Set
    End Property

    ''' <summary>
    ''' Flag only; it does not itself alter any layout.
    ''' </summary>
    <Description("Dietary Calculations like BMI are included in the Psychologist layout")>
    Public Property PsychDietCalculations As Boolean
        Get
            Return _PsychDietCalculations
        End Get
        Set(value As Boolean)
            _PsychDietCalculations = value
        End Set
    End Property

    ''' <summary>
    ''' Independent of ReferralNetID and ReferralNetPassword; setting it True does not check that
    ''' those are filled in.
    ''' </summary>
    <Description("ReferralNet integration is Active - allows users to select to send messages from the Letter Editor via ReferralNet")>
    Public Property ReferralNetActive As Boolean
        Get
            Return _ReferralNetActive
        End Get
        Set(value As Boolean)
            _ReferralNetActive = value
        End Set
    End Property

    ''' <summary>
    ''' Per the description the value excludes the 'urnrefnet:' prefix; the setter neither strips
    ''' nor adds it, so a value typed with the prefix keeps it.
    ''' </summary>
    <Description("The ReferralNet ID used to send messages - excluding the 'urnrefnet:' at the start")>
    Public Property ReferralNetID As String
        Get
            Return _ReferralNetID
        End Get
        Set(value As String)
            _ReferralNetID = value
        End Set
    End Property

    ''' <summary>
    ''' Returned exactly as stored; this accessor does no encoding or decoding of its own.
    ''' </summary>
    <Description("The ReferralNet password used to access the ReferralNet network")>
    Public Property ReferralNetPassword As String
        Get
            Return _ReferralNetPassword
        End Get
        Set(value As String)
            _ReferralNetPassword = value
        End Set
    End Property

    ''' <summary>
    ''' Folder path held unchanged; no trailing separator is added or removed.
    ''' </summary>
    <Description("The location where ReferralNet documents are saved prior to being sent")>
    Public Property ReferralNetOutgoingFolder As String
        Get
            Return _ReferralNetOutgoingFolder
        End Get
        Set(value As String)
            _ReferralNetOutgoingFolder = value
        End Set
    End Property

    ''' <summary>
    ''' Stored as given, for example a UNC path like the one in the description; the accessor does
    ''' not test that it is reachable.
    ''' </summary>
    <Description("The full path to the Network Document location eg: \\server\share\myPracticeDocuments")>
    Public Property RemoteDocumentPath As String
        Get
            Return _RemoteDocumentPath
        End Get
        Set(value As String)
            _RemoteDocumentPath = value
        End Set
    End Property

    ''' <summary>
    ''' Plain flag; setting it starts nothing immediately and only records the preference.
    ''' </summary>
    <Description("Show the startup wizard intro when starting the program")>
    Public Property RunStartupWizard As Boolean
        Get
            Return _RunStartupWizard
        End Get
        Set(value As Boolean)
            _RunStartupWizard = value
        End Set
    End Property

    ''' <summary>
    ''' Device name kept as text; no lookup against installed scanners happens here.
    ''' </summary>
    <Description("Selected Scanner used when adding documents to a Client File")>
    Public Property ScannerName As String
        Get
            Return _ScannerName
        End Get
        Set(value As String)
            _ScannerName = value
        End Set
    End Property

    ''' <summary>
    ''' The description names True as the default, but the getter supplies no default itself and
    ''' returns whatever the field holds.
    ''' </summary>
    <Description("Send an Error Report to MelreLio HQ if an error occurs. Default = True")>
    Public Property SendErrorReport As Boolean
        Get
            Return _SendErrorReport
        End Get
        Set(value As Boolean)
            _SendErrorReport = value
        End Set
    End Property

    <Description("Show any All Day appointments in the Time Cells (instead of the Day Header). Default = False")>
    Public Property ShowAllDayAppointmentsInTimeCells As Boolean
        Get
            Return _ShowAllDayAppointmentsInTimeCells
        End Get
        Set(value As Boolean)
            _ShowAllDayAppointmentsInTimeCells = value
        End Set
    End Property

    ''' <summary>
    ''' Like the other startup flags, it only records a preference.
    ''' </summary>
    <Description("Load the Appointment Book when starting the program. Default = True")>
    Public Property ShowAppointmentBookOnStartup As Boolean
        Get
            Return _ShowAppointmentBookOnStartup
        End Get
        Set(value As Boolean)
            _ShowAppointmentBookOnStartup = value
        End Set
    End Property

    <Description("Show the Notes entered in the Appointment Details, in the Appointment Book screen")>
    Public Property ShowApptNotesInApptBook As Boolean
        Get
            Return _ShowApptNotesInApptBook
        End Get
        Set(value As Boolean)
            _ShowApptNotesInApptBook = value
        End Set
    End Property

    ''' <summary>
    ''' The description limits the effect to Day View; the flag itself is stored whatever view is
    ''' current.
    ''' </summary>
    <Description("Filters the Practitioners shown in the Appointment book based on the availability of each Practitioner on the selected day.  Only works in 'Day View'")>
    Public Property ShowAvailablePractitionersOnly As Boolean
        Get
            Return _ShowAvailablePractitionersOnly
        End Get
        Set(value As Boolean)
            _ShowAvailablePractitionersOnly = value
        End Set
    End Property

    <Description("Hide or show the Body Chart tab in Client Details")>
    Public Property ShowBodyChart As Boolean
        Get
            Return _ShowBodyChart
        End Get
        Set(value As Boolean)
            _ShowBodyChart = value
        End Set
    End Property

    <Description("Load the Client Details screen when starting the program. Default = False")>
    Public Property ShowClientDetailsOnStartup As Boolean
        Get
            Return _ShowClientDetailsOnStartup
        End Get
        Set(value As Boolean)
            _ShowClientDetailsOnStartup = value
        End Set
    End Property

    ''' <summary>
    ''' One flag covers both the Client Details screen and appointment tooltips; they cannot be set
    ''' separately through this property.
    ''' </summary>
    <Description("Show the Clients picture (if available) in both the Client Details screen and the Tooltip when hovering over an Appointment.")>
    Public Property ShowClientImages As Boolean
        Get
            Return _ShowClientImages
        End Get
        Set(value As Boolean)
            _ShowClientImages = value
        End Set
    End Property

    <Description("Retrieve and load the Client Phone Numbers into the Appointment Book.")>
    Public Property ShowClientPhonesInApptBook As Boolean
        Get
            Return _ShowClientPhonesInApptBook
        End Get
        Set(value As Boolean)
            _ShowClientPhonesInApptBook = value
        End Set
    End Property

    <Description("Display icons that designate what reminders are required/sent, whether the CLient has arrived etc.")>
    Public Property ShowImagesInApptBook As Boolean
        Get
            Return _ShowImagesInApptBook
        End Get
        Set(value As Boolean)
            _ShowImagesInApptBook = value
        End Set
    End Property

    <Description("Show the Invoice Item ID when selecting a Product/Service - useful when a practice has a large qty of Items.")>
    Public Property ShowInvoiceItemIDInDropdowns As Boolean
        Get
            Return _ShowInvoiceItemIDInDropdowns
        End Get
        Set(value As Boolean)
            _ShowInvoiceItemIDInDropdowns = value
        End Set
    End Property

    <Description("Display the Chart legend in the Client Analysis charts.")>
    Public Property ShowLegendInStatsCharts As Boolean
        Get
            Return _ShowLegendInStatsCharts
        End Get
        Set(value As Boolean)
            _ShowLegendInStatsCharts = value
        End Set
    End Property

    ''' <summary>
    ''' The description ties this to slower loading; the property only stores the choice.
    ''' </summary>
    <Description("Shows the Outstanding Balance in the Appointment Details (will slow load time)")>
    Public Property ShowOutstandingBalance As Boolean
        Get
            Return _ShowOutstandingBalance
        End Get
        Set(value As Boolean)
            _ShowOutstandingBalance = value
        End Set
    End Property

    ''' <summary>
    ''' The description gives "1/6" as the shown form; the property holds only the on/off flag, not
    ''' the counts.
    ''' </summary>
    <Description("Shows the Referrals used/available eg 1/6 (will slow load time)")>
    Public Property ShowReferralCount As Boolean
        Get
            Return _ShowReferralCount
        End Get
        Set(value As Boolean)
            _ShowReferralCount = value
        End Set
    End Property

    ''' <summary>
    ''' The description text is empty, so a property grid shows no help for it; any Integer,
    ''' including zero or negative, is stored.
    ''' </summary>
    <Description("")>
    Public Property ShowTopN As Integer
        Get
            Return _ShowTopN
        End Get
        Set(value As Integer)
            _ShowTopN = value
        End Set
    End Property

    <Description("Visual skin (colour) of the application")>
    Public Property Skin As String
        Get
            Return _Skin
        End Get
        Set(value As String)
            _Skin = value
        End Set
    End Property

    ''' <summary>
    ''' Stored verbatim alongside SMSAUUsername; the two are independent, so either can be set
    ''' without the other.
    ''' </summary>
    <Description("SMSGlobal Password")>
    Public Property SMSAUPassword As String
        Get
            Return _SMSAUPassword
        End Get
        Set(value As String)
            _SMSAUPassword = value
        End Set
    End Property

    <Description("SMSGlobal Username")>
    Public Property SMSAUUsername As String
        Get
            Return _SMSAUUsername
        End Get
        Set(value As String)
            _SMSAUUsername = value
        End Set
    End Property

    ''' <summary>
    ''' Any Integer is accepted and not clamped; the colour switch the description mentions depends
    ''' on this number as stored.
    ''' </summary>
    <Description("Threshold where the SMS Balance shown on the Main screen will turn from green to red.")>
    Public Property SMSBalanceThreshold As Integer
        Get
            Return _SMSBalanceThreshold
        End Get
        Set(value As Integer)
            _SMSBalanceThreshold = value
        End Set
    End Property

    ''' <summary>
    ''' The description defines 0, 1 and 2, but any Integer is stored, so a value such as 3 reaches
    ''' readers unchanged.
    ''' </summary>
    <Description("Allow replies to SMS Messages - 0 = No replies, 1 = Reply to registered email address, 2 = Reply to designated number.")>
    Public Property SMSGlobalReplies As Integer
        Get
            Return _SMSGlobalReplies
        End Get
        Set(value As Integer)
            _SMSGlobalReplies = value
        End Set
    End Property

    ''' <summary>
    ''' Text as given; no length limit is applied here.
    ''' </summary>
    <Description("Header or Reply number to be shown to Client when SMS message is received.")>
    Public Property SMSHeader As String
        Get
            Return _SMSHeader
        End Get
        Set(value As String)
            _SMSHeader = value
        End Set
    End Property

    ''' <summary>
    ''' Seconds per the description, with 10 named as the default; no unit conversion or minimum is
    ''' applied, so 0 is stored as 0.
    ''' </summary>
    <Description("Timeout value when sending email (seconds). Default = 10")>
    Public Property SMTPTimeout As Integer
        Get
            Return _SMTPTimeout
        End Get
        Set(value As Integer)
            _SMTPTimeout = value
        End Set
    End Property

    ''' <summary>
    ''' Any Integer is accepted, including values outside the TCP range of 1 to 65535; the default
    ''' of 25 in the description is not applied by this accessor.
    ''' </summary>
    <Description("SMTP Port to be used when sending email.  Default = 25 Note that some ISPs block port 25 eg Bigpond.")>
    Public Property SMTPPort As Integer
        Get
            Return _SMTPPort
        End Get
        Set(value As Integer)
            _SMTPPort = value
        End Set
    End Property

#End Region

End Class
End Namespace
