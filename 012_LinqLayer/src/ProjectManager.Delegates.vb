' Declares delegate types for project completion and portal-sync callbacks, each taking a Project.
Partial Public Class ProjectManager
    Inherits IRefreshableList(Of Project)

    Public Delegate Sub ProjectCompletedEventHandler(p As Project)
    Public Delegate Sub ProjectNeedsSyncToPortalDelegate(p As Project)
End Class
