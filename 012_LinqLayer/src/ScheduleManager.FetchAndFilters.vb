' Loads schedule rows through a LINQ to SQL data context and wraps each one as a Schedule,
' filtered by employee list, inclusive date window, excluded contacts, excluded status and PD IDs,
' or filter-wizard criteria. Callers set the write-only properties (mode, criteria, exclusion
' lists) before calling a fetch method. Each fetch after the first replaces the context, using
' InitialLoad as a first-call flag, so it re-reads the database instead of reusing cached
' entities. Dispose releases whichever context is current.
Imports System.Data.SqlClient

Partial Public Class ScheduleManager
    Implements IAuditManager(Of Schedule)
    Implements IDisposable

    Private db As LinqDataContext
    ''' <summary>
    ''' True until the first fetch that checks it; later fetches see False and rebuild the context
    ''' before querying.
    ''' </summary>
    Private InitialLoad As Boolean

    Private SS As TSession
    Dim ModifiedByDBUpdate As Boolean = False

    Public Sub New()
        Me.db = New LinqDataContext
        Me.InitialLoad = True
        Me.SS = PortalService.Utilities.Login.Instance.ActiveSession
    End Sub

    ''' <summary>
    ''' Starts empty. The setter stores the caller's list reference rather than copying it.
    ''' </summary>
    Private _ExcludedStatusList As New List(Of Integer)
    Public WriteOnly Property ExcludedStatusList() As List(Of Integer)
        Set(value As List(Of Integer))
            _ExcludedStatusList = value
        End Set
    End Property
    Private _ExcludedPdList As New List(Of Integer)
    Public WriteOnly Property ExcludedPdList() As List(Of Integer)
        Set(value As List(Of Integer))
            _ExcludedPdList = value
        End Set
    End Property
    Private cOwner As String
    Private cUserName As String
    Private cUserID As Integer

    Public Sub SplitOwner()
        ' Split(",")(0) keeps the text before the first comma, or the whole name if there is none.
        cOwner = DOU.WebChecks.SessionVariables.Instance.UserName.Split(",")(0)
        cUserID = DOU.WebChecks.SessionVariables.Instance.StaffID
        cUserName = DOU.WebChecks.SessionVariables.Instance.UserName
        ' Requires a comma in UserName: with none, IndexOf returns -1 and Substring throws. For
        ' "A,B" this gives "A".
        cUserName = cUserName.Substring(0, cUserName.IndexOf(","))
    End Sub
    Public Function Fetch(includeDeleted As Boolean) As List(Of Schedule) Implements IAuditManager(Of Schedule).Fetch
        ' A LINQ to SQL context keeps entities it has already loaded, so repeat calls discard it
        ' to pick up changes made since.
        If Not Me.InitialLoad Then RefreshDataContext()
        Me.InitialLoad = False

        Dim RetList As New List(Of Schedule)

        ' Schedules whose own employee is listed and whose date lies within DateIn to DateOut
        ' inclusive, newest begin time first.
        Dim results = (From x In Me.db.tblSchedules Where EmployeeIDList.Contains(CInt(x.fldScheduleEmployeeID)) And x.fldScheduleDate >= CDate(DateIn) And x.fldScheduleDate <= CDate(DateOut) Order By x.fldScheduleBegin Descending Select New Schedule(x, CInt(x.fldScheduleEmployeeID)))

        ' Pairs each schedule with its multi-staff rows by multiple ID. A pair is kept when either
        ' the schedule's own employee or the linked staff member is listed, with null IDs treated
        ' as 0.
        Dim MultiResults = (From schd In Me.db.tblSchedules
                           Join memp In Me.db.tblScheduleMultipleStaffs.DefaultIfEmpty On schd.fldScheduleMultipleID _
                           Equals memp.fldScheduleMultipleID
                           Where schd.fldScheduleDate >= CDate(DateIn) And schd.fldScheduleDate <= CDate(DateOut) _
                           And (EmployeeIDList.Contains(If(schd.fldScheduleEmployeeID, 0)) Or _
                                    EmployeeIDList.Contains(If(memp.fldStaffID, 0)))
                           Order By schd.fldScheduleBegin Descending Select schd, memp)
        ' Maps an employee ID to the schedule IDs already added for that employee, so a schedule
        ' appears at most once per employee. Example: schedule 10 owned by employee 5 and linked
        ' to staff 5 and 7 yields one entry for 5 and one for 7.
        Dim DistinctScheduleID As New Dictionary(Of Integer, List(Of Integer))
        Dim EidList As List(Of Integer)
        For Each val In results.AsParallel
            If Not DistinctScheduleID.ContainsKey(val.EmployeeID) Then
                DistinctScheduleID.Add(val.EmployeeID, New List(Of Integer))
            End If

            EidList = DistinctScheduleID(val.EmployeeID)
            val.IsInExcludedList = ExcludedContactIDs.Contains(val.ContactID)

            val.MonthView = CurrentMonthView

            RetList.Add(val)

            EidList.Add(val.ScheduleID)
        Next
        ' Each joined pair can add up to two entries, one for the schedule's own employee and one
        ' for the linked staff member, each skipped if already recorded.
        For Each val In MultiResults.AsParallel
            If EmployeeIDList.Contains(If(val.schd.fldScheduleEmployeeID, 0)) Then
                If Not DistinctScheduleID.ContainsKey(If(val.schd.fldScheduleEmployeeID, 0)) Then
                    DistinctScheduleID.Add(If(val.schd.fldScheduleEmployeeID, 0), New List(Of Integer))
                End If
                EidList = DistinctScheduleID(If(val.schd.fldScheduleEmployeeID, 0))
                If Not EidList.Contains(val.schd.fldScheduleID) Then
                    Dim schd As New Schedule(val.schd, val.schd.fldScheduleEmployeeID)
                    schd.IsInExcludedList = ExcludedContactIDs.Contains(schd.ContactID)

                    schd.MonthView = CurrentMonthView
                    RetList.Add(schd)

                    EidList.Add(schd.ScheduleID)
                End If
            End If
            If EmployeeIDList.Contains(If(val.memp.fldStaffID, 0)) Then
                If Not DistinctScheduleID.ContainsKey(If(val.memp.fldStaffID, 0)) Then
                    DistinctScheduleID.Add(If(val.memp.fldStaffID, 0), New List(Of Integer))
                End If
                EidList = DistinctScheduleID(If(val.memp.fldStaffID, 0))
                If Not EidList.Contains(val.schd.fldScheduleID) Then
                    ' The linked staff ID becomes the entry's employee, so the same schedule row
                    ' is shown under that staff member.
                    Dim schd As New Schedule(val.schd, If(val.memp.fldStaffID, 0))
                    schd.IsInExcludedList = ExcludedContactIDs.Contains(schd.ContactID)

                    schd.MonthView = CurrentMonthView
                    RetList.Add(schd)
                    EidList.Add(schd.ScheduleID)
                End If
            End If
        Next
        Return RetList
    End Function


    ''' <summary>
    ''' No date or employee limit; only schedules with excluded contact IDs are dropped.
    ''' </summary>
    Public Function Fetch() As List(Of Schedule)
        If Not Me.InitialLoad Then RefreshDataContext()
        Me.InitialLoad = False

        Return (From x In Me.db.tblSchedules Where Not ExcludedContactIDs.Contains(CInt(x.fldScheduleContactID)) Select New Schedule(x)).ToList.AsParallel.ToList()
    End Function

    Private _filterobj As BaseFilterProperty
    Private _filterCriteria As List(Of BaseFilterProperty)
    Public WriteOnly Property FilterCriteria() As List(Of BaseFilterProperty)
        Set(value As List(Of BaseFilterProperty))
            _filterCriteria = value
        End Set
    End Property
    Private _SchedMode As String
    Public WriteOnly Property SchedMode() As String
        Set(value As String)
            _SchedMode = value
        End Set
    End Property

    Private _HideReminders As Boolean
    Public WriteOnly Property HideReminders() As Boolean
        Set(value As Boolean)
            _HideReminders = value
        End Set
    End Property

    ''' <summary>
    ''' Every branch builds the same ordered projection, so the rows returned depend only on how
    ''' FilSchedule narrows the query for the current mode.
    ''' </summary>
    Public Function FetchByDateInOutByMonthView() As List(Of Schedule)
        If Not Me.InitialLoad Then RefreshDataContext()
        Me.InitialLoad = False

        Dim RetList As New List(Of Schedule)

        Dim results As IQueryable(Of Schedule)
        Dim q = FilSchedule(Me.db)
        If Me._filterCriteria IsNot Nothing AndAlso Me._filterCriteria.Count > 0 Then
            results = (From x In q Order By x.fldScheduleBegin Descending Select New Schedule(x))

        ElseIf _SchedMode = "supervisor" Or _SchedMode = "employee" Then
            results = (From x In q Order By x.fldScheduleBegin Descending Select New Schedule(x))

        Else
            results = (From x In q Order By x.fldScheduleBegin Descending Select New Schedule(x))

        End If
        For Each res In results.AsParallel
            res.IsInExcludedList = ExcludedContactIDs.Contains(res.ContactID)
            RetList.Add(res)
        Next
        Return RetList
    End Function

#Region "filtersFor schedule"
    Private FSchd As List(Of Schedule)
    ''' <summary>
    ''' Methods here declare local RetList and results variables, which hide these fields within
    ''' their bodies.
    ''' </summary>
    Private RetList As List(Of Schedule)
    Private results As List(Of Schedule)
    ''' <summary>
    ''' Chooses the base query by mode. In "employee" mode it keeps schedules in the date window
    ''' whose employee is not listed. "supervisor" mode drops excluded contacts and keeps one
    ''' schedule type. Any other mode, including an unset one, drops only excluded contacts, with no
    ''' date limit.
    ''' </summary>
    Private Function FilSchedule(dbLink As LinqDataContext) As IQueryable(Of tblSchedule)

        Dim q As IQueryable(Of tblSchedule) = Nothing

        If _SchedMode = "employee" Then  'for employee
            q = (From x In dbLink.tblSchedules Where Not EmployeeIDList.Contains(CInt(x.fldScheduleEmployeeID)) And x.fldScheduleDate >= CDate(DateIn) And x.fldScheduleDate <= CDate(DateOut) Select x)

        ElseIf _SchedMode = "supervisor" Then
            ' scheduletype address
            q = (From x In dbLink.tblSchedules Where Not ExcludedContactIDs.Contains(CInt(x.fldScheduleContactID)) And x.fldScheduleTypeID = 671 Select x)
        Else 'for admin
            q = (From x In dbLink.tblSchedules Where Not ExcludedContactIDs.Contains(CInt(x.fldScheduleContactID)) Select x)

        End If
        Return q
    End Function
    ''' <summary>
    ''' Delegates to Fetch(True), so it returns that method's merged single and multi-staff result.
    ''' </summary>
    Public Function DelFetchByDateInOutByMonthView() As List(Of Schedule)
        Return Fetch(True)
    End Function

    ''' <summary>
    ''' Returns schedules in the date window whose employee is not in EmployeeIDList and whose
    ''' status and PD IDs are not excluded. Each one is flagged against the excluded contacts and
    ''' stamped with the current month view.
    ''' </summary>
    Public Function HandleExcludedFetch() As List(Of Schedule)
        If Not Me.InitialLoad Then RefreshDataContext()
        Me.InitialLoad = False

        Dim RetList As New List(Of Schedule)
        ' The group join keeps one row per schedule, however many staff rows are linked.
        ' Empty status or PD exclusion lists filter nothing.
        Dim res As IQueryable(Of Schedule) = (From x In db.tblSchedules Group Join memp In db.tblScheduleMultipleStaffs On x.fldScheduleMultipleID Equals memp.fldScheduleMultipleID Into sList = Group Where Not EmployeeIDList.Contains(CInt(x.fldScheduleEmployeeID)) And x.fldScheduleDate >= CDate(DateIn) And x.fldScheduleDate <= CDate(DateOut) And Not (_ExcludedStatusList.Contains(x.fldScheduleStatusID)) And Not (_ExcludedPdList.Contains(x.fldSchedulePDID)) Order By x.fldScheduleBegin Descending Select New Schedule(x))
        For Each val In res
            val.IsInExcludedList = ExcludedContactIDs.Contains(val.ContactID)
            val.MonthView = CurrentMonthView
            RetList.Add(val)
        Next
        Return RetList

    End Function

#End Region

#Region "Filter For Filter Wizard"
    Dim msg2 As String = ""
    ''' <summary>
    ''' Starts from every schedule and passes the query, criteria and rule to DBFilter before
    ''' ordering and projecting. Unlike the other fetches, it does not refresh the context first.
    ''' </summary>
    Public Function FilterFetch(filterCriteria As List(Of BaseFilterProperty), rule As String) As List(Of Schedule)

        Dim query As IQueryable(Of Schedule)
        Dim q As IQueryable(Of tblSchedule) = Nothing
        q = (From x In Me.db.tblSchedules)
        Me.DBFilter("Schedule", "tblSchedules", filterCriteria, rule, q)
        query = (From x In q Order By x.fldScheduleBegin Descending Select New Schedule(x, CInt(x.fldScheduleEmployeeID)))
        Dim RetList As New List(Of Schedule)
        Dim results As List(Of Schedule) = query.AsParallel.ToList
        For Each val In results
            ' Rows from excluded contacts are kept but flagged, leaving callers to decide how to
            ' show them.
            val.IsInExcludedList = ExcludedContactIDs.Contains(val.ContactID)
            val.MonthView = CurrentMonthView
            RetList.Add(val)
        Next
        Return RetList
    End Function


#End Region

    ''' <summary>
    ''' Disposes the old context before creating the new one, so only one is held open at a time.
    ''' </summary>
    Public Sub RefreshDataContext()
        If Me.db IsNot Nothing Then Me.db.Dispose()
        Me.db = New LinqDataContext
    End Sub

#Region "IDisposable Support"
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' The flag makes repeat Dispose calls do nothing. It is set even when disposing is False,
        ' in which case the context is left alone.
        If Not Me.disposedValue Then
            If disposing Then
                If Not Me.db Is Nothing Then
                    Me.db.Dispose()
                End If
            End If
        End If
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "
    ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        ' Cleanup has already run, so the runtime is told not to call a finalizer for this object.
        GC.SuppressFinalize(Me)
    End Sub
#End Region
#End Region

End Class
