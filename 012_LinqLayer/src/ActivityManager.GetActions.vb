' Returns open activities, for one contact or for a list of event ids, by filtering current-event
' rows not marked done and wrapping each in an Activity. The shared InitialLoad flag means only
' the first call refreshes the data context.
Partial Public Class ActivityManager
    Inherits IRefreshableList(Of Activity)
    Implements IDisposable

    'Get the actions created for a particular contact
    Public Function GetActions(contact As Contact) As List(Of Activity)
        If Me.InitialLoad Then Me.RefreshDataContext()
        Me.InitialLoad = False
        ' A null done flag counts as not done, so events never marked are included.
        Dim results =
            (From a In Me.db.tblCurrentEvents
             Where (a.fldContactID = contact.ContactID And a.fldDone.GetValueOrDefault(False) = False))
        Return (From a In results
                Select New Activity(a)).ToList
    End Function

    'Get the open actions for a list of event ids
    Public Function GetActions(eventIds As List(Of Integer)) As List(Of Activity)
        If Me.InitialLoad Then Me.RefreshDataContext()
        Me.InitialLoad = False
        ' An empty id list matches no rows, giving an empty list.
        Dim results =
            (From a In Me.db.tblCurrentEvents
             Where (eventIds.Contains(a.fldEventID) And a.fldDone.GetValueOrDefault(False) = False))
        ' ToList runs the query immediately rather than returning a deferred query.
        Return (From a In results
                Select New Activity(a)).ToList
    End Function

End Class
