' Loads the auto-reminder intervals for one company and event type, and inserts, saves and deletes
' them through the shared data context. The constructor builds the client delegate and runs it
' once to fill the list. When no rows match, the delegate returns a single default interval
' flagged as changed, and the constructor then saves it. Later calls through client refresh the
' context before querying. Save inserts only changed items whose ID is 0 and then submits. Delete
' submits a database delete only for stored rows, but removes the item from the list in every
' case.
Partial Public Class AutoReminderIntervalManager
    Inherits IRefreshableList(Of AutoReminderInterval)

    Public Sub New(ByVal CompanyID As String, ByVal eventType As Integer)
        ' The lambda captures this local and sets it only when it builds the default, so the
        ' constructor knows afterwards whether anything needs saving.
        Dim LateAdd As Boolean = False
        client = Function()
                           ' The first load uses the context as it is. Every later call through
                           ' client refreshes it first, so reloads see current database
                           ' values.
                           If Not InitialLoad Then RefreshDataContext()
                           InitialLoad = False

                           Dim query = (From x In db.tblAutoReminderIntervals
                            Where x.fldCompanyID = CompanyID And x.fldEventTypeID = eventType).Select(Function(x) New AutoReminderInterval(x))
                           ' Count runs the query once, and ToList runs it again to build the
                           ' items.
                           If query.Count > 0 Then
                               Return query.ToList
                           Else
                               '' NOTE: Add a default interval
                               Dim CustomDef = New AutoReminderInterval
                               CustomDef.CompanyID = CompanyID
                               CustomDef.FirstEnabled = False
                               CustomDef.FirstAmount = 1
                               CustomDef.FirstIntervalType = "Day(s)"
                               CustomDef.SecondEnabled = False
                               CustomDef.SecondAmount = 1
                               CustomDef.SecondIntervalType = "Week(s)"
                               CustomDef.ThirdEnabled = False
                               CustomDef.ThirdAmount = 1
                               CustomDef.ThirdIntervalType = "Month(s)"
                               CustomDef.EventType = eventType
                               CustomDef.TextEnabled = False
                               CustomDef.TextAmount = 1
                               CustomDef.TextIntervalType = "Day(s)"
                               CustomDef.TextTemplate = "Appt Reminder: <<Date>> <<Time>> <<MyCompanyName>>"
                               CustomDef.TextCustom = "Reminder from <<MyCompanyName>>: See you on <<DayName>>, <<ProperDate>> at <<Time>>. <<MyCompanyPhone>> for details"
                               CustomDef.TextOptionID = 1
                               ' Marking the default as changed lets Save(itm) insert it while its
                               ' ID is still 0.
                               CustomDef.HasChanged = True
                               LateAdd = True
                               Return {CustomDef}.ToList
                           End If
                       End Function
        AddRange(client.Invoke())
        ' Save runs after AddRange because Save() walks the items already in this list.
        If LateAdd Then Save()
    End Sub

    Public Overrides Sub RefreshItem(itm As AutoReminderInterval)
        db.Refresh(Data.Linq.RefreshMode.OverwriteCurrentValues, itm.tblInterval)
    End Sub
    Public Overrides Function AddNew() As AutoReminderInterval
        Dim NewInterval = New AutoReminderInterval()
        Add(NewInterval)
        Return NewInterval
    End Function
    Public Overrides Sub Save(itm As AutoReminderInterval)
        ' An item with ID 0 that was never changed is not inserted, but SubmitChanges still runs
        ' for whatever else the context tracks.
        If itm.ID = 0 And itm.HasChanged Then db.tblAutoReminderIntervals.InsertOnSubmit(itm.tblInterval)
        Utility.SubmitChanges(db)
    End Sub
    Public Overrides Sub Save()
        ' Each item triggers its own SubmitChanges call, so N items mean N submits.
        For Each itm In Me
            Save(itm)
        Next
    End Sub

    Public Overrides Sub Delete(itm As AutoReminderInterval)
        ' An ID of 0 means the row was never stored, so there is nothing to delete in the
        ' database.
        If itm.ID <> 0 Then
            db.tblAutoReminderIntervals.DeleteOnSubmit(itm.tblInterval)
            Utility.SubmitChanges(db)
        End If
        Remove(itm)
    End Sub

End Class
