' Builds three XPO collections on one unit of work over the default data layer: every practitioner
' schedule, the appointments in a booking window of whole days, and the users with online booking
' enabled. The constructor builds them at once, so the lists are ready as soon as an instance
' exists. Dispose releases the unit of work and the collections.
Imports System.Data.SqlClient
Imports System.Diagnostics
Imports System.Runtime.InteropServices
Imports DevExpress.Data.Filtering
Imports DevExpress.Xpo
Imports DevExpress.Xpo.DB
Imports DevExpress.Xpo.DB.Helpers

<ComVisible(False)> Public Class PractitionerSchedulePresenter
  Implements IDisposable

#Region "Constructors I need here"

  'we must not create one of these. only the factory might
  Private Sub New()

  End Sub

  Private ReadOnly _appointmentDate As Date
  Private ReadOnly _daysInFuture As Integer

  ''' <summary>
  ''' The start date and day count set the appointment window that GetData uses.
  ''' </summary>
  Friend Sub New(ByVal AppointmentDate As Date, ByVal DaysInFuture As Integer)
    _appointmentDate = AppointmentDate
    _daysInFuture = DaysInFuture
    GetData()

  End Sub

#Region "Exposed Members"
  Friend Property PractitionerAvailabilityList As XPCollection(Of PractitionerSchedule)
  Friend Property PractitionerList As XPCollection(Of Users)
  Friend Property AppointmentsList As XPCollection(Of Appointments)

#End Region

  Private CurrentUOW As UnitOfWork

  Private Sub GetData()
    CurrentUOW = New UnitOfWork(XpoDefault.DataLayer)

    PractitionerAvailabilityList = New XPCollection(Of PractitionerSchedule)(CurrentUOW)
    ' Both bounds drop the time of day; with DaysInFuture 7 the window runs from the start day's
    ' midnight up to, but not including, seven days later, so it holds seven whole days. Rows with
    ' TypeID 1 are included whatever their date.
    AppointmentsList = New XPCollection(Of Appointments)(CurrentUOW, CriteriaOperator.Parse(String.Format("(AppointmentDate >= '{0}' AND AppointmentDate < '{1}') OR TypeID = 1", Format(_appointmentDate, "yyyy-MM-dd"), Format(DateAdd(DateInterval.Day, _daysInFuture, _appointmentDate), "yyyy-MM-dd"))))
    ' Reading Count makes the collection load its rows here.
    Debug.WriteLine(AppointmentsList.Count)
    PractitionerList = New XPCollection(Of Users)(CurrentUOW, CriteriaOperator.Parse("OnlineBookingEnabled = 1"))
  End Sub

#End Region

#Region "IDisposable Support"

  ''' <summary>
  ''' Each list and the unit of work are cleared after disposal, so repeated calls do nothing.
  ''' </summary>
  Public Sub Dispose() Implements IDisposable.Dispose
    If CurrentUOW IsNot Nothing Then
      CurrentUOW.Dispose()
      CurrentUOW = Nothing
    End If
    If PractitionerAvailabilityList IsNot Nothing Then
      PractitionerAvailabilityList.Dispose()
      PractitionerAvailabilityList = Nothing
    End If

    If PractitionerList IsNot Nothing Then
      PractitionerList.Dispose()
      PractitionerList = Nothing
    End If
    If AppointmentsList IsNot Nothing Then
      AppointmentsList.Dispose()
      AppointmentsList = Nothing
    End If
  End Sub

#End Region

End Class
