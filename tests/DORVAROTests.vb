Imports DevExpress.Data.Filtering
Imports DevExpress.Xpo
Imports DORVARO
Imports Microsoft.Win32

' XpoDefault.DataLayer is shared by the whole process, so no two tests run at once.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The online appointment book against the SQL Server stand-in. Practitioner 9101 (online booking,
''' 30-minute slots) and 9102 (online booking off) are available 09:00-12:00 and 13:00-15:00 (9102
''' 09:00-12:00) on each test day but day 6; 9101 has a 10:00-10:45 appointment and a cancelled
''' 13:00-14:00 one on each day. Each test works on its own day, and the rows of both practitioners
''' are made anew once a run.
''' </summary>
Public Class DORVAROTests
    ''' <summary>
    ''' P is the practitioner who takes online bookings and Q the one who does not; P's id also
    ''' serves as the location and label id in the rows made below.
    ''' </summary>
    Const P As Integer = 9101, Q As Integer = 9102
    Shared ReadOnly Day0 As Date = #2031-03-03#
    ''' <summary>
    ''' xUnit makes a new instance of the class for each test, so the constructor runs every time.
    ''' This shared flag lets only the first run clear and rebuild the rows, and later tests see
    ''' earlier tests' changes on those tests' own days.
    ''' </summary>
    Shared prepared As Boolean
    ''' <summary>
    ''' Each test gets its own book object, but all of them share the process-wide data layer that
    ''' Initialise keeps once it is set.
    ''' </summary>
    ReadOnly book As New MPOnlineApptBook

    Public Sub New()
        If prepared Then Return
        ' The registry values are written before Initialise, which connects from them when no data
        ' layer is set yet (see the Initialise test); "0" is its success answer.
        WriteRegistrySettings()
        Assert.Equal("0", book.Initialise(""))
        Dim uow As New UnitOfWork(XpoDefault.DataLayer)
        ' Old rows go child first: booking slots, then each appointment's reminder (keyed by the
        ' appointment GUID) before the appointment, then both practitioners' availability. ToList
        ' takes a copy, so deleting does not change the collection being walked.
        For Each o In New XPCollection(Of OnlineBooking)(uow, CriteriaOperator.Parse("PractitionerID = ?", P)).ToList()
            o.Delete()
        Next
        For Each a In New XPCollection(Of Appointments)(uow, CriteriaOperator.Parse("PractitionerID = ?", P)).ToList()
            Dim reminder = uow.GetObjectByKey(Of AppointmentReminder)(a.AppointmentGUID)
            If reminder IsNot Nothing Then reminder.Delete()
            a.Delete()
        Next
        For Each s In New XPCollection(Of PractitionerSchedule)(uow, CriteriaOperator.Parse("ResourceID = ? OR ResourceID = ?", P, Q)).ToList()
            s.Delete()
        Next
        uow.CommitChanges()
        ' The location is made once and kept; its name is what each of P's slots reports as
        ' Location. Constructing it with the unit of work is enough for the final commit to save
        ' it.
        If uow.GetObjectByKey(Of Locations)(P) Is Nothing Then
            Dim room As New Locations(uow) With {.LocationID = P, .Location = "Test room"}
        End If
        For Each id In {P, Q}
            ' Reuses the user row if it exists, else makes one; only P is enabled for online
            ' booking, and the 30-minute default duration sets the slot length.
            Dim u As Users = If(uow.GetObjectByKey(Of Users)(id), New Users(uow) With {.UserID = id})
            u.UserFirstname = "Online" : u.UserLastName = "Tester " & id
            u.OnlineBookingEnabled = (id = P) : u.OnlineBookingDefaultDuration = 30
        Next
        ' Each test works on one of these days (0 to 5, 7 or 8), so what one test books does not
        ' move another's slots; day 9 is left for the duplicate-availability check.
        For d As Integer = 0 To 8
            If d = 6 Then Continue For
            Available(uow, P, d, 9, 12) : Available(uow, P, d, 13, 15) : Available(uow, Q, d, 9, 12)
            AddAppointment(uow, d, "10:00", "10:45", False)
            AddAppointment(uow, d, "13:00", "14:00", True)
        Next
        uow.CommitChanges()
        ' Set only after the commit, so a setup that throws is tried again by the next test.
        prepared = True
    End Sub

    ''' <summary>The practice database as MPSettings reads it: the program's server and database settings.</summary>
    Private Shared Sub WriteRegistrySettings()
        Dim key As String = MPSettings.STR_REGKEY_APP
        ' Server and database come from the test project's settings; the password is stored as
        ' Encrypt's output, not as plain text.
        Registry.SetValue(key, "LocalSQLServer", Global.My.MySettings.Default.myPracticeServer)
        Registry.SetValue(key, "LocalDBName", Global.My.MySettings.Default.myPracticeDBName)
        Registry.SetValue(key, "LocalDBUsername", "sa")
        Registry.SetValue(key, "LocalDBPassword", GarnoTor.CryptorEngine.Encrypt("test password", True))
    End Sub

    Private Shared Sub Available(uow As UnitOfWork, practitioner As Integer, d As Integer, fromHour As Integer, toHour As Integer)
        ' Location holds P's id as text, the key of the Test room row, whatever the practitioner;
        ' the block runs from fromHour to toHour on day d.
        Dim s As New PractitionerSchedule(uow) With {.ResourceID = practitioner, .Location = CStr(P), .Subject = "Online",
            .StartDate = Day0.AddDays(d).AddHours(fromHour), .EndDate = Day0.AddDays(d).AddHours(toHour)}
    End Sub

    Private Shared Function AddAppointment(uow As UnitOfWork, d As Integer, startTime As String, endTime As String, cancelled As Boolean) As Appointments
        ' Each call makes a fresh appointment for P with a new client GUID; the cancelled flag
        ' lets the setup add a row that blocks no slots (13:00 is still offered).
        Return New Appointments(uow) With {.AppointmentGUID = Guid.NewGuid, .PractitionerID = P, .LabelID = P, .StatusID = 1, .ClientGUID = Guid.NewGuid,
            .AppointmentStartTime = At(d, startTime), .AppointmentEndTime = At(d, endTime), .AppointmentCancelled = cancelled, .AppointmentNotes = "Made by the test"}
    End Function

    Private Shared Function At(d As Integer, time As String) As Date
        ' At(2, "09:30") is day 2 plus a parsed time of day of 9 hours 30 minutes.
        Return Day0.AddDays(d).Add(TimeSpan.Parse(time))
    End Function

    Private Shared Function DayText(d As Integer) As String
        Return Format(Day0.AddDays(d), "yyyy-MM-dd")
    End Function

    ''' <summary>Practitioner 9101's slots in the pool for day d (one-day form), by start.</summary>
    Private Function SlotsOf(d As Integer) As List(Of OnlineBookingSlot)
        Dim slots As Object() = Nothing
        ' An empty description asks for free slots, and each call also brings the pool up to date
        ' with availability and appointments. Sorting P's slots by start makes indexes name fixed
        ' times: on an unchanged day free(0) is 09:00, free(1) 09:30 and free(6) 14:00.
        Assert.Equal("0", book.GetAppointmentsForDateA(DayText(d), "", slots))
        Return slots.Cast(Of OnlineBookingSlot).Where(Function(s) s.PractitionerID = CStr(P)).OrderBy(Function(s) s.AppointmentTime).ToList()
    End Function

    Private Shared Function Slot(id As Integer) As OnlineBooking
        ' A new unit of work per read loads the row's current values rather than a copy held by an
        ' earlier session.
        Return New UnitOfWork(XpoDefault.DataLayer).GetObjectByKey(Of OnlineBooking)(id)
    End Function

    Private Shared Function Appointment(guid As Guid) As Appointments
        Return New UnitOfWork(XpoDefault.DataLayer).GetObjectByKey(Of Appointments)(guid)
    End Function

    <Fact>
    Public Sub InitialiseConnectsFromTheRegistryOnlyWhenNoDataLayerIsSet()
        ' With a data layer already set, Initialise keeps it; with none, it builds one from the
        ' registry values the constructor wrote, shown by reading user 9101 through it. The
        ' finally puts the shared layer back for later tests.
        Dim existing = XpoDefault.DataLayer
        Assert.Equal("0", book.Initialise(""))
        Assert.Same(existing, XpoDefault.DataLayer)
        XpoDefault.DataLayer = Nothing
        Try
            Assert.Equal("0", book.Initialise(""))
            Assert.NotNull(XpoDefault.DataLayer)
            Assert.Equal("Online Tester 9101", New UnitOfWork(XpoDefault.DataLayer).GetObjectByKey(Of Users)(P).UserFirstLastName)
        Finally
            XpoDefault.DataLayer = existing
        End Try
    End Sub

    <Fact>
    Public Sub FreeSlotsAreTheAvailabilityLessTheAppointmentsAndFollowNewAppointments()
        Dim slots = SlotsOf(0)
        ' P's 09:00-12:00 less 10:00-10:45 leaves 09:00-10:00 and 10:45-12:00, giving 09:00,
        ' 09:30, 10:45 and 11:15 (11:45 would end past 12:00); the cancelled 13:00-14:00
        ' appointment blocks nothing, so 13:00-15:00 gives four more.
        Assert.Equal({"09:00", "09:30", "10:45", "11:15", "13:00", "13:30", "14:00", "14:30"}, slots.Select(Function(s) s.AppointmentTime.ToString("HH:mm")))
        Assert.All(slots, Sub(s) Assert.Equal(30.0, (s.AppointmentEndTime - s.AppointmentTime).TotalMinutes))
        Assert.All(slots, Sub(s) Assert.Equal("Test room", s.Location))
        Dim ids = slots.Select(Function(s) s.ApptID).ToList()
        Dim slots9102 As Object() = Nothing
        book.GetAppointmentsForDateA(DayText(0), "", slots9102)
        ' Q has availability but online booking off, so none of Q's slots may appear.
        Assert.DoesNotContain(slots9102.Cast(Of OnlineBookingSlot), Function(s) s.PractitionerID = CStr(Q))
        ' The same free time gives the same slots again, and a new appointment takes its slots away.
        Assert.Equal(ids, SlotsOf(0).Select(Function(s) s.ApptID))
        Dim uow As New UnitOfWork(XpoDefault.DataLayer)
        ' 13:50-14:20 overlaps the 13:30 and 14:00 slots and leaves 14:20-15:00 free, so one slot
        ' now starts at 14:20 and 14:30 is gone: slots are cut from the start of each free gap,
        ' not on a fixed half-hour grid.
        AddAppointment(uow, 0, "13:50", "14:20", False)
        uow.CommitChanges()
        Assert.Equal({"09:00", "09:30", "10:45", "11:15", "13:00", "14:20"}, SlotsOf(0).Select(Function(s) s.AppointmentTime.ToString("HH:mm")))
        ' The five slots whose times did not change keep their ids; only those the new appointment
        ' touched are replaced.
        Assert.Equal(ids.Take(5), SlotsOf(0).Select(Function(s) s.ApptID).Take(5))
        ' Availability entered twice: a later sync keeps its slots and adds no more.
        Available(uow, P, 9, 9, 10) : Available(uow, P, 9, 9, 10)
        uow.CommitChanges()
        ' Only these two identical blocks cover day 9; the first call makes its slots and the
        ' second must find the same count.
        Dim twice = SlotsOf(9).Count
        Assert.Equal(twice, SlotsOf(9).Count)
    End Sub

    <Fact>
    Public Sub AClientSeesTheSlotsBookedUnderTheirDescription()
        Dim free = SlotsOf(1)
        ' free(1) is day 1's 09:30 slot.
        Assert.Equal("0", book.BookAppointment(free(1).ApptID, "Ann Lee, ann@example.com, 0400"))
        Dim slots As Object() = Nothing
        ' The same description returns just the slot booked under it; a different description gets
        ' an empty array.
        Assert.Equal("0", book.GetAppointmentsForDateA(DayText(1), "Ann Lee, ann@example.com, 0400", 1, slots))
        Assert.Equal(free(1).ApptID, Assert.Single(slots).ApptID)
        Assert.Equal("0", book.GetAppointmentsForDateA(DayText(1), "Someone else", 1, slots))
        Assert.Empty(slots)
    End Sub

    <Fact>
    Public Sub PractitionerAvailabilityGivesEachDaysHoursAndLunchBreak()
        Dim table As DataTable = Nothing
        ' Only P has a row, since Q's online booking is off. Day 5's two blocks give first start
        ' 09:00, last end 15:00 and the gap between them, 12:00-13:00, as the lunch break; slot
        ' length is P's default duration.
        Assert.Equal("0", book.GetPractitionerAvailability(DayText(5), 2, table))
        Dim row = Assert.Single(table.Select("PractitionerID IN (9101, 9102)"))
        Assert.Equal({CObj(P), "Online Tester 9101", Day0.AddDays(5), 30, "09:00", "15:00", "12:00", "13:00"},
                     {row("PractitionerID"), row("Practitioner"), row("AppointmentDate"), row("SlotLength"), row("MinimumTime"), row("MaximumTime"), row("LunchBreakStart"), row("LunchBreakEnd")})
    End Sub

    <Fact>
    Public Sub BookedAppointmentsListThePractitionersAppointmentsAndWhetherCancelled()
        Dim table As DataTable = Nothing
        Assert.Equal("0", book.GetAllBookedAppointments(DayText(4), 1, table))
        ' Sorting by StartTime puts the 10:00 appointment before the cancelled 13:00 one. Column 4
        ' is the start in Unix seconds, computed here through DateTimeOffset, which takes the
        ' unspecified-kind start as local time; column 6 holds the GUID as text, and column 7 is
        ' True for the live appointment, False for the cancelled one.
        Dim rows = table.Select("PractitionerID IN (9101, 9102)", "StartTime")
        Assert.Equal(2, rows.Length)
        Dim booked = Appointment(New Guid(CStr(rows(0)(6))))
        Assert.Equal({CObj(P), Day0.AddDays(4), At(4, "10:00"), At(4, "10:45"), New DateTimeOffset(At(4, "10:00")).ToUnixTimeSeconds(), True}, {rows(0)(0), rows(0)(1), rows(0)(2), rows(0)(3), rows(0)(4), rows(0)(7)})
        Assert.Equal(At(4, "10:00"), booked.AppointmentStartTime)
        Assert.Equal({CObj(At(4, "13:00")), False}, {rows(1)(2), rows(1)(7)})
    End Sub

    <Fact>
    Public Sub BookingBySlotMakesTheAppointmentAndRefusesATakenOrUnknownSlot()
        Dim free = SlotsOf(2)
        Assert.Equal("0", book.BookAppointment(free(0).ApptID, "Bo Chen"))
        Dim s = Slot(free(0).ApptID)
        ' A booked slot carries status 2; the appointment takes the slot's times, P, the
        ' description as its notes and status 1.
        Assert.Equal(2, s.OnlineBookingStatusID)
        Dim a = Appointment(s.AppointmentGUID)
        Assert.Equal({CObj(At(2, "09:00")), At(2, "09:30"), P, "Bo Chen", 1}, {a.AppointmentStartTime, a.AppointmentEndTime, a.PractitionerID, a.AppointmentNotes, a.StatusID})
        Assert.DoesNotContain(SlotsOf(2), Function(x) x.ApptID = free(0).ApptID)
        ' A slot already booked and an unknown id give different refusal texts.
        Assert.Equal("Slot No Longer Available", book.BookAppointment(free(0).ApptID, "Someone else"))
        Assert.Equal("Slot not Found", book.BookAppointment(-1, "Someone else"))
        ' A slot still in the pool whose time the practice has since given away.
        Dim uow As New UnitOfWork(XpoDefault.DataLayer)
        ' free(6) is 14:00, since day 2 started like day 0. No slots are asked for after this
        ' appointment, so the slot is still free in the pool; booking must check the appointments,
        ' refuse, and leave the slot's status at 1.
        AddAppointment(uow, 2, "14:00", "14:30", False)
        uow.CommitChanges()
        Assert.Equal("Slot No Longer Available", book.BookAppointment(free(6).ApptID, "Someone else"))
        Assert.Equal(1, Slot(free(6).ApptID).OnlineBookingStatusID)
    End Sub

    <Fact>
    Public Sub BookingByDetailsGivesTheNewAppointmentsGuidOrNothingForAnUnknownSlot()
        Dim free = SlotsOf(3)
        ' The request names P's 09:30-10:00 time on day 3, which matches free(1); no slot id is
        ' given.
        Dim request As New MPOnlineBooking With {.PractitionerID = P, .LocationID = P, .AppointmentStartTime = At(3, "09:30"), .AppointmentEndTime = At(3, "10:00"), .DescriptionString = "Cy Dunn"}
        Dim guid As String = book.BookAppointment(request)
        Assert.Equal("Cy Dunn", Appointment(New Guid(guid)).AppointmentNotes)
        Assert.Equal(2, Slot(free(1).ApptID).OnlineBookingStatusID)
        ' The same details again find no free slot and give an empty string, as does a 03:00
        ' start, outside P's hours.
        Assert.Equal("", book.BookAppointment(request))
        request.AppointmentStartTime = At(3, "03:00")
        Assert.Equal("", book.BookAppointment(request))
    End Sub

    <Fact>
    Public Sub CancellingBySlotMarksSlotAndAppointmentAndChecksTheDescription()
        Dim free = SlotsOf(7)
        book.BookAppointment(free(0).ApptID, "Di Eng")
        ' A description other than the one booked with is refused; a matching one moves the slot
        ' to status 5 and the appointment to status 7.
        Assert.Equal("Description sent does not match original Description recorded.", book.CancelAppointment(free(0).ApptID, "Someone else"))
        Assert.Equal("0", book.CancelAppointment(free(0).ApptID, "Di Eng"))
        Dim s = Slot(free(0).ApptID)
        Assert.Equal(5, s.OnlineBookingStatusID)
        Dim a = Appointment(s.AppointmentGUID)
        Assert.Equal(7, a.StatusID)
        ' The notes gain a first line marking the online cancellation, then CRLF and the original
        ' description.
        Assert.Matches("^\*\*\*Online Cancellation - .+\*\*\*\r\nDi Eng$", a.AppointmentNotes)
        Assert.Equal("Slot Not currently Booked", book.CancelAppointment(free(0).ApptID, "Di Eng"))
        Assert.Equal("Online Booking Slot not Found", book.CancelAppointment(-1, "Di Eng"))
        ' The cancelled time is free again: offered as a new slot that can be booked, and not approved.
        Dim again = Assert.Single(SlotsOf(7), Function(x) x.AppointmentTime = At(7, "09:00") AndAlso x.ApptID <> free(0).ApptID)
        ' again is the freed 09:00 time, found as exactly one slot with an id other than the
        ' cancelled one's.
        Assert.Equal("0", book.BookAppointment(again.ApptID, "Fay Gill"))
        Dim table As DataTable = Nothing
        book.GetAllBookedAppointments(DayText(7), 1, table)
        ' The row looked up is the cancelled appointment by its original GUID, not Fay Gill's new
        ' booking at the same time.
        Assert.False(CBool(table.Select("AppointmentGUID = '" & s.AppointmentGUID.ToString() & "'").Single()("Approved")))
    End Sub

    <Fact>
    Public Sub CancellingByDetailsFindsTheBookingByItsAppointmentGuid()
        Dim free = SlotsOf(8)
        Dim request As New MPOnlineBooking With {.PractitionerID = P, .LocationID = P, .AppointmentStartTime = At(8, "09:00"), .AppointmentEndTime = At(8, "09:30"), .DescriptionString = "Ed Fox"}
        ' The GUID string from booking is stored on the request, since cancelling by details finds
        ' the booking by that GUID.
        request.AppointmentGUID = New Guid(book.BookAppointment(request))
        Assert.Equal("0", book.CancelAppointment(request))
        Assert.Equal(5, Slot(free(0).ApptID).OnlineBookingStatusID)
        Assert.Equal(7, Appointment(request.AppointmentGUID).StatusID)
        ' The cancelled time, offered again as a new slot, can be booked by its details.
        SlotsOf(8)
        ' The bare SlotsOf(8) call above is made for its effect: it puts the freed 09:00 time back
        ' in the pool, which booking by details then finds.
        Assert.NotEqual("", book.BookAppointment(request))
        request.AppointmentGUID = Guid.NewGuid
        ' A GUID that no booking has gives "Slot not Found".
        Assert.Equal("Slot not Found", book.CancelAppointment(request))
    End Sub

End Class
