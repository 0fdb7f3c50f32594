' Sets up and hands out XPO access to one MySQL database, every member passing the same connection
' string and the caller's AutoCreateOption to the XpoDefault factories. Connect installs a
' process-wide default data layer, while the other members return a new provider or data layer
' that the caller owns.
Imports System
Imports DevExpress.Xpo
Imports DevExpress.Xpo.DB
Imports DevExpress.Data.Filtering

Namespace GarnoTor.timeslots


Public Class ConnectionHelper
    Public Shared Sub Connect(ByVal autoCreationOption As AutoCreateOption)
        DevExpress.Xpo.XpoDefault.DataLayer = DevExpress.Xpo.XpoDefault.GetDataLayer("XpoProvider=MySql;Server=db.example;User ID=<user>;Password=<password>;Database=<database>", autoCreationOption)
        ' Clearing the default session drops any session built on an earlier data layer, so later
        ' default sessions use the layer assigned above.
        DevExpress.Xpo.XpoDefault.Session = Nothing
    End Sub
    Public Shared Function GetConnectionProvider(ByVal autoCreationOption As AutoCreateOption) As IDataStore
        Return XpoDefault.GetConnectionProvider("XpoProvider=MySql;Server=db.example;User ID=<user>;Password=<password>;Database=<database>", autoCreationOption)
    End Function
    ''' <summary>
    ''' Through the ByRef array, XPO returns objects that the caller must dispose when it stops
    ''' using the returned store.
    ''' </summary>
    Public Shared Function GetConnectionProvider(ByVal autoCreationOption As AutoCreateOption, ByRef objectsToDisposeOnDisconnect As IDisposable()) As IDataStore
        Return XpoDefault.GetConnectionProvider("XpoProvider=MySql;Server=db.example;User ID=<user>;Password=<password>;Database=<database>", autoCreationOption, objectsToDisposeOnDisconnect)
    End Function
    Public Shared Function GetDataLayer(ByVal autoCreationOption As AutoCreateOption) As IDataLayer
        Return XpoDefault.GetDataLayer("XpoProvider=MySql;Server=db.example;User ID=<user>;Password=<password>;Database=<database>", autoCreationOption)
    End Function
End Class
End Namespace
