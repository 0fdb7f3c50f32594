Imports System.Runtime.InteropServices
Imports DevExpress.Xpo

''' <summary>
''' The online appointment book. Each call runs through a SchedulerDataStorage for its window,
''' hands its results back through Slots and returns "0" on success, else the storage's message.
''' </summary>
<ComVisible(True)> <ClassInterface(ClassInterfaceType.None)>
Public Class MPOnlineApptBook
    Implements IMPOnlineApptBook

    ''' <summary>
    ''' Connects to the practice database named by MPSettings (the registry) unless the caller
    ''' has already set XpoDefault.DataLayer.
    ''' </summary>
    Public Function Initialise(DeveloperGUID As String) As String Implements IMPOnlineApptBook.Initialise
        If XpoDefault.DataLayer Is Nothing Then
            Dim settings As New MPSettings
            settings.LoadSettings()
            XpoDefault.DataLayer = XpoDefault.GetDataLayer(DB.MSSqlConnectionProvider.GetConnectionString(settings.LocalSQLServer, settings.LocalDBUsername, settings.LocalDBPassword, settings.LocalDBName), DB.AutoCreateOption.SchemaOnly)
        End If
        Return "0"
    End Function

    Public Function GetAllBookedAppointments(AppointmentDate As String, DaysInFuture As Integer, ByRef Slots As DataTable) As String Implements IMPOnlineApptBook.GetAllBookedAppointments
        Slots = New SchedulerDataStorage(CDate(AppointmentDate), "", DaysInFuture).GetAllBookedAppointments()
        Return "0"
    End Function

    Public Function GetPractitionerAvailability(StartDate As String, DaysInFuture As Integer, ByRef Slots As DataTable) As String Implements IMPOnlineApptBook.GetPractitionerAvailability
        Slots = New SchedulerDataStorage(CDate(StartDate), "", DaysInFuture).GetPractitionerAvailablility()
        Return "0"
    End Function

    ''' <summary>The slots of that one day (see the other form).</summary>
    Public Function GetAppointmentsForDateA(AppointmentDate As String, Description As String, ByRef Slots As Object()) As String Implements IMPOnlineApptBook.GetAppointmentsForDateA
        Return GetAppointmentsForDateA(AppointmentDate, Description, 1, Slots)
    End Function

    ''' <summary>
    ''' With no Description, the pool of online slots for the window after it is brought in step
    ''' with the free time; with one, the slots that the client of that Description has booked.
    ''' </summary>
    Public Function GetAppointmentsForDateA(AppointmentDate As String, Description As String, DaysInFuture As Integer, ByRef Slots As Object()) As String Implements IMPOnlineApptBook.GetAppointmentsForDateA
        Dim storage As New SchedulerDataStorage(CDate(AppointmentDate), Description, DaysInFuture)
        Slots = If(String.IsNullOrEmpty(Description), storage.GetFreeSlots(), storage.GetAppointmentsForClient())
        Return "0"
    End Function

    Public Function BookAppointment(ApptID As Integer, Description As String) As String Implements IMPOnlineApptBook.BookAppointment
        Return Result(New SchedulerDataStorage().BookAppointment(ApptID, Description))
    End Function

    ''' <summary>
    ''' Books the slot of the same practitioner, start and end; returns the new appointment's GUID,
    ''' or an empty string when the slot is missing or taken (OnlineBookingMain stores only a GUID).
    ''' </summary>
    Public Function BookAppointment(mpob As MPOnlineBooking) As String
        Dim booked As String = New SchedulerDataStorage().BookAppointment(mpob)
        Return If(Guid.TryParse(booked, Nothing), booked, "")
    End Function

    Public Function CancelAppointment(ApptID As Integer, Description As String) As String Implements IMPOnlineApptBook.CancelAppointment
        Return Result(New SchedulerDataStorage().CancelAppointment(ApptID, Description))
    End Function

    ''' <summary>Cancels the booking that holds mpob's AppointmentGUID.</summary>
    Public Function CancelAppointment(mpob As MPOnlineBooking) As String
        Return Result(New SchedulerDataStorage().CancelAppointment(mpob))
    End Function

    ''' <summary>The storage's empty string for success becomes "0".</summary>
    Private Shared Function Result(message As String) As String
        Return If(String.IsNullOrEmpty(message), "0", message)
    End Function

End Class
