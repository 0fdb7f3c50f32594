Option Explicit On

Imports DevExpress.Xpo

Namespace GarnoTor
''' <summary>
''' Interface that should be implemented in all projects with scheduler
''' </summary>
''' <remarks></remarks>
Public Interface IReminders
    ''' <summary>
    ''' Write-only: implementers receive these collections but callers cannot read them back.
    ''' </summary>
    WriteOnly Property PractitionerList As XPCollection(Of TaldaRo.Users)
    WriteOnly Property ClientList As XPView
    ReadOnly Property SendFromEmailAddress As String
    ReadOnly Property SMSHeader As String
End Interface
End Namespace
