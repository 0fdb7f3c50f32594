''' <summary>
''' Plain data holder for one bookable appointment slot, with its times, location and practitioner
''' details and no behaviour.
''' </summary>
Public Class OnlineBookingSlot
    Property ApptID As Integer
    Property AppointmentTime As Date
    Property AppointmentEndTime As Date
    Property Location As String
    Property PractitionerID As String
    Property Description As String
    Property Practitioner As String
    Property PractitionerCode As String
End Class
