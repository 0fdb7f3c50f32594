' Hidden from COM, this interface exposes two read-write XPO collections: the Users held as
' practitioners and the PractitionerSchedule entries.
Imports System.Runtime.InteropServices
Imports DevExpress.Xpo

<ComVisible(False)> _
Public Interface IPractitionerSchedule

    Property Practitioners() As XPCollection(Of Users)
    Property ScheduleList() As XPCollection(Of PractitionerSchedule)

End Interface
