Imports OPL.Data
Imports MapViewerLibrary
Imports GMap.NET
Imports DrawerLibrary
Imports OperacionLibrary
Imports GMaps

Partial Public Class SASID_A
    Inherits System.Windows.Forms.Form

End Class
