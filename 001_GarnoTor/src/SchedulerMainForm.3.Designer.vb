Namespace GarnoTor
Partial Class SchedulerMainForm
    Inherits System.Windows.Forms.Form

End Class
End Namespace
