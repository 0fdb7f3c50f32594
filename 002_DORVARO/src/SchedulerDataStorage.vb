Imports DevExpress.XtraScheduler
Imports DevExpress.Xpo
Imports DevExpress.Xpo.DB
Imports System.ComponentModel
''' <summary>
''' Designer component that binds two scheduler storages (booked appointments and practitioner
''' availability) and keeps the OnlineBooking pool in step with the free time they give. Each public
''' call opens its own UnitOfWork, and nothing is saved until that call's CommitChanges.
''' </summary>
<System.Runtime.InteropServices.ComVisible(False)> Public Class SchedulerDataStorage
	Inherits Component

    'Required by the Component Designer
    Private components As System.ComponentModel.IContainer
    Private WithEvents AppointmentsStorage As SchedulerStorage
    Friend WithEvents AppointmentsCollection As DevExpress.Xpo.XPCollection
    Friend WithEvents PractitionerCollection As DevExpress.Xpo.XPCollection
    Friend WithEvents PractitionerAvailabilityStorage As DevExpress.XtraScheduler.SchedulerStorage
    Friend WithEvents PractitionerAvailabilityCollection As DevExpress.Xpo.XPCollection

	Private _appointmentDate As Date
	Private _daysInFuture As Integer
    Private _psp As PractitionerSchedulePresenter
    Private _description As String

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New(ByVal container As System.ComponentModel.IContainer)
        MyClass.New()

        If (container IsNot Nothing) Then
            container.Add(Me)
        End If

    End Sub

    'Component overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'NOTE: The following procedure is required by the Component Designer
    'It can be modified using the Component Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.AppointmentsStorage = New DevExpress.XtraScheduler.SchedulerStorage(Me.components)
        Me.AppointmentsCollection = New DevExpress.Xpo.XPCollection(Me.components)
        Me.PractitionerCollection = New DevExpress.Xpo.XPCollection(Me.components)
        Me.PractitionerAvailabilityStorage = New DevExpress.XtraScheduler.SchedulerStorage(Me.components)
        Me.PractitionerAvailabilityCollection = New DevExpress.Xpo.XPCollection(Me.components)
        CType(Me.AppointmentsStorage, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.AppointmentsCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PractitionerCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PractitionerAvailabilityStorage, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PractitionerAvailabilityCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        '
        'AppointmentsStorage
        '
        Me.AppointmentsStorage.Appointments.CustomFieldMappings.Add(New DevExpress.XtraScheduler.AppointmentCustomFieldMapping("AppointmentCancelled", "AppointmentCancelled", DevExpress.XtraScheduler.FieldValueType.[Boolean]))
        Me.AppointmentsStorage.Appointments.CustomFieldMappings.Add(New DevExpress.XtraScheduler.AppointmentCustomFieldMapping("PractitionerID", "PractitionerID", DevExpress.XtraScheduler.FieldValueType.[Integer]))
        Me.AppointmentsStorage.Appointments.CustomFieldMappings.Add(New DevExpress.XtraScheduler.AppointmentCustomFieldMapping("ClientGUID", "ClientGUID"))
        Me.AppointmentsStorage.Appointments.CustomFieldMappings.Add(New DevExpress.XtraScheduler.AppointmentCustomFieldMapping("AppointmentConfirmationLetterSent", "AppointmentConfirmationLetterSent", DevExpress.XtraScheduler.FieldValueType.[Boolean]))
        Me.AppointmentsStorage.Appointments.CustomFieldMappings.Add(New DevExpress.XtraScheduler.AppointmentCustomFieldMapping("AppointmentCreated", "AppointmentCreated", DevExpress.XtraScheduler.FieldValueType.DateTime))
        Me.AppointmentsStorage.Appointments.CustomFieldMappings.Add(New DevExpress.XtraScheduler.AppointmentCustomFieldMapping("AppointmentCreatedBy", "AppointmentCreatedBy", DevExpress.XtraScheduler.FieldValueType.[Integer]))
        Me.AppointmentsStorage.Appointments.CustomFieldMappings.Add(New DevExpress.XtraScheduler.AppointmentCustomFieldMapping("ClientHasArrived", "ClientHasArrived", DevExpress.XtraScheduler.FieldValueType.[Boolean]))
        Me.AppointmentsStorage.Appointments.CustomFieldMappings.Add(New DevExpress.XtraScheduler.AppointmentCustomFieldMapping("CancellationReasonGUID", "CancellationReasonGUID"))
        Me.AppointmentsStorage.Appointments.CustomFieldMappings.Add(New DevExpress.XtraScheduler.AppointmentCustomFieldMapping("OutlookEntryID", "OutlookEntryID", DevExpress.XtraScheduler.FieldValueType.[String]))
        Me.AppointmentsStorage.Appointments.DataSource = Me.AppointmentsCollection
        Me.AppointmentsStorage.Appointments.Mappings.AllDay = "AllDay"
        Me.AppointmentsStorage.Appointments.Mappings.AppointmentId = "AppointmentGUID"
        Me.AppointmentsStorage.Appointments.Mappings.End = "AppointmentEndTime"
        Me.AppointmentsStorage.Appointments.Mappings.Location = "LabelID"
        Me.AppointmentsStorage.Appointments.Mappings.RecurrenceInfo = "RecurrenceInfo"
        Me.AppointmentsStorage.Appointments.Mappings.ReminderInfo = "ReminderInfo"
        Me.AppointmentsStorage.Appointments.Mappings.ResourceId = "PractitionerID"
        Me.AppointmentsStorage.Appointments.Mappings.Start = "AppointmentStartTime"
        Me.AppointmentsStorage.Appointments.Mappings.Status = "StatusID"
        Me.AppointmentsStorage.Appointments.Mappings.[Type] = "TypeID"
        Me.AppointmentsStorage.Resources.CustomFieldMappings.Add(New DevExpress.XtraScheduler.ResourceCustomFieldMapping("OnlineBookingDefaultDuration", "OnlineBookingDefaultDuration", DevExpress.XtraScheduler.FieldValueType.[Integer]))
        Me.AppointmentsStorage.Resources.DataSource = Me.PractitionerCollection
        Me.AppointmentsStorage.Resources.Mappings.Caption = "UserFirstLastName"
        Me.AppointmentsStorage.Resources.Mappings.Id = "UserID"
        '
        'AppointmentsCollection
        '
        Me.AppointmentsCollection.ObjectType = GetType(Appointments)
        '
        'PractitionerCollection
        '
        Me.PractitionerCollection.ObjectType = GetType(Users)
        '
        'PractitionerAvailabilityStorage
        '
        Me.PractitionerAvailabilityStorage.Appointments.CustomFieldMappings.Add(New DevExpress.XtraScheduler.AppointmentCustomFieldMapping("ID", "ID"))
        Me.PractitionerAvailabilityStorage.Appointments.DataSource = Me.PractitionerAvailabilityCollection
        Me.PractitionerAvailabilityStorage.Appointments.Mappings.AllDay = "AllDay"
        Me.PractitionerAvailabilityStorage.Appointments.Mappings.Description = "Description"
        Me.PractitionerAvailabilityStorage.Appointments.Mappings.End = "EndDate"
        Me.PractitionerAvailabilityStorage.Appointments.Mappings.Label = "Label"
        Me.PractitionerAvailabilityStorage.Appointments.Mappings.Location = "Location"
        Me.PractitionerAvailabilityStorage.Appointments.Mappings.RecurrenceInfo = "RecurrenceInfo"
        Me.PractitionerAvailabilityStorage.Appointments.Mappings.ReminderInfo = "ReminderInfo"
        Me.PractitionerAvailabilityStorage.Appointments.Mappings.ResourceId = "ResourceID"
        Me.PractitionerAvailabilityStorage.Appointments.Mappings.Start = "StartDate"
        Me.PractitionerAvailabilityStorage.Appointments.Mappings.Status = "Status"
        Me.PractitionerAvailabilityStorage.Appointments.Mappings.Subject = "Subject"
        Me.PractitionerAvailabilityStorage.Appointments.Mappings.[Type] = "AppointmentType"
        Me.PractitionerAvailabilityStorage.Resources.DataSource = Me.PractitionerCollection
        Me.PractitionerAvailabilityStorage.Resources.Mappings.Caption = "UserFirstLastName"
        Me.PractitionerAvailabilityStorage.Resources.Mappings.Id = "UserID"
        '
        'PractitionerAvailabilityCollection
        '
        Me.PractitionerAvailabilityCollection.ObjectType = GetType(PractitionerSchedule)
        CType(Me.AppointmentsStorage, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.AppointmentsCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PractitionerCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PractitionerAvailabilityStorage, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PractitionerAvailabilityCollection, System.ComponentModel.ISupportInitialize).EndInit()

    End Sub

    Public Sub New()

        ' This call is required by the Component Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' Sets the window used by every query. The parameterless constructor leaves the date at its
    ''' default and DaysInFuture at 0.
    ''' </summary>
    Public Sub New(ByVal AppointmentDate As Date, ByVal Description As String, ByVal DaysInFuture As Integer)
        ' This call is required by the Component Designer.
        InitializeComponent()
        _appointmentDate = AppointmentDate
        _description = Description
        _daysInFuture = DaysInFuture
    End Sub

	Private Sub ProcessExistingSlots()

        'First, ALL the Available Booking Slots for this Day are obtained from the Free Time Datatable, eg SQL Query

        Dim avlblApptsDatatable As DataTable = GetAvailableAppointmentsDataTable()

        'Then, only the current windows booking slots are obtained from the Online Booking Table ( Ie Appointments Avalable - but for the window)

        Dim OnlApptsInDatabase As UnitOfWork = New UnitOfWork(XpoDefault.DataLayer)
        ' The time bounds exclude both ends, and only status 1 (available) slots are loaded. Slots
        ' in any other status are never deleted or matched by this sync. Unlike the SQL queries,
        ' this filter keeps the time of day in _appointmentDate.
        Dim onlineApptsCollection As XPCollection(Of OnlineBooking) = New XPCollection(Of OnlineBooking)(OnlApptsInDatabase, DevExpress.Data.Filtering.CriteriaOperator.Parse("AppointmentTime > ? AND AppointmentTime < ? And OnlineBookingStatusID = 1", _appointmentDate, DateAdd(DateInterval.Day, _daysInFuture, _appointmentDate)))

        'Now loop thought the onlineApptsCollection, and check for a matching 'HASH' in the AvailableApptsDataTable

        For o As Integer = onlineApptsCollection.Count - 1 To 0 Step -1
            'iterate backwards, see http://www.devexpress.com/Support/Center/p/B2884.aspx
            Dim slot As OnlineBooking = CType(onlineApptsCollection.Object(o), OnlineBooking)
            ' The match uses the Hash value alone, so two free-time rows with equal hashes count
            ' as one slot.
            Dim existsInavlblAppts As Boolean = False
            For Each ApptRow As DataRow In avlblApptsDatatable.Rows
                ' The free-time table must have an integer "Hash" column, or this cast fails.
                Dim RowHash As Integer = ApptRow.Item("Hash")
                If RowHash.Equals(slot.Hash) Then
                    existsInavlblAppts = True
                    Exit For
                End If
            Next

            If Not existsInavlblAppts Then
                'It is no longer available, hence delete it from booking slots
                onlineApptsCollection.Object(o).Delete()
            End If
        Next
        ' The deletions are committed before the additions, which use a new UnitOfWork.
        OnlApptsInDatabase.CommitChanges()   'Actually perform the deletions in the database 

        'SECTION: 
        'Now, for the Free Time Datatable, find any matches in the Online Booking Table. If so, skip them. for any missing ones, add 

        'Cycle though the Free Time Datatable, backwards
        For a As Integer = avlblApptsDatatable.Rows.Count - 1 To 0 Step -1
            ' The filter is applied to the collection already loaded, which avoids a second query.
            onlineApptsCollection.Filter = New DevExpress.Data.Filtering.BinaryOperator("Hash", avlblApptsDatatable.Rows(a).Item("Hash"))
            ' Any pool slot with the hash removes the row, so no second slot is added for it.
            If onlineApptsCollection.Count > 0 Then 'Its already in the Online Booking Table, remove it from the Free Time Datatable
                ' Walking the rows backwards keeps the indices still to be visited valid after a
                ' removal.
                avlblApptsDatatable.Rows.Remove(avlblApptsDatatable.Rows(a))
            End If
        Next
        ' The filter is cleared so the collection shows all of its rows again.
        onlineApptsCollection.Filter = Nothing

        'Now, the avlblApptsDatatable only contains new appointments not yet in the 'pool' of online slots, so add them!

        'NB, the comparison is done on a unique HASH value of a bunch of fields in the datatable, and then compared to all in the online booking table for the given day. 
        'This is the simplest and most efficient :-)

        Dim OnlAppts As UnitOfWork = New UnitOfWork(XpoDefault.DataLayer)  'Reset this - the onlineApptsCollection will be out of date now...
        ' A fresh UnitOfWork keeps the new slots apart from the one that did the deletions.
        Dim BkdOnlApptsCollection As XPCollection(Of OnlineBooking) = New XPCollection(Of OnlineBooking)(OnlAppts)

        For Each aRow As DataRow In avlblApptsDatatable.Rows
            Dim newSlot As OnlineBooking = New OnlineBooking(OnlAppts)
            newSlot.AppointmentGUID = New Guid
            newSlot.AppointmentEndTime = CType(aRow("End"), Date)
            newSlot.AppointmentTime = CType(aRow("Start"), Date)
            ' The description stays empty until a booking stores the client's text. Cancellation
            ' later compares against that text.
            newSlot.Description = ""
            newSlot.PractitionerID = CType(aRow("PractitionerID"), Integer)
            newSlot.LocationID = CType(aRow("LocationID"), Integer)
            ' Status 1 is the only status that the sync loads and that booking accepts.
            newSlot.OnlineBookingStatusID = 1

            ' The hash is copied so that the next sync can pair this slot with its free-time row.
            newSlot.Hash = CType(aRow("Hash"), Integer)

            BkdOnlApptsCollection.Add(newSlot)
        Next
        OnlAppts.CommitChanges()    'Finally, actually save the additions

	End Sub


	Friend Function GetFreeSlots() As OnlineBookingSlot()
        'This function Fills the Storages, and queries the information received via the GetManagersSchelude Presenter, that being the PractitionerScheduleList, findin Free spots.

        'Before we query the information from the chedule storage, we need to synchronise the 'pool' of availability slots contained in the Online 
        ProcessExistingSlots()

        ' Only slots still available (status 1) are returned. Both bounds are dates only and are
        ' inclusive. With DaysInFuture 7 the range runs from midnight of day D to midnight of D+7,
        ' so later slots on D+7 are left out.
        Dim SQL As String = String.Format("SELECT  dbo.OnlineBooking.OnlineBookingID AS ApptID, dbo.OnlineBooking.AppointmentTime, dbo.OnlineBooking.AppointmentEndTime, dbo.OnlineBooking.Description, dbo.Locations.Location, dbo.Users.UserID AS PractitionerID, dbo.Users.UserFirstname + ' ' + dbo.Users.UserLastName AS Practitioner, '' AS PractitionerCode FROM dbo.OnlineBooking INNER JOIN dbo.Locations ON dbo.OnlineBooking.LocationID = dbo.Locations.LocationID INNER JOIN dbo.Users ON dbo.OnlineBooking.PractitionerID = dbo.Users.UserID  WHERE dbo.OnlineBooking.OnlineBookingStatusID = 1 AND dbo.OnlineBooking.AppointmentTime >= '{0}'   AND dbo.OnlineBooking.AppointmentTime <= '{1}' ", Format(_appointmentDate, "yyyy-MM-dd"), Format(DateAdd(DateInterval.Day, _daysInFuture, _appointmentDate), "yyyy-MM-dd"))
        Console.WriteLine(SQL)
        Dim uow As UnitOfWork = New UnitOfWork(XpoDefault.DataLayer)

        Dim result As SelectedData = uow.ExecuteQuery(SQL)

		' When no rows come back, the upper bound is -1 and this gives an empty array, not
		' Nothing.
		Dim availableSlots(result.ResultSet(0).Rows.Count - 1) As OnlineBookingSlot

		For a As Integer = 0 To result.ResultSet(0).Rows.Count - 1 Step 1
			Dim AvailableSlot As OnlineBookingSlot = New OnlineBookingSlot
			' Columns are read by position, "0" to "7", in the order of the SELECT. Reordering the
			' SELECT breaks this mapping.
			AvailableSlot.ApptID = CInt(result.ResultSet(0).Rows(a).Values("0"))
			AvailableSlot.AppointmentTime = CType(result.ResultSet(0).Rows(a).Values("1"), Date)
			AvailableSlot.AppointmentEndTime = CType(result.ResultSet(0).Rows(a).Values("2"), Date)
			AvailableSlot.Description = CStr(result.ResultSet(0).Rows(a).Values("3"))
			AvailableSlot.Location = CStr(result.ResultSet(0).Rows(a).Values("4"))
			AvailableSlot.PractitionerID = CStr(result.ResultSet(0).Rows(a).Values("5"))
			AvailableSlot.Practitioner = CStr(result.ResultSet(0).Rows(a).Values("6"))
			' The query always returns an empty string for this column.
			AvailableSlot.PractitionerCode = CStr(result.ResultSet(0).Rows(a).Values("7"))
			availableSlots.SetValue(AvailableSlot, a)
		Next

		Return availableSlots
	End Function

	Private Function GetAvailableAppointmentsDataTable() As DataTable
        ' This must run before FreeTime is built, because it rebinds the storages that FreeTime
        ' reads.
        FillStorage()
		Dim freeTime As FreeTime = New FreeTime(PractitionerAvailabilityStorage, AppointmentsStorage)
		freeTime.GetAllAvailableAppointments(_appointmentDate, _daysInFuture)
		Return freeTime.freeApptDatatable
	End Function

	Friend Function GetPractitionerAvailablility() As DataTable
        'This function returns the 'Availablility' portion of PSL and returns it in a DataTable format as described in FreeTime.vb.

		FillStorage()

		Dim freeTime As FreeTime = New FreeTime(PractitionerAvailabilityStorage, AppointmentsStorage)
		freeTime.GetPractitionerAvailability(_appointmentDate, _daysInFuture)
		Return freeTime.availableTimeDatatable
	End Function

    Private Sub FillStorage()
        'This function fills the two (2) schedule storages - one contianign availablllity information, the other, containing appointment and work time information
        _psp = New PractitionerSchedulePresenter(_appointmentDate, _daysInFuture)
        'For speed, rather than querying each of the SchedulerStorages, we just get the Serialised PSL, which contains the neccesary information.

        AppointmentsStorage.Appointments.DataSource = _psp.AppointmentsList
        AppointmentsStorage.Resources.DataSource = _psp.PractitionerList
        PractitionerAvailabilityStorage.Appointments.DataSource = _psp.PractitionerAvailabilityList
        PractitionerAvailabilityStorage.Resources.DataSource = _psp.PractitionerList

	End Sub

	Friend Function GetAppointmentsForClient() As OnlineBookingSlot()
        'This function is used to display existing online bookings that were made by a client. This is necessary for when the client agrees to use the online booking function, then reenters. 
        'They then need to see the existing appointments they requests whilst walking through the online Booking process.
        Dim SQL As String = String.Format("SELECT  dbo.OnlineBooking.OnlineBookingID AS ApptID, dbo.OnlineBooking.AppointmentTime, dbo.OnlineBooking.AppointmentEndTime, dbo.OnlineBooking.Description, dbo.Locations.Location, dbo.Users.UserID AS PractitionerID, dbo.Users.UserFirstname + ' ' + dbo.Users.UserLastName AS Practitioner, '' AS PractitionerCode FROM dbo.OnlineBooking INNER JOIN dbo.Locations ON dbo.OnlineBooking.LocationID = dbo.Locations.LocationID INNER JOIN dbo.Users ON dbo.OnlineBooking.PractitionerID = dbo.Users.UserID  WHERE dbo.OnlineBooking.AppointmentTime >= '{0}'   AND dbo.OnlineBooking.AppointmentTime <= '{1}' AND (dbo.OnlineBooking.Description = N'{2}') AND (dbo.OnlineBooking.OnlineBookingStatusID = 2 OR dbo.OnlineBooking.OnlineBookingStatusID = 3) ", Format(_appointmentDate, "yyyy-MM-dd"), Format(DateAdd(DateInterval.Day, _daysInFuture, _appointmentDate), "yyyy-MM-dd"), Replace(_description, "'", "''"))
        Console.WriteLine(SQL)
        Dim uow As UnitOfWork = New UnitOfWork(XpoDefault.DataLayer)

        Dim result As SelectedData = uow.ExecuteQuery(SQL)

        Dim bookedOnlineSlots(result.ResultSet(0).Rows.Count - 1) As OnlineBookingSlot

        For a As Integer = 0 To result.ResultSet(0).Rows.Count - 1 Step 1
            Dim BookedOnlineSlot As OnlineBookingSlot = New OnlineBookingSlot
            BookedOnlineSlot.ApptID = CInt(result.ResultSet(0).Rows(a).Values("0"))
            BookedOnlineSlot.AppointmentTime = CType(result.ResultSet(0).Rows(a).Values("1"), Date)
            BookedOnlineSlot.AppointmentEndTime = CType(result.ResultSet(0).Rows(a).Values("2"), Date)
            BookedOnlineSlot.Description = CStr(result.ResultSet(0).Rows(a).Values("3"))
            BookedOnlineSlot.Location = CStr(result.ResultSet(0).Rows(a).Values("4"))
            BookedOnlineSlot.PractitionerID = CStr(result.ResultSet(0).Rows(a).Values("5"))
            BookedOnlineSlot.Practitioner = CStr(result.ResultSet(0).Rows(a).Values("6"))
            BookedOnlineSlot.PractitionerCode = CStr(result.ResultSet(0).Rows(a).Values("7"))
            bookedOnlineSlots.SetValue(BookedOnlineSlot, a)
        Next

        Return bookedOnlineSlots
    End Function

    ''' <summary>
    ''' Returns True when no current free-time row has the slot's hash. The check uses the window in
    ''' _appointmentDate and _daysInFuture, so the caller sets these first.
    ''' </summary>
    Friend Function IsAppointmentTaken(slot As OnlineBooking) As Boolean
        'When a new appointment is being requested, this function checks if the slot still exists in the available appointments list. 
        'If the HASH value obtained from the slot requested in online booking table, to any in the FT dataset.

        Dim avlblApptsDatatable As DataTable = GetAvailableAppointmentsDataTable()

        For Each ApptRow As DataRow In avlblApptsDatatable.Rows
            Dim RowHash As Integer = ApptRow.Item("Hash")
            If RowHash.Equals(slot.Hash) Then
                Return False
            End If
        Next

        Return True

    End Function

	Public Function BookAppointment(OnlineBookingID As Integer, descriptionToSet As String) As String
        'This function is used when a client selects another onlineBooking slot. It actually consists of making a 'proper' booking in the myPractice Appointment table
        'In all events, all checks are done here to make sure that the appointment will not conflict with any other booking.

        Dim BackendUofW As UnitOfWork = New UnitOfWork(XpoDefault.DataLayer)
        Dim onlineBookingOBJ As OnlineBooking = BackendUofW.GetObjectByKey(Of OnlineBooking)(OnlineBookingID)
        Dim myPracticeAppt As Appointments

        If Not IsNothing(onlineBookingOBJ) Then
            ' Only status 1 can be booked.
            If onlineBookingOBJ.OnlineBookingStatusID <> 1 Then    'There is some status other the AVAILABLE, so slot is no longer avaialbl. 
                Return "Slot No Longer Available"
            End If
            ' This overwrites the instance's window, so later calls on this instance see the
            ' one-day window.
            _appointmentDate = onlineBookingOBJ.AppointmentTime
            _daysInFuture = 1       'Going to check bookings only for this specific day. NB, because this can be called by the cient, they may be able to spoof an HTTP_POST and send in the exact online booking ID they want. If they happen to erroneously select an existing Booking Slot Time that is different to the one you asked for
            'This is OK, and not a security breach, because the 'real' slot they get will be one that is free in your calendar. Ie you will not be double booked and get stuck with the burden. 
            'of course, this means that the slot will be taken, so you will be able to see it, and an erroneous appointment can be properly and correctly canceled, and find it's real Booking Slot.
            If IsAppointmentTaken(onlineBookingOBJ) Then
                Return "Slot No Longer Available"
            End If
        Else
            Return "Slot not Found"
        End If

        ' The appointment, its reminder and the slot update are saved together at CommitChanges.
        ' The early returns above save nothing.
        myPracticeAppt = New Appointments(BackendUofW)
        With myPracticeAppt
            .AppointmentGUID = Guid.NewGuid
            .AppointmentStartTime = onlineBookingOBJ.AppointmentTime
            .AppointmentEndTime = onlineBookingOBJ.AppointmentEndTime
            .LabelID = onlineBookingOBJ.LocationID
            .PractitionerID = onlineBookingOBJ.PractitionerID
            .ClientGUID = New Guid("99999999-9999-9999-9999-999999999999")
            .AppointmentNotes = descriptionToSet
            .AppointmentCreatedBy = 1
            .CancellationReasonGUID = Nothing
            .OutlookEntryID = Nothing
            .StatusID = 1   'Confirmed
            .AppointmentLastUpdated = Now()
        End With
        Dim reminder As AppointmentReminder = New AppointmentReminder(BackendUofW)

        reminder.AppointmentGUID = myPracticeAppt.AppointmentGUID

        onlineBookingOBJ.Description = descriptionToSet
        ' Once the slot leaves status 1, the sync no longer loads it, so it is neither deleted nor
        ' re-added. Cancellation accepts status 2 or 3.
        onlineBookingOBJ.OnlineBookingStatusID = 2  ' = Temprory Appointment Status
        ' Cancellation finds the practice appointment through this GUID.
        onlineBookingOBJ.AppointmentGUID = myPracticeAppt.AppointmentGUID
        BackendUofW.CommitChanges()

        ' An empty string means success. Every other return is a message.
        Return ""

    End Function


    Public Function BookAppointment(mpob As MPOnlineBooking) As String
        'Made to work with the MPOnlieBooking Object, this will make a booking on the first available slot that it finds with the exact same details
        'NOte that on attmepting to book a chosen slot - there may be other slots, exactyl the same.
        'I.E. There may be a slot for PractitionerID 6, AppointmentStartTime 4pm, EndTime 4:15pm - but there may be more than one Practioners performing the same surgeries with this availability

        Dim BackendUofW As UnitOfWork = New UnitOfWork(XpoDefault.DataLayer)

        ' Several slots can match. The first still available is taken, else the first, whose
        ' status then decides the result.
        Dim onlineBookingColleciton As XPCollection(Of OnlineBooking) = New XPCollection(Of OnlineBooking)(BackendUofW, DevExpress.Data.Filtering.CriteriaOperator.Parse("PractitionerID = ? AND AppointmentTime = ? AND AppointmentEndTime = ?", mpob.PractitionerID, mpob.AppointmentStartTime, mpob.AppointmentEndTime))
        Dim onlineBookingOBJ As OnlineBooking

        If onlineBookingColleciton.Count = 0 Then
            Return "Slot not Found"
        Else
            onlineBookingOBJ = If(onlineBookingColleciton.FirstOrDefault(Function(s) s.OnlineBookingStatusID = 1), onlineBookingColleciton.Object(0))
        End If

        Dim myPracticeAppt As Appointments

        If Not IsNothing(onlineBookingOBJ) Then
            If onlineBookingOBJ.OnlineBookingStatusID <> 1 Then    'There is some status other the AVAILABLE, so slot is no longer avaialbl. 
                Return "Slot No Longer Available"
            End If
            _appointmentDate = onlineBookingOBJ.AppointmentTime
            _daysInFuture = 1       'Going to check bookings only for this specific day. NB, because this can be called by the cient, they may be able to spoof an HTTP_POST and send in the exact online booking ID they want. If they happen to erroneously select an existing Booking Slot Time that is different to the one you asked for
            'This is OK, and not a security breach, because the 'real' slot they get will be one that is free in your calendar. Ie you will not be double booked and get stuck with the burden. 
            'of course, this means that the slot will be taken, so you will be able to see it, and an erroneous appointment can be properly and correctly canceled, and find it's real Booking Slot.
            If IsAppointmentTaken(onlineBookingOBJ) Then
                Return "Slot No Longer Available"
            End If
        Else
            Return "Slot not Found"
        End If

        myPracticeAppt = New Appointments(BackendUofW)
        With myPracticeAppt
            .AppointmentGUID = Guid.NewGuid
            ' Start, end and practitioner equal the slot's because of the filter. The label comes
            ' from the caller's LocationID, not from the slot.
            .AppointmentStartTime = mpob.AppointmentStartTime
            .AppointmentEndTime = mpob.AppointmentEndTime
            .LabelID = mpob.LocationID
            .PractitionerID = mpob.PractitionerID
            .ClientGUID = New Guid("99999999-9999-9999-9999-999999999999")
            .AppointmentNotes = mpob.DescriptionString
            .AppointmentCreatedBy = 1
            .CancellationReasonGUID = Nothing
            .OutlookEntryID = Nothing
            .StatusID = 1   'Confirmed
            .AppointmentLastUpdated = Now()
        End With
        Dim reminder As AppointmentReminder = New AppointmentReminder(BackendUofW)

        reminder.AppointmentGUID = myPracticeAppt.AppointmentGUID

        onlineBookingOBJ.Description = mpob.DescriptionString
        onlineBookingOBJ.OnlineBookingStatusID = 2  ' = Temprory Appointment Status
        onlineBookingOBJ.AppointmentGUID = myPracticeAppt.AppointmentGUID
        ' On success this overload returns the new appointment's GUID string, not an empty string.
        BackendUofW.CommitChanges()

        'Give the AppoointmentGUID Back so that the client can see that it has been taken, even if they come back and forth a bit.

        Return myPracticeAppt.AppointmentGUID.ToString

    End Function

	''' <summary>
	''' If descriptionUsed is Nothing, the Equals call throws when the slot is in status 2 or 3.
	''' </summary>
	Public Function CancelAppointment(onlineBookingID As Integer, descriptionUsed As String) As String
        'This function is called when a cleint wishes to cancel an 'Online Booking' by clicking on an available slot.
        'First, we test if it is infact a valid booking - and correct to be cancceled - before we 'cancel' in the practice database, and in the OnlineBooking database

        Dim BackendUofW As UnitOfWork = New UnitOfWork(XpoDefault.DataLayer)
        Dim onlineBookingOBJ As OnlineBooking = BackendUofW.GetObjectByKey(Of OnlineBooking)(onlineBookingID)
        If Not IsNothing(onlineBookingOBJ) Then
            ' Only status 2 or 3 can be cancelled. This method sets status 5, so a second cancel
            ' returns "Slot Not currently Booked", not "already Canceled", which only status 6
            ' gives.
            If onlineBookingOBJ.OnlineBookingStatusID <> 2 And onlineBookingOBJ.OnlineBookingStatusID <> 3 Then
                If onlineBookingOBJ.OnlineBookingStatusID = 6 Then
                    Return "Appointment already Canceled"
                Else
                    Return "Slot Not currently Booked"
                End If
            ElseIf Not descriptionUsed.Equals(onlineBookingOBJ.Description) Then
                ' Equals here is ordinal and case-sensitive, so the description must be identical
                ' to the one stored at booking.
                Return "Description sent does not match original Description recorded."
            End If
        Else
            Return "Online Booking Slot not Found"
        End If

        ' A missing practice appointment aborts the cancel, so the slot's status stays unchanged
        ' as well.
        Dim myPracticeAppt As Appointments = BackendUofW.GetObjectByKey(Of Appointments)(onlineBookingOBJ.AppointmentGUID)

        If IsNothing(myPracticeAppt) Then
            Return "Appointment not found in myPractice Database"
        End If

        ' The practice appointment gets status 7 and the slot gets status 5. Both are saved
        ' together.
        myPracticeAppt.StatusID = 7
        ' The new note is a "***Online Cancellation - <now>***" line, then CRLF, then the previous
        ' notes, so older text is kept below it.
        myPracticeAppt.AppointmentNotes = String.Format("***Online Cancellation - {2}***{1}{0}", myPracticeAppt.AppointmentNotes, vbCrLf, DateTime.Now)
        myPracticeAppt.AppointmentLastUpdated = Now()

        onlineBookingOBJ.OnlineBookingStatusID = 5 'Clent Cancelled
        BackendUofW.CommitChanges()

        Return ""

    End Function

    Public Function CancelAppointment(mpob As MPOnlineBooking) As String
        'Made to work with the MPOnlieBooking Object, this will find the online booking slot that holds the appointment with the same AppointmentGUID

        'This function is called when a cleint wishes to cancel an 'Online Booking' by clicking on an available slot.
        'First, we test if it is infact a valid booking - and correct to be cancceled - before we 'cancel' in the practice database, and in the OnlineBooking database

        Dim BackendUofW As UnitOfWork = New UnitOfWork(XpoDefault.DataLayer)

        ' The slot is found by the booked appointment's GUID, and the first match is used.
        Dim onlineBookingColleciton As XPCollection(Of OnlineBooking) = New XPCollection(Of OnlineBooking)(BackendUofW, DevExpress.Data.Filtering.CriteriaOperator.Parse("AppointmentGUID = ?", mpob.AppointmentGUID))
        Dim onlineBookingOBJ As OnlineBooking

        If onlineBookingColleciton.Count = 0 Then
            Return "Slot not Found"
        Else
            onlineBookingOBJ = onlineBookingColleciton.Object(0)
        End If

        If Not IsNothing(onlineBookingOBJ) Then
            If onlineBookingOBJ.OnlineBookingStatusID <> 2 And onlineBookingOBJ.OnlineBookingStatusID <> 3 Then
                If onlineBookingOBJ.OnlineBookingStatusID = 6 Then
                    Return "Appointment already Canceled"
                Else
                    Return "Slot Not currently Booked"
                End If
            ElseIf Not mpob.DescriptionString.Equals(onlineBookingOBJ.Description) Then
                Return "Description sent does not match original Description recorded."
            End If
        Else
            Return "Online Booking Slot not Found"
        End If

        Dim myPracticeAppt As Appointments = BackendUofW.GetObjectByKey(Of Appointments)(onlineBookingOBJ.AppointmentGUID)

        If IsNothing(myPracticeAppt) Then
            Return "Appointment not found in myPractice Database"
        End If

        myPracticeAppt.StatusID = 7
        myPracticeAppt.AppointmentNotes = String.Format("***Online Cancellation - {2}***{1}{0}", myPracticeAppt.AppointmentNotes, vbCrLf, DateTime.Now)
        myPracticeAppt.AppointmentLastUpdated = Now()

        onlineBookingOBJ.OnlineBookingStatusID = 5 'Clent Cancelled
        BackendUofW.CommitChanges()

        Return "" ' This retun means there was no erorr 
        'If there is an error - one string qill be -sent - else to keep the class to one return type, just send back a null string
    End Function

    ''' <summary>
    ''' ProcessExistingSlots calls FillStorage again, so the presenter is built twice. FreeTime
    ''' reads the storages as bound by the second call.
    ''' </summary>
    Friend Function GetAllBookedAppointments() As DataTable
        'Get all booked appointments - from myPractice. (ie that's a Non-temp reservation, but a full appointement
        FillStorage()

        'Before we query the information from the chedule storage, we need to synchronise the 'pool' of availability slots contained in the Online 
        ProcessExistingSlots()

        Dim freeTime As FreeTime = New FreeTime(PractitionerAvailabilityStorage, AppointmentsStorage)
        freeTime.GetBookedAppointments(_appointmentDate, _daysInFuture)
        Return freeTime.allBookedApptDatatable
    End Function

End Class
