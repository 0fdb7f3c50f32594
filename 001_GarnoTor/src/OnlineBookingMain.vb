' Keeps a MySQL online booking database and the MP appointment book reached through _oab in step,
' in both directions. Either constructor must run first: it initialises _oab and builds the XPO
' data layer that both sync methods share. UpdatePractitionerAvailability copies each
' practitioner's working days into the calendars and dates tables and fills every other day in the
' window with a day-off record. SyncAppointments first pushes online bookings into MP as blocks or
' cancellations, then pulls MP appointments back as placeholder bookings and slots. The two
' methods share no state other than _oab and the data layer, so their order is not enforced here.
Namespace GarnoTor
Public Class OnlineBookingMain

    ''' <summary>
    ''' Appointment book component; every read of MP data and every booking or cancellation goes
    ''' through it.
    ''' </summary>
    Dim _oab As DORVARO.MPOnlineApptBook
    ' Data tables to access MP Data
    Private _practitionerSchedule As DataTable
    Private _bookedAppointmentsMP As DataTable
    ''' <summary>
    ''' Shared unit of work, used here mostly for raw SQL. Object edits use short-lived units of
    ''' work made from _mysqlDAL, so each record's changes are committed on their own.
    ''' </summary>
    Private _uowDal As DevExpress.Xpo.UnitOfWork
    Private _mysqlDAL As DevExpress.Xpo.IDataLayer

    ''' <summary>
    ''' Takes the MySQL connection details as arguments; the other constructor reads them from
    ''' application settings. The two SQL arguments are not read in this constructor.
    ''' </summary>
    Friend Sub New(SQLINSTANCE As String, SQLDBNAME As String, ONLINESERVER As String, ONLINEDATABASE As String, ONLINEUSERNAME As String, ONLINEPASSWORD As String)

        _oab = New DORVARO.MPOnlineApptBook
        _oab.Initialise(41412)

        'Connect to MySql where the online booking information is stored.
        Dim connectionStringMySql As String = DevExpress.Xpo.DB.MySqlConnectionProvider.GetConnectionString(ONLINESERVER, ONLINEUSERNAME, ONLINEPASSWORD, ONLINEDATABASE)
        Dim dict As New DevExpress.Xpo.Metadata.ReflectionDictionary
        ' Registers the four timeslots persistent classes so XPO can map them. With
        ' AutoCreateOption.None, XPO will not create or alter tables, so the schema must already
        ' exist.
        dict.CollectClassInfos(GetType(timeslots.dates), GetType(timeslots.bookings), GetType(timeslots.bookings_slots), GetType(timeslots.calendars))
        _mysqlDAL = DevExpress.Xpo.XpoDefault.GetDataLayer(connectionStringMySql, dict, DevExpress.Xpo.DB.AutoCreateOption.None)

        _uowDal = New DevExpress.Xpo.UnitOfWork(_mysqlDAL)

    End Sub

    Friend Sub New()
        _oab = New DORVARO.MPOnlineApptBook
        _oab.Initialise(41412)

        'Connect to MySql where the online booking information is stored.
        Dim connectionStringMySql As String = DevExpress.Xpo.DB.MySqlConnectionProvider.GetConnectionString(My.Settings.OnlineBookingServer, My.Settings.OnlineBookingUsername, My.Settings.OnlineBookingPassword, My.Settings.OnlineBookingDatabase)
        Dim dict As New DevExpress.Xpo.Metadata.ReflectionDictionary
        dict.CollectClassInfos(GetType(timeslots.dates), GetType(timeslots.bookings), GetType(timeslots.bookings_slots), GetType(timeslots.calendars))
        _mysqlDAL = DevExpress.Xpo.XpoDefault.GetDataLayer(connectionStringMySql, dict, DevExpress.Xpo.DB.AutoCreateOption.None)

        _uowDal = New DevExpress.Xpo.UnitOfWork(_mysqlDAL)
    End Sub

    ''' <summary>
    ''' DaysInFuture sets an inclusive window from today. Nothing is changed unless the availability
    ''' call returns "0"; the rows read below come from the table passed to that call.
    ''' </summary>
    Friend Sub UpdatePractitionerAvailability(ByVal DaysInFuture As Integer)

        'Synchronise the availability of practitioners
        If _oab.GetPractitionerAvailability(Today, DaysInFuture, _practitionerSchedule) = "0" Then

            'Add or update the practitioner availability information
            'This assumes a maximum of one MP Appointment Book pe Day for any one practitioner.
            For Each dr As DataRow In _practitionerSchedule.Rows
                ' Makes sure a calendars row exists for the practitioner, with id and user_id
                ' equal, before any dates rows are written for it. A row that already exists is
                ' left alone because of the insert ignore.
                _uowDal.ExecuteNonQuery("insert ignore into calendars(id,user_id) values (@id,@id)", New String() {"@id"}, New Object() {dr.Item("PractitionerID")})

                Dim uow As New DevExpress.Xpo.UnitOfWork(_mysqlDAL)
                ' Looks up an existing dates row for this practitioner and day so it is updated
                ' rather than duplicated; a new one is created only when none is found.
                Dim cn As timeslots.dates = uow.FindObject(Of timeslots.dates)(DevExpress.Data.Filtering.CriteriaOperator.Parse("calendar_id = ? And date1 = ?", dr.Item("PractitionerID"), dr.Item("AppointmentDate")))
                If IsNothing(cn) Then cn = New timeslots.dates(uow)
                cn.calendar_id = dr.Item("PractitionerID")
                cn.date1 = dr.Item("AppointmentDate")
                cn.slot_length = dr.Item("SlotLength")
                cn.start_time = dr.Item("MinimumTime")
                cn.end_time = dr.Item("MaximumTime")
                cn.lunch_break_start = dr.Item("LunchBreakStart")
                cn.lunch_break_end = dr.Item("LunchBreakEnd")
                ' One booking per slot.
                cn.slot_limit = 1
                cn.is_dayoff = "False"
                uow.CommitChanges()
                uow.Dispose()

            Next

            ' Starts at -1 so the first row always triggers the calendar block. The block then
            ' runs once for each consecutive run of rows with the same PractitionerID.
            Dim LastPrID As Integer = -1
            'Add or update the practitioner calendar information
            For Each dr As DataRow In _practitionerSchedule.Rows
                If Not LastPrID.Equals(CInt(dr.Item("PractitionerID"))) Then
                    LastPrID = dr.Item("PractitionerID")
                    Dim uow As New DevExpress.Xpo.UnitOfWork(_mysqlDAL)
                    Dim cn As timeslots.calendars = uow.GetObjectByKey(Of timeslots.calendars)(CUInt(LastPrID))
                    If IsNothing(cn) Then
                        cn = New timeslots.calendars(uow)
                        cn.id = LastPrID
                        cn.user_id = LastPrID
                    End If

                    ' The title is refreshed from MP on every run, including for calendars that
                    ' already exist.
                    cn.calendar_title = dr.Item("Practitioner")

                    uow.CommitChanges()

                    ' Window ends DaysInFuture days after today; the SQL between is inclusive at
                    ' both ends.
                    Dim maxdate As DateTime = DateAdd(DateInterval.Day, DaysInFuture, Today)
                    Dim mindate As DateTime = Today
                    Dim mypractitoner As Integer = LastPrID
                    Dim daterange As DevExpress.Xpo.DB.SelectedData = uow.ExecuteQuery(String.Format("select d.date1 from dates d where d.calendar_id ={0} and d.date1 between '{1}' and '{2}' order by d.date1", mypractitoner, Format(mindate, "yyyy-MM-dd"), Format(maxdate, "yyyy-MM-dd")))

                    Dim dates As New List(Of DateTime)
                    For Each Row As DevExpress.Xpo.DB.SelectStatementResultRow In daterange.ResultSet(0).Rows
                        dates.Add(Row.Values(0))
                    Next

                    ' Add a day Off record to any missing day
                    For addday = 0 To DaysInFuture
                        mindate = DateAdd(DateInterval.Day, addday, Today)
                        If Not dates.Contains(mindate) Then
                            Dim uowdt As New DevExpress.Xpo.UnitOfWork(_mysqlDAL)
                            Dim dt As New timeslots.dates(uowdt)
                            dt.calendar_id = mypractitoner
                            dt.date1 = mindate
                            dt.slot_length = 0
                            dt.start_time = ""
                            dt.end_time = ""
                            dt.lunch_break_start = ""
                            dt.lunch_break_end = ""
                            dt.slot_limit = 1
                            dt.is_dayoff = "1"
                            uowdt.CommitChanges()
                            uowdt.Dispose()
                        End If
                    Next
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Runs in two phases. Rows from xx dated today or later and not cancelled are pushed into MP,
    ''' then MP appointments in the window are pulled into bookings and booking_slots.
    ''' </summary>
    Friend Sub SyncAppointments(ByVal DaysInFuture As Integer)

        ' Block out online bookings in MP, or cancel them in MP, as their state requires.
        Dim dt2 As DevExpress.Xpo.DB.SelectedData = _uowDal.ExecuteQueryWithMetadata(String.Format("Select * From xx Where sta >= '{0}' and Cancelled = 0", Today.ToString("yyyy-MM-dd")))
        ' ExecuteQueryWithMetadata puts column metadata in the first result set and the rows in
        ' the second, hence ResultSet(1).
        For Each r As DevExpress.Xpo.DB.SelectStatementResultRow In dt2.ResultSet(1).Rows
            ' A row gets a new MP block only when it has no MPGUID, is not "approved", and column
            ' 3 is not the placeholder text that the second phase writes as customer name.
            If IsNothing(r.Values(13)) AndAlso r.Values(2) <> "approved" AndAlso r.Values(3) <> "MP Booking Supplies" Then
                ' Need to add a block in MP and record the GUID in xx.MPGUID
                Dim mpBooking As New DORVARO.MPOnlineBooking
                With mpBooking
                    ' Start and end are the date in column 10 plus the time offsets in columns 11
                    ' and 12. For example, that date plus 09:30 gives 09:30 on that day.
                    .AppointmentStartTime = CDate(r.Values(10)).Add(r.Values(11))
                    .AppointmentEndTime = CDate(r.Values(10)).Add(r.Values(12))
                    .LocationID = 1
                    .PractitionerID = r.Values(1)
                    Dim customerDescription As String = r.Values(3).ToString + ", " + r.Values(4).ToString + ", " + r.Values(5).ToString
                    If IsNothing(r.Values(6)) Then
                        .DescriptionString = customerDescription
                    Else
                        .DescriptionString = customerDescription + ", " + r.Values(6).ToString
                    End If
                End With
                Dim ApptGUID As String = _oab.BookAppointment(mpBooking)
                ' The GUID is stored only when MP returned one. An empty result leaves MPGUID
                ' empty, so the row qualifies again on the next run.
                If Not String.IsNullOrEmpty(ApptGUID) Then
                    _uowDal.ExecuteNonQuery("UPDATE `xx` SET MPGUID = @guid Where id=@id", New String() {"@guid", "@id"}, New Object() {ApptGUID, r.Values(8)})
                End If
            ElseIf Not IsNothing(r.Values(13)) AndAlso r.Values(2) = "approved" Then
                ' Cancel the MP appointment identified by its GUID.
                Dim mpBooking As New DORVARO.MPOnlineBooking
                ' Rows that already hold an MP GUID and are "approved" go to CancelAppointment.
                ' The booking is built with the same times and description as a new block, plus
                ' the GUID.
                With mpBooking
                    .AppointmentGUID = r.Values(13)
                    .AppointmentStartTime = CDate(r.Values(10)).Add(r.Values(11))
                    .AppointmentEndTime = CDate(r.Values(10)).Add(r.Values(12))
                    .LocationID = 1
                    .PractitionerID = r.Values(1)
                    Dim customerDescription As String = r.Values(3).ToString + ", " + r.Values(4).ToString + ", " + r.Values(5).ToString
                    If IsNothing(r.Values(6)) Then
                        .DescriptionString = customerDescription
                    Else
                        .DescriptionString = customerDescription + ", " + r.Values(6).ToString
                    End If
                End With
                _oab.CancelAppointment(mpBooking)
            End If
        Next

        'Get all bookedappointments in MP into _bookedAppointmentsMP
        If _oab.GetAllBookedAppointments(Today, DaysInFuture, _bookedAppointmentsMP) = "0" Then

            ' Each MP row is read by position: 0 calendar id, 1 date, 2 and 3 start and end time,
            ' 4 and 5 start and end timestamps, 6 GUID, 7 a flag mapped to the booking status.
            For Each dr As DataRow In _bookedAppointmentsMP.Rows
                ' Determine the state of the row and insert or update (or leave alone)

                'Step 1: Have we already seen this appointment?
                Dim exists As Integer = _uowDal.ExecuteScalar("select ((select exists(select 1 from mpappointments where GUID = @guid)) << 1) + (select exists(select 1 from booking_slots s where s.calendar_id = @calendarid and s.booking_date = @bookingdate))", New String() {"@calendarid", "@bookingdate", "@guid"}, New Object() {dr.Item(0), dr.Item(1), dr.Item(6)})

                ' The scalar packs two checks into one number: a GUID match in mpappointments
                ' counts 2 and a slot for that calendar and date counts 1. So 0 and 1 mean the
                ' appointment is new, 2 that it has moved off its slot's date, and 3 that it is
                ' in place, so the row is left alone.
                Select Case exists
                    Case 0, 1
                        'NEW Appointment.

                        'Add the information so that the online booking is blocked out
                        Dim uow As New DevExpress.Xpo.UnitOfWork(_mysqlDAL)

                        ' Booking and slot are created in one unit of work so that a single commit
                        ' saves both.
                        Dim ap As New timeslots.bookings(uow)

                        Dim status As String
                        ' A true flag in column 7 gives "approved", anything else "deleted"; the
                        ' Case 2 branch maps it the same way.
                        If CBool(dr.Item(7)) Then
                            status = "approved"
                        Else
                            status = "deleted"
                        End If

                        ap.calendar_id = dr.Item(0)
                        ' This placeholder name marks bookings that came from MP; the first phase
                        ' skips xx rows carrying it.
                        ap.customer_name = "MP Booking Supplies"
                        ap.customer_email = "MP Booking Supplies"
                        ap.booking_status = status
                        ap.created = Now()
                        Dim s As New timeslots.bookings_slots(uow)
                        s.booking_id = ap.id
                        s.booking_date = CDate(dr.Item(1))
                        s.start_time = CDate(dr.Item(2))
                        s.end_time = CDate(dr.Item(3))
                        s.start_ts = CUInt(dr.Item(4))
                        s.end_ts = CUInt(dr.Item(5))
                        uow.CommitChanges()

                        ' Add a corresponding MPAppointment
                        Dim mpappt = New GarnoTor.timeslots.mpappointments(uow)
                        mpappt.SlotID = s.id
                        mpappt.AppointmentGUID = dr.Item(6)
                        uow.CommitChanges()

                    ' The GUID is already known but no slot exists for this calendar and date, so
                    ' the stored slot's date, times and timestamps are moved to the MP values, and
                    ' its booking gets the new calendar and status.
                    Case 2

                        Dim uow As New DevExpress.Xpo.UnitOfWork(_mysqlDAL)

                        Dim defid As Integer = CInt(_uowDal.ExecuteScalar("select booking_id from mpappointments where GUID = @guid", New String() {"@guid"}, New Object() {dr.Item(6)}))

                        uow.ExecuteNonQuery("UPDATE booking_slots SET booking_date=@bookingdate, start_time=@starttime,end_time=@endtime,start_ts=@startts,end_ts=@endts Where id = @id", New String() {"@bookingdate", "@starttime", "@endtime", "@startts", "@endts", "@id"}, New Object() {dr.Item(1), dr.Item(2), dr.Item(3), dr.Item(4), dr.Item(5), CUInt(defid)})

                        Dim bookingid As Integer = CInt(_uowDal.ExecuteScalar("select booking_id from booking_slots where id = @id", New String() {"@id"}, New Object() {defid}))

                        ' The booking is loaded as an object so calendar and status change through
                        ' XPO and are saved by the commit below.
                        Dim booking As timeslots.bookings = uow.GetObjectByKey(Of timeslots.bookings)(bookingid)

                        Dim status As String
                        If CBool(dr.Item(7)) Then
                            status = "approved"
                        Else
                            status = "deleted"
                        End If

                        booking.calendar_id = CUInt(dr.Item(0))
                        booking.booking_status = status
                        uow.CommitChanges()

                End Select

            Next
        End If
    End Sub

End Class

''' <summary>
''' Holds practice options for automatic reminders and SMS account and notification settings; it has
''' no behaviour of its own.
''' </summary>
Public Class PracticeDBOptions

    Public Property AutoReminders As Boolean
    Public Property SMSAccount As String
    Public Property SMSPassword As String
    Public Property SMSNotificationEmail As String
    Public Property SMSNotificationMobile As String

End Class

End Namespace
