' Keeps an in-memory list of Project objects wrapped around tblProject rows and writes them back
' through a LINQ to SQL data context held in db. Each Load overload builds a loader function that
' queries db, stores it in client, clears the list and refills it through AddRange; every overload
' except the selector one then runs the once-per-process FixCanAssign status update, two of them
' only when runUpdate is 1. Add subscribes the manager to each project's SaveProject and
' ProjectCompletedChanged events, so a project asking to be saved is routed to Save. Saving has
' two phases: SaveQuick stamps audit fields and submits the row, then PropagateChanges normalises
' dates and updates reminders, activity-list events, documents and portal sync, partly on
' background tasks. Delete removes dependent rows before the project row and always takes the
' project out of the list.
Imports System.Data.Linq.SqlClient
Imports System.Data.Linq

Partial Public Class ProjectManager
    Inherits IRefreshableList(Of Project)

    Public Event ProjectCompletedChanged As ProjectCompletedEventHandler
    Public Event ProjectNeedsSyncToPortal As ProjectNeedsSyncToPortalDelegate

    Private Shared _CanAssignRan As Boolean = False

    ''' <summary>
    ''' Returns the projects the query yields, in query order, while merging them into this list. A
    ''' row whose ID the list already holds yields the existing Project rather than a new wrapper,
    ''' so callers share instances with the list. For example, if the list holds project 7 and the
    ''' query yields rows 7 and 9, the result is the held 7 plus a new 9, and only 9 is added.
    ''' </summary>
    Public Function LoadQuery(ByVal query As System.Linq.Expressions.Expression(Of Func(Of PelriNorDataContext, IQueryable(Of tblProject))), Optional ByVal applyAfterCompile As Func(Of IQueryable(Of tblProject), IQueryable(Of tblProject)) = Nothing, Optional ByVal options As DataLoadOptions = Nothing) As System.Collections.Generic.IList(Of Project)
        Dim res As New List(Of Project)()
        If applyAfterCompile Is Nothing Then
            ' The identity function, so without a post-filter the compiled query's result is
            ' enumerated as is.
            applyAfterCompile = Function(x) x
        End If
        ' Lazy loading of related rows is switched off, so only the associations named in options,
        ' if any are given, come back with each row.
        If db.DeferredLoadingEnabled Then
            db.DeferredLoadingEnabled = False
        End If
        ' LINQ to SQL rejects a new LoadOptions once the context has already run a query, so on a
        ' reused context this assignment can throw. The error goes to Utility.HandleExceptionXML
        ' and loading continues with the context's existing options.
        Try
            If options IsNot Nothing Then
                db.LoadOptions = options
            End If
        Catch ex As System.Exception
            Utility.HandleExceptionXML(ex)
        End Try
        ' The expression is compiled again on every call, then invoked against db, and
        ' applyAfterCompile is applied to its result before enumeration.
        Dim compiledQuery = System.Data.Linq.CompiledQuery.Compile(query)
        For Each proj As tblProject In applyAfterCompile(compiledQuery(db))
            ' A duplicate ID within the same result takes the else branch on its second
            ' occurrence, so the result then contains the same instance twice.
            If Not ContainsKey(proj.fldProjectID) Then
                Dim o As New Project(proj)
                Me.Add(o)
                res.Add(o)
            Else
                res.Add(FirstOrDefault(proj.fldProjectID))
            End If
        Next
        Return res
    End Function

    ''' <summary>
    ''' This database instance can be used to load the projects if you just need read-only access to them.
    ''' By re-using a common datacontext object we avoid a lot of SQL server connections.
    ''' </summary>
    Private Shared ReadOnly Property SharedDB() As PelriNorDataContext
        Get
            If _sharedDB Is Nothing Then
                _sharedDB = New PelriNorDataContext(Utility.GetSQLConnectionString(120))
            End If
            Return _sharedDB
        End Get
    End Property
    Private Shared _sharedDB As PelriNorDataContext
    ''' <summary>
    ''' Each constructor loads at once by forwarding its arguments to the Load overload with the
    ''' same signature. The overload is picked by argument types and order, so (Integer, Boolean)
    ''' loads a contact's projects while (Boolean, Integer) loads the portal set.
    ''' </summary>
    Public Sub New(Optional ByVal loadType As Load_Type = Load_Type.LoadAll)
        Me.Load(loadType)
    End Sub

    Public Sub New(ByVal noNullDateTimes As Boolean)
        Me.Load(noNullDateTimes)
    End Sub

    Public Sub New(ByVal ProjectID As Integer, Optional runUpdate As Byte = 1)
        Me.Load(ProjectID, runUpdate)
    End Sub

    Public Sub New(ByVal ProjectIDs As List(Of Integer))
        Me.Load(ProjectIDs)
    End Sub


    Public Sub New(ByVal Completed As Boolean, Optional runUpdate As Byte = 1)
        Me.Load(Completed, runUpdate)
    End Sub

    Public Sub New(ByVal ContactID As Integer, ByVal IncludeCompleted As Boolean)
        Me.Load(ContactID, IncludeCompleted)
    End Sub

    Public Sub New(ByVal ContactID As Integer, ByVal IncludeCompleted As Boolean, ByVal UseBillToContact As Boolean)
        Me.Load(ContactID, IncludeCompleted, UseBillToContact)
    End Sub

    Public Sub New(ByVal ContactID As Integer, ByVal Year As Integer)
        Me.Load(ContactID, Year)
    End Sub

    Public Sub New(ByVal ContactID As Integer, ByVal Year As Integer, ByVal CategoryID As Integer)
        Me.Load(ContactID, Year, CategoryID)
    End Sub

    Public Sub New(ByVal ForPortal As Boolean, ByVal ContactID As Integer)
        Me.Load(ForPortal, ContactID)
    End Sub

    Public Sub New(ByVal ProjDesc As String, ByVal ProjAlias As String, Optional ByVal Year As Nullable(Of Integer) = 0, Optional ByVal ContactID As Integer = 0, Optional ByVal usePartials As Boolean = False)
        Me.Load(ProjDesc, ProjAlias, Year, ContactID, usePartials)
    End Sub

    Public Sub New(ByVal callback As Action(Of String))
        Me.Load(callback)
    End Sub
    Public Sub New(ByVal callback As Action(Of String), ByVal Completed As Boolean)
        Me.Load(callback, Completed)
    End Sub
    Public Sub New(ByVal completedStartDateRange As DateTime, ByVal completedEndDateRange As DateTime, ByVal completed As Boolean)
        Me.Load(completedStartDateRange, completedEndDateRange, completed)
    End Sub


    ''' <summary>
    ''' Runs the CanAssign repair at most once per process, because the shared flag is set after the
    ''' first run and later loads skip the statement. The UPDATE marks a status row assignable only
    ''' when it has positive employee and description IDs, a begin date and no existing mark. ISNULL
    ''' makes a null ID count as 0, so such rows stay unmarked.
    ''' </summary>
    Public Shared Sub FixCanAssign()
        If _CanAssignRan = False Then
            Utility.RunSQL("UPDATE tblProjectStatus SET CanAssign = 1 WHERE ISNULL(fldStatusEmployeeID, 0) > 0 AND ISNULL(fldStatusDescriptionID, 0) > 0 AND fldStatusBeginDate IS NOT NULL AND ISNULL(CanAssign, 0) = 0")
            _CanAssignRan = True
        End If
    End Sub


    Public Sub New(ByVal selector As Func(Of PelriNorDataContext, IQueryable(Of tblProject)))
        Me.Load(selector)
    End Sub
    Public Sub Load(ByVal loadType As Load_Type)
        ' LoadAll reads every tblProjects row ordered by fldProjDesc and wraps each in a Project;
        ' FixCanAssign runs after either branch.
        If loadType = Load_Type.LoadAll Then
            Dim loadFunc As Func(Of List(Of Project)) = Function()
                                                            Dim result As New List(Of Project)
                                                            For Each proj As tblProject In (From p In db.tblProjects Order By p.fldProjDesc)
                                                                result.Add(New Project(proj))
                                                            Next
                                                            Return result
                                                        End Function

            ' The loader is stored in client before it is invoked, so the list holds the query
            ' that produced its current items. Every Load overload uses this same store, clear,
            ' fill order.
            client = loadFunc

            ' Clearing first makes a repeated Load replace the contents instead of appending to
            ' them.
            Me.Clear()
            Me.AddRange(client())
        Else
            ' For any type other than LoadAll, the list is left empty and client also yields
            ' an empty list.
            client = Function() New List(Of Project)
            Me.Clear()
        End If


        FixCanAssign()
    End Sub

    Public Sub Load(ByVal noNullDateTimes As Boolean)


        Dim loadFunc As Func(Of List(Of Project)) = Function()
                                                        Dim result As New List(Of Project)
                                                        Return result
                                                    End Function

        client = loadFunc
        Me.Clear()
        Me.AddRange(client())
        FixCanAssign()
    End Sub

    ''' <summary>
    ''' Loads at most one project. The ID is wrapped in a one-element list for GetProjectsMgr and
    ''' only the first row is kept, so an unknown ID leaves the list empty. FixCanAssign runs only
    ''' when runUpdate is 1; any other value skips it.
    ''' </summary>
    Public Sub Load(ByVal ProjectID As Integer, Optional runUpdate As Byte = 1)
        Dim loadFunc As Func(Of List(Of Project)) = Function()
                                                        Dim result As New List(Of Project)

                                                        Dim ProjectIDs As New List(Of Integer) From {
                                                                ProjectID
                                                            }

                                                        Dim proj As tblProject = db.GetProjectsMgr(ProjectIDs).FirstOrDefault

                                                        If proj IsNot Nothing Then
                                                            result.Add(New Project(proj))
                                                        End If

                                                        Return result
                                                    End Function

        client = loadFunc
        Me.Clear()
        Me.AddRange(client())
        If runUpdate = 1 Then
            FixCanAssign()
        End If
    End Sub

    Public Sub Load(ByVal ProjectIDs As List(Of Integer))
        Dim loadFunc As Func(Of List(Of Project)) = Function()
                                                        Dim result As New List(Of Project)
                                                        Dim idList As List(Of Integer) = New List(Of Integer)
                                                        ' Duplicate IDs are dropped while keeping first-seen
                                                        ' order, so {5, 3, 5} becomes {5, 3} and
                                                        ' GetProjectsMgr receives each ID once. A Nothing
                                                        ' list throws when the loader runs.
                                                        For Each projid As Integer In ProjectIDs
                                                            If Not idList.Contains(projid) Then idList.Add(projid) 'DE1535
                                                        Next
                                                        For Each proj As tblProject In db.GetProjectsMgr(idList)
                                                            result.Add(New Project(proj))
                                                        Next
                                                        Return result
                                                    End Function

        client = loadFunc
        Me.Clear()
        Me.AddRange(client())
        FixCanAssign()
    End Sub


    ''' <summary>
    ''' Loads projects by completion state through GetProjectsMgrByCompleted; as with the single-ID
    ''' load, FixCanAssign runs only when runUpdate is 1.
    ''' </summary>
    Public Sub Load(ByVal Completed As Boolean, Optional runUpdate As Byte = 1)


        Dim loadFunc As Func(Of List(Of Project)) = Function()
                                                        Dim result As New List(Of Project)
                                                        For Each proj As tblProject In db.GetProjectsMgrByCompleted(Completed)
                                                            result.Add(New Project(proj))
                                                        Next
                                                        Return result
                                                    End Function

        client = loadFunc
        Me.Clear()
        Me.AddRange(client())
        If runUpdate = 1 Then
            FixCanAssign()
        End If
    End Sub

    Public Sub Load(ByVal ContactID As Integer, ByVal IncludeCompleted As Boolean)

        Dim loadFunc As Func(Of List(Of Project)) = Function()
                                                        Dim result As New List(Of Project)
                                                        For Each proj As tblProject In db.GetProjectsMgrByContact(ContactID, IncludeCompleted)
                                                            result.Add(New Project(proj))
                                                        Next
                                                        Return result
                                                    End Function

        client = loadFunc
        Me.Clear()
        Me.AddRange(client())
        FixCanAssign()
    End Sub

    ''' <summary>
    ''' Works like the two-argument contact load but goes through GetProjectsMgrByContact2, passing
    ''' UseBillToContact on to it.
    ''' </summary>
    Public Sub Load(ByVal ContactID As Integer, ByVal IncludeCompleted As Boolean, ByVal UseBillToContact As Boolean)
        Dim loadFunc As Func(Of List(Of Project)) = Function()
                                                        Dim result As New List(Of Project)
                                                        For Each proj As tblProject In db.GetProjectsMgrByContact2(ContactID, IncludeCompleted, UseBillToContact)
                                                            result.Add(New Project(proj))
                                                        Next
                                                        Return result
                                                    End Function

        client = loadFunc
        Me.Clear()
        Me.AddRange(client())
        FixCanAssign()
    End Sub

    ''' <summary>
    ''' Calls GetProjectsMgrByContact with an Integer year as its second argument. It differs from
    ''' the IncludeCompleted overload only in that argument's type.
    ''' </summary>
    Public Sub Load(ByVal ContactID As Integer, ByVal Year As Integer)
        Dim loadFunc As Func(Of List(Of Project)) = Function()
                                                        Dim result As New List(Of Project)
                                                        For Each proj As tblProject In db.GetProjectsMgrByContact(ContactID, Year)
                                                            result.Add(New Project(proj))
                                                        Next
                                                        Return result
                                                    End Function

        client = loadFunc
        Me.Clear()
        Me.AddRange(client())
        FixCanAssign()
    End Sub

    Public Sub Load(ByVal ContactID As Integer, ByVal Year As Integer, ByVal CategoryID As Integer)
        Dim loadFunc As Func(Of List(Of Project)) = Function()
                                                        Dim result As New List(Of Project)
                                                        For Each proj As tblProject In db.GetProjectsMgrByContactandCategory(ContactID, Year, CategoryID)
                                                            result.Add(New Project(proj))
                                                        Next
                                                        Return result
                                                    End Function

        client = loadFunc
        Me.Clear()
        Me.AddRange(client())
        FixCanAssign()
    End Sub


    Public Sub Load(ByVal ForPortal As Boolean, ByVal ContactID As Integer)
        Dim loadFunc As Func(Of List(Of Project)) = Function()
                                                        Dim result As New List(Of Project)

                                                        ' Project IDs come from GetEventProjectIDsForPortal
                                                        ' for the contact. A Nothing result leaves the list
                                                        ' empty instead of calling GetProjectsMgr.
                                                        Dim projIDList As List(Of Integer) = db.GetEventProjectIDsForPortal(ContactID)

                                                        If Not projIDList Is Nothing Then
                                                            For Each theProj As tblProject In db.GetProjectsMgr(projIDList)
                                                                result.Add(New Project(theProj))
                                                            Next
                                                        End If
                                                        Return result
                                                    End Function
        client = loadFunc
        Me.Clear()
        Me.AddRange(client())
        FixCanAssign()
    End Sub

    ''' <summary>
    ''' Year defaults to a Nullable holding 0, not Nothing, and ContactID defaults to 0. Both are
    ''' passed on to GetProjectsMgrByFilter unchanged.
    ''' </summary>
    Public Sub Load(ByVal ProjDesc As String, ByVal ProjAlias As String, Optional ByVal Year As Nullable(Of Integer) = 0, Optional ByVal ContactID As Integer = 0, Optional ByVal usePartials As Boolean = False)

        Dim loadFunc As Func(Of List(Of Project)) = Function()
                                                        Dim result As New List(Of Project)
                                                        ' This overload builds each Project from the row
                                                        ' of each ID the filter returns.
                                                        For Each projectid As Integer In db.GetProjectsMgrByFilter(ProjDesc, ProjAlias, Year, ContactID, usePartials)
                                                            ' First throws InvalidOperationException if an ID
                                                            ' from the filter has no tblProjects row, so the
                                                            ' whole load fails instead of skipping that ID.
                                                            result.Add(New Project(db.tblProjects.First(Function(p) p.fldProjectID = projectid)))
                                                        Next
                                                        Return result
                                                    End Function
        client = loadFunc
        Me.Clear()
        Me.AddRange(client())
        FixCanAssign()
    End Sub

    ''' <summary>
    ''' Reads only the IDs the selector's query yields, then fetches each row by ID with its own
    ''' query. Unlike the other loaders, this one does not run FixCanAssign.
    ''' </summary>
    Public Sub Load(ByVal selector As Func(Of PelriNorDataContext, IQueryable(Of tblProject)))
        Dim loadFunc As Func(Of List(Of Project)) = Function()
                                                        Dim result As New List(Of Project)
                                                        ' ToList reads every ID before the per-ID lookups
                                                        ' start, so those lookups do not run while this
                                                        ' query is still being enumerated.
                                                        For Each projectid As Integer In selector(db).Select(Function(p) p.fldProjectID).ToList
                                                            result.Add(New Project(db.tblProjects.First(Function(p) p.fldProjectID = projectid)))
                                                        Next
                                                        Return result
                                                    End Function
        client = loadFunc
        Me.Clear()
        Me.AddRange(client())
    End Sub
    ''' <summary>
    ''' Loads every project through GetProjectsMgr and reports progress by calling callback before
    ''' each row is wrapped. For example, description Alpha and year 12 give "Alpha (12)". A Nothing
    ''' callback only skips the reporting.
    ''' </summary>
    Public Sub Load(ByVal callback As Action(Of String))
        Dim loadFunc As Func(Of List(Of Project)) = Function()
                                                        Dim result As New List(Of Project)
                                                        For Each proj As tblProject In db.GetProjectsMgr()
                                                            If (callback IsNot Nothing) Then
                                                                callback(proj.fldProjDesc & " (" & proj.fldYear & ")")
                                                            End If
                                                            result.Add(New Project(proj))
                                                        Next
                                                        Return result
                                                    End Function
        client = loadFunc
        Me.Clear()
        Me.AddRange(client())
        FixCanAssign()
    End Sub
    ''' <summary>
    ''' Reports progress the same way, but only for projects matching the completion state.
    ''' </summary>
    Public Sub Load(ByVal callback As Action(Of String), ByVal Completed As Boolean)
        Dim loadFunc As Func(Of List(Of Project)) = Function()
                                                        Dim result As New List(Of Project)
                                                        For Each proj As tblProject In db.GetProjectsMgrByCompleted(Completed)
                                                            If (callback IsNot Nothing) Then
                                                                callback(proj.fldProjDesc & " (" & proj.fldYear & ")")
                                                            End If
                                                            result.Add(New Project(proj))
                                                        Next
                                                        Return result
                                                    End Function
        client = loadFunc
        Me.Clear()
        Me.AddRange(client())
        FixCanAssign()
    End Sub
    Public Sub Load(ByVal completedStartDateRange As DateTime, ByVal completedEndDateRange As DateTime, ByVal completed As Boolean)
        Dim loadFunc As Func(Of List(Of Project)) = Function()
                                                        ' Both bounds are cut to midnight, then the end
                                                        ' moves to the last tick of its day,
                                                        ' 23:59:59.9999999 (999 ms plus 9999 ticks of 100
                                                        ' ns). This way a project completed at any time on
                                                        ' the end day falls inside the range.
                                                        Dim startDate As DateTime = completedStartDateRange.Date
                                                        Dim endDate As DateTime = completedEndDateRange.Date
                                                        endDate = endDate.AddHours(23).AddMinutes(59).AddSeconds(59).AddMilliseconds(999).AddTicks(9999)

                                                        Dim result As New List(Of Project)
                                                        ' ToList reads the whole result before any Project
                                                        ' is constructed.
                                                        For Each proj As tblProject In db.GetProjectsMgrByCompletedDateRange(startDate, endDate, completed).ToList()
                                                            result.Add(New Project(proj))
                                                        Next
                                                        Return result
                                                    End Function
        client = loadFunc
        Me.Clear()
        Me.AddRange(client())
        FixCanAssign()
    End Sub


    ''' <summary>
    ''' Subscribes the manager to the project's events before storing it, so a SaveProject request
    ''' is routed to Save(Project). Only the base Add runs under lockObject; the handlers are
    ''' attached outside the lock.
    ''' </summary>
    Public Overloads Sub Add(ByVal proj As Project)
        AddHandler proj.SaveProject, saveProjectHandler
        AddHandler proj.ProjectCompletedChanged, projectCompletedChangedHandler
        SyncLock lockObject
            MyBase.Add(proj)
        End SyncLock
    End Sub

    ''' <summary>
    ''' These delegates are created once per manager and reused for every project, so each
    ''' subscription refers to the same handler instance. Field initialisers run before the
    ''' constructor body, so the delegates exist when a constructor's Load calls Add.
    ''' </summary>
    Private projectCompletedChangedHandler As New Project.ProjectCompletedChangedEventHandler(AddressOf OnProjectCompletedChanged)
    Private saveProjectHandler As New Project.SaveProjectEventHandler(AddressOf Save)
    Private lockObject As New Object
    ''' <summary>
    ''' Adds the projects one at a time through Add so each one gets its handlers; the lock is taken
    ''' per item, not for the whole range.
    ''' </summary>
    Public Overloads Sub AddRange(projects As IEnumerable(Of Project))
        For Each p As Project In projects
            Add(p)
        Next
    End Sub

    ''' <summary>
    ''' Builds a project through CreateProject and adds it through Add, so its events are wired like
    ''' those of any loaded project.
    ''' </summary>
    Public Overrides Function AddNew() As Project
        Dim proj As New Project
        proj.CreateProject()
        Me.Add(proj)
        Return proj
    End Function

    ''' <summary>
    ''' Saves one project and propagates its changes on the calling thread, with refresh not
    ''' postponed. An unchanged project is skipped entirely, and HasChanged is cleared between the
    ''' submit and the propagation.
    ''' </summary>
    Public Overrides Sub Save(ByVal proj As Project)
        If Not proj.HasChanged Then Return
        SaveQuick(proj)
        proj.HasChanged = False
        PropagateChanges(proj)
    End Sub

    ''' <summary>
    ''' refresh is inverted into PropagateChanges' postponeRefresh, so refresh False postpones the
    ''' activity-list refresh. useCustomCreatedDate is handed on to SaveQuick, where it matters only
    ''' for a new project.
    ''' </summary>
    Public Overloads Sub Save(ByVal proj As Project, ByVal refresh As Boolean, Optional ByVal useCustomCreatedDate As Boolean = False)
        If Not proj.HasChanged Then Return
        SaveQuick(proj, useCustomCreatedDate)
        proj.HasChanged = False
        PropagateChanges(proj, Not refresh)
    End Sub

    ''' <summary>
    ''' Saves every changed project with refresh enabled.
    ''' </summary>
    Public Overrides Sub Save()
        Save(True)
    End Sub

    ''' <summary>
    ''' Submits each changed project in turn on the calling thread and clears its flag, then hands
    ''' propagation of the saved ones to a single background task. ProjectIDList serves only to test
    ''' whether anything was saved.
    ''' </summary>
    Public Overloads Sub Save(ByVal refresh As Boolean)
        Dim ProjectIDList As New List(Of Integer)
        Dim ProjectList As New List(Of Project)
        For Each proj As Project In Me
            If proj.HasChanged Then
                SaveQuick(proj)
                proj.HasChanged = False
                ProjectIDList.Add(proj.ProjectID)
                ProjectList.Add(proj)
            End If
        Next
        If ProjectIDList.Count > 0 Then
            ' Propagation runs on a background task after every changed project has been
            ' submitted. The saved projects are collected on the calling thread, so the task
            ' does not scan the manager's list. Exceptions thrown inside this task do not
            ' reach the caller of Save.
            Task.Factory.StartNew(Sub()
                                   For Each proj As Project In ProjectList
                                       PropagateChanges(proj, Not refresh)
                                   Next
                               End Sub)
        End If
    End Sub

    ''' <summary>
    ''' Writes one changed project. Modified fields are stamped on every save, and a new project
    ''' (ProjectID 0) also gets its creator, its creation date and Completed set to False and is
    ''' queued for insert. db is then submitted through Utility.SubmitChanges.
    ''' </summary>
    Public Sub SaveQuick(ByVal proj As Project, Optional ByVal useCustomCreatedDate As Boolean = False)
        If Not proj.HasChanged Then Return
        ' Captured before the submit, so the Added or Modified event chosen at the end reflects
        ' whether the project was new on entry.
        Dim insert As Boolean = (proj.ProjectID = 0)
        proj.ModifiedDate = Date.Now
        proj.ModifiedBy = Utility.GetEmployeeID
        If proj.ProjectID = 0 Then
            proj.CreatedBy = Utility.GetEmployeeID
            ' The creation date becomes now unless the caller asked for a custom date and one is
            ' set. Custom requested with a real date keeps that date; custom requested with
            ' NullDate, or not requested at all, gives now.
            If Not useCustomCreatedDate OrElse proj.CreatedDate = Utility.NullDate Then proj.CreatedDate = Date.Now
            proj.Completed = False
            db.tblProjects.InsertOnSubmit(proj.ProjectTable)
        End If
        ' An extension flag without its due date is cleared before submitting, so a project saved
        ' here does not keep an extension marked with no date.
        If proj.Project1stExtention Then
            If Not proj.FirstExtentionDueDate.HasValue Then
                proj.Project1stExtention = False
            End If
        End If
        If proj.Project2ndExtention Then
            If Not proj.SecondExtentionDueDate.HasValue Then
                proj.Project2ndExtention = False
            End If
        End If

        Utility.SubmitChanges(db)
        ' The alias and display name go to DataStoreRepository only after the submit. The alias
        ' flag is then cleared whether or not it was set.
        If proj.AliasHasChanged Then
            DataStoreRepository.UpdateProjectAlias(proj.ProjectID, proj.ProjectAlias)
            DataStoreRepository.UpdateProjectDisplayAs(proj.ProjectID, proj.DisplayAs)
        End If
        proj.AliasHasChanged = False
        proj.InsertProjectDescription()
        ' Added or Modified is raised only after every write, including the description insert,
        ' has run.
        If insert Then
            RaiseAdded(proj)
        Else
            RaiseModified(proj)
        End If
    End Sub
    ''' <summary>
    ''' Submits every changed project without PropagateChanges. Unlike Save, it leaves HasChanged
    ''' set on each project.
    ''' </summary>
    Public Sub SaveQuick()
        For Each proj As Project In Me
            SaveQuick(proj)
        Next
    End Sub
    ''' <summary>
    ''' Runs the follow-up work after a save: alert evaluation, date normalisation, then reminder
    ''' and activity-list upkeep, document moves and the portal sync event. Each step is guarded by
    ''' a flag that is cleared before its work starts.
    ''' </summary>
    Private Sub PropagateChanges(proj As Project, Optional postponeRefresh As Boolean = False)
        Project.EvaluateAlertsAsync(proj.ProjectID)
        ValidateDates(proj)
        If proj.ReminderNeedsUpdated = True Then
            proj.ReminderNeedsUpdated = False
            ' Choosing the reminder event: an open project with popup or reminder on gets an event
            ' created, a completed project has its event completed, and an open project with
            ' neither flag has it deleted.
            If (proj.Popup Or proj.ReminderOn) And Not proj.Completed Then
                Utility.CreateActivityListEvent(proj, postponeRefresh, Nothing)
            ElseIf proj.Completed Then
                Utility.CompleteActivityListEvent(proj, postponeRefresh, Nothing)
            ElseIf Not proj.ReminderOn And Not proj.Completed Then
                Utility.DeleteActivityListEvent(proj, False, Nothing)
            End If
            ' The type-15 event is kept only while the task-list flag is on and the project is
            ' open. It is created when GetEventID returns 0 and deleted when one exists in any
            ' other case.
            If proj.UnprocessedTaskListOn And Not proj.Completed Then
                If Utility.GetEventID(proj.ProjectID, 15) = 0 Then Utility.CreateActivityListEvent(proj, 15, postponeRefresh, Nothing)
            ElseIf Utility.GetEventID(proj.ProjectID, 15) > 0 Then
                Utility.DeleteActivityListEvent(proj, 15, postponeRefresh)
            End If
            If Not proj.Completed AndAlso proj.AssignmentReminderNeedsUpdate Then
                ' The ID is copied to a local so the background task captures an Integer rather
                ' than the Project.
                Dim projectID As Integer = proj.ProjectID
                Task.Factory.StartNew(Sub()
                                       Project.CreateAssignmentReminder(projectID, postponeRefresh)
                                   End Sub)
            End If

            ' The data-store due date is updated only on this path, that is, when the reminder
            ' flag was set.
            DataStoreRepository.UpdateProjectDueDate(proj.ProjectID, proj.ProjectDueDateValue)
        End If
        If proj.DocMgmtNeedsUpdate Then
            proj.DocMgmtNeedsUpdate = False
            UpdateDocumentsAsync(proj.ProjectID)
        End If
        If proj.PortalNeedsUpdate Then
            proj.PortalNeedsUpdate = False
            RaiseEvent ProjectNeedsSyncToPortal(proj)
        End If
    End Sub

    ''' <summary>
    ''' Moves the project's documents, in the background, to the folder the project's current details
    ''' give (DocumentManager.Save moves every document flagged NeedsMoved).
    ''' </summary>
    Private Shared Sub UpdateDocumentsAsync(ByVal projectID As Integer)
        ' The DocumentManager is disposed by Using once its save finishes. Exceptions in this task
        ' do not reach PropagateChanges.
        Task.Factory.StartNew(Sub()
                                  Using dm As New DocumentManager(projectID, DocumentManager.IDType.ProjectID)
                                      For Each d In dm
                                          d.NeedsMoved = True
                                      Next
                                      dm.Save()
                                  End Using
                              End Sub)
    End Sub

    ''' <summary>
    ''' Holds the type taken from the first project ever validated; every later call reuses it.
    ''' </summary>
    Private Shared project_type As Type
    Private Shared Sub ValidateDates(p As Project)
        If project_type Is Nothing Then
            project_type = p.GetType
        End If
        ' Each writable DateTime property earlier than Utility.NullDate is raised to NullDate, and
        ' each nullable one earlier than it is set to Nothing. Values at or after NullDate and
        ' null nullables are left alone.
        For Each prop As Reflection.PropertyInfo In project_type.GetProperties
            If prop.CanWrite = False Then Continue For
            If prop.PropertyType Is GetType(DateTime) Then
                If CDate(prop.GetValue(p, Nothing)) < Utility.NullDate Then prop.SetValue(p, Utility.NullDate, Nothing)
            ElseIf prop.PropertyType Is GetType(DateTime?) Then
                Dim v As DateTime? = DirectCast(prop.GetValue(p, Nothing), DateTime?)
                If v.HasValue Then
                    If v.Value < Utility.NullDate Then prop.SetValue(p, Nothing, Nothing)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' For a saved project (ID above 0), Deleted is raised first. Then descriptions, assignments,
    ''' notes, document links and both activity-list events are removed, and only after that is the
    ''' project row deleted and submitted. An unsaved project with ID 0 touches no rows but still
    ''' leaves the list.
    ''' </summary>
    Public Overrides Sub Delete(ByVal p As Project)
        If p.ProjectID > 0 Then
            RaiseDeleted(p)
            Utility.RunSQL("DELETE FROM tblProjectDescriptions WHERE fldProjectID = " & p.ProjectID)
            Project.DeleteAllAssignments(p)
            Project.DeleteProjectNotes(p)
            Project.RemoveDocumentRelationships(p)
            Utility.DeleteActivityListEvent(p, 15, True)
            Utility.DeleteActivityListEvent(p, False, Nothing)
            db.tblProjects.DeleteOnSubmit(p.ProjectTable)
            Utility.SubmitChanges(db)
        End If
        ' The project is removed from the in-memory list in every case.
        DirectCast(Me, IRefreshableList(Of Project)).Remove(p)
    End Sub

    ''' <summary>
    ''' Returns the held project for the ID, loading its row from db and adding it on first request.
    ''' When no row exists nothing is added, and the result is whatever FirstOrDefault gives for an
    ''' ID the list does not hold.
    ''' </summary>
    Public Overloads Function [Get](ByVal projectId As Integer) As Project
        If Not Me.ContainsKey(projectId) Then
            Dim lp As tblProject = (From p As tblProject In db.tblProjects Where p.fldProjectID = projectId).FirstOrDefault
            If Not lp Is Nothing Then
                Me.Add(New Project(lp))
            End If
        End If
        Return Me.FirstOrDefault(projectId)
    End Function

    ''' <summary>
    ''' Searches only the projects already in the list and never queries db. An ID that is not found
    ''' yields a new blank Project rather than Nothing.
    ''' </summary>
    Public Function GetProject(ProjectID As Integer) As Project
        For Each p As Project In Me
            If p.ProjectID = ProjectID Then
                Return p
            End If
        Next
        Return New Project
    End Function

End Class
