' Keeps an in-memory list of Activity objects, each wrapping a tblCurrentEvents row read through
' the LINQ to SQL context db, and loads, refreshes, saves, deletes and rebuilds that list. Each
' constructor hands its arguments to the matching Load overload. Load stores a query builder in
' client, waits on resetWh so it cannot run while RebuildList is between its Reset and Set, then
' appends the results. RebuildList holds rebuildLock, runs PurgeList to empty the list and delete
' the employee's matching rows, then calls the Fill methods in a fixed order, starting with
' FillCalls. ItemHashes gives one fingerprint per loaded event, so two snapshots of the list can
' be compared field by field.
Imports System.Data.Linq
Imports System.Linq.Expressions
Imports System.Text

Partial Public Class ActivityManager
    Inherits IRefreshableList(Of Activity)
    Implements IDisposable
#Disable Warning BC40000 ' Type or member is obsolete
    Public Shared Empty As New List(Of Activity)

#Enable Warning BC40000 ' Type or member is obsolete

    ''' <summary>
    ''' Runs a caller-supplied query over db and returns one Activity per row, reusing objects the
    ''' manager already holds so the manager keeps one Activity per event ID.
    ''' </summary>
    Public Function LoadQuery(ByVal query As Expression(Of Func(Of PelriNorDataContext, IQueryable(Of tblCurrentEvent))), Optional ByVal applyAfterCompile As Func(Of IQueryable(Of tblCurrentEvent), IQueryable(Of tblCurrentEvent)) = Nothing, Optional ByVal options As DataLoadOptions = Nothing) As IList(Of Activity)
        Dim Activities As New List(Of Activity)
        ' With no post-processing supplied, the identity function passes the compiled query's
        ' result through unchanged.
        If applyAfterCompile Is Nothing Then applyAfterCompile = Function(x) x
        ' With deferred loading off, related rows are not fetched lazily; they arrive only if
        ' options asks for them.
        If db.DeferredLoadingEnabled Then db.DeferredLoadingEnabled = False
        ' LINQ to SQL refuses new LoadOptions once the context has run a query, so a failure here
        ' is reported through HandleExceptionXML and the load goes on with the options already in
        ' place.
        Try
            If Not options Is Nothing Then
                db.LoadOptions = options
            End If
        Catch ex As Exception
            HandleExceptionXML(ex)
        End Try
        ' The expression is compiled again on every call; the database is not queried until the
        ' loop below enumerates the result.
        Dim compiled = CompiledQuery.Compile(query)

        For Each itm As tblCurrentEvent In applyAfterCompile(compiled(db))
            ' An event already in the manager is not added twice: the returned list gets the
            ' existing object, and only new events are added both to the manager and to the
            ' returned list, in the query's row order.
            If Not ContainsKey(itm.fldEventID) Then
                Dim newAct As New Activity(itm)
                Add(newAct)
                Activities.Add(newAct)
            Else
                Activities.Add(FirstOrDefault(itm.fldEventID))
            End If
        Next
        Return Activities
    End Function

    ''' <summary>
    ''' Two managers are equal when both are Nothing, or when they hold the same number of items and
    ''' each pair at the same index compares equal. Order matters, so the same items in a different
    ''' order are not equal.
    ''' </summary>
    Public Shared Operator =(ByVal obj1 As ActivityManager, ByVal obj2 As ActivityManager) As Boolean
        If (obj1 Is Nothing And obj2 Is Nothing) Then Return True
        If (obj1 Is Nothing And obj2 IsNot Nothing) Then Return False
        If (obj1 IsNot Nothing And obj2 Is Nothing) Then Return False


        ' The count check comes before the loop, so indexing obj2 with obj1's indices never runs
        ' past its end.
        If obj1.Count <> obj2.Count Then Return False

        Dim Match As Boolean = True

        For i As Integer = 0 To obj1.Count - 1
            ' Items are compared with Activity's own <> operator; the first mismatch ends the
            ' loop.
            If obj1(i) <> obj2(i) Then
                Match = False
                Exit For
            End If
        Next
        Return Match
    End Operator

    ''' <summary>
    ''' Exact negation of the = operator, with the same null handling and index-by-index comparison.
    ''' </summary>
    Public Shared Operator <>(ByVal obj1 As ActivityManager, ByVal obj2 As ActivityManager) As Boolean
        If (obj1 Is Nothing And obj2 Is Nothing) Then Return False
        If (obj1 Is Nothing And obj2 IsNot Nothing) Then Return True
        If (obj1 IsNot Nothing And obj2 Is Nothing) Then Return True

        If obj1.Count <> obj2.Count Then Return True

        Dim Match As Boolean = True

        For i As Integer = 0 To obj1.Count - 1
            If obj1(i) <> obj2(i) Then
                Match = False
                Exit For
            End If
        Next
        Return Not Match
    End Operator

    ''' <summary>
    ''' Builds a dictionary from EventID to a hash of that event's field values. Skips Nothing and
    ''' disposed items. A change to any listed field changes the hash, so comparing two snapshots
    ''' shows which events were edited.
    ''' </summary>
    Friend ReadOnly Property ItemHashes As Dictionary(Of Integer, String)
        Get
            Dim Hashes As New Dictionary(Of Integer, String)
            For Each itm As Activity In Me
                Dim sb As New List(Of Byte)
                ' A null field adds the same bytes as its fallback value, so Nothing and 0, False
                ' or NullDate hash the same.
                If itm IsNot Nothing AndAlso Not itm.IsDisposed Then
                    sb.AddRange(BitConverter.GetBytes(itm.EventID))
                    ' Dates are added as their Ticks value, which is a Long and so adds eight
                    ' bytes.
                    sb.AddRange(BitConverter.GetBytes(itm.EventDate.IfNull(NullDate).Ticks))
                    sb.AddRange(BitConverter.GetBytes(itm.ActivityListDate.IfNull(NullDate).Ticks))
                    sb.AddRange(BitConverter.GetBytes(itm.ActivityListOn.IfNull(0)))
                    sb.AddRange(BitConverter.GetBytes(itm.ActivityListUnit.IfNull(0)))
                    sb.AddRange(BitConverter.GetBytes(itm.ActivityListValue.IfNull(0)))
                    sb.AddRange(BitConverter.GetBytes(itm.BudgetHours.IfNull(0.0)))
                    sb.AddRange(BitConverter.GetBytes(itm.CompletedFromActivityList.IfNull(False)))
                    sb.AddRange(BitConverter.GetBytes(itm.ContactID.IfNull(0)))
                    sb.AddRange(BitConverter.GetBytes(itm.Dismissed.IfNull(False)))
                    sb.AddRange(BitConverter.GetBytes(itm.DisplayBallonInAimi.IfNull(False)))
                    sb.AddRange(BitConverter.GetBytes(itm.Done.IfNull(False)))
                    sb.AddRange(BitConverter.GetBytes(itm.EmployeeID.IfNull(0)))
                    sb.AddRange(BitConverter.GetBytes(itm.EstimateQuarter.IfNull(0)))
                    sb.AddRange(BitConverter.GetBytes(itm.EventTime.IfNull(NullDate).Ticks))
                    sb.AddRange(BitConverter.GetBytes(itm.EventTypeID.IfNull(0)))
                    sb.AddRange(BitConverter.GetBytes(itm.ID.IfNull(0)))
                    sb.AddRange(BitConverter.GetBytes(itm.PopupOn.IfNull(False)))
                    sb.AddRange(BitConverter.GetBytes(itm.PopupOption.IfNull(0)))
                    sb.AddRange(BitConverter.GetBytes(itm.PopupSnoozeInterval.IfNull(0)))
                    sb.AddRange(BitConverter.GetBytes(itm.PopupSnoozeUnits.IfNull(0)))
                    sb.AddRange(BitConverter.GetBytes(itm.PopupUnit.IfNull(0)))
                    sb.AddRange(BitConverter.GetBytes(itm.PopupValue.IfNull(0)))
                    sb.AddRange(BitConverter.GetBytes(itm.Priority.IfNull(0)))
                    sb.AddRange(BitConverter.GetBytes(itm.ReceivedDate.IfNull(NullDate).Ticks))
                    sb.AddRange(BitConverter.GetBytes(itm.ReminderDate.IfNull(NullDate).Ticks))
                    sb.AddRange(BitConverter.GetBytes(itm.Unread.IfNull(False)))

                    ' Strings go in after all the fixed-size fields, in the system's default ANSI
                    ' code page and with nothing between them, so only their joined text affects
                    ' the hash.
                    sb.AddRange(Encoding.Default.GetBytes(itm.CompanyName.IfNull(String.Empty)))
                    sb.AddRange(Encoding.Default.GetBytes(itm.Description.IfNull(String.Empty)))
                    sb.AddRange(Encoding.Default.GetBytes(itm.DisplayName.IfNull(String.Empty)))
                    sb.AddRange(Encoding.Default.GetBytes(itm.EventFrom.IfNull(String.Empty)))
                    sb.AddRange(Encoding.Default.GetBytes(itm.EventSource.IfNull(String.Empty)))
                    sb.AddRange(Encoding.Default.GetBytes(itm.Notes.IfNull(String.Empty)))

                    ' Dictionary.Add throws if two loaded items share an EventID.
                    Hashes.Add(itm.EventID, sb.ToArray.CalculateMD5)
                End If
            Next
            Return Hashes
        End Get
    End Property

    ''' <summary>
    ''' An event not yet in the list is read from tblCurrentEvents and appended if the row exists;
    ''' an event already held is refreshed in place by the overload below.
    ''' </summary>
    Public Overrides Sub RefreshItem(ByVal itemID As Integer)
        Dim evnt As Activity = FirstOrDefault(Function(x) x.EventID = itemID)
        If evnt Is Nothing Then
            Dim currentEvent As tblCurrentEvent = db.tblCurrentEvents.FirstOrDefault(Function(x) x.fldEventID = itemID)
            If Not currentEvent Is Nothing Then Add(New Activity(currentEvent))
        Else
            RefreshItem(evnt)
        End If
    End Sub

    Public Overrides Sub RefreshItem(ByVal itm As Activity)
        ' OverwriteCurrentValues replaces the entity's in-memory values with the database's, so
        ' unsaved edits to this activity are lost.
        db.Refresh(System.Data.Linq.RefreshMode.OverwriteCurrentValues, itm.ActivityTable)
    End Sub
    ''' <summary>
    ''' Each constructor only forwards to the Load overload with the same arguments, so the new
    ''' manager starts filled, after any running rebuild finishes.
    ''' </summary>
    Public Sub New(Optional ByVal loadType As Load_Type = Load_Type.LoadAll)
        Load(loadType)
    End Sub
    Public Sub New(ByVal EmployeeID As Integer)
        Load(EmployeeID)
    End Sub
    Public Sub New(ByVal Completed As Boolean)
        Load(Completed)
    End Sub
    Public Sub New(ByVal Contact As Contact)
        Load(Contact)
    End Sub
    Public Sub New(ActivityIds As List(Of Integer))
        Load(ActivityIds)
    End Sub
    Public Sub New(ByVal Order As OrderBy, ByVal View As WPFActivityList.Views, ByVal descending As Boolean, ByVal ShowCompleted As Boolean)
        Load(Order, View, descending, ShowCompleted)
    End Sub
    Public Sub New(ByVal EmployeeID As Integer, ByVal Order As OrderBy, ByVal View As WPFActivityList.Views, ByVal descending As Boolean, ByVal ShowCompleted As Boolean)
        Load(EmployeeID, Order, View, descending, ShowCompleted)
    End Sub
    Public Sub New(ByVal EmployeeId As Integer, ByVal Current As Boolean)
        Load(EmployeeId, Current)
    End Sub
    ''' <summary>
    ''' ShowCompleted reaches Load as its Done argument.
    ''' </summary>
    Public Sub New(ByVal EmployeeIds As List(Of Integer), ByVal ShowCompleted As Boolean)
        Load(EmployeeIds, ShowCompleted)
    End Sub
    Public Sub New(ByVal eventType As Integer, ByVal EmployeeIds As List(Of Integer))
        Load(eventType, EmployeeIds)
    End Sub
    ''' <summary>
    ''' Every Load overload stores its query in client and then waits until no rebuild
    ''' is running. Results are appended in ascending event ID order, and the list is not
    ''' cleared first.
    ''' </summary>
    Public Sub Load(Optional ByVal loadType As Load_Type = Load_Type.LoadAll)
        ' The builder collects event IDs from a db function, sorts them and fetches each row with
        ' its own FirstOrDefault lookup. No check is made against items already held, so loading
        ' the same events twice adds duplicate Activity objects.
        client = Function()
                             Dim activities As New List(Of Activity)
                             ' A loadType not listed here produces an empty list, and nothing is
                             ' appended.
                             Select Case loadType
                                 Case Load_Type.LoadAll
                                     Dim eventList As IQueryable(Of tblCurrentEvent) = (From eventID As Integer In db.QuickFillAll Order By eventID Ascending Select db.tblCurrentEvents.FirstOrDefault(Function(x) x.fldEventID = eventID))
                                     For Each ev In eventList
                                         activities.Add(New Activity(ev))
                                     Next
                                 Case Load_Type.LoadSavedSearchEvents
                                     Dim eventList As IQueryable(Of tblCurrentEvent) = (From eventID As Integer In db.QuickFillSavedSearches Order By eventID Ascending Select db.tblCurrentEvents.FirstOrDefault(Function(x) x.fldEventID = eventID))
                                     For Each ev In eventList
                                         activities.Add(New Activity(ev))
                                     Next
                             End Select
                             Return activities
                         End Function
        ' resetWh is created signalled, so this returns at once unless RebuildList has reset it,
        ' in which case Load blocks until the rebuild's Finally block sets it again.
        resetWh.WaitOne()
        ' The stored builder runs here, on the calling thread; its result is appended, not swapped
        ' in.
        AddRange(client.Invoke())
    End Sub
    Public Sub Load(ByVal EmployeeID As Integer)
        client = Function()
                             Dim activities As New List(Of Activity)
                             Dim eventList As IQueryable(Of tblCurrentEvent) = (From eventID As Integer In db.QuickFillEmployee(EmployeeID) Order By eventID Ascending Select db.tblCurrentEvents.FirstOrDefault(Function(x) x.fldEventID = eventID))
                             For Each ev In eventList
                                 activities.Add(New Activity(ev))
                             Next
                             Return activities
                         End Function
        resetWh.WaitOne()
        AddRange(client.Invoke())
    End Sub
    Public Sub Load(ByVal Completed As Boolean)
        client = Function()
                             Dim activities As New List(Of Activity)
                             ' When Completed is False the builder returns an empty list, and Load
                             ' adds nothing.
                             If Completed Then
                                 Dim eventList As IQueryable(Of tblCurrentEvent) = (From eventID As Integer In db.QuickFillCompleted Order By eventID Ascending Select db.tblCurrentEvents.FirstOrDefault(Function(x) x.fldEventID = eventID))
                                 For Each ev In eventList
                                     activities.Add(New Activity(ev))
                                 Next
                             End If
                             Return activities
                         End Function
        resetWh.WaitOne()
        AddRange(client.Invoke())
    End Sub
    Public Sub Load(ByVal Contact As Contact)
        client = Function()
                             Dim activities As New List(Of Activity)
                             ' Contact is read only when the builder runs; a Nothing contact
                             ' throws a NullReferenceException at that point.
                             Dim eventList As IQueryable(Of tblCurrentEvent) = (From eventID As Integer In db.QuickFill(Contact.ContactID, nz(Contact.ContactTypeID, 0)) Order By eventID Ascending Select db.tblCurrentEvents.FirstOrDefault(Function(x) x.fldEventID = eventID))
                             For Each ev In eventList
                                 activities.Add(New Activity(ev))
                             Next
                             Return activities
                         End Function
        resetWh.WaitOne()
        AddRange(client.Invoke())
    End Sub
    Public Sub Load(ActivityIds As List(Of Integer))
        client = Function()
                             Dim activities As New List(Of Activity)
                             ' The IDs come from the caller's list, so sorting happens in memory,
                             ' duplicate IDs give duplicate activities, and there is one database
                             ' lookup per ID.
                             Dim eventList As IEnumerable(Of tblCurrentEvent) = (From eventID As Integer In ActivityIds Order By eventID Ascending Select db.tblCurrentEvents.FirstOrDefault(Function(x) x.fldEventID = eventID))
                             For Each ev In eventList
                                 activities.Add(New Activity(ev))
                             Next
                             Return activities
                         End Function
        resetWh.WaitOne()
        AddRange(client.Invoke())
    End Sub

    Public Sub Load(ByVal Order As OrderBy, ByVal View As WPFActivityList.Views, ByVal descending As Boolean, ByVal ShowCompleted As Boolean)
        client = Function()
                             Dim activities As New List(Of Activity)
                             Dim EventList As IQueryable(Of tblCurrentEvent) = (From eventID As Integer In db.QuickFill(Order, View, descending, ShowCompleted) Order By eventID Ascending Select db.tblCurrentEvents.FirstOrDefault(Function(x) x.fldEventID = eventID))
                             For Each ev In EventList
                                 activities.Add(New Activity(ev))
                             Next
                             Return activities
                         End Function
        resetWh.WaitOne()
        AddRange(client.Invoke())
    End Sub
    Public Sub Load(ByVal EmployeeID As Integer, ByVal Order As OrderBy, ByVal View As WPFActivityList.Views, ByVal descending As Boolean, ByVal ShowCompleted As Boolean)
        client = Function()
                             Dim activities As New List(Of Activity)
                             Dim EventList As IQueryable(Of tblCurrentEvent) = (From eventId As Integer In db.QuickFillFiltered(EmployeeID, Order, View, descending, ShowCompleted) Order By eventId Ascending Select db.tblCurrentEvents.FirstOrDefault(Function(x) x.fldEventID = eventId))
                             For Each ev In EventList
                                 activities.Add(New Activity(ev))
                             Next
                             Return activities
                         End Function
        resetWh.WaitOne()
        AddRange(client.Invoke())
    End Sub
    Public Sub Load(ByVal EmployeeId As Integer, ByVal Current As Boolean)
        client = Function()
                             Dim activities As New List(Of Activity)
                             Dim eventList As IQueryable(Of tblCurrentEvent) = (From eventID As Integer In db.QuickFillEmployee(EmployeeId) Order By eventID Ascending Select db.tblCurrentEvents.FirstOrDefault(Function(x) x.fldEventID = eventID))

                             For Each ev In eventList
                                 activities.Add(New Activity(ev))
                             Next
                             Return activities
                         End Function
        resetWh.WaitOne()
        AddRange(client.Invoke())
    End Sub
    Public Sub Load(ByVal EmployeeIds As List(Of Integer), ByVal Done As Boolean)
        client = Function()
                             Dim activities As New List(Of Activity)
                             Dim eventList As IQueryable(Of tblCurrentEvent) = (From eventID As Integer In db.QuickFillEmployee(EmployeeIds, Done) Order By eventID Ascending Select db.tblCurrentEvents.FirstOrDefault(Function(x) x.fldEventID = eventID))

                             For Each ev In eventList
                                 activities.Add(New Activity(ev))
                             Next
                             Return activities
                         End Function
        resetWh.WaitOne()
        AddRange(client.Invoke())
    End Sub
    Public Sub Load(ByVal EventType As Integer, ByVal EmployeeIds As List(Of Integer))
        client = Function()
                             Dim activities As New List(Of Activity)
                             Dim eventList As IQueryable(Of tblCurrentEvent) = (From eventID As Integer In db.QuickFillEventType(EventType, EmployeeIds) Order By eventID Ascending Select db.tblCurrentEvents.FirstOrDefault(Function(x) x.fldEventID = eventID))
                             For Each ev In eventList
                                 activities.Add(New Activity(ev))
                             Next
                             Return activities
                         End Function
        resetWh.WaitOne()
        AddRange(client.Invoke())

    End Sub


    ''' <summary>
    ''' The new Activity exists only in memory until Save sees its EventID of 0 and queues an
    ''' insert.
    ''' </summary>
    Overrides Function AddNew() As Activity
        Dim itm As New Activity
        Add(itm)
        Return itm
    End Function

    ''' <summary>
    ''' Saves a single activity, adjusting it first: an unsaved one is queued for insert, a deleted
    ''' one for delete, and a pending popup sets DisplayBallonInAimi.
    ''' </summary>
    Public Overrides Sub Save(ByVal act As Activity)
        If act.EventID = 0 Then db.tblCurrentEvents.InsertOnSubmit(act.ActivityTable)
        If act.PopupOn Then act.DisplayBallonInAimi = True
        If act.Deleted Then db.tblCurrentEvents.DeleteOnSubmit(act.ActivityTable)
        ' SQL Server's datetime type cannot hold dates before 1753, so such an activity-list date
        ' is replaced by fldDate. For example, a value of 01/01/0001 has Year 1, which is at most
        ' 1753, so it takes fldDate's value.
        If act.ActivityTable.fldActivityListDate.HasValue AndAlso act.ActivityTable.fldActivityListDate.Value.Year <= 1753 Then act.ActivityTable.fldActivityListDate = act.ActivityTable.fldDate
        SubmitChanges(db)
    End Sub

    ''' <summary>
    ''' Queues an insert or delete for every item, without the popup or date adjustments made in
    ''' Save(act).
    ''' </summary>
    Public Overrides Sub Save()
        For Each itm In Me
            If itm.EventID = 0 Then db.tblCurrentEvents.InsertOnSubmit(itm.ActivityTable)
            If itm.Deleted Then db.tblCurrentEvents.DeleteOnSubmit(itm.ActivityTable)
            ' SubmitChanges runs once per item, so the first pass also sends whatever earlier code
            ' left pending on db.
            SubmitChanges(db)
        Next
    End Sub

    Public Overrides Sub Delete(ByVal act As Activity)
        ' Only a stored event, one with a positive EventID, gets a database delete; the item is
        ' taken off the list in either case.
        If act.EventID > 0 Then
            db.tblCurrentEvents.DeleteOnSubmit(act.ActivityTable)
            SubmitChanges(db)
        End If
        Remove(act)
    End Sub
    Public Function GetActivity(ByVal EventID As Integer) As Activity
        ' The in-memory list is searched first; the database is read only on a miss, and the row
        ' found is added to the list. Returns Nothing when neither has the event.
        Dim Act As Activity = (From itm As Activity In Me Where itm.EventID = EventID).FirstOrDefault
        If Act Is Nothing Then
            Dim currentEvent As tblCurrentEvent = db.tblCurrentEvents.FirstOrDefault(Function(x) x.fldEventID = EventID)
            If Not currentEvent Is Nothing Then
                Act = New Activity(currentEvent)
                Add(Act)
            End If
        End If
        Return Act
    End Function


#Region "AutoGenerate"

    ''' <summary>
    ''' Starts signalled. RebuildList resets it while rebuilding, and every Load waits on it.
    ''' </summary>
    Dim resetWh As New System.Threading.ManualResetEvent(True)

    ''' <summary>
    ''' Only one RebuildList at a time can hold this.
    ''' </summary>
    Private ReadOnly rebuildLock As New Object

    Public Sub RebuildList(ByVal args As RebuildEventArgs)

        ' If another rebuild holds the lock for more than 10 ms, this call does nothing. It
        ' does not queue.
        If (System.Threading.Monitor.TryEnter(rebuildLock, TimeSpan.FromMilliseconds(10))) Then
            ' From here until the Finally, any Load call blocks.
            resetWh.Reset()
            Try
                ' Purging first gives every Fill method an empty list and cleared database rows
                ' for the chosen categories.
                PurgeList(args)
                FillCalls(args)
                FillToDos(args)
                FillSchedule(args)
                FillDeadlines(args)
                FillAlerts(args)
                FillDocuments(args)
                FillNoStatus(args)
                FillAssignments(args)
                FillProjectNotes(args)
                FillNotes(args)
            Finally
                ' Set and Exit sit in Finally, so waiting Loads resume and the lock is freed even
                ' when a Fill throws; the throw then skips the two calls after the block.
                resetWh.Set()
                System.Threading.Monitor.Exit(rebuildLock)
            End Try

            ' Runs after the lock is released and resetWh is set, so other Loads or rebuilds may
            ' already be running.
            RefreshActivityList()
            DatabaseUpdate.CloseProgressForm()
        End If

    End Sub

    ''' <summary>
    ''' Flushes pending changes, disposes and clears every loaded item whatever its employee or
    ''' type, then deletes the employee's tblCurrentEvents rows for each category flagged in args.
    ''' </summary>
    Private Sub PurgeList(ByVal args As ActivityManager.RebuildEventArgs)

        ' Submitting before disposing keeps pending edits from being lost with the objects.
        SubmitChanges(db)
        For Each evnt In ToList()
            evnt.Dispose()
        Next
        Clear()

        Dim EType As New List(Of Integer)

        If args.Projects Then EType.AddRange({8, 18, 4, 11, 6, 15, 14}) 'Cost estimate, employee-client preferences, goodwill, gift,\
        'invoice, payment, quote


        If args.Assignments Then EType.AddRange({5, 12}) 'assignments
        If args.Documents Then EType.AddRange({13, 17}) 'documents
        If args.Schedule Then EType.AddRange({3}) 'schedule
        If args.Alerts Then EType.AddRange({16, 23, 25, 24, 26, 19, 21, 20, 22}) 'prospects
        If args.Calls Then EType.AddRange({1}) 'calls
        If args.ToDos Then EType.AddRange({2}) 'todos
        If args.Notes Then EType.AddRange({7, 10}) 'notes
        RunSQL(String.Format("DELETE FROM tblCurrentEvents WHERE fldEventTypeID IN ({0}) AND fldEmployeeID = {1}", EType.ToDelimitedString(","), CStr(args.EmployeeID)))
    End Sub

#Region "Calls"

    ''' <summary>
    ''' Does nothing unless args.Calls is set. Otherwise it walks the employee's open calls,
    ''' reporting progress, and passes each one to CreateActivityListEvent.
    ''' </summary>
    Friend Sub FillCalls(ByVal args As RebuildEventArgs)

        If args.Calls Then

            ' Calls whose event type is in this list are left out; a call with no type is checked
            ' as type 0.
            Dim PrivateTypes As List(Of Integer) = GetPrivateEventTypeList()
            ' A call counts as open when fldCompleted is False or null; it must also have fldFor
            ' equal to the employee.
            Dim openCalls = From itm In db.tblCalls Where itm.fldCompleted.GetValueOrDefault(False) = False AndAlso itm.fldFor = args.EmployeeID AndAlso Not PrivateTypes.Contains(If(itm.fldEventTypeID, 0))
            ' Count sends its own query before the loop enumerates the same query again.
            Dim Cnt As Double = openCalls.Count
            Dim x As Double = 0
            For Each evnt In openCalls
                x += 1
                ' Progress is reported as position x out of Cnt. With three open calls it reports
                ' 1, 2 and 3 of 3.
                DatabaseUpdate.ReportProgress("Processing Current Events : Calls", CInt(Cnt), CInt(x))
                ' Each call's wrapper is disposed as soon as its current event has been created.
                Using tasks As New LinqLayer.Calls(evnt)
                    CreateActivityListEvent(tasks, True, Me) 'create fldEventID
                End Using
            Next
        End If
    End Sub

#End Region

#End Region

End Class
