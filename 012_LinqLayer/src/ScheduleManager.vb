' Keeps an in-memory list of Schedule appointments drawn from tblSchedules and writes changes back
' through db, including multi-staff groups and repeating series. Each Load overload clears the
' list, builds a query into newLoader, runs it once and adds the results. Adding an item attaches
' handlers, so that item's completion, group, series and change events call back into this
' manager. Saving has two steps: StageChanges queues inserts and reconciles begin, end and
' duration, then CommitChanges submits, moves linked confirmation calls, raises Added or Modified
' and sends queued calendar notifications, after which reminder and activity-list work runs for
' flagged items. Group and series helpers write their header row and submit at once, so the
' generated ID can be stamped on the child appointments; shared helpers check an employee's
' availability windows.
Imports System.Runtime.CompilerServices
Imports System.Web
Imports System.Data.SqlClient

Partial Public Class ScheduleManager
    Inherits IRefreshableList(Of Schedule)
    Implements IDisposable

#Region "Schedule Structures"

    ''' <summary>
    ''' Carries the settings for a new appointment request: one contact, lists of employees and
    ''' days, duration, priority, event type, an all-day flag, and reminder and popup settings.
    ''' Create fills it with a single employee and a single day and applies company defaults to
    ''' anything left at zero.
    ''' </summary>
    Public Class CreateAppointmentEventArgs
        Inherits EventArgs

        Public Property ContactID As Integer
        Public Property Employees As List(Of Integer)
        Public Property Days As List(Of Date)
        Public Property Duration As TimeSpan
        Public Property Priority As Integer
        Public Property EventTypeID As Integer
        Public Property IsAllDay As Boolean

        Public Property ReminderOn As Boolean
        Public Property ReminderUnit As Integer
        Public Property ReminderValue As Integer

        Public Property PopupOn As Boolean
        Public Property PopupUnit As Integer
        Public Property PopupValue As Integer

        ''' <summary>
        ''' Short form: a Duration of zero seconds is passed on as IsAllDay = True with event type
        ''' 0, so a zero duration from this overload never reaches the per-employee duration lookup
        ''' below. For example, a 30 minute span gives a timed appointment, while TimeSpan.Zero
        ''' gives an all-day one.
        ''' </summary>
        Shared Function Create(ContactID As Integer, EmployeeID As Integer,
                               StartDate As Date, Duration As TimeSpan)
            Return Create(ContactID, EmployeeID, StartDate, Duration, Duration.TotalSeconds = 0, 0)
        End Function

        Shared Function Create(ContactID As Integer, EmployeeID As Integer,
                               StartDate As Date, Duration As TimeSpan, IsAllDay As Boolean, EventTypeID As Integer) As CreateAppointmentEventArgs
            ' Both lists are created here, so a result from Create never has a null Employees or
            ' Days, and each starts with exactly one entry.
            Dim result As New CreateAppointmentEventArgs
            result.Employees = New List(Of Integer)
            result.Days = New List(Of Date)

            result.Employees.Add(EmployeeID)
            result.Days.Add(StartDate)
            result.Duration = Duration
            result.EventTypeID = EventTypeID
            result.IsAllDay = IsAllDay

            ' The popup switch is read from MyCompany.Cache.MyCompany, while its unit and value
            ' come from MyCompany2. A stored unit or value of 0 is replaced by 3 or 5, so an
            ' enabled popup never ends up with zero settings. With the switch off, PopupOn stays
            ' False and unit and value stay 0.
            If MyCompany.Cache.MyCompany.SchedulePopup Then
                result.PopupOn = True
                result.PopupUnit = MyCompany.Cache.MyCompany2.SchedulePopupUnit
                result.PopupValue = MyCompany.Cache.MyCompany2.SchedulePopupValue

                If result.PopupUnit = 0 Then result.PopupUnit = 3
                If result.PopupValue = 0 Then result.PopupValue = 5
            End If

            ' Same defaulting for the reminder, with all three settings read from
            ' MyCompany.Cache.MyCompany: a 0 becomes 3 for the unit and 5 for the value.
            If MyCompany.Cache.MyCompany.ScheduleReminderOn Then
                result.ReminderOn = True
                result.ReminderUnit = MyCompany.Cache.MyCompany.ScheduleReminderUnit
                result.ReminderValue = MyCompany.Cache.MyCompany.ScheduleReminderValue

                If result.ReminderUnit = 0 Then result.ReminderUnit = 3
                If result.ReminderValue = 0 Then result.ReminderValue = 5
            End If

            ' Only a timed appointment with no length gets the employee's default length. The SQL
            ' expression multiplies hours by 60 and adds minutes, with IsNull turning a missing
            ' column into 0; a row with 1 hour and 15 minutes gives 75, so Duration becomes 75
            ' minutes. The value DLookup returns goes through nz with 30 before CInt.
            If result.Duration.TotalMinutes = 0 AndAlso Not result.IsAllDay Then
                result.Duration = TimeSpan.FromMinutes(CInt(nz(DLookup("(IsNull(fldScheduleDurationHr,0) * 60) + IsNull(fldScheduleDurationMin,0)", "tblEmployees",
                                            $"fldEmployeeID = {EmployeeID}"), 30)))
            End If

            ' Nothing in Create assigns Priority before this check, so every result leaves here
            ' with Priority 3.
            If result.Priority = 0 Then result.Priority = 3

            Return result
        End Function
    End Class

    ''' <summary>
    ''' Orders appointments newest first by BeginTime, with Nothing entries placed after all real
    ''' ones.
    ''' </summary>
    Public Class SortByDateDesc

        ''' <summary>
        ''' Returns a negative number when x should come first. Two Nothing values compare equal; a
        ''' Nothing x returns 1 and a Nothing y returns -1, which pushes Nothing to the end.
        ''' Otherwise the normal comparison is negated: x at 9:00 and y at 10:00 gives CompareTo =
        ''' -1, so the result is 1 and y, the later one, sorts first.
        ''' </summary>
        Public Function Compare(ByVal x As Schedule, ByVal y As Schedule) As Integer

            Dim returnVal As Integer
            If x Is Nothing Then
                If y Is Nothing Then
                    returnVal = 0
                Else
                    returnVal = 1
                End If
            Else
                If y Is Nothing Then
                    returnVal = -1
                Else
                    returnVal = -1 * x.BeginTime.CompareTo(y.BeginTime)
                End If
            End If

            Return returnVal

        End Function
    End Class

    Private Class EmployeeFilter
        Public Property EmployeeIDs As List(Of Integer)
        Public Sub New(ByVal empIDs As List(Of Integer), ByVal schd As tblSchedule)

        End Sub
    End Class

#End Region

    Public Event ChangeDetected(appts As List(Of Schedule))

    ''' <summary>
    ''' Runs a LINQ query against db and merges the rows into this list without duplicating them.
    ''' The query is compiled on every call, and applyAfterCompile is then applied to its IQueryable
    ''' before enumeration, so extra Where or OrderBy clauses still run in the database. A row whose
    ''' fldScheduleID is already held is returned as the existing Schedule rather than a new
    ''' wrapper, so the list and the caller share one object per ID. New rows are added with their
    ''' handlers attached, and the returned list keeps query order.
    ''' </summary>
    Public Function LoadQuery(query As System.Linq.Expressions.Expression(Of Func(Of PelriNorDataContext, IQueryable(Of tblSchedule))), Optional applyAfterCompile As Func(Of IQueryable(Of tblSchedule), IQueryable(Of tblSchedule)) = Nothing, Optional options As System.Data.Linq.DataLoadOptions = Nothing) As IList(Of Schedule)
        Dim results = New List(Of Schedule)

        ' The identity function is the default, so the loop below can always call
        ' applyAfterCompile.
        If applyAfterCompile Is Nothing Then
            applyAfterCompile = Function(x) x
        End If

        ' Deferred loading is switched off on db and not restored, so related rows reached from
        ' entities after this call are present only when LoadOptions asked for them.
        If db.DeferredLoadingEnabled Then
            db.DeferredLoadingEnabled = False
        End If

        ' LINQ to SQL refuses a LoadOptions change once the context has returned query results.
        ' That error goes to HandleExceptionXML, and the load carries on with whatever options db
        ' already has.
        Try
            If Not options Is Nothing Then db.LoadOptions = options
        Catch ex As Exception
            HandleExceptionXML(ex)
        End Try

        Dim compiledQuery = System.Data.Linq.CompiledQuery.Compile(query)

        ' The membership test and the lookup of the existing item both take fldScheduleID.
        For Each itm In applyAfterCompile(compiledQuery(db))
            If Not Me.ContainsKey(itm.fldScheduleID) Then
                Dim newCall = New Schedule(itm)
                Add(newCall)
                results.Add(newCall)
            Else
                results.Add(Me.FirstOrDefault(itm.fldScheduleID))
            End If
        Next
        Return results
    End Function

    ''' <summary>
    ''' Shared by every ScheduleManager in the process; ClearColors empties it for all of them, and
    ''' schdColorLock is the shared lock object declared with it.
    ''' </summary>
    Friend Shared Property SchdColors As New Dictionary(Of Integer, Integer)
    Friend Shared schdColorLock As Object = New Object
    ''' <summary>
    ''' These delegate types take their arguments ByRef, so a handler may replace the appointment or
    ''' data object the caller holds.
    ''' </summary>
    Delegate Sub CreateRepeatingAppointmentHandler(ByRef data As RepeatingApptData, ByRef dates As List(Of Date))
    Delegate Sub ProcessMultiApptRequestHandler(ByRef appt As Schedule, ByRef data As MultipleApptData)
    Delegate Sub AppointmentRefEventHandler(ByRef appt As Schedule)
    Delegate Sub AppointmentValEventHandler(ByVal appt As Schedule)
    Public Event AppointmentUpdated As AppointmentValEventHandler

    ''' <summary>
    ''' Backing delegate chain for the custom AppointmentCompleted event below; it is Nothing while
    ''' there are no subscribers.
    ''' </summary>
    Private _mApptComp As AppointmentRefEventHandler
    ''' <summary>
    ''' A custom event, so subscribers receive the appointment ByRef: if a handler assigns a
    ''' different Schedule to appt, the variable passed to RaiseEvent changes too.
    ''' </summary>
    Public Custom Event AppointmentCompleted As AppointmentRefEventHandler
        AddHandler(value As AppointmentRefEventHandler)
            _mApptComp = CType([Delegate].Combine(_mApptComp, value), AppointmentRefEventHandler)
        End AddHandler
        RemoveHandler(value As AppointmentRefEventHandler)
            ' Delegate.RemoveAll drops every copy of value from the chain, so one RemoveHandler
            ' fully removes a handler that was subscribed twice. When the chain empties, the field
            ' becomes Nothing and RaiseEvent does nothing.
            _mApptComp = CType([Delegate].RemoveAll(_mApptComp, value), AppointmentRefEventHandler)
        End RemoveHandler
        RaiseEvent(ByRef appt As Schedule)
            If _mApptComp IsNot Nothing Then
                _mApptComp.Invoke(appt)
            End If
        End RaiseEvent
    End Event

    Public Event CalendarUpdateNotifyRequested As AppointmentValEventHandler
    Private changeTimer As New Timers.Timer(60000)
    Private DetectNewItems As Boolean = False
    Private mApptCompletedHandler As AppointmentRefEventHandler = AddressOf OnAppointmentCompleted
    Private mCreateRepeatingApptHandler As CreateRepeatingAppointmentHandler = AddressOf CreateRepeatingAppointment
    Private mProcessMultiApptReqHandler As ProcessMultiApptRequestHandler = AddressOf ProcessMultiApptRequest
    Private mUpdateRepeatingApptHandler As AppointmentRefEventHandler = AddressOf UpdateRepeatingAppointments
    Private mSomethingChangedHandler As AppointmentValEventHandler = AddressOf Appointment_SomethingImportantChanged
    ''' <summary>
    ''' Holds the query of the most recent Load call; every Load overload sets it and runs it once
    ''' to fill the list.
    ''' </summary>
    Private newLoader As Func(Of List(Of Schedule))

    ''' <summary>
    ''' Answers whether employeeID may be booked at the exact moment dtDateTime, using the
    ''' availability windows AvailabilityManager loads for that calendar day. An employee with no
    ''' windows that day counts as available. With windows, the moment must fall inside one of them,
    ''' start inclusive and end exclusive: for a 9:00-17:00 window, 9:00 and 16:59 pass and 17:00
    ''' fails.
    ''' </summary>
    Public Shared Function IsTimeAvailable(employeeID As Integer, dtDateTime As Date) As Boolean
        Dim returnVal As Boolean = True
        Using person As New AvailabilityManager(employeeID, dtDateTime.Date)
            If person.Count > 0 Then
                returnVal = False
                For Each a As Availability In person
                    ' One matching window is enough; later windows cannot turn the result back to
                    ' False.
                    If a.AvailablilityBegin <= dtDateTime AndAlso a.AvailabilityEnd > dtDateTime Then
                        returnVal = True
                    End If
                Next
            End If
        End Using

        Return returnVal
    End Function
    ''' <summary>
    ''' Same rule for a span. With windows present, the span passes when its end lies in a window
    ''' (start exclusive, end inclusive) or its start lies in one (start inclusive, end exclusive).
    ''' The two ends may match different windows, and one matching end is enough. Example: with a
    ''' 9:00-12:00 window, the span 11:00-13:00 passes through its start, while 12:00-13:00 fails
    ''' both tests.
    ''' </summary>
    Public Shared Function IsTimeAvailable(employeeID As Integer, dtDuration As DateTimeDuration) As Boolean
        Dim returnVal As Boolean = True
        Using person As New AvailabilityManager(employeeID, dtDuration.Date)
            If person.Count > 0 Then
                returnVal = False
                For Each a As Availability In person
                    If a.AvailablilityBegin < dtDuration.EndDateTime AndAlso a.AvailabilityEnd >= dtDuration.EndDateTime Then
                        returnVal = True
                    End If
                    If a.AvailablilityBegin <= dtDuration.DateTime AndAlso a.AvailabilityEnd > dtDuration.DateTime Then
                        returnVal = True
                    End If
                Next
            End If
        End Using

        Return returnVal
    End Function

    ''' <summary>
    ''' True when AvailabilityManager finds at least one window for employeeID on dt; the initial
    ''' True is always overwritten.
    ''' </summary>
    Public Shared Function IsAvailabilitySet(employeeID As Integer, dt As Date) As Boolean
        Dim returnVal As Boolean = True
        Using person As New AvailabilityManager(employeeID, dt)
            returnVal = person.Count > 0
        End Using

        Return returnVal
    End Function

    Private mDisableUpdates As Boolean

    Public Property IsProcessing As Boolean

    ''' <summary>
    ''' Each constructor passes straight to the Load overload with the same parameters, so the list
    ''' is filled during construction. The Integer forms resolve by type: a single Integer is an
    ''' employee ID, (Integer, ID_Type) picks the ID kind, (Integer, Integer) means employee then
    ''' contact, and (Integer, Boolean) means contact then completed.
    ''' </summary>
    Public Sub New(Optional loadType As Load_Type = Load_Type.LoadAll)
        Load(loadType)
    End Sub

    Public Sub New(employeeID As Integer)
        Load(employeeID, ID_Type.EmployeeID)
    End Sub

    Public Sub New(Id As Integer, idType As ID_Type)
        Load(Id, idType)
    End Sub

    Public Sub New(EmployeeID As Integer, ContactID As Integer)
        Load(EmployeeID, ContactID)
    End Sub

    Public Sub New(ContactID As Integer, Completed As Boolean)
        Load(ContactID, Completed)
    End Sub

    Public Sub New(EmployeeID As Integer, StartDate As DateTime, EndDate As DateTime)
        Load(EmployeeID, StartDate, EndDate)
    End Sub

    Public Sub New(StartDate As DateTime, EndDate As DateTime)
        Load(StartDate, EndDate)
    End Sub

    Public Sub New(EmployeeIDs As List(Of Integer), StartDate As DateTime, EndDate As DateTime, isForExternal As Boolean)
        Load(EmployeeIDs, StartDate, EndDate, isForExternal)
    End Sub

    Public Sub New(EmployeeIDs As List(Of Integer), Completed As Boolean, BeginDateRange As DateTime, EndDateRange As DateTime)
        Load(EmployeeIDs, Completed, BeginDateRange, EndDateRange)
    End Sub

    Public Sub New(ByVal query As Func(Of PelriNorDataContext, IQueryable(Of tblSchedule)))
        Load(query)
    End Sub

    ''' <summary>
    ''' Loads from a PelriNorDataContext opened and disposed inside the loader instead of db, and
    ''' neither reads nor changes InitialLoad. With Load_Type.LoadAll, only rows whose completed
    ''' flag is True are selected. With any other value, the rows are those whose contact is not in
    ''' CachedSettings.ScheduleExcludedContactIDs. Rows come back newest fldScheduleBegin first.
    ''' </summary>
    Public Overloads Sub Load(loadType As Load_Type)

        ' Clear detaches handlers from the old items before they are dropped, so stale items no
        ' longer call back into this manager; every Load overload starts this way.
        Clear()
        ' Read once here and captured by the loader closure, so later runs of newLoader flag items
        ' against the list obtained at this point.
        Dim excludedIDsList = GetExcludedContactList()

        ' The loader is stored in newLoader as well as being run at the end of the method, so the
        ' same query can be run again.
        newLoader = Function() As List(Of Schedule)
                        Dim results = New List(Of Schedule)
                        Using db As New PelriNorDataContext
                            Dim items As IEnumerable(Of Schedule)

                            items = From i In db.tblSchedules
                                    Where (If(loadType = Load_Type.LoadAll, Not i.fldScheduleCompleted Is Nothing AndAlso i.fldScheduleCompleted = True,
                                        Not CachedSettings.ScheduleExcludedContactIDs.Contains(i.fldScheduleContactID)
                                          ))
                                    Order By i.fldScheduleBegin Descending
                                    Select New Schedule(i)

                            ' Appointments of excluded contacts stay in the result and are only
                            ' marked through IsInExcludedList.
                            For Each itm In items.AsParallel
                                itm.IsInExcludedList = excludedIDsList.Contains(itm.ContactID)
                                results.Add(itm)
                            Next
                        End Using
                        Return results
                    End Function

        ' AddRange attaches this manager's handlers to every loaded item before adding them.
        AddRange(newLoader())

    End Sub

    ''' <summary>
    ''' Selects by one column chosen by idType: employee, project, multiple-group or schedule ID.
    ''' Any other idType value falls through to contact ID. Results are newest first.
    ''' </summary>
    Public Overloads Sub Load(Id As Integer, idType As ID_Type)

        Clear()

        Dim excludedIDsList = GetExcludedContactList()
        newLoader = Function() As List(Of Schedule)
                        Dim result = New List(Of Schedule)

                        ' The first run of a loader uses db as it stands. InitialLoad is cleared
                        ' right after the check, so every later run refreshes the data context
                        ' before querying and sees current database values.
                        If Not InitialLoad Then
                            RefreshDataContext()
                        End If
                        InitialLoad = False

                        Dim items As IEnumerable(Of Schedule)

                        items = From i In db.tblSchedules
                                Where (If(idType = ID_Type.EmployeeID, i.fldScheduleEmployeeID = Id,
                                       If(idType = ID_Type.ProjectID, i.fldScheduleProjectID = Id,
                                       If(idType = ID_Type.MultipleID, i.fldScheduleMultipleID = Id,
                                       If(idType = ID_Type.ScheduleID, i.fldScheduleID = Id,
                                          i.fldScheduleContactID = Id))))) _
                                Order By i.fldScheduleBegin Descending
                                Select New Schedule(i)

                        For Each itm In items.AsParallel
                            itm.IsInExcludedList = excludedIDsList.Contains(itm.ContactID)
                            result.Add(itm)
                        Next

                        Return result
                    End Function

        AddRange(newLoader())

    End Sub

    ''' <summary>
    ''' Rows for one contact booked with one employee, newest first; the VB And here becomes part of
    ''' the SQL condition, so both comparisons are applied by the database.
    ''' </summary>
    Public Overloads Sub Load(EmployeeID As Integer, ContactID As Integer)
        Clear()

        Dim excludedIDsList = GetExcludedContactList()

        newLoader = Function() As List(Of Schedule)
                        If Not InitialLoad Then
                            RefreshDataContext()
                        End If
                        InitialLoad = False

                        Dim result = New List(Of Schedule)

                        Dim items As IEnumerable(Of Schedule)

                        items = From i In db.tblSchedules
                                Where i.fldScheduleContactID = ContactID And i.fldScheduleEmployeeID = EmployeeID
                                Order By i.fldScheduleBegin Descending
                                Select New Schedule(i)

                        For Each itm In items.AsParallel
                            itm.IsInExcludedList = excludedIDsList.Contains(itm.ContactID)
                            result.Add(itm)
                        Next

                        Return result
                    End Function

        AddRange(newLoader())

    End Sub

    ''' <summary>
    ''' Completed = True returns every appointment for the contact, finished or not. Completed =
    ''' False keeps only rows whose completed flag is null or False. Both branches order newest
    ''' first.
    ''' </summary>
    Public Overloads Sub Load(ContactID As Integer, Completed As Boolean)
        Clear()
        Dim excludedIDsList = GetExcludedContactList()

        newLoader = Function() As List(Of Schedule)
                        If Not InitialLoad Then
                            RefreshDataContext()
                        End If
                        InitialLoad = False

                        Dim result = New List(Of Schedule)

                        If Completed Then
                            Dim items = From i In db.tblSchedules
                                        Where i.fldScheduleContactID = ContactID
                                        Order By i.fldScheduleBegin Descending
                                        Select New Schedule(i)

                            For Each itm In items.AsParallel
                                itm.IsInExcludedList = excludedIDsList.Contains(itm.ContactID)
                                result.Add(itm)
                            Next
                        Else
                            Dim items = From i In db.tblSchedules
                                        Where i.fldScheduleContactID = ContactID And (i.fldScheduleCompleted.HasValue = False Or i.fldScheduleCompleted = False)
                                        Order By i.fldScheduleBegin Descending
                                        Select New Schedule(i)

                            For Each itm In items.AsParallel
                                itm.IsInExcludedList = excludedIDsList.Contains(itm.ContactID)
                                result.Add(itm)
                            Next
                        End If

                        Return result
                    End Function

        AddRange(newLoader())

    End Sub

    ''' <summary>
    ''' One employee's appointments with fldScheduleDate from StartDate to EndDate, both ends
    ''' included; no ordering is applied.
    ''' </summary>
    Public Overloads Sub Load(EmployeeID As Integer, StartDate As DateTime, EndDate As DateTime)
        Clear()
        Dim excludedIDsList = GetExcludedContactList()

        newLoader = Function() As List(Of Schedule)
                        Dim result = New List(Of Schedule)

                        If Not InitialLoad Then
                            RefreshDataContext()
                        End If
                        InitialLoad = False

                        Dim items = From i In db.tblSchedules
                                    Where i.fldScheduleDate >= StartDate AndAlso i.fldScheduleDate <= EndDate AndAlso
                                            i.fldScheduleEmployeeID = EmployeeID
                                    Select New Schedule(i)

                        For Each itm In items.AsParallel
                            itm.IsInExcludedList = excludedIDsList.Contains(itm.ContactID)
                            result.Add(itm)
                        Next

                        Return result
                    End Function

        AddRange(newLoader())

    End Sub

    ''' <summary>
    ''' All employees' appointments in the inclusive date range, with Distinct applied before each
    ''' row is wrapped in a Schedule.
    ''' </summary>
    Public Overloads Sub Load(ByVal StartDate As DateTime, ByVal EndDate As DateTime)
        Clear()
        Dim excludedIDsList = GetExcludedContactList()

        newLoader = Function() As List(Of Schedule)
                        Dim result = New List(Of Schedule)

                        If Not InitialLoad Then
                            RefreshDataContext()
                        End If
                        InitialLoad = False

                        Dim items = From i In db.tblSchedules
                                    Where i.fldScheduleDate >= StartDate AndAlso i.fldScheduleDate <= EndDate
                                    Distinct
                                    Select New Schedule(i)

                        For Each itm In items.AsParallel
                            itm.IsInExcludedList = excludedIDsList.Contains(itm.ContactID)
                            result.Add(itm)
                        Next

                        Return result
                    End Function

        AddRange(newLoader())

    End Sub

    ''' <summary>
    ''' Loads one Schedule per employee per appointment for the listed employees in the inclusive
    ''' date range, so a group appointment shared by several listed staff appears once under each of
    ''' them. The first query takes rows whose primary employee is listed. The second joins
    ''' tblScheduleMultipleStaff on the group ID to reach rows through group staff. MonthView is set
    ''' from isForExternal on every item.
    ''' </summary>
    Public Overloads Sub Load(ByVal EmployeeIDs As List(Of Integer), ByVal StartDate As DateTime, ByVal EndDate As DateTime, ByVal isForExternal As Boolean)
        Clear()
        Dim excludedIDsList = GetExcludedContactList()

        newLoader = Function() As List(Of Schedule)
                        If Not Me.InitialLoad Then
                            RefreshDataContext()
                        End If
                        Me.InitialLoad = False

                        Dim result = New List(Of Schedule)

                        ' Schedule(x, employeeID) ties each copy to the employee it is shown for;
                        ' the item's EmployeeID is read back below as the key into loadedIDs.
                        Dim items = From x In db.tblSchedules
                                    Where EmployeeIDs.Contains(x.fldScheduleEmployeeID) And x.fldScheduleDate >= StartDate And x.fldScheduleDate <= EndDate
                                    Order By x.fldScheduleBegin Descending
                                    Select New Schedule(x, x.fldScheduleEmployeeID)

                        Dim multiStaffItems = From schd In db.tblSchedules
                                              Join memp In db.tblScheduleMultipleStaffs.DefaultIfEmpty On schd.fldScheduleMultipleID Equals memp.fldScheduleMultipleID
                                              Where schd.fldScheduleDate >= StartDate And schd.fldScheduleDate <= EndDate And
                                                    (EmployeeIDs.Contains(schd.fldScheduleEmployeeID.GetValueOrDefault(0)) Or EmployeeIDs.Contains(memp.fldStaffID.GetValueOrDefault(0)))
                                              Order By schd.fldScheduleBegin Descending
                                              Select schd, memp

                        ' Maps an employee ID to the appointment IDs already produced for that
                        ' employee, which stops the join from adding a second copy of an
                        ' appointment under the same employee. Example: appointment 42 has primary
                        ' employee 5 and group staff 5 and 7, and the listed IDs are {5, 7}. The
                        ' first query yields 42 under 5. The join rows for staff 5 are skipped as
                        ' already loaded, and the row for staff 7 adds 42 under 7.
                        Dim loadedIDs = New Dictionary(Of Integer, List(Of Integer))

                        For Each itm In items.AsParallel
                            If Not loadedIDs.ContainsKey(itm.EmployeeID) Then
                                loadedIDs.Add(itm.EmployeeID, New List(Of Integer))
                            End If
                            Dim apptIDs = loadedIDs(itm.EmployeeID)
                            itm.IsInExcludedList = excludedIDsList.Contains(itm.ContactID)
                            itm.MonthView = isForExternal
                            result.Add(itm)
                            apptIDs.Add(itm.AppointmentID)
                        Next

                        ' Each joined pair is checked twice, once for the appointment's primary
                        ' employee and once for the group staff member. Each check adds an item
                        ' only when that employee is listed and has no copy of this appointment
                        ' yet.
                        For Each pair In multiStaffItems.AsParallel
                            If EmployeeIDs.Contains(pair.schd.fldScheduleEmployeeID.GetValueOrDefault(0)) Then
                                If Not loadedIDs.ContainsKey(pair.schd.fldScheduleEmployeeID.GetValueOrDefault(0)) Then
                                    loadedIDs.Add(pair.schd.fldScheduleEmployeeID.GetValueOrDefault(0), New List(Of Integer))
                                End If
                                Dim employeeIDsLoaded = loadedIDs(pair.schd.fldScheduleEmployeeID.GetValueOrDefault(0))
                                If Not employeeIDsLoaded.Contains(pair.schd.fldScheduleID) Then
                                    Dim newItem = New Schedule(pair.schd, pair.schd.fldScheduleEmployeeID.Value)
                                    newItem.IsInExcludedList = excludedIDsList.Contains(newItem.ContactID)
                                    newItem.MonthView = isForExternal
                                    result.Add(newItem)
                                    employeeIDsLoaded.Add(newItem.AppointmentID)
                                End If
                            End If

                            If EmployeeIDs.Contains(pair.memp.fldStaffID.GetValueOrDefault(0)) Then
                                If Not loadedIDs.ContainsKey(pair.memp.fldStaffID.GetValueOrDefault(0)) Then
                                    loadedIDs.Add(pair.memp.fldStaffID.GetValueOrDefault(0), New List(Of Integer))
                                End If
                                Dim staffIDsLoaded = loadedIDs(pair.memp.fldStaffID.GetValueOrDefault(0))
                                If Not staffIDsLoaded.Contains(pair.schd.fldScheduleID) Then
                                    Dim staffItem = New Schedule(pair.schd, pair.memp.fldStaffID.GetValueOrDefault(0))
                                    staffItem.IsInExcludedList = excludedIDsList.Contains(staffItem.ContactID)
                                    staffItem.MonthView = isForExternal
                                    result.Add(staffItem)
                                    staffIDsLoaded.Add(staffItem.AppointmentID)
                                End If
                            End If
                        Next

                        Return result
                    End Function

        AddRange(newLoader())

    End Sub

    ''' <summary>
    ''' Uses the same two-query, one-copy-per-employee scheme as the date-range overload, filtered
    ''' on fldScheduleCompletedDate between StartDate and EndDate inclusive. The primary-employee
    ''' query also requires fldScheduleCompleted to equal Completed. MonthView is not set here.
    ''' </summary>
    Public Overloads Sub Load(ByVal EmployeeIDs As List(Of Integer), ByVal Completed As Boolean, ByVal StartDate As DateTime, ByVal EndDate As DateTime)
        Clear()
        Dim excludedIDsList = GetExcludedContactList()


        newLoader = Function() As List(Of Schedule)
                        If Not Me.InitialLoad Then
                            RefreshDataContext()
                        End If
                        Me.InitialLoad = False

                        Dim result = New List(Of Schedule)

                        Dim items = From x In db.tblSchedules
                                    Where EmployeeIDs.Contains(x.fldScheduleEmployeeID) And
                                          x.fldScheduleCompletedDate >= StartDate And x.fldScheduleCompletedDate <= EndDate And x.fldScheduleCompleted = Completed
                                    Order By x.fldScheduleBegin Descending
                                    Select New Schedule(x, x.fldScheduleEmployeeID)

                        Dim multiStaffItems = From schd In db.tblSchedules
                                              Join memp In db.tblScheduleMultipleStaffs.DefaultIfEmpty On schd.fldScheduleMultipleID Equals memp.fldScheduleMultipleID
                                              Where schd.fldScheduleCompletedDate >= StartDate And schd.fldScheduleCompletedDate <= EndDate And
                                                    (EmployeeIDs.Contains(schd.fldScheduleEmployeeID.GetValueOrDefault(0)) Or EmployeeIDs.Contains(memp.fldStaffID.GetValueOrDefault(0)))
                                              Order By schd.fldScheduleBegin Descending
                                              Select schd, memp

                        Dim loadedIDs = New Dictionary(Of Integer, List(Of Integer))

                        For Each itm In items.AsParallel
                            If Not loadedIDs.ContainsKey(itm.EmployeeID) Then
                                loadedIDs.Add(itm.EmployeeID, New List(Of Integer))
                            End If
                            Dim apptIDs = loadedIDs(itm.EmployeeID)
                            itm.IsInExcludedList = excludedIDsList.Contains(itm.ContactID)
                            result.Add(itm)
                            apptIDs.Add(itm.AppointmentID)
                        Next

                        For Each pair In multiStaffItems.AsParallel
                            If EmployeeIDs.Contains(pair.schd.fldScheduleEmployeeID.GetValueOrDefault(0)) Then
                                If Not loadedIDs.ContainsKey(pair.schd.fldScheduleEmployeeID.GetValueOrDefault(0)) Then
                                    loadedIDs.Add(pair.schd.fldScheduleEmployeeID.GetValueOrDefault(0), New List(Of Integer))
                                End If
                                Dim employeeIDsLoaded = loadedIDs(pair.schd.fldScheduleEmployeeID.GetValueOrDefault(0))
                                If Not employeeIDsLoaded.Contains(pair.schd.fldScheduleID) Then
                                    Dim newItem = New Schedule(pair.schd, pair.schd.fldScheduleEmployeeID.Value)
                                    newItem.IsInExcludedList = excludedIDsList.Contains(newItem.ContactID)
                                    result.Add(newItem)
                                    employeeIDsLoaded.Add(newItem.AppointmentID)
                                End If
                            End If

                            If EmployeeIDs.Contains(pair.memp.fldStaffID.GetValueOrDefault(0)) Then
                                If Not loadedIDs.ContainsKey(pair.memp.fldStaffID.GetValueOrDefault(0)) Then
                                    loadedIDs.Add(pair.memp.fldStaffID.GetValueOrDefault(0), New List(Of Integer))
                                End If
                                Dim staffIDsLoaded = loadedIDs(pair.memp.fldStaffID.GetValueOrDefault(0))
                                If Not staffIDsLoaded.Contains(pair.schd.fldScheduleID) Then
                                    Dim staffItem = New Schedule(pair.schd, pair.memp.fldStaffID.GetValueOrDefault(0))
                                    staffItem.IsInExcludedList = excludedIDsList.Contains(staffItem.ContactID)
                                    result.Add(staffItem)
                                    staffIDsLoaded.Add(staffItem.AppointmentID)
                                End If
                            End If
                        Next

                        Return result
                    End Function

        AddRange(newLoader())

    End Sub

    ''' <summary>
    ''' Unlike the other overloads, rows for excluded contacts are left out by the database query
    ''' instead of being flagged, and IsInExcludedList is not set. filter is a plain Func, not an
    ''' expression, so it runs in memory on every remaining row after the rows are fetched.
    ''' </summary>
    Public Overloads Sub Load(filter As Func(Of tblSchedule, Boolean))

        Clear()
        Dim excludedIDsList = GetExcludedContactList()


        newLoader = Function() As List(Of Schedule)

                        If Not InitialLoad Then
                            RefreshDataContext()
                        End If
                        InitialLoad = False

                        Dim items = (From i In db.tblSchedules
                                     Where Not excludedIDsList.Contains(i.fldScheduleContactID)).AsParallel.Where(filter)

                        Dim result As List(Of Schedule) = (From i In items
                                                           Select New Schedule(i)).AsParallel.ToList

                        Return result
                    End Function

        AddRange(newLoader().ToList)

    End Sub
    ''' <summary>
    ''' For each incomplete appointment with a reminder on, a unit and value both at 1 or below are
    ''' reset to 3 and 15. ReminderTime is then recomputed by GetReminderDate from the current
    ''' ReminderTime, unit and value. Example: unit 1 with value 0 becomes 3 and 15, while unit 2
    ''' with value 1 is kept. The closing Save stages and commits every changed item in the list,
    ''' not only those touched here.
    ''' </summary>
    Public Sub ValidateActivityListSettings()
        For Each appointment In From c In Me Where c.Completed = False
            If appointment.ReminderOn Then
                If appointment.ReminderUnit <= 1 AndAlso appointment.ReminderValue <= 1 Then
                    appointment.ReminderUnit = 3
                    appointment.ReminderValue = 15
                End If

                appointment.ReminderTime = GetReminderDate(appointment.ReminderTime, appointment.ReminderUnit, appointment.ReminderValue)
            End If
        Next
        Save()
    End Sub

    ''' <summary>
    ''' Runs a caller-built query against db and orders the result newest first. Excluded contacts
    ''' are flagged, not removed.
    ''' </summary>
    Public Overloads Sub Load(query As Func(Of PelriNorDataContext, IQueryable(Of tblSchedule)))

        Clear()
        Dim excludedIDsList = GetExcludedContactList()

        newLoader = Function() As List(Of Schedule)
                        If Not Me.InitialLoad Then
                            RefreshDataContext()
                        End If
                        Me.InitialLoad = False

                        Dim results = New List(Of Schedule)

                        Dim items = From i In query(db)
                                    Order By i.fldScheduleBegin Descending
                                    Select New Schedule(i)

                        For Each itm In items.AsParallel
                            itm.IsInExcludedList = excludedIDsList.Contains(itm.ContactID)
                            results.Add(itm)
                        Next

                        Return results
                    End Function

        AddRange(newLoader())

    End Sub


    Private Property FilterDateStart As Date = New Date(1900, 1, 1)
    Private Property FilterDateEnd As Date = New Date(2300, 1, 1)
    ''' <summary>
    ''' Set True by the completion and change handlers.
    ''' </summary>
    Private Property NeedToNotifyOthers As Boolean = False
    ''' <summary>
    ''' Appointments waiting for a CalendarUpdateNotifyRequested.
    ''' Appointment_SomethingImportantChanged adds to it and CommitChanges takes from it, both under
    ''' a lock on the list itself.
    ''' </summary>
    Private Property NotifyList As New List(Of Schedule)

    ''' <summary>
    ''' Handlers are kept in fields so that AddHandler and RemoveHandler get the same delegate
    ''' instances, since removing an event handler needs a delegate equal to the one added. These
    ''' are the delegates AddHandlers and RemoveHandlers attach to each item.
    ''' </summary>
    Private AppointmentCompletedHandler As Schedule.AppointmentCompletedEventHandler = AddressOf OnAppointmentCompleted
    Private CreateRepeatingGroupHandler As Schedule.CreateRepeatingGroupEventHandler = AddressOf CreateRepeatingAppointment
    Private MultipleGroupHandler As Schedule.MultipleGroupEventHandler = AddressOf ProcessMultiApptRequest
    Private UpdateRepeatingHandler As Schedule.UpdateRepeatingGroupRequestedEventHandler = AddressOf UpdateRepeatingAppointments
    Private SomethingHandler As Schedule.AppointmentItemDelegate = AddressOf Appointment_SomethingImportantChanged

    ''' <summary>
    ''' Adds the item and then attaches the handlers, so a Schedule put into the list through this
    ''' method is wired to the manager.
    ''' </summary>
    Public Overloads Sub Add(item As Schedule)
        MyBase.Add(item)
        AddHandlers(item)
    End Sub

    ''' <summary>
    ''' items is enumerated twice, once to attach handlers and once by the base AddRange. Callers
    ''' therefore pass an already built collection, such as the List returned by newLoader; a lazy
    ''' query would run twice, and the objects given handlers would not be the ones added.
    ''' </summary>
    Public Overloads Sub AddRange(items As IEnumerable(Of Schedule))
        For Each itm In items
            AddHandlers(itm)
        Next
        MyBase.AddRange(items)
    End Sub
    ''' <summary>
    ''' Creates an unsaved appointment with a fresh tblSchedule row, a light green colour, the
    ''' current employee as maker and the current time as created date, and adds it with handlers.
    ''' The row is not queued for insert here; StageChanges does that when the appointment is saved
    ''' with AppointmentID 0.
    ''' </summary>
    Public Overrides Function AddNew() As Schedule

        Dim result As New Schedule
        result.ScheduleTable = New tblSchedule
        result.ScheduleTypeColor = Color.LightGreen.ToArgb
        result.Maker = GetEmployeeID()
        result.CreatedDate = Date.Now

        Add(result)
        Return result

    End Function
    ''' <summary>
    ''' Shadows the base Remove so the handlers come off before the item leaves the list.
    ''' </summary>
    Public Shadows Sub Remove(item As Schedule)
        RemoveHandlers(item)
        MyBase.Remove(item)
    End Sub

    ''' <summary>
    ''' Only an appointment with a nonzero AppointmentID touches the database. Listeners get
    ''' Deleted, its activity-list event is removed, the first confirmation call linked to it is
    ''' deleted, and tblDocumentEventRelationship rows with event type 3 for this ID are removed.
    ''' The row is then deleted and submitted at once. An appointment with ID 0 is only dropped from
    ''' the list.
    ''' </summary>
    Public Overrides Sub Delete(appt As Schedule)
        If appt.AppointmentID <> 0 Then
            RaiseDeleted(appt)
            DeleteActivityListEvent(appt, False, Nothing)

            ' Only item 0 is deleted; if more than one confirmation call is linked, the others
            ' remain.
            Using callMgr As CallsManager = New CallsManager(appt.AppointmentID, CallsManager.ID_Type.ConfirmationID)

                If callMgr.Count > 0 Then
                    callMgr.Delete(callMgr.Item(0))
                End If
            End Using
            RunSQL("DELETE FROM tblDocumentEventRelationship WHERE fldEventTypeID = " & 3L & " AND fldEventID = " & appt.AppointmentID)
            db.tblSchedules.DeleteOnSubmit(appt.ScheduleTable)
            SubmitChanges(db)
        End If

        ' Delete is also called with Schedule objects built just for the deletion, which need not
        ' be members of this list.
        If Contains(appt) Then Remove(appt)
    End Sub

    ''' <summary>
    ''' Removes employeeID from the appointment's associated employees and saves. If that employee
    ''' is the primary one, the first other associated employee becomes primary; when none is found,
    ''' the method returns with nothing changed. Example: with associated [4, 9], removing primary 4
    ''' makes 9 primary and leaves [9].
    ''' </summary>
    Public Sub RemoveStaff(appt As Schedule, employeeID As Integer)

        Dim newList As New List(Of Integer)
        newList.AddRange(appt.AssociatedEmployees)
        newList.Remove(employeeID)

        If appt.EmployeeID = employeeID Then
            Dim newPrimary = appt.AssociatedEmployees.FirstOrDefault(Function(e) e <> employeeID)

            If newPrimary = 0 Then
                'cannot remove last associated employee
                Exit Sub
            End If

            appt.EmployeeID = newPrimary
        End If

        appt.AssociatedEmployees = newList
        Save(appt)

    End Sub

    ''' <summary>
    ''' Prepares one appointment for submission without submitting it, and returns whether it had
    ''' changes; CommitChanges does the SubmitChanges. A new appointment (ID 0) of a recurable event
    ''' type gets Recur with the company's default value, takes its API-supplied created date if one
    ''' was set, and is queued for insert. Begin, end and duration are then reconciled.
    ''' </summary>
    Private Function StageChanges(appointment As Schedule) As Boolean
        If appointment.HasChanged Then
            If appointment.AppointmentID = 0 Then
                If IsRecurableEventType(appointment.TypeID) Then

                    appointment.Recur = True
                    appointment.RecurValue = MyCompany.Cache.MyCompany.ScheduleRecurValue

                End If

                If appointment.IsOTApiRequest AndAlso Not appointment._otApiCreatedDate.Equals(NullDate) Then
                    appointment.CreatedDate = appointment._otApiCreatedDate
                End If

                db.tblSchedules.InsertOnSubmit(appointment.ScheduleTable)
            End If

            'update begin and end times in case time is moved
            If appointment.EndTime > NullDate Then
                ' When exactly one end moved (Xor), the stored span follows the new begin and end.
                ' When both moved, hours and minutes are rebuilt from the span, whole hours via
                ' Floor: 9:00 to 10:45 gives 1 and 45, and a 26.5 hour span gives 26 and 30. When
                ' neither moved but the duration changed, the end moves to begin plus
                ' TelerikDuration.
                If appointment.MovedBeginTime Xor appointment.MovedEndTime Then
                    appointment.TelerikDuration = appointment.EndTime.Subtract(appointment.BeginTime)
                ElseIf appointment.MovedBeginTime And appointment.MovedEndTime Then
                    Dim duration As TimeSpan = appointment.EndTime.Subtract(appointment.BeginTime)
                    appointment.DurationHr = Convert.ToInt32(Math.Floor(duration.TotalHours))
                    appointment.DurationMin = duration.Minutes
                ElseIf Not appointment.MovedBeginTime And Not appointment.MovedEndTime And appointment.DurationChanged Then
                    appointment.EndTime = appointment.BeginTime.Add(appointment.TelerikDuration)
                End If
            Else
                ' With no end time set, the end is built from the begin plus DurationHr and
                ' DurationMin: 9:00 with 1 and 30 gives 10:30.
                appointment.EndTime = appointment.BeginTime.AddHours(appointment.DurationHr).AddMinutes(appointment.DurationMin)
            End If

            Return True

        End If

        Return False
    End Function

    ''' <summary>
    ''' Submits all pending changes on db once, then does the follow-up work for the given
    ''' appointments. recalls is made into a list before the submit, so only appointments that
    ''' already had an ID when saving began qualify; newly inserted ones get no confirmation update
    ''' on this pass.
    ''' </summary>
    Private Sub CommitChanges(ParamArray changed() As Schedule)

        Dim recalls = (From cfmAppt In changed
                       Where cfmAppt.AppointmentID > 0 AndAlso cfmAppt.ReminderNeedsUpdated = True).ToList

        SubmitChanges(db)

        If recalls.Count > 0 Then

            ' The company is the current employee's company. Its confirmation setting moves the
            ' call earlier than the appointment: unit 1 is minutes, 2 is hours and 3 is days.
            ' Example: a begin of 10:00 on the 15th with unit 3 and value 1 gives 10:00 on the
            ' 14th. A value of 0 or less, or any other unit, leaves the call at the begin time.
            Using comp As New MyCompany(GetEmployeeCompanyID(GetEmployeeID))
                For Each cfmAppt In recalls
                    Using confirmation = New CallsManager(cfmAppt.AppointmentID, CallsManager.ID_Type.ConfirmationID)

                        If confirmation.Count > 0 Then

                            Dim cfmDateTime = cfmAppt.BeginTime
                            If comp.MyCompany.ScheduleConfirmationValue > 0 Then
                                Select Case comp.MyCompany.ScheduleConfirmationUnit
                                    Case 1
                                        cfmDateTime = cfmDateTime.AddMinutes(0 - comp.MyCompany.ScheduleConfirmationValue)
                                    Case 2
                                        cfmDateTime = cfmDateTime.AddHours(0 - comp.MyCompany.ScheduleConfirmationValue)
                                    Case 3
                                        cfmDateTime = cfmDateTime.AddDays(0 - comp.MyCompany.ScheduleConfirmationValue)
                                End Select
                            End If

                            ' Only the first linked confirmation call is moved. Its date gets the
                            ' date part, its time is taken through StealTime on a fixed base date,
                            ' and its reminder gets the full date and time.
                            confirmation(0).CallDate = cfmDateTime.Date
                            confirmation(0).CallTime = StealTime(New Date(1899, 12, 30), cfmDateTime)
                            confirmation(0).ReminderDateTime = cfmDateTime
                            confirmation.Save(confirmation(0))
                        End If

                    End Using
                Next
            End Using

        End If


        ' Each changed item raises Added once, since IsNew is cleared right after, or else
        ' Modified. HasChanged is cleared so the next Save skips the item until it changes again.
        For Each f In changed

            If f.HasChanged Then
                If f.IsNew Then
                    RaiseAdded(f)
                    f.IsNew = False
                Else
                    RaiseModified(f)
                End If
                f.HasChanged = False

                ' The lock keeps the check and the removal together against
                ' Appointment_SomethingImportantChanged. An item flagged there raises
                ' CalendarUpdateNotifyRequested once, on the first commit after the change, and is
                ' then taken off.
                SyncLock NotifyList
                    If NotifyList.Contains(f) Then
                        RaiseEvent CalendarUpdateNotifyRequested(f)
                        NotifyList.Remove(f)
                    End If
                End SyncLock
            End If
        Next
    End Sub

    ''' <summary>
    ''' The parameterless Save runs without the progress display.
    ''' </summary>
    Public Overrides Sub Save()
        Save(useProgress:=False)
    End Sub

    ''' <summary>
    ''' Stages every item in the list and commits all changed ones in a single CommitChanges.
    ''' Reminder updates then run for every item still flagged ReminderNeedsUpdated, including items
    ''' saved earlier without a reminder update. When nothing changed, neither the commit nor the
    ''' reminder pass runs. For API-originated items, the supplied created and modified dates
    ''' overwrite the item's own when they are not NullDate.
    ''' </summary>
    Public Overloads Sub Save(ByVal useProgress As Boolean)
        Dim changeList As New List(Of Schedule)

        For Each changed In Me
            If StageChanges(changed) Then

                If changed.IsOTApiRequest Then

                    If Not changed._otApiCreatedDate.Equals(NullDate) Then
                        changed.CreatedDate = changed._otApiCreatedDate
                    End If

                    If Not changed._otApiModifedDate.Equals(NullDate) Then
                        changed.ModifiedDate = changed._otApiModifedDate
                    End If
                End If

                changeList.Add(changed)
            End If
        Next

        If changeList.Count > 0 Then
            CommitChanges(changeList.ToArray)
            UpdateReminders(useProgress)
        End If
    End Sub

#Region "Cancel"
    ''' <summary>
    ''' Stages and commits one appointment and raises AppointmentUpdated, but leaves
    ''' ReminderNeedsUpdated as it is and does not refresh the activity list. A later whole-list
    ''' Save picks up the pending reminder work, provided something in the list changed. A Nothing
    ''' appointment, or one without changes, does nothing.
    ''' </summary>
    Public Sub SaveWithoutReminderUpdate(ByVal appointment As Schedule)
        If Not appointment Is Nothing Then
            If Me.StageChanges(appointment) Then
                Me.CommitChanges(appointment)
                RaiseEvent AppointmentUpdated(appointment)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Saves with an immediate activity-list refresh.
    ''' </summary>
    Public Overrides Sub Save(appointment As Schedule)
        Save(appointment, False)
    End Sub

    ''' <summary>
    ''' Stages, commits, updates this appointment's reminders and raises AppointmentUpdated.
    ''' delayRefresh = True skips RefreshActivityList, leaving the refresh to the caller.
    ''' </summary>
    Public Overloads Sub Save(appointment As Schedule, delayRefresh As Boolean)
        If Not appointment Is Nothing Then
            If Me.StageChanges(appointment) Then


                If appointment.IsOTApiRequest AndAlso Not appointment._otApiModifedDate.Equals(NullDate) Then
                    appointment.ModifiedDate = appointment._otApiModifedDate
                End If

                Me.CommitChanges(appointment)
                UpdateReminders(appointment, delayRefresh)
                RaiseEvent AppointmentUpdated(appointment)
            End If
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Only removes the appointment's activity-list event; the appointment and its row are not
    ''' changed here.
    ''' </summary>
    Public Shared Sub Cancel(ByVal Appointment As Schedule)
        DeleteActivityListEvent(Appointment, False, Nothing)
    End Sub


    ''' <summary>
    ''' Brings one appointment in line with the database by ID. If it is not held and the row
    ''' exists, it is added. If it is held and the row exists, its values are overwritten from the
    ''' database. If there is no row, any held item with that ID is removed.
    ''' </summary>
    Public Overrides Sub RefreshItem(itemID As Integer)
        Dim itm As Schedule = FirstOrDefault(itemID)

        If itm Is Nothing Then
            Dim temp As tblSchedule = db.tblSchedules.FirstOrDefault(Function(x) x.fldScheduleID = itemID)

            If Not temp Is Nothing Then
                Add(New Schedule(temp))
            Else
                Me.RemoveAll(Function(x) x.AppointmentID = itemID)
            End If
        ElseIf db.tblSchedules.Any(Function(x) x.fldScheduleID = itemID) Then
            RefreshItem(itm)
        Else
            Me.RemoveAll(Function(x) x.AppointmentID = itemID)
        End If
    End Sub

    ''' <summary>
    ''' OverwriteCurrentValues replaces local edits on the row with database values, and HasChanged
    ''' is reset so Save will not try to write the discarded edits.
    ''' </summary>
    Public Overrides Sub RefreshItem(itm As Schedule)
        db.Refresh(System.Data.Linq.RefreshMode.OverwriteCurrentValues, itm.ScheduleTable)
        itm.HasChanged = False
    End Sub

    ''' <summary>
    ''' Clears the shared colour map for every ScheduleManager, not just this one.
    ''' </summary>
    Public Shared Sub ClearColors()
        SchdColors.Clear()
    End Sub

    ''' <summary>
    ''' Detaches handlers from every item before clearing, so cleared items stop reporting to this
    ''' manager.
    ''' </summary>
    Public Overloads Sub Clear()
        For Each s In Me
            RemoveHandlers(s)
        Next
        MyBase.Clear()
    End Sub

#Region "Processing Reminders"
    ''' <summary>
    ''' Reminder update for a single appointment; DelayRefresh = True skips the activity-list
    ''' refresh.
    ''' </summary>
    Private Sub UpdateReminders(Appointment As Schedule, Optional DelayRefresh As Boolean = False)
        UpdateReminderInternal(Appointment)
        If Not DelayRefresh Then RefreshActivityList()
    End Sub

    ''' <summary>
    ''' Processes only the items flagged ReminderNeedsUpdated, and total is their count, so progress
    ''' runs from 1 to that count. The activity list is refreshed once at the end, whether or not
    ''' progress is shown or anything was flagged.
    ''' </summary>
    Private Sub UpdateReminders(ByVal showProgress As Boolean)
        Dim count As Integer = 0
        Dim total As Integer = Me.Count
        Dim l1 As New List(Of Schedule)
        l1.AddRange(Me.Where(Function(x) x.ReminderNeedsUpdated))
        total = l1.Count

        For Each a In l1

            UpdateReminderInternal(a)

            If showProgress Then
                count += 1
                DisplayProgress("Updating...", total, count, True, True)
            End If

        Next

        If showProgress Then HideProgress()

        RefreshActivityList()

    End Sub

    ''' <summary>
    ''' Does nothing unless ReminderNeedsUpdated is set, and clears the flag at the end. A completed
    ''' or cancelled appointment has its activity-list event completed. Otherwise an event is
    ''' created only when a popup or reminder is on, so an appointment with both off gets none.
    ''' </summary>
    Private Sub UpdateReminderInternal(Appointment As Schedule)
        If Appointment.ReminderNeedsUpdated Then
            If Appointment.Completed OrElse Appointment.Cancelled Then
                CompleteActivityListEvent(Appointment)
            Else
                If Appointment.Popup OrElse Appointment.ReminderOn Then
                    CreateActivityListEvent(Appointment, False, Nothing)
                End If
            End If

            ' Removes tblCurrentEvents entries of event type 3 for this appointment that belong to
            ' employees no longer associated with it. Example: with events for employees 4, 7 and
            ' 9 and associated [4, 9], the event for 7 is deleted. With no associated employees,
            ' this cleanup is skipped entirely. The While loop deletes item 0 until the manager is
            ' empty, which depends on Delete taking the item out of actMgr's list.
            If Appointment.AssociatedEmployees.Count > 0 Then
                Using dt = ScalarConnection.DTable("select fldEventID from tblCurrentEvents where fldID = " & Appointment.AppointmentID & " and fldEventTypeID = 3 and fldEmployeeID not in (" & Appointment.AssociatedEmployees.ToDelimitedString(",") & ")")
                    If dt.Rows.Count > 0 Then
                        Dim alist = dt.Rows.Cast(Of Object).Select(Function(x) Integer.Parse(CStr(x("fldEventID")))).ToList
                        Using actMgr = New ActivityManager(alist)
                            While actMgr.Count > 0
                                actMgr.Delete(actMgr.Item(0))
                            End While
                        End Using
                    End If
                End Using
            End If
            Appointment.ReminderNeedsUpdated = False
        End If
    End Sub

#End Region

#Region "Multiple Employee Appt Processing"

    ''' <summary>
    ''' Creates or updates a multi-staff group around appt. With no group yet, a tblScheduleMultiple
    ''' row is written first so its generated ID can be stamped on appt; when only one employee is
    ''' given, that employee becomes primary, and appt is saved. Unless the dissolve branch below
    ''' exits, the method then makes one appointment per day of the group's range and rewrites the
    ''' staff rows.
    ''' </summary>
    Public Sub ProcessMultiApptRequest(ByRef appt As Schedule, ByRef data As MultipleApptData)

        Dim recordID = appt.ScheduleMultipleID

        If recordID = 0 Then

            recordID = CreateMultiApptRecord(data)
            appt.ScheduleMultipleID = recordID

            If data.Employees.Count = 1 Then appt.EmployeeID = data.Employees(0)
            Save(appt)

        Else
            ' An existing group narrowed to one employee on a single day is dissolved. The group
            ' and staff rows are deleted and the appointment, saved alone, gets that employee as
            ' primary, with ScheduleMultipleID set back to 0.
            If recordID > 0 And data.Employees.Count = 1 And data.StartDate = data.EndDate Then

                RunSQL("DELETE FROM tblScheduleMultiple WHERE fldScheduleMultipleID = " & recordID)
                RunSQL("DELETE FROM tblScheduleMultipleStaff WHERE fldScheduleMultipleID = @p0", New SqlParameter("@p0", recordID))
                appt.ScheduleMultipleID = 0
                appt.EmployeeID = data.Employees(0)
                Save(appt)
                Exit Sub

            End If
        End If

        ' The order matters here. Appointments for each day are created or removed first; then the
        ' staff rows are replaced, and any appointment whose primary is no longer listed is given
        ' data.Employees(0).
        CreateAppointmentsForGroup(data, recordID)
        AssociateEmployeesToGroup(recordID, data.Employees)

    End Sub


    ''' <summary>
    ''' Makes the template's primary employee one of data.Employees before processing: an unset (0)
    ''' or unlisted primary is replaced by the first listed employee. Example: primary 0 with
    ''' Employees [12, 15] becomes 12. data.Employees must hold at least one ID here.
    ''' </summary>
    Public Sub ProcessMultiApptRequest(ByRef data As MultipleApptData)

        If data.template.EmployeeID = 0 OrElse Not data.Employees.Contains(data.template.EmployeeID) Then
            data.template.EmployeeID = data.Employees(0)
        End If

        ProcessMultiApptRequest(data.template, data)

    End Sub

#Region " MultieApptData Structure"
    ''' <summary>
    ''' Writes the group header from data and submits immediately, because fldScheduleMultipleID is
    ''' generated by the database and is only filled in on recs after SubmitChanges. Any other
    ''' changes pending on db are submitted with it.
    ''' </summary>
    Private Function CreateMultiApptRecord(ByRef data As MultipleApptData) As Integer
        Dim recs As New tblScheduleMultiple
        recs.fldContactID = data.ContactID
        recs.fldContactName = data.ContactName
        recs.fldDisplayAs = data.DisplayAs
        recs.fldDurationHr = data.DurationHr
        recs.fldDurationMin = data.DurationMin
        recs.fldEndDate = data.EndDate
        recs.fldNotes = data.Notes
        recs.fldPersonal = data.Personal
        recs.fldPopup = data.PopupOn
        recs.fldPrintClientReminder = data.PrintClientReminder
        recs.fldProjectID = data.ProjectID
        recs.fldReminderOn = data.ReminderOn
        recs.fldReminderUnit = data.ReminderUnit
        recs.fldReminderValue = data.ReminderValue
        recs.fldRemindEveryDay = data.RemindEveryDay
        recs.fldScheduleTypeID = data.ScheduleTypeID
        recs.fldStartDate = data.StartDate
        recs.fldTime = data.ApptTime

        recs.IsAllDay = data.IsAllDay

        db.tblScheduleMultiples.InsertOnSubmit(recs)
        SubmitChanges(db)

        Return recs.fldScheduleMultipleID
    End Function

    ''' <summary>
    ''' Makes the group's appointments match one per calendar day from StartDate to EndDate,
    ''' inclusive, ignoring times. Example: the 3rd to the 5th gives three days. An appointment is
    ''' created for each day that has none, and existing group appointments on days outside the
    ''' range are deleted. If EndDate falls before StartDate, the day list is empty, so nothing is
    ''' created and every existing group appointment is deleted.
    ''' </summary>
    Private Sub CreateAppointmentsForGroup(ByRef data As MultipleApptData, ByVal mID As Integer)

        Dim dateArray As New List(Of Date)
        If data.StartDate.Date = data.EndDate.Date Then
            dateArray.Add(data.StartDate.Date)
        Else

            Dim loopDate As Date = data.StartDate.Date
            Do While loopDate <= data.EndDate.Date
                If loopDate <= data.EndDate.Date Then dateArray.Add(loopDate)
                loopDate = loopDate.AddDays(1)
            Loop

        End If

        ' This is a query, not a list: each Count and the later For Each run it again against the
        ' database, and fldScheduleDate must be non-null for .Value to work.
        Dim childRecords = (From sch In db.tblSchedules Where sch.fldScheduleMultipleID = mID)

        For Each day In dateArray
            If childRecords.Count(Function(s) s.fldScheduleDate.Value.Date = day) = 0 Then

                ' New children come from AddNew, so they are in this list with handlers. Each
                ' takes the group's fields and data.Employees(0) as primary, and they are written
                ' by the Save at the end of this method.
                Dim newChild As Schedule = AddNew()
                newChild.ContactID = data.ContactID
                newChild.ContactName = data.ContactName
                newChild.ScheduleDate = day
                newChild.ScheduleTime = data.ApptTime
                ' The begin is the day plus the hour and minute of ApptTime, so seconds are
                ' dropped, and the end is begin plus the group duration. Example: the 3rd with a
                ' time of 14:30 and 1 hour 15 gives 14:30 to 15:45.
                newChild.BeginTime = day.AddHours(data.ApptTime.Hour).AddMinutes(data.ApptTime.Minute)
                newChild.EndTime = newChild.BeginTime.AddHours(data.DurationHr).AddMinutes(data.DurationMin)
                newChild.DurationHr = data.DurationHr
                newChild.DurationMin = data.DurationMin
                newChild.Notes = data.Notes
                newChild.EmployeeID = data.Employees(0)
                newChild.ReminderOn = data.ReminderOn
                newChild.ReminderTime = data.reminderTime
                newChild.ReminderUnit = data.ReminderUnit
                newChild.ReminderValue = data.ReminderValue
                newChild.EditString = data.DisplayAs
                newChild.Personal = data.Personal
                newChild.PrintClientReminder = data.PrintClientReminder
                newChild.ProjectID = data.ProjectID
                newChild.TypeID = data.ScheduleTypeID
                newChild.ScheduleMultipleID = mID

                If data.IsAllDay Then newChild.IsAllDay = True

            End If
        Next

        ' The rows to delete are collected first and deleted after the loop, so childRecords is
        ' not being read while deletions are submitted.
        Dim toBeRemoved As New List(Of Schedule)
        For Each child In childRecords
            Dim s = New Schedule(child)
            If Not dateArray.Contains(child.fldScheduleDate.Value.Date) Then
                toBeRemoved.Add(s)
            End If
        Next


        For Each schd In toBeRemoved

            Delete(schd)

        Next

        ' Saves every changed item in this manager, including the children created above.
        Save()
    End Sub

    ''' <summary>
    ''' Replaces the group's staff rows with the given employees. It then loads the group's
    ''' appointments into a separate manager and gives employees(0) as primary to any whose primary
    ''' is not listed. An empty list returns at once and leaves the staff rows as they were.
    ''' </summary>
    Private Sub AssociateEmployeesToGroup(mID As Integer, employees As List(Of Integer))
        If employees.Count < 1 Then Exit Sub

        RunSQL("DELETE FROM tblScheduleMultipleStaff WHERE fldScheduleMultipleID = " & mID)
        For Each emp In employees
            RunSQL(String.Format("INSERT INTO tblScheduleMultipleStaff (fldScheduleMultipleID, fldStaffID) VALUES ({0}, {1})", mID, emp))
        Next

        Using SchdMgr As New ScheduleManager(mID, ID_Type.MultipleID)
            For Each itm In SchdMgr
                If Not employees.Contains(itm.EmployeeID) Then
                    itm.EmployeeID = employees(0)
                End If
            Next
            SchdMgr.Save()
        End Using
    End Sub

    ''' <summary>
    ''' Deletes appointment group and any associated appointments and records
    ''' </summary>
    ''' <param name="MultiID">Group ID associated with the record</param>
    Public Sub DeleteMultipleApptGroup(MultiID As Integer)
        ' Removes the group header, its staff rows and all its appointments. Each of these is a
        ' query that runs again on every use: for the IDs passed to RemoveAll, the loop that
        ' clears activity-list events and raises Deleted, the Count checks and the deletes. All
        ' three deletes go out in the single SubmitChanges at the end.
        Dim records = From sch In db.tblScheduleMultiples Where sch.fldScheduleMultipleID = MultiID
        Dim employees = From sch In db.tblScheduleMultipleStaffs Where sch.fldScheduleMultipleID = MultiID
        Dim appts = From a In db.tblSchedules Where a.fldScheduleMultipleID = MultiID

        Dim apptIDs = From a In appts Select a.fldScheduleID
        RemoveAll(Function(schd) apptIDs.Contains(schd.AppointmentID))

        For Each a In appts
            Dim s As New Schedule(a)
            DeleteActivityListEvent(s, False, Nothing)
            RaiseDeleted(s)
        Next

        If employees.Count > 0 Then db.tblScheduleMultipleStaffs.DeleteAllOnSubmit(employees)
        If records.Count > 0 Then db.tblScheduleMultiples.DeleteAllOnSubmit(records)
        If appts.Count > 0 Then db.tblSchedules.DeleteAllOnSubmit(appts)

        SubmitChanges(db)
    End Sub

    ''' <summary>
    ''' Inserts one tblScheduleMultipleStaff row per entry in data.Employees, with no check for rows
    ''' already present, so repeated IDs give repeated rows; it submits at once.
    ''' </summary>
    Private Sub CreateMultipleStaffRecords(ByRef data As MultipleApptData, ByVal multiID As Integer)
        Dim staffRecs As New List(Of tblScheduleMultipleStaff)

        For Each empID In data.Employees
            Dim inst As New tblScheduleMultipleStaff
            inst.fldScheduleMultipleID = multiID
            inst.fldStaffID = empID
            staffRecs.Add(inst)
        Next

        db.tblScheduleMultipleStaffs.InsertAllOnSubmit(staffRecs)
        SubmitChanges(db)
    End Sub
#End Region

    ''' <summary>
    ''' Adds empID as staff on the appointment's group. An ungrouped appointment first gets a
    ''' one-day group built from its own fields and submitted at once for its ID, which is then set
    ''' on s; s itself is not saved here. The staff row is inserted only if no existing row for the
    ''' group already has empID.
    ''' </summary>
    Public Sub AddStaffToAppointment(s As Schedule, empID As Integer)

        Dim multiID As Integer = s.ScheduleMultipleID
        If multiID = 0 Then
            Dim rec As New tblScheduleMultiple
            rec.fldContactID = s.ContactID
            rec.fldContactName = s.ContactName
            rec.fldCreatedBy = GetEmployeeID()
            rec.fldCreationDate = Date.Now
            rec.fldDisplayAs = s.EditString
            rec.fldDurationHr = s.DurationHr
            rec.fldDurationMin = s.DurationMin
            rec.fldEndDate = s.ScheduleDate
            rec.fldNotes = s.Notes
            rec.fldPersonal = s.Personal
            rec.fldPopup = s.Popup
            rec.fldPrintClientReminder = s.PrintClientReminder
            rec.fldProjectID = s.ProjectID
            rec.fldReminderOn = s.ReminderOn
            rec.fldReminderTime = s.ReminderTime
            rec.fldReminderUnit = s.ReminderUnit
            rec.fldReminderValue = s.ReminderValue
            rec.fldRemindEveryDay = True
            rec.fldScheduleTypeID = s.TypeID
            rec.fldStartDate = s.ScheduleDate
            rec.fldTime = s.ScheduleBeginTime

            db.tblScheduleMultiples.InsertOnSubmit(rec)
            SubmitChanges(db)

            multiID = rec.fldScheduleMultipleID
            s.ScheduleMultipleID = multiID

        End If

        Dim exists = ScalarConnection.DTable("SELECT * FROM tblScheduleMultipleStaff WHERE fldScheduleMultipleID = " & multiID)
        For Each row As DataRow In exists.Rows
            If row("fldStaffID") = empID Then Exit Sub
        Next

        Dim sRec As New tblScheduleMultipleStaff
        sRec.fldScheduleMultipleID = multiID
        sRec.fldStaffID = empID
        db.tblScheduleMultipleStaffs.InsertOnSubmit(sRec)
        SubmitChanges(db)

    End Sub


#End Region

    ''' <summary>
    ''' Creates the series header first so that every new appointment can carry its ID, then adds
    ''' one appointment per date in dates through AddNew, copying fields from data and times from
    ''' data.Root. dates is locked while it is read. The root also gets the series ID, and one Save
    ''' at the end writes every changed item in the list.
    ''' </summary>
    Public Sub CreateRepeatingAppointment(ByRef data As RepeatingApptData, ByRef dates As List(Of Date))
        Dim repeatCheck As Integer = CreateRepeatingRecord(data)

        SyncLock dates
            For Each d In dates

                Dim next_appointment As Schedule = AddNew()
                next_appointment.EmployeeID = data.EmployeeID
                next_appointment.ContactID = data.ContactID
                next_appointment.ContactName = data.ContactName
                next_appointment.Location = data.LocationID
                next_appointment.TypeID = data.ScheduleTypeID
                next_appointment.StatusCodeID = data.StatusID
                next_appointment.ProjectID = data.ProjectID

                ' Set Times
                Dim beginTime As DateTime = StealTime(d, data.Root.BeginTime)
                Dim endTime As DateTime = StealTime(d, data.Root.EndTime)
                ' Begin and end come from StealTime applied to each date d and the root's begin
                ' and end, with False as SetBeginEndTime's third argument. Duration hours and
                ' minutes are then copied from the root only where they differ.
                next_appointment.SetBeginEndTime(beginTime, endTime, False)

                If next_appointment.DurationHr <> data.Root.DurationHr Then next_appointment.DurationHr = data.Root.DurationHr
                If next_appointment.DurationMin <> data.Root.DurationMin Then next_appointment.DurationMin = data.Root.DurationMin

                next_appointment.WorkCodeID = data.WorkCodeID
                next_appointment.EditString = data.DisplayAs
                next_appointment.Notes = data.Notes
                next_appointment.ScheduleRepeatID = repeatCheck
                next_appointment.CreatedDate = DateTime.Now
                next_appointment.Priority = data.Priority
                next_appointment.PhoneNumber = data.PhoneNumber

                next_appointment.ReminderOn = data.ReminderOn
                next_appointment.ReminderUnit = data.ReminderUnit
                next_appointment.ReminderValue = data.ReminderValue

                next_appointment.Popup = data.PopupOn
                next_appointment.PopupUnit = data.PopupUnit
                next_appointment.PopupValue = data.PopupValue

                ' IsAllDay is only ever set to True here; a False in data leaves the new
                ' appointment's own value.
                If data.IsAllDay Then next_appointment.IsAllDay = data.IsAllDay

                ' When data.MultiEmployees is given, each appointment in the series gets it as its
                ' associated employees.
                If Not data.MultiEmployees Is Nothing Then
                    next_appointment.AssociatedEmployees = data.MultiEmployees
                End If

            Next
        End SyncLock

        data.Root.ScheduleRepeatID = repeatCheck

        Save()
    End Sub

    ''' <summary>
    ''' Follows the same header pattern as the group record: insert and submit immediately so
    ''' fldScheduleRepeatID is known, with the creation time and current employee stamped on the
    ''' row.
    ''' </summary>
    Private Function CreateRepeatingRecord(ByRef data As RepeatingApptData) As Integer
        Dim recs As New tblScheduleRepeat

        recs.fldCreatedDate = Date.Now
        recs.fldCreatedStaffID = GetEmployeeID()
        recs.fldDisplayAs = data.DisplayAs
        recs.fldLocationID = data.LocationID
        recs.fldScheduleContactID = data.ContactID
        recs.fldScheduleEmployeeID = data.EmployeeID
        recs.fldScheduleProjectID = data.ProjectID
        recs.fldScheduleTypeID = data.ScheduleTypeID
        recs.fldStatusID = data.StatusID
        recs.fldWorkCodeID = data.WorkCodeID
        recs.IsAllDay = data.IsAllDay

        db.tblScheduleRepeats.InsertOnSubmit(recs)
        SubmitChanges(db)

        Return recs.fldScheduleRepeatID
    End Function

    ''' <summary>
    ''' Inserts an empty series header and submits it, so the caller gets back an entity with its
    ''' generated ID to fill in and then write with UpdateRepeatRecord.
    ''' </summary>
    Public Function CreateBlankRepeatingRecord() As tblScheduleRepeat

        Dim recs As New tblScheduleRepeat
        db.tblScheduleRepeats.InsertOnSubmit(recs)
        SubmitChanges(db)

        Return recs

    End Function

    ''' <summary>
    ''' Copies every header field from repeatRecord onto the stored row with the same ID and
    ''' submits. A row with that ID must exist, since FirstOrDefault returns Nothing otherwise and
    ''' the first assignment fails.
    ''' </summary>
    Public Sub UpdateRepeatRecord(repeatRecord As tblScheduleRepeat)
        Dim repeatCheck = (From rpt In db.tblScheduleRepeats Where rpt.fldScheduleRepeatID = repeatRecord.fldScheduleRepeatID).FirstOrDefault

        repeatCheck.fldCreatedDate = repeatRecord.fldCreatedDate
        repeatCheck.fldCreatedStaffID = repeatRecord.fldCreatedStaffID
        repeatCheck.fldDisplayAs = repeatRecord.fldDisplayAs
        repeatCheck.fldLocationID = repeatRecord.fldLocationID
        repeatCheck.fldScheduleContactID = repeatRecord.fldScheduleContactID
        repeatCheck.fldScheduleEmployeeID = repeatRecord.fldScheduleEmployeeID
        repeatCheck.fldScheduleProjectID = repeatRecord.fldScheduleProjectID
        repeatCheck.fldScheduleTypeID = repeatRecord.fldScheduleTypeID
        repeatCheck.fldStatusID = repeatRecord.fldStatusID
        repeatCheck.fldWorkCodeID = repeatRecord.fldWorkCodeID
        repeatCheck.IsAllDay = repeatRecord.IsAllDay

        SubmitChanges(db)

    End Sub

    ''' <summary>
    ''' Pushes the edited appointment's settings to the series header and to every other incomplete
    ''' appointment in its series; completed ones and appt itself are left alone. Returns without
    ''' changes when no header exists for its ScheduleRepeatID.
    ''' </summary>
    Public Sub UpdateRepeatingAppointments(ByRef appt As Schedule)
        Dim repeatID = appt.ScheduleRepeatID

        Dim appointmentsTochange = From x In db.tblSchedules Where x.fldScheduleRepeatID = repeatID
        Dim commonAppointmentData = From x In db.tblScheduleRepeats Where x.fldScheduleRepeatID = repeatID

        If commonAppointmentData.Count = 0 Then
            Exit Sub
        End If

        For Each prf In commonAppointmentData
            prf.fldDisplayAs = appt.EditString
            prf.fldLocationID = appt.Location
            prf.fldScheduleContactID = appt.ContactID
            prf.fldScheduleEmployeeID = appt.EmployeeID
            prf.fldScheduleProjectID = appt.ProjectID
            prf.fldScheduleTypeID = appt.TypeID
            prf.fldStatusID = appt.StatusCodeID
            prf.fldWorkCodeID = appt.WorkCodeID
            prf.IsAllDay = appt.IsAllDay
        Next

        For Each s In appointmentsTochange
            ' Each sibling is a fresh wrapper that is not added to this list. Handlers are
            ' attached for the duration of its Save and removed afterwards.
            Dim itm = New Schedule(s)
            If Not itm.Completed And Not appt.AppointmentID = itm.AppointmentID Then

                AddHandlers(itm)

                ' Set Times
                Dim beginTime As DateTime = StealTime(itm.BeginTime, appt.BeginTime)
                ' The new begin and end come from StealTime applied to the sibling's own begin and
                ' end and appt's begin and end; ScheduleDate then follows the new begin.
                Dim endTime As DateTime = StealTime(itm.EndTime, appt.EndTime)
                itm.SetBeginEndTime(beginTime, endTime, False)

                itm.ScheduleDate = itm.BeginTime

                itm.EditString = appt.EditString
                itm.DurationHr = appt.DurationHr
                itm.DurationMin = appt.DurationMin

                itm.ContactID = appt.ContactID
                itm.EmployeeID = appt.EmployeeID
                itm.EditString = appt.EditString
                itm.Location = appt.Location
                itm.ProjectID = appt.ProjectID
                itm.TypeID = appt.TypeID
                itm.StatusCodeID = appt.StatusCodeID
                itm.WorkCodeID = appt.WorkCodeID
                itm.Priority = appt.Priority

                itm.Popup = appt.Popup
                itm.PopupUnit = appt.PopupUnit
                itm.PopupValue = appt.PopupValue

                itm.ReminderOn = appt.ReminderOn
                itm.ReminderUnit = appt.ReminderUnit
                itm.ReminderValue = appt.ReminderValue

                itm.IsAllDay = appt.IsAllDay

                ' Save(itm) stages, commits and updates reminders for the sibling straight away,
                ' so there is one submit per sibling.
                Save(itm)
                RemoveHandlers(itm)
            End If
        Next

        ' Writes the header changes; when the series has no other incomplete appointments, this is
        ' the only submit.
        SubmitChanges(db)

    End Sub

    ''' <summary>
    ''' Deletes the series header and its incomplete appointments; completed appointments in the
    ''' series are kept with their ScheduleRepeatID. The incomplete ones' tblCurrentEvents rows of
    ''' event type 3 are removed in one batch of DELETE statements before the rows are deleted and
    ''' submitted, and the activity list is refreshed last.
    ''' </summary>
    Public Sub DeleteRepeatingGroup(repeatID As Integer)
        Dim rptGroup = From rpt In db.tblScheduleRepeats Where rpt.fldScheduleRepeatID = repeatID
        Dim rptAppts = From rpt In db.tblSchedules Where rpt.fldScheduleRepeatID = repeatID And
                                                         (rpt.fldScheduleCompleted <> True OrElse rpt.fldScheduleCompleted Is Nothing)

        Dim apptIDs = From a In rptAppts Select a.fldScheduleID
        ' RemoveAll takes the same appointments out of this list by ID.
        Me.RemoveAll(Function(schd) apptIDs.Contains(schd.AppointmentID))

        Dim sqlDeleteActivities As String = ""
        For Each appt In rptAppts
            If sqlDeleteActivities <> "" Then sqlDeleteActivities &= vbCrLf
            sqlDeleteActivities &= String.Format("DELETE FROM tblCurrentEvents WHERE fldEventTypeID = {0} AND fldID = {1};", 3L, appt.fldScheduleID)
        Next
        If sqlDeleteActivities <> "" Then RunSQL(sqlDeleteActivities)

        If rptGroup.Count > 0 Then db.tblScheduleRepeats.DeleteAllOnSubmit(rptGroup)
        If rptAppts.Count > 0 Then db.tblSchedules.DeleteAllOnSubmit(rptAppts)
        SubmitChanges(db)
        RefreshActivityList()
    End Sub

#Region "Sync Events"

    Private Sub AddHandlers()
        For Each schd In Me
            AddHandlers(schd)
        Next
    End Sub

    Private Sub RemoveHandlers()
        For Each schd In Me
            RemoveHandlers(schd)
        Next
    End Sub

    ''' <summary>
    ''' Wires each of the item's six events to this manager through the handler fields; the group
    ''' create and group update requests share MultipleGroupHandler.
    ''' </summary>
    Private Sub AddHandlers(itm As Schedule)
        AddHandler itm.AppointmentCompleted, AppointmentCompletedHandler
        AddHandler itm.CreateRepeatingGroupRequested, CreateRepeatingGroupHandler
        AddHandler itm.CreateMultipleGroupRequested, MultipleGroupHandler
        AddHandler itm.UpdateMultipleGroupRequested, MultipleGroupHandler
        AddHandler itm.UpdateRepeatingGroupRequested, UpdateRepeatingHandler
        AddHandler itm.SomethingImportantChanged, SomethingHandler
    End Sub

    ''' <summary>
    ''' Removes the same six delegates, then also hands the item to
    ''' cEventHelper.RemoveAllEventHandlers.
    ''' </summary>
    Private Sub RemoveHandlers(itm As Schedule)
        RemoveHandler itm.AppointmentCompleted, AppointmentCompletedHandler
        RemoveHandler itm.CreateRepeatingGroupRequested, CreateRepeatingGroupHandler
        RemoveHandler itm.CreateMultipleGroupRequested, MultipleGroupHandler
        RemoveHandler itm.UpdateMultipleGroupRequested, MultipleGroupHandler
        RemoveHandler itm.UpdateRepeatingGroupRequested, UpdateRepeatingHandler
        RemoveHandler itm.SomethingImportantChanged, SomethingHandler

        cEventHelper.RemoveAllEventHandlers(itm)
    End Sub

    ''' <summary>
    ''' Marks that others need notifying and forwards the completion to this manager's
    ''' AppointmentCompleted subscribers, passing the appointment ByRef.
    ''' </summary>
    Friend Sub OnAppointmentCompleted(ByRef appt As Schedule)
        Me.NeedToNotifyOthers = True
        RaiseEvent AppointmentCompleted(appt)
    End Sub

    ''' <summary>
    ''' Queues the appointment once; the next CommitChanges that includes it raises
    ''' CalendarUpdateNotifyRequested for it and takes it off the queue.
    ''' </summary>
    Friend Sub Appointment_SomethingImportantChanged(appt As Schedule)
        Me.NeedToNotifyOthers = True
        SyncLock NotifyList
            If Not NotifyList.Contains(appt) Then
                Me.NotifyList.Add(appt)
            End If
        End SyncLock
    End Sub

#End Region

#Region "Previous Schedule Object"
    ''' <summary>
    ''' True when the list already holds this appointment shown for this employee: the same
    ''' AppointmentID, and either ResourceID equal to employeeID, or ResourceID 0 with EmployeeID
    ''' equal to employeeID. AndAlso binds tighter than OrElse, so the last two tests are grouped.
    ''' Example: an item with ID 42, ResourceID 0 and EmployeeID 5 matches (42, 5) but not (42, 7).
    ''' </summary>
    Private Function AlreadyInList(scheduleID As Integer, employeeID As Integer) As Boolean
        Dim add As Boolean = Me.LongCount(Function(x)
                                              Return x.AppointmentID = scheduleID AndAlso (x.ResourceID = employeeID OrElse x.ResourceID = 0 AndAlso x.EmployeeID = employeeID)
                                          End Function) > 0
        Return add
    End Function

    ''' <summary>
    ''' Returns the held appointment with that ID, or loads it from db and adds it to the list with
    ''' handlers; returns Nothing when no row exists.
    ''' </summary>
    Public Overloads Function [Get](scheduleID As Integer) As Schedule
        Dim items As Schedule = FirstOrDefault(scheduleID)

        If items Is Nothing Then
            Dim element = db.tblSchedules.FirstOrDefault(Function(x) x.fldScheduleID = scheduleID)

            If Not element Is Nothing Then
                items = New Schedule(element)
                Add(items)
            Else
                Return Nothing
            End If
        End If
        Return items
    End Function

    ''' <summary>
    ''' Looks only in the list, never in the database, and returns Nothing when the ID is not held.
    ''' If several copies share the ID, as after the per-employee loads, the first is returned.
    ''' </summary>
    Public Function GetScheduleByID(ScheduleID As Integer) As Schedule
        Dim items = From s In Me Where s.AppointmentID = ScheduleID
        If items.Count > 0 Then Return items(0)
        Return Nothing
    End Function

    ''' <summary>
    ''' Adds every appointment in the inclusive date range that is not held yet. The held IDs are
    ''' taken once before the loop, and rows from one query have distinct IDs, so none is added
    ''' twice.
    ''' </summary>
    Public Sub GetApptsInRange(dtBegin As Date, dtEnd As Date)
        Dim items = From x In db.tblSchedules
                    Where x.fldScheduleDate >= dtBegin And x.fldScheduleDate <= dtEnd
        Dim idList = Me.Select(Function(x) x.AppointmentID).ToList
        For Each itm In items
            If Not idList.Contains(itm.fldScheduleID) Then
                Me.Add(New Schedule(itm))
            End If
        Next
    End Sub

#End Region

    ''' <summary>
    ''' Returns CachedSettings.ScheduleExcludedContactIDs; the empty list made first is replaced.
    ''' </summary>
    Private Function GetExcludedContactList() As List(Of Integer)
        Dim returnList As New List(Of Integer)
        returnList = CachedSettings.ScheduleExcludedContactIDs
        Return returnList
    End Function

#Region "IDisposable Support"
    ''' <summary>
    ''' Detaches handlers from every item, then passes the manager to
    ''' cEventHelper.RemoveAllEventHandlers before the base Dispose.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        RemoveHandlers()
        cEventHelper.RemoveAllEventHandlers(Me)
        MyBase.Dispose()
    End Sub
#End Region

End Class
