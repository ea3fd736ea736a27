' Keeps an in-memory list of Calls objects, each wrapping a tblCall row read through the LINQ to
' SQL context db. Each Load overload stores its query as a delegate in client, clears the list and
' fills it from that delegate. The initialLoad flag lets the first query use the context as it is;
' every later query calls RefreshDataContext first. Add and Remove hook and unhook each item's
' completion events so the manager re-raises them. Save and Delete write single items back through
' db and keep the activity list, schedules and document links in step.
Imports System.Linq.Expressions


Partial Public Class CallsManager
    Inherits IRefreshableList(Of Calls)

    ''' <summary>
    ''' Builds the manager and runs the matching Load overload straight away, so the list is already
    ''' filled when the constructor returns.
    ''' </summary>
    Public Sub New(Optional ByVal loadType As Load_Type = Load_Type.LoadAll)
        Load(loadType)
    End Sub
    ''' <summary>
    ''' Cleared by every query helper that checks it; while it is still True the helper skips
    ''' RefreshDataContext, so only the first load uses the context as it was created.
    ''' </summary>
    Public initialLoad As Boolean = True

    Public Sub New(ByVal ContactID As Integer)
        Load(ContactID)
    End Sub
    Public Sub New(ByVal ID As Integer, ByVal idType As ID_Type)
        Load(ID, idType)
    End Sub
    Public Sub New(ByVal Completed As Boolean)
        Load(Completed)
    End Sub
    Public Sub New(ByVal ContactID As Integer, ByVal Completed As Boolean)
        Load(ContactID, Completed)
    End Sub
    ''' <summary>
    ''' Runs a caller-supplied query and returns its rows as Calls, adding any new ones to the
    ''' manager as well.
    ''' </summary>
    Public Function LoadQuery(query As Expression(Of Func(Of PelriNorDataContext, IQueryable(Of tblCall))), Optional applyAfterCompilation As Func(Of IQueryable(Of tblCall), IQueryable(Of tblCall)) = Nothing, Optional options As Data.Linq.DataLoadOptions = Nothing) As IList(Of Calls)
        Dim ret As New List(Of Calls)
        ' With no post-compilation step given, an identity function is used so the compiled
        ' query's result is enumerated as it is.
        If applyAfterCompilation Is Nothing Then applyAfterCompilation = Function(x) x
        ' Any exception from changing the context settings is passed to HandleExceptionXML, and
        ' the query still runs with whatever settings are in place.
        Try
            If db.DeferredLoadingEnabled Then
                db.DeferredLoadingEnabled = False
            End If
            If Not options Is Nothing Then db.LoadOptions = options

        Catch ex As Exception
            HandleExceptionXML(ex)
        End Try
        ' The expression is compiled again on each call and run against db; applyAfterCompilation
        ' can then add further operators such as Where or Order By to the resulting IQueryable.
        Dim compiled As Func(Of PelriNorDataContext, IQueryable(Of tblCall)) = System.Data.Linq.CompiledQuery.Compile(query)
        For Each c As tblCall In applyAfterCompilation(compiled(db))
            ' Rows whose fldCallID is already held are not wrapped again: the existing manager
            ' item is returned in their place, so the result and the manager share objects.
            If Not ContainsKey(c.fldCallID) Then
                Dim c_ As New Calls(c)
                Me.Add(c_)
                ret.Add(c_)
            Else
                ret.Add(FirstOrDefault(c.fldCallID))
            End If
        Next
        Return ret
    End Function
    ''' <summary>
    ''' for all contacts
    ''' </summary>
    ''' <param name="employeeID"></param>
    ''' <param name="startDate"></param>
    ''' <param name="endDate"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal employeeID As Integer, ByVal startDate As Date, ByVal endDate As Date)
        Load(employeeID, startDate, endDate)
    End Sub
    Public Sub New(ByVal employeeIDs As List(Of Integer), ByVal startDate As Date, ByVal endDate As Date)
        Load(employeeIDs, startDate, endDate)
    End Sub

    Public Sub New(ByVal employeeIDs As List(Of Integer), ByVal startDate As Date, ByVal endDate As Date, ByVal completed As Boolean)
        Load(employeeIDs, startDate, endDate, completed)
    End Sub
    ''' <summary>
    ''' Loads through the filter overload, which sorts the result by BeginTime, earliest first.
    ''' </summary>
    Public Sub New(ByVal filter As Func(Of tblCall, Boolean))
        Load(filter)
    End Sub

    ''' <summary>
    ''' Return a Calls by the CallsId
    ''' </summary>
    ''' <param name="CallID"></param>
    ''' <returns></returns>
    Public Shadows Function [Get](ByVal CallID As Integer) As Calls


        ' Looks in memory first. Only when no held item has this AppointmentID is tblCalls queried
        ' by fldCallID. A row found there is wrapped and added to the manager. Nothing is returned
        ' when neither search finds the ID.
        Dim rslt As Calls = FirstOrDefault(Function(x) x.AppointmentID = CallID)
        If rslt Is Nothing Then
            Dim x As tblCall = db.tblCalls.FirstOrDefault(Function(y) y.fldCallID = CallID)
            If Not x Is Nothing Then
                rslt = New Calls(x)
                Me.Add(rslt)
            End If
        End If
        Return rslt

    End Function

    ''' <summary>
    ''' loads all calls
    ''' </summary>
    ''' <param name="loadType"></param>
    ''' <remarks></remarks>
    Public Sub Load(Optional ByVal loadType As Load_Type = Load_Type.LoadAll)
        ' Any other load type leaves the list empty and client unchanged.
        If loadType = Load_Type.LoadAll Then
            client = AddressOf CallsManagerLoadAll
            Clear()
            AddRange(client())
        Else
            Clear()
            'nothing to load
        End If
    End Sub

    ''' <summary>
    ''' loads all calls for a single contact
    ''' </summary>
    ''' <param name="ContactID"></param>
    ''' <remarks></remarks>
    Public Sub Load(ByVal ContactID As Integer)
        ' client keeps the criteria so a later reload repeats the same query.
        client = Function() CallsManagerLoadForContact(ContactID)
        Clear()
        AddRange(client())
    End Sub
    ''' <summary>
    ''' Loads a calls Manager with a single item based on the passed criteria
    ''' </summary>
    ''' <param name="ID">Unique ID for this action</param>
    ''' <param name="idType">what type of id is being passed</param>
    ''' <remarks></remarks>
    Public Sub Load(ByVal ID As Integer, ByVal idType As ID_Type)
        ' Picks the query that client will run. For example, Load(5, ID_Type.ProjectID) loads the
        ' calls whose fldCallProjectID is 5. Any unlisted ID_Type is treated as a contact ID.
        Select Case idType
            Case ID_Type.ContactID
                client = Function() CallsManagerLoadForContact(ID)
            Case ID_Type.EmployeeID
                client = Function() CallsManagerLoadForEmployee(ID)
            Case ID_Type.ConfirmationID
                client = Function() CallsManagerLoadForConfirmation(ID)
            Case ID_Type.CallID
                client = Function() CallsManagerLoadForCall(ID)
            Case ID_Type.ProjectID
                client = Function() CallsManagerLoadForCallProject(ID)
            Case Else
                client = Function() CallsManagerLoadForContact(ID)

        End Select

        ' Clear runs before client is invoked, so the old items are gone even when the new query
        ' returns nothing.
        Clear()
        AddRange(client())
    End Sub
    ''' <summary>
    '''  loads all completed or uncompleted calls
    ''' </summary>
    ''' <param name="Completed"></param>
    ''' <remarks></remarks>
    Public Sub Load(ByVal Completed As Boolean)
        ' A True value loads every call the user can see. False loads only the uncompleted ones;
        ' see CallsManagerLoadForCompleted.
        client = Function() CallsManagerLoadForCompleted(Completed)
        Clear()
        AddRange(client())
    End Sub
    ''' <summary>
    ''' loads all for one contact and one completed.
    ''' </summary>
    ''' <param name="ContactID"></param>
    ''' <param name="Completed"></param>
    ''' <remarks></remarks>
    Public Sub Load(ByVal ContactID As Integer, ByVal Completed As Boolean)
        client = Function() CallsManagerLoadForContactCompleted(ContactID, Completed)
        Clear()
        AddRange(client())
    End Sub

    ''' <summary>
    ''' Loads the manager for one employee and all contacts but only with a call date between the 2 dates
    ''' </summary> 
    ''' <param name="EmployeeID"></param>
    ''' <param name="startDate"></param>
    ''' <param name="endDate"></param>
    ''' <remarks></remarks>
    Public Sub Load(ByVal EmployeeID As Integer, ByVal startDate As Date, ByVal endDate As Date)
        client = Function() CallsManagerLoadForEmployeeWithDateRange(EmployeeID, startDate, endDate)
        Clear()
        AddRange(client())
    End Sub
    Public Sub Load(ByVal EmployeeIDs As List(Of Integer), ByVal startDate As Date, ByVal endDate As Date)
        client = Function() CallsManagerLoadForEmployeeWithDateRange(EmployeeIDs, startDate, endDate)
        Clear()
        AddRange(client())
    End Sub
    Public Sub Load(ByVal EmployeeIDs As List(Of Integer), ByVal startDate As Date, ByVal endDate As Date, ByVal completed As Boolean)
        client = Function() CallsManagerLoadForCompletedEmployeeWithDateRange(EmployeeIDs, startDate, endDate, completed)
        Clear()
        AddRange(client())
    End Sub
    ''' <summary>
    ''' Returns any calls that pass the filter passed in the filter parameter.
    ''' </summary>
    ''' <param name="filter"></param>
    ''' <remarks></remarks>
    Public Sub Load(ByVal filter As Func(Of tblCall, Boolean))
        ' Unlike the other overloads, this one refreshes the context itself before setting client,
        ' because CallsManagerLoadWithFilter does not check initialLoad.
        Clear()
        If Not initialLoad Then RefreshDataContext()
        initialLoad = False
        client = Function() CallsManagerLoadWithFilter(filter)
        ' The result is re-sorted in memory by BeginTime ascending. The other loads are ordered
        ' newest first by call date and time.
        AddRange((From x In client().ToList Order By x.BeginTime).ToList)
    End Sub

    Private Function CallsManagerLoadAll() As List(Of Calls)

        If Not initialLoad Then RefreshDataContext()
        initialLoad = False

        ' Every tblCalls row is wrapped, with no filter and no ordering.
        Return (From x In db.tblCalls
               Select New Calls(x)).ToList
    End Function

    Private Function CallsManagerLoadForContact(ByVal ContactID As Integer) As List(Of Calls)


        If Not initialLoad Then RefreshDataContext()
        initialLoad = False
        ' A ContactID of -1 gives an empty list. The context refresh and the flag change above
        ' still happen first.
        If ContactID = -1 Then Return New List(Of Calls)()

        Return (From x As tblCall In db.tblCalls
                Where x.fldContactID = ContactID
                Order By x.fldCallDate Descending, x.fldCallTime Descending
                Select New Calls(x)).ToList
    End Function
    ''' <summary>
    ''' Loads Calls Manager with the items passed in filter function
    ''' </summary>
    ''' <param name="filter"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CallsManagerLoadWithFilter(ByVal filter As Func(Of tblCall, Boolean)) As List(Of Calls)
        ' Because filter is a Func and not an Expression, this Where is the in-memory
        ' Enumerable.Where. All tblCalls rows are read and then tested one by one.
        Return db.tblCalls.Where(filter).Select(Function(x) New Calls(x)).ToList
    End Function

    Private Function CallsManagerLoadForEmployee(ByVal EmployeeID As Integer) As List(Of Calls)
        If Not initialLoad Then RefreshDataContext()
        initialLoad = False

        Return (From x As tblCall In db.tblCalls
                Where x.fldFor = EmployeeID
                Order By x.fldCallDate Descending, x.fldCallTime Descending
                Select New Calls(x)).ToList
    End Function

    Private Function CallsManagerLoadForConfirmation(ByVal scheduleID As Integer) As List(Of Calls)
        If Not initialLoad Then RefreshDataContext()
        initialLoad = False

        ' Matches only rows whose fldScheduleSource is 837 and whose fldScheduleSourceID equals
        ' the given schedule ID.
        Return (From x As tblCall In db.tblCalls Where x.fldScheduleSource = 837 And x.fldScheduleSourceID = scheduleID
                Select New Calls(x)).ToList
    End Function

    Private Function CallsManagerLoadForCall(ByVal callID As Integer) As List(Of Calls)
        If Not initialLoad Then RefreshDataContext()
        initialLoad = False

        Return (From x As tblCall In db.tblCalls Where x.fldCallID = callID
                Order By x.fldCallDate Descending, x.fldCallTime Descending
                Select New Calls(x)).ToList
    End Function

    ''' <summary>
    ''' Loade all calls for a Call Project. Not for a contact Project.
    ''' </summary>
    ''' <param name="projectID"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CallsManagerLoadForCallProject(ByVal projectID As Integer) As List(Of Calls)
        If Not initialLoad Then RefreshDataContext()
        initialLoad = False

        Return (From x As tblCall In db.tblCalls Where x.fldCallProjectID = projectID
                Order By x.fldCallDate Descending, x.fldCallTime Descending
                Select New Calls(x)).ToList
    End Function

    Private Function CallsManagerLoadForCompleted(ByVal Completed As Boolean) As List(Of Calls)
        If Not initialLoad Then RefreshDataContext()
        initialLoad = False

        ' SuperAdmin and SuperUser see calls for all companies. Any other user sees only calls
        ' whose contact belongs to OTMy.CompanyID.
        If OTMy.SuperAdmin Or OTMy.SuperUser Then
            ' Completed = True applies no completion filter at all, so completed and uncompleted
            ' calls are both returned. False keeps the rows where fldCompleted is False or null.
            If Completed Then
                Return (From x As tblCall In db.tblCalls
                        Order By x.fldCallDate Descending, x.fldCallTime Descending
                        Select New Calls(x)).ToList
            Else
                Return (From x As tblCall In db.tblCalls
                        Where x.fldCompleted.GetValueOrDefault(False) = Completed
                        Order By x.fldCallDate Descending, x.fldCallTime Descending
                        Select New Calls(x)).ToList
            End If
        Else
            If Completed Then

                ' The inner join drops calls with no matching contact, and a null company ID is
                ' compared as 0. The rows are listed first and then wrapped in memory.
                Return (From q In db.tblCalls
                        Join c In db.tblContacts On q.fldContactID Equals c.fldContactID
                        Where c.fldCompanyID.GetValueOrDefault(0) = OTMy.CompanyID
                        Order By q.fldCallDate Descending, q.fldCallTime Descending
                        Select q).ToList.Select(Function(x) New Calls(x)).ToList
            Else

                Return (From q In db.tblCalls
                        Join c In db.tblContacts On q.fldContactID Equals c.fldContactID
                        Where q.fldCompleted.GetValueOrDefault(False) = Completed And c.fldCompanyID.GetValueOrDefault(0) = OTMy.CompanyID
                        Order By q.fldCallDate Descending, q.fldCallTime Descending
                        Select q).ToList.Select(Function(x) New Calls(x)).ToList
            End If
        End If

    End Function

    Private Function CallsManagerLoadForContactCompleted(ByVal ContactID As Integer, ByVal Completed As Boolean) As List(Of Calls)
        If Not initialLoad Then RefreshDataContext()
        initialLoad = False

        ' Same rule as CallsManagerLoadForCompleted: True returns all calls for the contact, while
        ' False returns only those not marked completed, with null counted as not completed.
        If Completed Then
            Return (From x As tblCall In db.tblCalls
                    Where x.fldContactID = ContactID
                    Order By x.fldCallDate Descending, x.fldCallTime Descending
                    Select New Calls(x)).ToList
        Else

            Return (From x As tblCall In db.tblCalls
                    Where x.fldContactID = ContactID And x.fldCompleted.GetValueOrDefault(False) = Completed
                    Order By x.fldCallDate Descending, x.fldCallTime Descending
                    Select New Calls(x)).ToList
        End If
    End Function

    Private Function CallsManagerLoadForEmployeeWithDateRange(ByVal EmployeeID As Integer, ByVal StartDate As Date, ByVal EndDate As Date) As List(Of Calls)
        If Not initialLoad Then RefreshDataContext()
        initialLoad = False

        ' Both ends of the range are inclusive. A null call date is compared as NullDate.
        Return (From x As tblCall In db.tblCalls
               Where x.fldFor.GetValueOrDefault(0) = EmployeeID And x.fldCallDate.GetValueOrDefault(NullDate) >= StartDate And x.fldCallDate.GetValueOrDefault(NullDate) <= EndDate
               Order By x.fldCallDate Descending, x.fldCallTime Descending
               Select New Calls(x)).ToList
    End Function

    Private Function CallsManagerLoadForEmployeeWithDateRange(ByVal EmployeeIDs As List(Of Integer), ByVal StartDate As Date, ByVal EndDate As Date) As List(Of Calls)
        If Not initialLoad Then RefreshDataContext()
        initialLoad = False

        ' EmployeeIDs.Contains is translated into a set test in the query. For example, {3, 7}
        ' keeps calls whose fldFor is 3 or 7 and whose call date falls within the inclusive range.
        Return (From x As tblCall In db.tblCalls
               Where EmployeeIDs.Contains(x.fldFor.GetValueOrDefault(0)) And x.fldCallDate.GetValueOrDefault(NullDate) >= StartDate And x.fldCallDate.GetValueOrDefault(NullDate) <= EndDate
               Order By x.fldCallDate Descending, x.fldCallTime Descending
               Select New Calls(x)).ToList
    End Function

    Private Function CallsManagerLoadForCompletedEmployeeWithDateRange(ByVal EmployeeIDs As List(Of Integer), ByVal StartDate As Date, ByVal EndDate As Date, ByVal Completed As Boolean) As List(Of Calls)
        If Not initialLoad Then RefreshDataContext()
        initialLoad = False
        ' This range uses the completion date, not the call date, while the ordering still uses
        ' the call date. A row with a null fldCompleted matches neither True nor False in the
        ' nullable equality test.
        Return (From x As tblCall In db.tblCalls
               Where EmployeeIDs.Contains(x.fldFor.GetValueOrDefault(0)) And x.fldCallDateCompleted.GetValueOrDefault(NullDate) >= StartDate And x.fldCallDateCompleted.GetValueOrDefault(NullDate) <= EndDate And x.fldCompleted = Completed
               Order By x.fldCallDate Descending, x.fldCallTime Descending
               Select New Calls(x)).ToList
    End Function

    ''' <summary>
    ''' Re-raised from each held item by the handlers that Add attaches, so listeners need only
    ''' subscribe to the manager.
    ''' </summary>
    Public Event CallCompleted(ByRef c As Calls)
    Public Event CallUnCompleted(ByRef c As Calls)

    ''' <summary>
    ''' Returns the unique identifier for this item. This is not the primary key of the table.
    ''' </summary>
    ''' <remarks></remarks>
    Dim UniqueID As Guid
    ''' <summary>
    ''' Created lazily on first read; an unset Guid equals Guid.Empty, which triggers the creation.
    ''' After that the same value is returned for the life of this manager.
    ''' </summary>
    Public ReadOnly Property UniqueIdentifier() As Guid
        Get
            If UniqueID = Nothing Then UniqueID = Guid.NewGuid
            Return UniqueID
        End Get
    End Property

    ''' <summary>
    ''' The handlers are attached after the base add, so the manager re-raises the item's completion
    ''' changes for as long as it is held.
    ''' </summary>
    Public Overrides Sub Add(ByVal item As Calls)
        MyBase.Add(item)
        AddHandler item.CallCompleted, AddressOf Calls_CallCompleted
        AddHandler item.CallUnCompleted, AddressOf Calls_CallUnCompleted
    End Sub

    ''' <summary>
    ''' Detaching the handlers first means a removed item no longer raises the manager's events.
    ''' </summary>
    Public Overrides Sub Remove(ByVal item As Calls)
        RemoveHandler item.CallCompleted, AddressOf Calls_CallCompleted
        RemoveHandler item.CallUnCompleted, AddressOf Calls_CallUnCompleted
        MyBase.Remove(item)
    End Sub

    ''' <summary>
    ''' Return the pimary key for the Calls
    ''' </summary>
    ''' <param name="item"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Overrides Function GetItemID(ByVal item As Calls) As Integer
        ' The code treats AppointmentID as the call's fldCallID, as Get, Refresh and RefreshItem
        ' also show.
        Return item.AppointmentID
    End Function

    ''' <summary>
    ''' Reloads a single item
    ''' </summary>
    ''' <param name="item"></param>
    ''' <remarks></remarks>
    Protected Overrides Function Refresh(ByVal item As Calls) As Boolean

        ' DLookup checks that the row still exists, and nz turns a missing result into 0. When it
        ' exists, the tracked row is overwritten with database values, discarding unsaved edits.
        ' False means the row is gone.
        If nz(DLookup("fldCallID", "tblCalls", "fldCallID = " & item.AppointmentID), 0) > 0 Then
            db.Refresh(Data.Linq.RefreshMode.OverwriteCurrentValues, item.CallsTable)
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' The new call is added to the list but not written. It has no ID yet, so a later Save inserts
    ''' it.
    ''' </summary>
    Public Overrides Function AddNew() As Calls
        Dim t As New Calls
        t.TaskList = True
        Add(t)
        Return t
    End Function

    ''' <summary>
    ''' Every held item goes through Save(c), which writes only the items flagged HasChanged.
    ''' </summary>
    Public Overrides Sub Save()
        For Each t As Calls In Me
            Save(t)
        Next
    End Sub

    ''' <summary>
    ''' A call with AppointmentID 0 is inserted; any other is updated. In both cases nothing happens
    ''' unless HasChanged is set.
    ''' </summary>
    Public Overrides Sub Save(ByVal c As Calls)

        If c.HasChanged Then

            If c.AppointmentID = 0 Then
                ' For API requests, a supplied creation date replaces the default. NullDate marks
                ' "not supplied".
                If c.IsOTApiRequest = True AndAlso c._otApiCreatedDate.Equals(NullDate) = False Then
                    c.CreatedDate = c._otApiCreatedDate
                End If
                db.tblCalls.InsertOnSubmit(c.CallsTable)
            Else
                ' Updates are stamped with the current employee. The modified date comes from the
                ' API request when it supplies one; for non-API saves it is the current time.
                c.ModifiedBy = OTMy.EmployeeID

                If c.IsOTApiRequest = True Then
                    If c._otApiModifedDate.Equals(NullDate) = False Then
                        c.ModifiedDate = c._otApiModifedDate
                    End If
                ElseIf c.HasChanged = True Then
                    c.ModifiedDate = Date.Now
                End If
            End If

            ' The row is committed before the activity-list work, so those events see the saved
            ' call and its ID.
            SubmitChanges(db)

            ' An uncompleted call creates or updates its activity-list event, and a completed call
            ' marks that event complete.
            If c.HasChanged And c.Completed = False Then
                CreateActivityListEvent(c, False, Nothing)
            ElseIf c.Completed Then
                CompleteActivityListEvent(c, False, Nothing)
            End If

            If c.IsNew Then
                RaiseAdded(c)
            Else
                RaiseModified(c)
            End If

            ' Cleared only after the submit and the events, so a second Save of the same unchanged
            ' item writes nothing.
            c.HasChanged = False

        End If
    End Sub

    Public Overrides Sub Delete(ByVal c As Calls)

        ' The activity event is removed and Deleted is raised before the database row is touched,
        ' so this runs even for a call that was never saved.
        DeleteActivityListEvent(c, False, Nothing)
        RaiseDeleted(c)
        Dim scheduleID As Integer = c.ScheduleSourceID
        ' A call linked to a schedule turns off that schedule's ConfirmationCall flag and saves
        ' the schedule through its own manager.
        If scheduleID > 0 Then
            Using s As New ScheduleManager(scheduleID, ScheduleManager.ID_Type.ScheduleID)
                If s.Count > 0 Then
                    s(0).ConfirmationCall = False
                    s.Save(s(0))
                End If
            End Using
        End If

        ' Only saved calls, with a non-zero ID, are deleted from tblCalls. Linked rows in
        ' tblDocumentEventRelationship with event type 1 are removed first, as the inline comment
        ' notes.
        If c.AppointmentID <> 0 Then
            'Delete records to prevent FK Error
            RunSQL("DELETE FROM tblDocumentEventRelationship WHERE fldEventTypeID = " & 1 & " AND fldEventID = " & c.AppointmentID)

            db.tblCalls.DeleteOnSubmit(c.CallsTable)
            SubmitChanges(db)
        End If

        ' Removing through the overridden Remove also detaches the completion event handlers.
        If (Me.Contains(c)) Then
            Me.Remove(c)
        End If

    End Sub

    ''' <summary>
    ''' Remove ALL completed calls from the manager
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub RemoveCompleted()
        Me.RemoveAll(Function(itm As Calls) itm.Completed)
    End Sub

    ''' <summary>
    ''' Passes the item's event on unchanged.
    ''' </summary>
    Private Sub Calls_CallCompleted(ByRef c As Calls)
        RaiseEvent CallCompleted(c)
    End Sub
    Private Sub Calls_CallUnCompleted(ByRef c As Calls)
        RaiseEvent CallUnCompleted(c)
    End Sub

    Public Sub ValidateActivityListSettings()
        ' For each uncompleted call, TaskList is set on, and the reminder is placed at 01:00 on
        ' the call's date. A call at 14:30 on a given day gets a reminder at 01:00 that same day.
        ' Save then writes any changed items.
        For Each c As Calls In Me.Where(Function(itm) itm.Completed = False)
            c.TaskList = True
            c.ReminderDateTime = c.CallDate.Date.AddHours(1)
        Next
        Save()
    End Sub

    Public Overrides Sub RefreshItem(itemID As Integer)
        ' An item not held in memory is read from the database and added. An item that is held has
        ' its values refreshed from the database. When neither is found, nothing happens.
        Dim itm As Calls = FirstOrDefault(Function(x) x.AppointmentID = itemID)
        If itm Is Nothing Then
            'load it from the database
            Dim call_ As tblCall = db.tblCalls.FirstOrDefault(Function(x) x.fldCallID = itemID)
            If Not call_ Is Nothing Then
                Add(New Calls(call_))
                Return
            End If
        Else
            RefreshItem(itm)
        End If
    End Sub

    Public Overrides Sub RefreshItem(itm As Calls)
        If Not itm Is Nothing Then
            ' Overwrites the tracked row with database values. HasChanged is then cleared, since
            ' the local edits are gone.
            db.Refresh(Data.Linq.RefreshMode.OverwriteCurrentValues, itm.CallsTable)
            itm.HasChanged = False
        End If
    End Sub

    ''' <summary>
    ''' Sets the display flag on every held item. Nothing is saved.
    ''' </summary>
    Public Sub SetShowInitials(show As Boolean)

        For Each c In Me
            c.ShowInitialsOnDisplay = show
        Next
    End Sub

    Public Class SortByCallDateTimeDesc
        Public Function Compare(a As Calls, b As Calls) As Integer
            ' Joins the date part of CallDate with the hour, minute and second of CallTime;
            ' milliseconds are dropped.
            Dim aTime As New DateTime(a.CallDate.Year, a.CallDate.Month, a.CallDate.Day, _
                                                    a.CallTime.Hour, a.CallTime.Minute, a.CallTime.Second)
            Dim bTime As New DateTime(b.CallDate.Year, b.CallDate.Month, b.CallDate.Day, _
                                                    b.CallTime.Hour, b.CallTime.Minute, b.CallTime.Second)

            ' The arguments are compared in reverse order, which sorts later calls first. For
            ' example, a at 10:00 and b at 09:00 on the same day returns a negative value, so a
            ' comes before b.
            Return DateTime.Compare(bTime, aTime)
        End Function
    End Class
End Class
