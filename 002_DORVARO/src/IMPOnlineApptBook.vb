' Declares a COM-visible dual interface for an online appointment book. It lets callers query
' booked appointments and practitioner availability, list appointments for a date, and book or
' cancel an appointment by ID. Every member returns a String, and query results come back through
' a ByRef DataTable or Object array.
Imports System.Runtime.InteropServices

''' <summary>
''' Online Appointment Book API
''' </summary>
<ComVisible(True)> _
<InterfaceType(ComInterfaceType.InterfaceIsDual)> _
<Guid("0EC64081-45F2-4A54-9526-89A61941BC2E")> _
Public Interface IMPOnlineApptBook
    Function GetAllBookedAppointments(ByVal AppointmentDate As String, ByVal DaysInFuture As Integer, ByRef Slots As DataTable) As String

    Function GetPractitionerAvailability(ByVal StartDate As String, ByVal DaysInFuture As Integer, ByRef Slots As DataTable) As String

    Function Initialise(ByVal DeveloperGUID As String) As String

    Function GetAppointmentsForDateA(ByVal AppointmentDate As String, ByVal Description As String, ByRef Slots As Object()) As String

    ''' <summary>
    ''' Differs from the other GetAppointmentsForDateA overload only by the extra DaysInFuture
    ''' argument.
    ''' </summary>
    Function GetAppointmentsForDateA(ByVal AppointmentDate As String, ByVal Description As String, ByVal DaysInFuture As Integer, ByRef Slots As Object()) As String

    Function BookAppointment(ByVal ApptID As Integer, ByVal Description As String) As String

    Function CancelAppointment(ByVal ApptID As Integer, ByVal Description As String) As String

End Interface
