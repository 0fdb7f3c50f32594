' Builds a view of the persisted Client objects that are not marked deleted, with their ID,
' account number and name columns sorted by last name. Each call creates its own new Session and
' returns the view bound to it.
Imports DevExpress.Xpo
Imports DevExpress.Data.Filtering

Namespace GarnoTor.TaldaRo
    Public Class vwClientNames
        Public Shared Function GetList() As XPView
            Dim viewResult As XPView
            ' The session stays open with the view, which loads its rows through it when read.
            Dim pSession As New Session
                Dim view As New XPView(pSession, GetType(Client))
                ' XPO marks deferred-deleted objects by setting GCRecord, so this filter keeps
                ' only live clients.
                view.CriteriaString = "GCRecord Is Null"
                ' Only LastName is sorted, ascending, so clients sharing a last name come in no
                ' set order; each column is fetched and none is grouped.
                view.Properties.AddRange(New ViewProperty() _
                                                {New ViewProperty("ClientID", SortDirection.None, "ClientID", False, True) _
                                                , New ViewProperty("AccountNumber", SortDirection.None, "AccountNumber", False, True) _
                                                , New ViewProperty("LastName", SortDirection.Ascending, "LastName", False, True) _
                                                , New ViewProperty("FirstName", SortDirection.None, "FirstName", False, True) _
                                                , New ViewProperty("SurName", SortDirection.None, "SurName", False, True) _
                                                })
                viewResult = view

            Return viewResult
        End Function
    End Class
End Namespace
