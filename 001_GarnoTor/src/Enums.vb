Option Explicit On


Namespace GarnoTor
''' <summary>
''' Enum representing the reminder types
''' </summary>
''' <remarks></remarks>
Public Enum ReminderType As Integer
    ''' <summary>
    ''' Implicit values: All = 0, EMail = 1, SMS = 2; inserting a member renumbers later ones.
    ''' </summary>
    All
    EMail
    SMS
End Enum

Public Enum ContactType As Integer
    ''' <summary>
    ''' Starts at 1, so a default of 0 matches no member.
    ''' </summary>
    Phone = 1
    Email = 2
    SMS = 3
    Letter = 4
End Enum

Public Enum SMSResultCode As Integer

    '2018/01/08 - added result statuses
    Delivered = 3
    Received = 4 '2019/02/07 - added for handling the 'Received' statuses reported by MM (I'm assuming these are SMS replies)
    ErrorWithMessage = 5
    Cancelled = 6
    ErrorDeliveringMessage = 7
    MessageExpired = 10

    Unknown = 0
    MessageUnknown = 1
    MessageQueued = 2
    AllOK = 8
    RoutingError = 9
    MessageQueuedForLaterDelivery = 11

    SMSReply = 100

End Enum

Public Enum SMSProvider As Integer
    SMSGlobal
    SMSCentral
End Enum

End Namespace
