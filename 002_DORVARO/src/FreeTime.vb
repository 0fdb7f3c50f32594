Imports DevExpress.XtraScheduler
Imports System.Security.Cryptography
Imports System.Text

''' <summary>
''' Reads the two scheduler storages of SchedulerDataStorage: the practitioners' availability
''' (PractitionerSchedule) and their appointments. Each Get fills one DataTable for the window of
''' DaysInFuture days from the date (time of day dropped). Only the practitioners bound as
''' resources (online booking enabled) are read; cancelled appointments take no time.
''' </summary>
<System.Runtime.InteropServices.ComVisible(False)> Public Class FreeTime

    Private ReadOnly _availabilityStorage As SchedulerStorage
    Private ReadOnly _appointmentsStorage As SchedulerStorage

    ''' <summary>Start, End, PractitionerID, LocationID and Hash of each free slot.</summary>
    Public freeApptDatatable As DataTable
    ''' <summary>One row a practitioner and day with availability, in the columns OnlineBookingMain reads.</summary>
    Public availableTimeDatatable As DataTable
    ''' <summary>Practitioner, date, start, end, start and end Unix times, appointment GUID, approved.</summary>
    Public allBookedApptDatatable As DataTable

    Public Sub New(availabilityStorage As SchedulerStorage, appointmentsStorage As SchedulerStorage)
        _availabilityStorage = availabilityStorage
        _appointmentsStorage = appointmentsStorage
    End Sub

    ''' <summary>
    ''' Each practitioner's free time cut, from the start of each free stretch, into slots of their
    ''' OnlineBookingDefaultDuration minutes; a shorter remainder is left out, as is a practitioner
    ''' with no duration.
    ''' </summary>
    Public Sub GetAllAvailableAppointments(AppointmentDate As Date, DaysInFuture As Integer)
        freeApptDatatable = NewTable("Start", GetType(Date), "End", GetType(Date), "PractitionerID", GetType(Integer), "LocationID", GetType(Integer), "Hash", GetType(Integer))
        For Each practitioner In _appointmentsStorage.Resources.Items
            Dim length As Integer = CInt(practitioner.CustomFields("OnlineBookingDefaultDuration"))
            If length <= 0 Then Continue For
            For Each free In GetFreeTime(practitioner.Id, AppointmentDate.Date, AppointmentDate.Date.AddDays(DaysInFuture))
                Dim slotStart As Date = free.Start
                Do While slotStart.AddMinutes(length) <= free.End
                    Dim locationID As Integer = CInt(Val(free.Location))
                    freeApptDatatable.Rows.Add(slotStart, slotStart.AddMinutes(length), practitioner.Id, locationID, SlotHash(practitioner.Id, locationID, slotStart, slotStart.AddMinutes(length)))
                    slotStart = slotStart.AddMinutes(length)
                Loop
            Next
        Next
    End Sub

    ''' <summary>
    ''' For each practitioner and day: the first start and last end of the day's availability, and
    ''' as lunch break the gap after its first stretch when there are two or more (else empty).
    ''' Times are "HH:mm" text.
    ''' </summary>
    Public Sub GetPractitionerAvailability(AppointmentDate As Date, DaysInFuture As Integer)
        availableTimeDatatable = NewTable("PractitionerID", GetType(Integer), "Practitioner", GetType(String), "AppointmentDate", GetType(Date), "SlotLength", GetType(Integer),
                                          "MinimumTime", GetType(String), "MaximumTime", GetType(String), "LunchBreakStart", GetType(String), "LunchBreakEnd", GetType(String))
        Dim availability = _availabilityStorage.Appointments.Items
        For Each practitioner In _appointmentsStorage.Resources.Items
            For d As Integer = 0 To DaysInFuture - 1
                Dim day As Date = AppointmentDate.Date.AddDays(d)
                Dim blocks = Clip(availability.Where(Function(a) CInt(a.ResourceId) = CInt(practitioner.Id)), day, day.AddDays(1))
                If blocks.Count = 0 Then Continue For
                blocks = blocks.OrderBy(Function(a) a.Start).ToList()
                Dim lunchStart As String = If(blocks.Count > 1, blocks(0).End.ToString("HH:mm"), "")
                Dim lunchEnd As String = If(blocks.Count > 1, blocks(1).Start.ToString("HH:mm"), "")
                availableTimeDatatable.Rows.Add(practitioner.Id, practitioner.Caption, day, CInt(practitioner.CustomFields("OnlineBookingDefaultDuration")),
                                                blocks(0).Start.ToString("HH:mm"), blocks.Max(Function(a) a.End).ToString("HH:mm"), lunchStart, lunchEnd)
            Next
        Next
    End Sub

    ''' <summary>
    ''' The practitioners' appointments that start in the window; Approved is False for a
    ''' cancelled one.
    ''' </summary>
    Public Sub GetBookedAppointments(AppointmentDate As Date, DaysInFuture As Integer)
        allBookedApptDatatable = NewTable("PractitionerID", GetType(Integer), "AppointmentDate", GetType(Date), "StartTime", GetType(Date), "EndTime", GetType(Date),
                                          "StartTimestamp", GetType(Long), "EndTimestamp", GetType(Long), "AppointmentGUID", GetType(String), "Approved", GetType(Boolean))
        Dim ids = _appointmentsStorage.Resources.Items.Select(Function(r) CInt(r.Id)).ToList()
        For Each a In _appointmentsStorage.Appointments.Items
            If ids.Contains(CInt(a.ResourceId)) AndAlso a.Start >= AppointmentDate.Date AndAlso a.Start < AppointmentDate.Date.AddDays(DaysInFuture) Then
                allBookedApptDatatable.Rows.Add(a.ResourceId, a.Start.Date, a.Start, a.End, New DateTimeOffset(a.Start).ToUnixTimeSeconds(), New DateTimeOffset(a.End).ToUnixTimeSeconds(),
                                                a.AppointmentId.ToString(), Not IsCancelled(a))
            End If
        Next
    End Sub

    ''' <summary>The practitioner's availability in the window less their appointments that are not cancelled.</summary>
    Private Function GetFreeTime(practitionerID As Integer, fromDate As Date, toDate As Date) As List(Of Appointment)
        Dim free = Clip(_availabilityStorage.Appointments.Items.Where(Function(a) CInt(a.ResourceId) = practitionerID), fromDate, toDate)
        For Each busy In _appointmentsStorage.Appointments.Items.Where(Function(a) CInt(a.ResourceId) = practitionerID AndAlso Not IsCancelled(a))
            Dim rest As New List(Of Appointment)
            For Each f In free
                If busy.Start >= f.End OrElse busy.End <= f.Start Then
                    rest.Add(f)
                Else
                    If busy.Start > f.Start Then rest.Add(Stretch(f.Start, busy.Start, f.Location))
                    If busy.End < f.End Then rest.Add(Stretch(busy.End, f.End, f.Location))
                End If
            Next
            free = rest
        Next
        Return free.OrderBy(Function(a) a.Start).ToList()
    End Function

    ''' <summary>The parts of the items that lie between fromDate and toDate.</summary>
    Private Shared Function Clip(items As IEnumerable(Of Appointment), fromDate As Date, toDate As Date) As List(Of Appointment)
        Return items.Where(Function(a) a.Start < toDate AndAlso a.End > fromDate) _
                    .Select(Function(a) Stretch(If(a.Start > fromDate, a.Start, fromDate), If(a.End < toDate, a.End, toDate), a.Location)).ToList()
    End Function

    Private Shared Function Stretch(fromDate As Date, toDate As Date, location As String) As Appointment
        Return New Appointment With {.Start = fromDate, .End = toDate, .Location = location}
    End Function

    ''' <summary>Cancelled in the practice, or by the library's CancelAppointment (status 7).</summary>
    Private Shared Function IsCancelled(a As Appointment) As Boolean
        Return CBool(a.CustomFields("AppointmentCancelled")) OrElse CInt(a.Status) = 7
    End Function

    ''' <summary>The same number for the same practitioner, location, start and end on every run.</summary>
    Private Shared Function SlotHash(practitionerID As Integer, locationID As Integer, slotStart As Date, slotEnd As Date) As Integer
        Dim key As String = String.Format("{0}|{1}|{2:yyyyMMddHHmm}|{3:yyyyMMddHHmm}", practitionerID, locationID, slotStart, slotEnd)
        Using md5 As MD5 = MD5.Create()
            Return BitConverter.ToInt32(md5.ComputeHash(Encoding.UTF8.GetBytes(key)), 0)
        End Using
    End Function

    ''' <summary>A table with the given column names and types, in pairs.</summary>
    Private Shared Function NewTable(ParamArray columns() As Object) As DataTable
        Dim table As New DataTable
        For i As Integer = 0 To columns.Length - 1 Step 2
            table.Columns.Add(CStr(columns(i)), CType(columns(i + 1), Type))
        Next
        Return table
    End Function

End Class
