Imports DevExpress.Data.Filtering
Imports DevExpress.Xpo
Imports DevExpress.Xpo.DB
Imports DORVARO

''' <summary>
''' The online-booking jobs as the program runs them (its switches, DaysInFuture 90), against the
''' practice database on the SQL Server stand-in and the online-booking database on MariaDB
''' (stubs/services.sh). Each test empties the online tables and makes its practitioner anew:
''' 9201 for the schedule, 9202 for the sync.
''' </summary>
Public Class OnlineBookingTests
    ''' <summary>
    ''' S and Y are practitioner ids, one for each test, so that NewPractitioner in one test never
    ''' clears the other test's rows. The schedule test also uses S as the id of the online
    ''' calendar, and the sync test uses Y as the calendar id and as the LabelID.
    ''' </summary>
    Const S As Integer = 9201, Y As Integer = 9202
    ''' <summary>
    ''' T is read once and shared by every test instance. Because of that, every date built by At
    ''' and every expected date string in a test rests on the same day.
    ''' </summary>
    Shared ReadOnly T As Date = Today
    ''' <summary>
    ''' This unit of work works on the online-booking database and is built from the same four
    ''' settings that RunJob passes to the program. AutoCreateOption.None means XPO never creates
    ''' tables there, and the tests only send raw SQL through it.
    ''' </summary>
    ReadOnly online As New UnitOfWork(XpoDefault.GetDataLayer(MySqlConnectionProvider.GetConnectionString(
        Global.My.MySettings.Default.OnlineBookingServer, Global.My.MySettings.Default.OnlineBookingUsername,
        Global.My.MySettings.Default.OnlineBookingPassword, Global.My.MySettings.Default.OnlineBookingDatabase), AutoCreateOption.None))

    ''' <summary>
    ''' xUnit makes a new instance for each test, so this runs before every test. The tables are
    ''' emptied child first: practice links, then booking slots, bookings, dates and calendars, so
    ''' no row goes before the rows that refer to it.
    ''' </summary>
    Public Sub New()
        For Each table In {"mpappointments", "ts_booking_bookings_slots", "ts_booking_bookings", "ts_booking_dates", "ts_booking_calendars"}
            online.ExecuteNonQuery("DELETE FROM " & table)
        Next
        ' SchemaOnly lets XPO add the missing tables and columns of the practice classes to an
        ' existing database. Every practice unit of work created later in this class works through
        ' this data layer.
        XpoDefault.DataLayer = XpoDefault.GetDataLayer(MSSqlConnectionProvider.GetConnectionString(Global.My.MySettings.Default.myPracticeServer, "sa", "",
            Global.My.MySettings.Default.myPracticeDBName), AutoCreateOption.SchemaOnly)
    End Sub

    ''' <summary>Practitioner id with online booking and 30-minute slots, and no availability or appointments yet.</summary>
    Private Shared Function NewPractitioner(id As Integer) As UnitOfWork
        Dim uow As New UnitOfWork(XpoDefault.DataLayer)
        ' ToList takes a snapshot of the collection, so deleting rows inside the loop doesn't
        ' change what is being looped over. Each appointment's reminder shares its key GUID and is
        ' deleted together with it.
        For Each a In New XPCollection(Of Appointments)(uow, CriteriaOperator.Parse("PractitionerID = ?", id)).ToList()
            Dim reminder = uow.GetObjectByKey(Of AppointmentReminder)(a.AppointmentGUID)
            If reminder IsNot Nothing Then reminder.Delete()
            a.Delete()
        Next
        For Each o In New XPCollection(Of OnlineBooking)(uow, CriteriaOperator.Parse("PractitionerID = ?", id)).ToList()
            o.Delete()
        Next
        ' Availability blocks are matched by ResourceID, the field that Available sets, not by
        ' PractitionerID.
        For Each a In New XPCollection(Of PractitionerSchedule)(uow, CriteriaOperator.Parse("ResourceID = ?", id)).ToList()
            a.Delete()
        Next
        ' The deletions are committed on their own. The unit of work that is returned then holds
        ' only the user and location changes, which the caller commits together with its
        ' availability and appointments.
        uow.CommitChanges()
        ' The room is created once and kept afterwards. Available sets Location to this same id as
        ' text.
        If uow.GetObjectByKey(Of Locations)(id) Is Nothing Then
            Dim room As New Locations(uow) With {.LocationID = id, .Location = "Room " & id}
        End If
        ' An existing user with this id is reused, and its names and booking fields are reset
        ' either way. First name plus last name gives "Online Practitioner 9201", which is the
        ' calendar title the schedule test expects.
        Dim u As Users = If(uow.GetObjectByKey(Of Users)(id), New Users(uow) With {.UserID = id})
        u.UserFirstname = "Online" : u.UserLastName = "Practitioner " & id
        ' The default duration of 30 becomes the slot_length of 30 that the schedule test expects
        ' on each working day.
        u.OnlineBookingEnabled = True : u.OnlineBookingDefaultDuration = 30
        Return uow
    End Function

    Private Shared Sub Available(uow As UnitOfWork, id As Integer, d As Integer, fromTime As String, toTime As String)
        ' Adds one availability block on day d (counted in days from T) between the two times of
        ' day. It is left uncommitted in the caller's unit of work.
        Dim a As New PractitionerSchedule(uow) With {.ResourceID = id, .Location = CStr(id), .Subject = "Online", .StartDate = At(d, fromTime), .EndDate = At(d, toTime)}
    End Sub

    Private Shared Function At(d As Integer, time As String) As Date
        ' For example, At(1, "09:30") is tomorrow at 09:30 local time, since TimeSpan.Parse reads
        ' "hh:mm" as hours and minutes.
        Return T.AddDays(d).Add(TimeSpan.Parse(time))
    End Function

    ''' <summary>Runs the program as its scheduled task does: App.exe with the job's switch.</summary>
    Private Shared Sub RunJob(switch As String)
        Dim settings = Global.My.MySettings.Default
        ' The switch is followed by name/value pairs for both databases. They are taken from the
        ' same settings the tests connect with, so the job and the assertions see the same data.
        RunProgram(switch, "/Server", settings.myPracticeServer, "/Database", settings.myPracticeDBName,
            "/OnlineServer", settings.OnlineBookingServer, "/OnlineDatabase", settings.OnlineBookingDatabase,
            "/OnlineUsername", settings.OnlineBookingUsername, "/OnlinePassword", settings.OnlineBookingPassword)
    End Sub

    ''' <summary>The first column of each row of a query on the online database.</summary>
    Private Function Texts(sql As String, ParamArray values() As Object) As List(Of String)
        ' Parameters are named by position. For example, Texts(q, 9202, date) binds @p0 = 9202 and
        ' @p1 = date, which matches the @p0 and @p1 in the queries.
        Dim names = values.Select(Function(v, i) "@p" & i).ToArray()
        ' Only the first result set and its first column are read. Each value is turned into text,
        ' so a null comes back as "".
        Return online.ExecuteQuery(sql, names, values).ResultSet(0).Rows.Select(Function(r) Convert.ToString(r.Values(0))).ToList()
    End Function

    <Fact>
    Public Sub ScheduleJobWritesEachDayOfTheWindowAndDaysOffForTheRest()
        Dim uow = NewPractitioner(S)
        ' Day 1 has two blocks with an hour between them, and day 2 has a single block. Every
        ' other day in the window has none.
        Available(uow, S, 1, "09:00", "12:00") : Available(uow, S, 1, "13:00", "17:00") : Available(uow, S, 2, "08:00", "11:00")
        uow.CommitChanges()

        RunJob("/UpdatePractitionersSchedule")

        Assert.Equal({"9201|Online Practitioner 9201"}, Texts("SELECT CONCAT_WS('|', user_id, calendar_title) FROM calendars WHERE id = @p0", S))
        ' date1 is formatted as yyyy-MM-dd, which is ten characters, followed by "|", so
        ' Substring(11) leaves the remaining fields. The empty lunch fields on day 2 show that
        ' they are stored as empty text, because CONCAT_WS skips NULLs and would leave no empty
        ' segment.
        Const daysQuery = "SELECT CONCAT_WS('|', date1, slot_length, start_time, end_time, lunch_break_start, lunch_break_end, is_dayoff) FROM dates WHERE calendar_id = @p0 ORDER BY date1"
        Dim days = Texts(daysQuery, S)
        ' Range(0, 91) covers today through today + 90, so the window includes both ends.
        Assert.Equal(Enumerable.Range(0, 91).Select(Function(d) Format(T.AddDays(d), "yyyy-MM-dd")), days.Select(Function(r) r.Substring(0, 10)))
        ' With two blocks, the working day runs from the first block's start to the last block's
        ' end, and the gap of 12:00–13:00 becomes the lunch break.
        Assert.Equal("30|09:00|17:00|12:00|13:00|False", days(1).Substring(11))
        Assert.Equal("30|08:00|11:00|||False", days(2).Substring(11))
        ' Every day other than days 1 and 2, including today (index 0), is a day off with slot
        ' length 0 and no times. The predicate's d is the row index, which equals the day offset.
        Assert.All(days.Where(Function(r, d) d <> 1 AndAlso d <> 2), Sub(r) Assert.Equal("0|||||1", r.Substring(11)))

        ' A second run updates the days it wrote instead of adding them again.
        RunJob("/UpdatePractitionersSchedule")
        ' The second run must leave the same rows, neither duplicating a date nor changing its
        ' values.
        Assert.Equal(days, Texts(daysQuery, S))
    End Sub

    <Fact>
    Public Sub SyncJobBooksNewOnlineBookingsCancelsApprovedOnesAndCopiesThePracticesAppointments()
        Dim uow = NewPractitioner(Y)
        ' Availability is given only on day 3, the day the two online bookings fall on.
        Available(uow, Y, 3, "09:00", "12:00")
        ' kept and later are uncancelled appointments on day 1. cancelled, on day 2, has
        ' AppointmentCancelled True, and the copy assertion expects it as a "deleted" booking.
        Dim kept As New Appointments(uow) With {.AppointmentGUID = Guid.NewGuid, .PractitionerID = Y, .LabelID = Y, .StatusID = 1, .ClientGUID = Guid.NewGuid,
            .AppointmentStartTime = At(1, "10:00"), .AppointmentEndTime = At(1, "10:30"), .AppointmentCancelled = False}
        Dim later As New Appointments(uow) With {.AppointmentGUID = Guid.NewGuid, .PractitionerID = Y, .LabelID = Y, .StatusID = 1, .ClientGUID = Guid.NewGuid,
            .AppointmentStartTime = At(1, "11:00"), .AppointmentEndTime = At(1, "11:30"), .AppointmentCancelled = False}
        Dim cancelled As New Appointments(uow) With {.AppointmentGUID = Guid.NewGuid, .PractitionerID = Y, .LabelID = Y, .StatusID = 1, .ClientGUID = Guid.NewGuid,
            .AppointmentStartTime = At(2, "11:00"), .AppointmentEndTime = At(2, "11:30"), .AppointmentCancelled = True}
        uow.CommitChanges()
        ' The booking site's pool of slots for the day of the online bookings, and two bookings made there.
        Dim slots As Object() = Nothing
        Call New MPOnlineApptBook().GetAppointmentsForDateA(Format(T.AddDays(3), "yyyy-MM-dd"), "", 1, slots)
        ' Two pending bookings, 701 and 702, on calendar Y. Only the second one has customer
        ' notes.
        online.ExecuteNonQuery("INSERT INTO ts_booking_bookings (id, calendar_id, customer_name, customer_email, customer_phone, customer_notes, booking_status) VALUES " &
            "(701, @p0, 'Ann Lee', 'ann@example.com', '0400', NULL, 'pending'), (702, @p0, 'Bo Chen', 'bo@example.com', '0411', 'Back pain', 'pending')", {"@p0"}, {Y})
        ' Each slot is tied to its booking through booking_id: 09:30–10:00 for 701 and 10:00–10:30
        ' for 702, both on day 3.
        online.ExecuteNonQuery("INSERT INTO ts_booking_bookings_slots (id, booking_id, booking_date, start_time, end_time) VALUES " &
            "(1, 701, @p0, '09:30', '10:00'), (3, 702, @p0, '10:00', '10:30')", {"@p0"}, {T.AddDays(3)})

        RunJob("/SyncAppointments")

        ' The job writes each booking's practice appointment GUID back. Ordering by id makes
        ' guids(0) belong to 701 and guids(1) to 702.
        Dim guids = Texts("SELECT MPGUID FROM xx WHERE id IN (701, 702) ORDER BY id")
        Dim practice As New UnitOfWork(XpoDefault.DataLayer)
        ' A new unit of work reads the appointments the job created straight from the practice
        ' database.
        Dim booked = guids.Select(Function(g) practice.GetObjectByKey(Of Appointments)(New Guid(g))).ToList()
        ' The notes are name, e-mail and phone, plus the customer notes only when present, joined
        ' by ", ". Booking 701 had NULL notes, so it has no fourth part.
        Assert.Equal({"Ann Lee, ann@example.com, 0400", "Bo Chen, bo@example.com, 0411, Back pain"}, booked.Select(Function(a) a.AppointmentNotes))
        Assert.Equal({At(3, "09:30"), At(3, "10:00")}, booked.Select(Function(a) a.AppointmentStartTime))
        ' Only slots before day 3 are read (@p1), which leaves out the two appointments made from
        ' the bookings. The join through mpappointments pairs each copied slot with the practice
        ' GUID.
        Dim copies = "SELECT CONCAT_WS('|', b.customer_name, b.booking_status, s.booking_date, s.start_time, s.end_time, s.start_ts, m.GUID) FROM booking_slots s " &
            "JOIN ts_booking_bookings b ON b.id = s.booking_id JOIN mpappointments m ON m.booking_id = s.id WHERE s.calendar_id = @p0 AND s.booking_date < @p1 ORDER BY s.booking_date, s.start_time"
        ' Worked case: kept, at day 1 10:00–10:30, is copied as "approved" with the times as
        ' hh:mm:ss. Its start_ts is the Unix seconds of that local time, since a DateTimeOffset
        ' built from a local Date takes the local offset. cancelled is copied as "deleted".
        Assert.Equal({String.Join("|", "MP Booking Supplies", "approved", Format(T.AddDays(1), "yyyy-MM-dd"), "10:00:00", "10:30:00", New DateTimeOffset(At(1, "10:00")).ToUnixTimeSeconds(), kept.AppointmentGUID),
                      String.Join("|", "MP Booking Supplies", "approved", Format(T.AddDays(1), "yyyy-MM-dd"), "11:00:00", "11:30:00", New DateTimeOffset(At(1, "11:00")).ToUnixTimeSeconds(), later.AppointmentGUID),
                      String.Join("|", "MP Booking Supplies", "deleted", Format(T.AddDays(2), "yyyy-MM-dd"), "11:00:00", "11:30:00", New DateTimeOffset(At(2, "11:00")).ToUnixTimeSeconds(), cancelled.AppointmentGUID)},
                     Texts(copies, Y, T.AddDays(3)))

        ' The site approves Bo Chen's booking; the next run cancels its appointment and copies nothing again.
        online.ExecuteNonQuery("UPDATE ts_booking_bookings SET booking_status = 'approved' WHERE id = 702")
        ' This second run is the one that sees booking 702 approved on the site.
        RunJob("/SyncAppointments")

        ' A new unit of work is needed because the old one would keep the StatusID values it had
        ' already loaded.
        practice = New UnitOfWork(XpoDefault.DataLayer)
        ' 701's appointment keeps StatusID 1, and 702's, approved on the site, becomes 7.
        Assert.Equal({1, 7}, booked.Select(Function(a) practice.GetObjectByKey(Of Appointments)(a.AppointmentGUID).StatusID))
        ' The GUIDs written back are unchanged, so the second run didn't create new appointments
        ' for the bookings.
        Assert.Equal(guids, Texts("SELECT MPGUID FROM xx WHERE id IN (701, 702) ORDER BY id"))
        ' Worked count: 2 site bookings plus 5 copies (the 3 practice appointments and the 2 made
        ' from bookings) give 7 bookings, 7 slots and 5 links. The same counts after the second
        ' run show that nothing was copied twice.
        Assert.Equal({"7|7|5"}, Texts("SELECT CONCAT_WS('|', (SELECT COUNT(*) FROM ts_booking_bookings), (SELECT COUNT(*) FROM ts_booking_bookings_slots), (SELECT COUNT(*) FROM mpappointments))"))
    End Sub

End Class
