' Loads project status rows, joined to their project relations, into ProjectAssignment objects
' kept in the inherited refreshable list, with each constructor applying a different filter: all
' rows, one project, several projects, completed state, employee and date range, or a single
' status. Most constructors also run a separate SQL query for the status IDs that have time cards
' and set HasTimeCards from it. Every assignment the class creates gets its CompletedChanged and
' InvalidDate events forwarded to the manager's own events. DoSave inserts or updates the status
' row, makes sure a relation row exists, recomputes the project budget, and starts background
' tasks for reminders and checklists before raising Added or Modified. Delete and DeleteAll remove
' the status, its relations and its checklist, and the shared Get overloads run the constructors
' inside tasks.
Imports LinqLayer.OTUtility
Imports OTLogging
Imports PortalModel
Imports System.Data.Linq
Imports System.Data.SqlClient
Imports System.Linq.Expressions
''' <summary>
''' Each ProjectAssignment this class creates, in a constructor, LoadQuery, RefreshItem or AddNew,
''' is wired to OnCompletedChanged and OnInvalidDate, so subscribers to the manager also hear events
''' from its items.
''' </summary>
Public Class ProjectAssignmentManager
    Inherits IRefreshableList(Of ProjectAssignment)

    ''' <summary>
    ''' Chooses what the id in the (id, idT, Completed) constructor and the matching Get overload is
    ''' compared with: the relation's project ID, or the status row's own fldStatusID.
    ''' </summary>
    Enum IDType
        ProjectID = 0
        StatusID = 1
    End Enum

#Region "New Methods"
    ''' <summary>
    ''' Compiles the given query on each call and runs it against MyBase.db, then passes the result
    ''' through applyAfterCompile. Each row becomes an assignment keyed by fldStatusID. If status 5
    ''' is already held, the returned list gets the existing instance and the manager does not grow,
    ''' so the result can mix new and old objects.
    ''' </summary>
    Public Overloads Function LoadQuery(ByVal query As Expression(Of Func(Of PelriNorDataContext, IQueryable(Of tblProjectStatus))), Optional ByVal applyAfterCompile As Func(Of IQueryable(Of tblProjectStatus), IQueryable(Of tblProjectStatus)) = Nothing, Optional ByVal options As DataLoadOptions = Nothing) As IList(Of ProjectAssignment)
        Dim _ProjectAssignmentList As New List(Of ProjectAssignment)

        If applyAfterCompile Is Nothing Then
            ' An identity function, so the loop below can call applyAfterCompile whether or not
            ' the caller gave one.
            applyAfterCompile = Function(x) x
        End If

        ' With deferred loading off, related rows are not fetched lazily and arrive only through
        ' the LoadOptions set below.
        If MyBase.db.DeferredLoadingEnabled Then
            MyBase.db.DeferredLoadingEnabled = False
        End If

        Try
            ' In LINQ to SQL, setting LoadOptions after the context has already run a query
            ' throws. The catch hands that exception to Utility.HandleExceptionXML, and loading
            ' goes on with the options already in place.
            If options IsNot Nothing Then
                MyBase.db.LoadOptions = options
            End If
        Catch ex As Exception
            Utility.HandleExceptionXML(ex)
        End Try
        Dim CompliedQuery As Func(Of PelriNorDataContext, IQueryable(Of tblProjectStatus)) = System.Data.Linq.CompiledQuery.Compile(query)
        For Each projectassignment As tblProjectStatus In applyAfterCompile(CompliedQuery(MyBase.db))
            If Not MyBase.ContainsKey(projectassignment.fldStatusID) Then
                ' Uses the one-argument constructor, so no project ID from a relation row is
                ' passed in here.
                Dim asg As New ProjectAssignment(projectassignment)
                MyBase.Add(asg)
                AddHandler asg.CompletedChanged, AddressOf OnCompletedChanged
                AddHandler asg.InvalidDate, AddressOf OnInvalidDate
                _ProjectAssignmentList.Add(asg)
            Else
                _ProjectAssignmentList.Add(MyBase.FirstOrDefault(projectassignment.fldStatusID))

            End If
        Next

        Return _ProjectAssignmentList
    End Function
#End Region

    ''' <summary>
    ''' Only Load_Type.LoadAll loads anything; any other value leaves the manager empty. The inner
    ''' join to valTblProjectStatuses drops statuses that have no matching description row.
    ''' </summary>
    Sub New(Optional ByVal loadType As Load_Type = Load_Type.LoadAll)
        'Load All Put here rather than looping through
        If loadType = Load_Type.LoadAll Then
            Dim query =
            From StatusRelation In db.tblProjectStatusRelations
            Join Status In db.tblProjectStatus
                On StatusRelation.fldProjectStatusID Equals Status.fldStatusID
            Join StatusDesc In db.valTblProjectStatuses
                On Status.fldStatusDescriptionID Equals StatusDesc.fldProjectStatusDescID
            Select StatusRelation, Status, StatusDesc

            'now tag the timecards
            Dim timeCardTable As System.Data.DataTable = ScalarConnection.DTable("select fldStatusID from tblTimeCard where isnull( fldStatusID, 0 ) <> 0 group by fldStatusID order by fldStatusID")
            ' Holds the IDs of statuses that have at least one time card. isnull(fldStatusID, 0)
            ' <> 0 leaves out time cards with a null or zero status. The DirectCast requires the
            ' column to come back as an Integer.
            Dim statusIDwithTimeCard = (From it As System.Data.DataRow In timeCardTable.Rows Select DirectCast(it("fldStatusID"), Integer)).ToArray
            ' The IDs are already copied into an array by ToArray, so the table can be disposed
            ' before the loop.
            timeCardTable.Dispose()

            For Each pa In query
                ' Each relation row here must have a project ID, because .Value on a null
                ' fldProjectID throws.
                Dim asg As New ProjectAssignment(pa.Status, pa.StatusRelation.fldProjectID.Value)
                ' A linear search of the ID array for each assignment.
                asg.HasTimeCards = statusIDwithTimeCard.Contains(asg.StatusID)
                'Add to the Manager's list
                Me.Add(asg)
                AddHandler asg.CompletedChanged, AddressOf OnCompletedChanged
                AddHandler asg.InvalidDate, AddressOf OnInvalidDate
            Next
        End If

    End Sub

    'Load just Project
    Sub New(ByVal ProjectID As Integer)


        ' The join has no Select, so each result holds both range variables, StatusRelation and
        ' Status, which the loop reads as pa.StatusRelation and pa.Status.
        Dim query =
            From StatusRelation In db.tblProjectStatusRelations
            Join Status In db.tblProjectStatus
                On StatusRelation.fldProjectStatusID Equals Status.fldStatusID
            Where StatusRelation.fldProjectID = ProjectID

        ' The time card lookup is limited to the same project through the @p0 parameter.
        Dim timeCardTable As System.Data.DataTable = ScalarConnection.DTable("select fldStatusID from tblTimeCard where isnull( fldStatusID, 0 ) <> 0 and fldTimeCardProjectID = @p0 group by fldStatusID order by fldStatusID", New SqlParameter("@p0", ProjectID))
        Dim statusIDwithTimeCard = (From it As System.Data.DataRow In timeCardTable.Rows Select DirectCast(it("fldStatusID"), Integer)).ToArray
        timeCardTable.Dispose()

        For Each pa In query
            Dim asg As New ProjectAssignment(pa.Status, pa.StatusRelation.fldProjectID.Value)
            asg.ProjectID = pa.StatusRelation.fldProjectID.Value
            asg.HasTimeCards = statusIDwithTimeCard.Contains(asg.StatusID)
            'Add to the Manager's list
            Me.Add(asg)
            AddHandler asg.CompletedChanged, AddressOf OnCompletedChanged
            AddHandler asg.InvalidDate, AddressOf OnInvalidDate
        Next

    End Sub

    'Load just Project and Completed status
    Sub New(ByVal ProjectID As Integer, ByVal Completed As Boolean)


        ' If(Status.fldStatusCompleted, False) treats a null completed flag as False. So Completed
        ' = False matches both null and false rows, and Completed = True matches only true.
        ' Results are ordered by status ID.
        Dim query =
            From StatusRelation In db.tblProjectStatusRelations
            Join Status In db.tblProjectStatus
                On StatusRelation.fldProjectStatusID Equals Status.fldStatusID
            Where StatusRelation.fldProjectID = ProjectID And (If(Status.fldStatusCompleted, False) = Completed)
            Order By Status.fldStatusID
        'Load via relationships
        Dim timeCardTable As System.Data.DataTable = ScalarConnection.DTable("select s.fldStatusID from tblTimeCard t inner join tblProjectStatus s on s.fldStatusID = t.fldStatusID where fldTimeCardProjectID = @p0 and isnull( fldStatusCompleted, 0 ) = @p1 group by s.fldStatusID order by s.fldStatusID", New SqlParameter("@p0", ProjectID), New SqlParameter("@p1", Convert.ToInt32(Completed)))
        Dim statusIDwithTimeCard = (From it As System.Data.DataRow In timeCardTable.Rows Select DirectCast(it("fldStatusID"), Integer)).ToArray
        timeCardTable.Dispose()

        For Each pa In query
            Dim asg As New ProjectAssignment(pa.Status, pa.StatusRelation.fldProjectID.Value)
            asg.ProjectID = pa.StatusRelation.fldProjectID.Value
            asg.HasTimeCards = statusIDwithTimeCard.Contains(asg.StatusID)
            'Add to the Manager's list
            Me.Add(asg)
            AddHandler asg.CompletedChanged, AddressOf OnCompletedChanged
            AddHandler asg.InvalidDate, AddressOf OnInvalidDate
        Next

    End Sub

    Sub New(ByVal ProjectIDs As List(Of Integer))


        ' ProjectIDs.Contains inside the query is translated by LINQ to SQL into an IN list over
        ' the relation's project ID.
        Dim query =
            From StatusRelation In db.tblProjectStatusRelations
            Join Status In db.tblProjectStatus
                On StatusRelation.fldProjectStatusID Equals Status.fldStatusID
            Where ProjectIDs.Contains(StatusRelation.fldProjectID)

        ' Makes one parameter per project ID, named by position. For example, {7, 9} gives @p0 = 7
        ' and @p1 = 9. A null list is handled like an empty one.
        Dim idParams As List(Of SqlParameter) = If(ProjectIDs, New List(Of Integer)).Select(Function(pid, i) New SqlParameter("@p" & i, pid)).ToList
        ' With no IDs the clause becomes "in (NULL)", which matches no rows, so no assignment is
        ' marked as having time cards. Otherwise it becomes "in (@p0, @p1)".
        Dim idList As String = If(idParams.Count = 0, "NULL", String.Join(", ", idParams.Select(Function(p) p.ParameterName)))
        Dim timeCardTable As System.Data.DataTable = ScalarConnection.DTable("select fldStatusID from tblTimeCard where isnull( fldStatusID, 0 ) <> 0 and fldTimeCardProjectID in (" & idList & ") group by fldStatusID order by fldStatusID", idParams.ToArray)
        Dim statusIDwithTimeCard = (From it As System.Data.DataRow In timeCardTable.Rows Select DirectCast(it("fldStatusID"), Integer)).ToArray
        timeCardTable.Dispose()
        For Each pa In query
            Dim asg As New ProjectAssignment(pa.Status, pa.StatusRelation.fldProjectID.Value)
            asg.ProjectID = pa.StatusRelation.fldProjectID.Value
            asg.HasTimeCards = statusIDwithTimeCard.Contains(asg.StatusID)
            'Add to the Manager's list
            Me.Add(asg)
            AddHandler asg.CompletedChanged, AddressOf OnCompletedChanged
            AddHandler asg.InvalidDate, AddressOf OnInvalidDate
        Next

    End Sub

    'Load just Project and Completed status
    Sub New(ByVal ProjectIDs As List(Of Integer), ByVal Completed As Boolean)

        Dim query =
            From StatusRelation In db.tblProjectStatusRelations
            Join Status In db.tblProjectStatus
                On StatusRelation.fldProjectStatusID Equals Status.fldStatusID
            Where ProjectIDs.Contains(StatusRelation.fldProjectID) And (If(Status.fldStatusCompleted, False) = Completed)
        'Load via relationships
        Dim idParams As List(Of SqlParameter) = If(ProjectIDs, New List(Of Integer)).Select(Function(pid, i) New SqlParameter("@p" & i, pid)).ToList
        Dim idList As String = If(idParams.Count = 0, "NULL", String.Join(", ", idParams.Select(Function(p) p.ParameterName)))
        ' @completed is added after idList is built, so it is sent as a parameter but does not
        ' appear in the IN list.
        idParams.Add(New SqlParameter("@completed", Convert.ToInt32(Completed)))
        Dim timeCardTable As System.Data.DataTable = ScalarConnection.DTable("select s.fldStatusID from tblTimeCard t inner join tblProjectStatus s on s.fldStatusID = t.fldStatusID where fldTimeCardProjectID in (" & idList & ") and isnull( fldStatusCompleted, 0 ) = @completed group by s.fldStatusID order by s.fldStatusID", idParams.ToArray)
        Dim statusIDwithTimeCard = (From it As System.Data.DataRow In timeCardTable.Rows Select DirectCast(it("fldStatusID"), Integer)).ToArray
        timeCardTable.Dispose()

        For Each pa In query
            Dim asg As New ProjectAssignment(pa.Status, pa.StatusRelation.fldProjectID.Value)
            asg.ProjectID = pa.StatusRelation.fldProjectID.Value
            asg.HasTimeCards = statusIDwithTimeCard.Contains(asg.StatusID)
            'Add to the Manager's list
            Me.Add(asg)
            AddHandler asg.CompletedChanged, AddressOf OnCompletedChanged
            AddHandler asg.InvalidDate, AddressOf OnInvalidDate
        Next

    End Sub

    ''' <summary>
    ''' Filters by the status's employee rather than by project. The completed date range is
    ''' inclusive at both ends, and rows with a null completed date fail both comparisons in SQL.
    ''' HasTimeCards is not set by this constructor.
    ''' </summary>
    Sub New(ByVal employeeIDs As List(Of Integer), ByVal completedStartDateRange As DateTime, ByVal completedEndDateRange As DateTime, ByVal completed As Boolean)
        Dim query =
            From StatusRelation In db.tblProjectStatusRelations
            Join Status In db.tblProjectStatus
                On StatusRelation.fldProjectStatusID Equals Status.fldStatusID
            Where employeeIDs.Contains(Status.fldStatusEmployeeID) And (If(Status.fldStatusCompleted, False) = completed) And Status.fldStatusCompletedDate >= completedStartDateRange And Status.fldStatusCompletedDate <= completedEndDateRange

        'Load via relationships
        For Each pa In query
            Dim asg As New ProjectAssignment(pa.Status, pa.StatusRelation.fldProjectID.Value)
            asg.ProjectID = pa.StatusRelation.fldProjectID.Value
            'Add to the Manager's list
            Me.Add(asg)
            AddHandler asg.CompletedChanged, AddressOf OnCompletedChanged
            AddHandler asg.InvalidDate, AddressOf OnInvalidDate
        Next

    End Sub

    ''' <summary>
    ''' Completed = True, the default, applies no completion filter. Completed = False keeps only
    ''' uncompleted statuses, counting a null flag as uncompleted.
    ''' </summary>
    Sub New(ByVal id As Integer, ByVal idT As IDType, Optional ByVal Completed As Boolean = True)

        Select Case idT
            Case IDType.ProjectID
                Dim query =
                From StatusRelation In db.tblProjectStatusRelations
                Join Status In db.tblProjectStatus
                    On StatusRelation.fldProjectStatusID Equals Status.fldStatusID
                Where StatusRelation.fldProjectID = id AndAlso (Completed OrElse If(Status.fldStatusCompleted, False) = False)

                'Load via relationships
                Dim timeCardTable As System.Data.DataTable = ScalarConnection.DTable("select fldStatusID from tblTimeCard where isnull( fldStatusID, 0 ) <> 0 and fldTimeCardProjectID = @p0 group by fldStatusID order by fldStatusID", New SqlParameter("@p0", id))
                Dim statusIDwithTimeCard = (From it As System.Data.DataRow In timeCardTable.Rows Select DirectCast(it("fldStatusID"), Integer)).ToArray
                timeCardTable.Dispose()

                For Each pa In query
                    Dim asg As New ProjectAssignment(pa.Status, pa.StatusRelation.fldProjectID.Value)
                    asg.ProjectID = pa.StatusRelation.fldProjectID.Value
                    asg.HasTimeCards = statusIDwithTimeCard.Contains(asg.StatusID)
                    'Add to the Manager's list
                    Me.Add(asg)
                    AddHandler asg.CompletedChanged, AddressOf OnCompletedChanged
                    AddHandler asg.InvalidDate, AddressOf OnInvalidDate
                Next

            Case IDType.StatusID
                ' One assignment is made per relation row, so a status linked to two projects
                ' appears twice. This branch does not set HasTimeCards.
                Dim query =
                    From StatusRelation In db.tblProjectStatusRelations
                    Join Status In db.tblProjectStatus
                        On StatusRelation.fldProjectStatusID Equals Status.fldStatusID
                    Where Status.fldStatusID = id AndAlso (Completed OrElse (If(Status.fldStatusCompleted, False) = False))

                For Each pa In query
                    Dim asg As New ProjectAssignment(pa.Status, pa.StatusRelation.fldProjectID.Value)
                    asg.ProjectID = pa.StatusRelation.fldProjectID.Value
                    'Add to the Manager's list
                    Me.Add(asg)
                    AddHandler asg.CompletedChanged, AddressOf OnCompletedChanged
                    AddHandler asg.InvalidDate, AddressOf OnInvalidDate
                Next

        End Select

    End Sub

    ''' <summary>
    ''' The assignment is passed ByRef, so a handler could replace the reference that the raising
    ''' code holds.
    ''' </summary>
    Event CompletedChanged(ByRef pa As ProjectAssignment)
    Event InvalidDate(ByVal intParam As ProjectAssignment.InvalidDateType, ByVal e As ProjectAssignment.InvalidDateEventArgs)

    ''' <summary>
    ''' When the ID is not held, the status row is read and added as a new assignment with handlers
    ''' wired, and no refresh happens. If no row has that ID, nothing changes. When the ID is held,
    ''' the call goes to the overload that refreshes the existing object.
    ''' </summary>
    Public Overrides Sub RefreshItem(ByVal itemID As Integer)
        Dim ua As ProjectAssignment = MyBase.FirstOrDefault(itemID)
        If ua Is Nothing Then
            Dim s As tblProjectStatus = (From x As tblProjectStatus In MyBase.db.tblProjectStatus Where x.fldStatusID = itemID).FirstOrDefault
            If s IsNot Nothing Then
                Dim asg As New ProjectAssignment(s)
                Me.Add(asg)
                AddHandler asg.CompletedChanged, AddressOf OnCompletedChanged
                AddHandler asg.InvalidDate, AddressOf OnInvalidDate
            End If
            Return
        End If
        RefreshItem(ua)
    End Sub

    Public Overrides Sub RefreshItem(ByVal itm As ProjectAssignment)
        ' OverwriteCurrentValues replaces the row's values with the database's current values, so
        ' unsaved edits to it are lost. Clearing HasChanged afterwards makes DoSave skip the item
        ' until it is edited again.
        Me.db.Refresh(System.Data.Linq.RefreshMode.OverwriteCurrentValues, itm.AssignmentTable)
        itm.HasChanged = False
    End Sub

    Public Overrides Function AddNew() As ProjectAssignment
        ' A blank assignment is added to the list at once. DoSave ignores it until it has a
        ' non-zero ProjectID and HasChanged is set.
        Dim CommentAdd As New ProjectAssignment
        MyBase.Add(CommentAdd)
        AddHandler CommentAdd.CompletedChanged, AddressOf OnCompletedChanged
        AddHandler CommentAdd.InvalidDate, AddressOf OnInvalidDate
        Return CommentAdd
    End Function

    ''' <summary>
    ''' The one-argument Save always saves with refresh = True.
    ''' </summary>
    Public Overrides Sub Save(ByVal a As ProjectAssignment)
        DoSave(a, True)
    End Sub
    Public Overrides Sub Save()
        For Each a As ProjectAssignment In Me
            Me.Save(a)
        Next
    End Sub
    Public Overloads Sub Save(ByVal refresh As Boolean)
        For Each a As ProjectAssignment In Me
            Me.Save(a, refresh)
        Next
    End Sub
    Public Overloads Sub Save(ByVal a As ProjectAssignment, ByVal refresh As Boolean)
        DoSave(a, refresh)
    End Sub
    ''' <summary>
    ''' Does nothing unless the assignment has a project and HasChanged is set. Submits the status
    ''' row, then the relation row, then updates the budget, starts background work, and finally
    ''' raises Added or Modified.
    ''' </summary>
    Private Sub DoSave(ByVal a As ProjectAssignment, ByVal refresh As Boolean)
        'save a list of ProjectAssignments
        Dim newEntry As Boolean = (a.StatusID = 0 AndAlso Not a.RollingOver)
        Dim adding As Boolean

        If Not a.ProjectID = 0 AndAlso a.HasChanged Then
            If a.StatusID = 0 Then 'new entry
                adding = True
                a.CreatedDate = DateTime.Now
                a.CreatedByID = OTMy.MyNamespace.EmployeeID
                MyBase.db.tblProjectStatus.InsertOnSubmit(a.AssignmentTable)
            End If
            ' The severity is read before the submit and the HasChanged reset, and is passed to
            ' RaiseModified at the end.
            Dim Sev As SeverityLevel = a.ChangeSeverity
            Utility.SubmitChanges(MyBase.db)

            'set to false, used to keep repetitious event messages from happening
            a.HasChanged = False

            ' Reads a.StatusID after the submit above, so a new row's ID as it stands after
            ' insertion is used for the relation row. That relation row is then submitted
            ' separately.
            Dim _nExists As Boolean = RelationExists(a.ProjectID, a.StatusID)

            If Not _nExists Then
                Dim tbl As New tblProjectStatusRelation()
                tbl.fldProjectID = a.ProjectID
                tbl.fldProjectStatusID = a.StatusID
                MyBase.db.tblProjectStatusRelations.InsertOnSubmit(tbl)
                Utility.SubmitChanges(MyBase.db)
            End If

            ' The flag is cleared before the budget update runs, so a failing update does not
            ' cause a retry on the next save.
            If a.BudgetUpdated = True Then
                a.BudgetUpdated = False
                UpdateProjectBudget(a.ProjectID)
            End If

            ' The values are copied into locals before the tasks start, so the background lambdas
            ' use this save's values and not later changes made to a.
            Dim statusID As Integer = a.StatusID
            Dim descriptionID As Integer = a.DescriptionID.Value
            Dim projectID As Integer = a.ProjectID
            Dim completed As Boolean = a.Completed
            Dim statusChange As Boolean = a.CurrentStatusNeedsUpdated

            Dim isReminder As Boolean = a.ReminderNeedsUpdated
            If (isReminder) Then
                ' This task is started and never awaited, so DoSave carries on and returns while
                ' it runs. It reloads the status with a fresh manager, with no completion filter.
                ' If popup or reminder is on and the status is open and assignable, the task
                ' creates the activity event when there is a begin date, and deletes it when there
                ' is none. Otherwise it deletes the event when the status is unassignable, or
                ' marks it complete when the status is completed.
                Task.Factory.Start(
                    Sub()
                        Using thePM As New ProjectAssignmentManager(statusID, ProjectAssignmentManager.IDType.StatusID, True)
                            Dim pa = thePM.FirstOrDefault
                            ' The status may not be found by the fresh load, for example if it was
                            ' deleted in the meantime; in that case nothing is done.
                            If pa Is Nothing Then Exit Sub
                            If (pa.Popup OrElse pa.ReminderOn) Then
                                If Not pa.Completed AndAlso pa.CanAssign Then
                                    If pa.BeginDate.HasValue Then
                                        Utility.CreateActivityListEvent(pa, Not refresh, Nothing, False)
                                    Else
                                        Utility.DeleteActivityListEvent(pa, Not refresh, Nothing)
                                    End If
                                    Exit Sub
                                End If
                            End If
                            'old code at this point handled the rest of the not reminder, thus no event, status below handles that
                            If Not pa.CanAssign Then
                                Utility.DeleteActivityListEvent(pa, Not refresh, Nothing)
                                Exit Sub
                            End If
                            If pa.Completed Then
                                Utility.CompleteActivityListEvent(pa, False, Nothing)
                                Exit Sub
                            End If
                        End Using
                    End Sub)
                ' Cleared right after the task starts, without waiting for the task to finish.
                a.ReminderNeedsUpdated = False
            End If

            If (newEntry) Then
                ' Runs only for genuinely new statuses. For each template group matching the
                ' status's description and the project's description ID, the task adds and saves
                ' one uncompleted checklist item tied to this status ID.
                Task.Factory.Start(
                    Sub()
                        Using theTaskTypePM As New CheckListManager(statusID, ClientFileProjectData.TaskType.Status)
                            Using thePM As New CheckListAssignmentGroupManager(descriptionID, Utility.GetProjectDescriptionID(projectID))
                                'create check list items from templates here
                                For Each v_clag As CheckListAssignmentGroup In thePM
                                    Dim tb As CheckList = theTaskTypePM.AddNew()
                                    tb.AssignmentID = statusID
                                    tb.Description = v_clag.CheckListItemDescription
                                    tb.TaskTypeID = ClientFileProjectData.TaskType.Status
                                    tb.Completed = False

                                    theTaskTypePM.Save(tb)
                                Next
                            End Using
                        End Using
                    End Sub)
            End If

            ' For a completed status, every checklist item of the status is marked completed and
            ' saved, in the background.
            If (a.Completed) Then
                Task.Factory.Start(
                    Sub()
                        Using theTaskTypePM As New CheckListManager(statusID, ClientFileProjectData.TaskType.Status)
                            For Each v_cl As CheckList In theTaskTypePM
                                v_cl.Completed = True
                                theTaskTypePM.Save(v_cl)
                            Next
                        End Using
                    End Sub)
            End If

            ' The work below happens only when the project is found under view_type.active_only. A
            ' completed status or a status change resets the project's current status to 0, and an
            ' existing SpokeWith activity event for the project is deleted.
            Using thepm As New ProjectManager(projectID, view_type.active_only)
                If thepm.Count > 0 Then
                    If (completed OrElse statusChange) Then
                        Project.SetCurrentStatus(projectID, 0)
                    End If

                    If Utility.GetEventID(projectID, ClientFileProjectData.ActivityEventID.SpokeWith) > 0 Then
                        Utility.DeleteActivityListEvent(thepm(0), ClientFileProjectData.ActivityEventID.SpokeWith, Not refresh)
                    End If
                End If
            End Using

            ' adding, not newEntry, decides the event, so rolled-over inserts are also raised as
            ' Added.
            If adding Then
                MyBase.RaiseAdded(a)
            Else
                MyBase.RaiseModified(a, Sev)
            End If

            ' Cleared only after the project's current status has been handled above.
            a.CurrentStatusNeedsUpdated = False

        End If
    End Sub

    ''' <summary>
    ''' A StatusID of 0 means the row was never saved, so the assignment is only removed from the
    ''' list. Otherwise Deleted is raised before any database change. The activity event is then
    ''' removed, and the description ID and time estimate are kept before the row goes. The status
    ''' row, its relation, the checklist and the document links are all removed before the single
    ''' SubmitChanges.
    ''' </summary>
    Public Overrides Sub Delete(ByVal Assign As ProjectAssignment)

        If Assign.StatusID <> 0 Then 'If this row death has taken place in someother spot would be null
            MyBase.RaiseDeleted(Assign)

            Utility.DeleteActivityListEvent(Assign, False, Nothing)
            ' DescriptionID must have a value here, because .Value on an empty one throws.
            Dim deletedStatusDescID As Integer = Assign.DescriptionID.Value

            Dim _projectID As Integer = 0

            Dim statusTimeEstimate As Double = Assign.TimeEstimate

            MyBase.db.tblProjectStatus.DeleteOnSubmit(Assign.AssignmentTable)
            If Assign.ProjectID <> 0 Then
                _projectID = Assign.ProjectID
                If RelationExists(Assign.ProjectID, Assign.StatusID) Then
                    Dim rel As tblProjectStatusRelation = GetRelation(Assign.ProjectID, Assign.StatusID)
                    MyBase.db.tblProjectStatusRelations.DeleteOnSubmit(rel)
                End If
            End If


            DeleteChecklist(Assign.StatusID)
            ' This runs its own statement straight away, apart from the queued LINQ deletes that
            ' the next line submits.
            Utility.RunSQL("DELETE FROM tblDocumentEventRelationship WHERE fldEventTypeID = " & ClientFileProjectData.TaskType.Status & " AND fldEventID = " & Assign.StatusID)
            Utility.SubmitChanges(MyBase.db)

            ' After the submit, the project's remaining statuses are examined. The budget is
            ' recomputed only if the deleted status carried time. If no assignable statuses are
            ' left, a SpokeWith event is created. Otherwise the current status is reset when it
            ' pointed at the deleted description.
            Dim thePM As New ProjectManager(_projectID, view_type.active_only)
            If thePM.Count > 0 Then
                If statusTimeEstimate > 0 Then
                    UpdateProjectBudget(_projectID)
                End If

                Dim pam As New ProjectAssignmentManager(_projectID)
                ' The fresh manager reads after the submit, so the deleted status is already gone
                ' from it. Only assignable statuses are counted.
                pam.RemoveAll(Function(a As ProjectAssignment) Not a.CanAssign)
                If pam.Count = 0 Then
                    Utility.CreateActivityListEventAsync(thePM(0), ClientFileProjectData.ActivityEventID.SpokeWith, False)
                Else
                    If thePM(0).CurrentStatusID = deletedStatusDescID Then
                        Project.SetCurrentStatus(_projectID, 0)
                    End If
                End If
                pam.Dispose()
            End If

        End If
        ' Runs for saved and unsaved assignments alike.
        MyBase.Remove(Assign)
    End Sub
    ''' <summary>
    ''' Empties the list by repeatedly taking the first item. Checklist and activity event deletions
    ''' happen during the loop, while the status and relation deletes are queued and submitted once
    ''' at the end. Unlike Delete, it raises no events, leaves document links and budgets alone, and
    ''' does not touch the project's current status.
    ''' </summary>
    Public Sub DeleteAll()
        While MyBase.Count > 0

            Dim v_Assign As ProjectAssignment = MyBase.First
            If v_Assign.StatusID <> 0 Then
                DeleteChecklist(v_Assign.StatusID)
                Utility.DeleteActivityListEvent(v_Assign, True, Nothing)
                MyBase.db.tblProjectStatus.DeleteOnSubmit(v_Assign.AssignmentTable)
                ' Removes every relation for the status, whatever project it points to.
                Dim _q = From x As tblProjectStatusRelation In MyBase.db.tblProjectStatusRelations Where x.fldProjectStatusID = v_Assign.StatusID
                For Each stus As tblProjectStatusRelation In _q
                    MyBase.db.tblProjectStatusRelations.DeleteOnSubmit(stus)
                Next
            End If
            MyBase.Remove(v_Assign)
        End While
        Utility.SubmitChanges(MyBase.db)
    End Sub

    ''' <summary>
    ''' Deletes every checklist item of the status; each delete is submitted at once.
    ''' </summary>
    Private Shared Sub DeleteChecklist(ByVal StatusID As Integer)
        ' The loop count is fixed from Count at the start, and index 0 is deleted on each pass. It
        ' relies on Delete removing the item from the list. For example, with 3 items, position 0
        ' is deleted three times.
        Using theChecklist As New CheckListManager(StatusID, ClientFileProjectData.TaskType.Status)
            For iCount As Integer = 0 To theChecklist.Count - 1
                theChecklist.Delete(theChecklist.Item(0))
            Next
        End Using
    End Sub

    Private Function RelationExists(ByVal ProjectID As Integer, ByVal StatusID As Integer) As Boolean
        ' Counts the matching relation rows in the database, so duplicate relations also give
        ' True.
        Dim n = (From x As tblProjectStatusRelation In MyBase.db.tblProjectStatusRelations Where x.fldProjectID = ProjectID AndAlso x.fldProjectStatusID = StatusID).Count
        If n > 0 Then
            Return True
        End If
        Return False
    End Function

    Private Function GetRelation(ByVal ProjectID As Integer, ByVal StatusID As Integer) As tblProjectStatusRelation
        ' Returns the first matching relation, or Nothing when no row matches.
        For Each objRelation As tblProjectStatusRelation In (From x As tblProjectStatusRelation In MyBase.db.tblProjectStatusRelations Where x.fldProjectID = ProjectID AndAlso x.fldProjectStatusID = StatusID)
            'should only be one
            Return objRelation
        Next
        Return Nothing
    End Function


    ''' <summary>
    ''' This simply routes the event/calls out of Manager, so any subscribers to Manager may also get
    ''' this event
    ''' </summary>
    ''' <param name="pa"></param>
    ''' <remarks></remarks>
    Private Sub OnCompletedChanged(ByRef pa As ProjectAssignment)
        RaiseEvent CompletedChanged(pa)
    End Sub

    Private Sub OnInvalidDate(ByVal intParam As ProjectAssignment.InvalidDateType, ByVal e As ProjectAssignment.InvalidDateEventArgs)
        'this coming from ProjectAssignment, when the Begin/End dates common portion is invalidated
        'now have to notify many parties here in ProjectAssignmentManager individual ProjectAssignments
        'we bubble it up to ProjectDetailEditor, which works with other forms (ProjectListControl)
        RaiseEvent InvalidDate(intParam, e)
    End Sub

    'fldProjectBudgetHours = sum both activities and
    'fldProjectBudgetDollars = budgeted hours value when entered
    Private Sub UpdateProjectBudget(ByVal ProjectID As Integer)
        ' Sets fldProjectBudgetHours to the sum of the project's status time estimates.
        ' fldProjectBudgetDollars is set to the sum of each estimate times a rate: the employee's
        ' billing rate for the work code, or the employee burden when that rate is missing or
        ' zero. For example, 3 hours at rate 50 plus 2 hours with rate 0 and burden 40 gives 5
        ' hours and 230 dollars. The left join leaves both columns null for a project with no
        ' status rows.
        Utility.RunSQL(
            String.Format(
                "update p set fldProjectBudgetHours = b.budget_hours, " & "fldProjectBudgetDollars = b.cost_dollars " &
                "from tblProject p " &
                "left join ( " &
                "select fldProjectID as project_id, sum( isnull( fldStatusTimeEstimate, 0 ) ) as budget_hours, " &
                "sum( isnull( isnull ( nullif ( fldStaffRate, 0 ), fldEmployeeBurden ) * isnull( fldStatusTimeEstimate, 0) , 0 ) ) as cost_dollars, " &
                "sum( isnull( fldStatusBudgetDollars, 0 ) ) as budget_dollars " & "from tblProjectStatus " &
                "left join tblEmployeeBillingRates on fldBillingRateEmployeeID = fldStatusEmployeeID and fldBillingRateWorkCodeID = WorkCodeID " &
                "left join tblEmployees ON fldEmployeeID = fldStatusEmployeeID " &
                "inner join tblProjectStatusRelation on fldProjectStatusID = fldStatusID " &
                "group by fldProjectID ) b on project_id = fldProjectID where fldProjectID = {0}", ProjectID
            )
        )
    End Sub

    ''' <summary>
    ''' Each Get overload runs the matching constructor inside a task started with
    ''' Task.Factory.Start and returns that task. The caller waits on it before using the manager.
    ''' </summary>
    Public Shared Function [Get]() As Task(Of ProjectAssignmentManager)
        Return Task.Factory.Start(Function() New ProjectAssignmentManager(Load_Type.LoadAll))
    End Function

    Public Shared Function [Get](ByVal ProjectID As Integer) As Task(Of ProjectAssignmentManager)
        Return Task.Factory.Start(Function() New ProjectAssignmentManager(ProjectID))
    End Function

    Public Shared Function [Get](ByVal ProjectID As Integer, ByVal Completed As Boolean) As Task(Of ProjectAssignmentManager)
        Return Task.Factory.Start(Function() New ProjectAssignmentManager(ProjectID, Completed))
    End Function

    Public Shared Function [Get](ByVal ProjectIDs As List(Of Integer)) As Task(Of ProjectAssignmentManager)
        ' This overload builds the task and starts it directly instead of going through
        ' Task.Factory.Start. The returned task is already started, as in the other overloads.
        Dim t As New Task(Of ProjectAssignmentManager)(Function() New ProjectAssignmentManager(ProjectIDs))
        t.Start()
        Return t
    End Function

    Public Shared Function [Get](ByVal ProjectIDs As List(Of Integer), ByVal Completed As Boolean) As Task(Of ProjectAssignmentManager)
        Return Task.Factory.Start(Function() New ProjectAssignmentManager(ProjectIDs, Completed))
    End Function


    Public Shared Function [Get](ByVal id As Integer, ByVal idT As IDType, Optional ByVal Completed As Boolean = True) As Task(Of ProjectAssignmentManager)
        Return Task.Factory.Start(Function() New ProjectAssignmentManager(id, idT, Completed))
    End Function

End Class
