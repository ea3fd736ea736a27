' Keeps activity-list entries in step with projects, project assignments, schedules and document
' reviews, and removes entries for calls, notes, to-dos, documents, schedules, projects,
' assignments and reviews. Each entry is found through GetEventID, which takes a source record ID
' and a numeric event type and returns zero when no entry exists. Every method either uses the
' ActivityManager it is given or builds its own and disposes it at the end. Lookups, saves and
' deletes run under one shared lock, while RefreshActivityList runs outside it. Passing
' PostponeRefresh True with a shared manager lets a caller handle many records and refresh the
' list once afterwards.
Imports otp.schd
Imports RestSharp.Extensions
Imports System.ComponentModel
Imports System.Runtime
Imports System.Runtime.CompilerServices
Imports System.Security.Cryptography
Imports System.Web
Imports System.Windows

Partial Public Module Utility

#Region "Constants"
    ''' <summary>
    ''' Event type code that GetEventID uses for entries belonging to documents.
    ''' </summary>
    Public Const LLP As Integer = 13
    ''' <summary>
    ''' Event type code for a project's "Unprocessed" entry, which the second Project overload
    ''' creates, updates and deletes.
    ''' </summary>
    Public Const EXEMPT_ORG As Integer = 15

#End Region

#Region "Project"

    ''' <summary>
    ''' Shared by every create and delete here, so that a GetEventID lookup and the matching add,
    ''' save or delete cannot interleave with another caller's, which could leave two entries for
    ''' one record.
    ''' </summary>
    Private _activityCreateLock As New Object

    ''' <summary>
    ''' Creates or updates the type-4 entry for a project. If GetEventID finds an ID but the
    ''' activity cannot be loaded, a new one is added instead.
    ''' </summary>
    Public Sub CreateActivityListEvent(ByVal p As Project, Optional ByVal PostponeRefresh As Boolean = False, Optional ByVal am As ActivityManager = Nothing)
        Dim disposeAM As Boolean = False
        If am Is Nothing Then
            ' A manager built here is disposed at the end; one passed in by the caller stays open
            ' so it can be reused.
            am = New ActivityManager(Load_Type.LoadNone)
            disposeAM = True
        End If
        Dim a As Activity
        SyncLock _activityCreateLock
            Dim itemExists As Boolean = False
            Dim eid As Integer = GetEventID(p.ProjectID, 4)
            If eid <> 0 Then
                itemExists = True
                a = am.GetActivity(eid)
                If a Is Nothing Then
                    a = am.AddNew
                End If
            Else
                a = am.AddNew()
            End If
            a.EmployeeID = p.EmployeeID
            a.EventTypeID = 4

            ' Picks the date of the latest extension in force: no first extension uses DueDate, a
            ' first extension without a second uses FirstExtentionDueDate, and both use
            ' SecondExtentionDueDate. A missing date in the chosen branch falls back to the
            ' current time.
            If Not p.Project1stExtention Then
                If p.DueDate.HasValue Then
                    a.EventDate = p.DueDate.Value
                Else
                    a.EventDate = DateTime.Now
                End If
            Else
                If Not p.Project2ndExtention Then
                    If p.FirstExtentionDueDate.HasValue Then
                        a.EventDate = p.FirstExtentionDueDate.Value
                    Else
                        a.EventDate = DateTime.Now
                    End If
                Else
                    If p.SecondExtentionDueDate.HasValue Then
                        a.EventDate = p.SecondExtentionDueDate.Value
                    Else
                        a.EventDate = DateTime.Now
                    End If
                End If
            End If
            ' Drops any time part of EventDate and pins the event to 17:00 on that day.
            a.EventTime = New DateTime(a.EventDate.Year, a.EventDate.Month, a.EventDate.Day, 17, 0, 0)
            a.CompanyName = GetCompanyName(p.ContactID)
            a.ContactID = p.ContactID
            a.Description = p.Description
            ' A status ID above 1 adds " - " followed by the status rep's initials and the trimmed
            ' assignment description to the project description.
            If p.CurrentStatusID > 1 Then
                a.Description &= String.Format(" - {0} {1}", GetStaffInitials(p.CurrentStatusRepID), GetAssignmentDesc(p.CurrentStatusID).Trim)
            End If
            a.CompletedFromActivityList = False
            a.Deleted = False
            a.EventFrom = p.ContactName
            a.ID = p.ProjectID
            a.Notes = p.Notes
            ' nz falls back to priority 3 when the project has none.
            a.Priority = nz(p.Priority, 3)
            ' Remaining budget: 10 budgeted and 4 actual hours gives 6; overruns give a negative
            ' number.
            a.BudgetHours = p.BudgetHours - p.ActualHours
            ' Only new entries get their unread and dismissed flags reset, so an updated entry
            ' keeps whatever the user set. Done is then taken from p.Completed in either case.
            If Not itemExists Then
                a.Unread = True
                a.Dismissed = False
                a.Done = False
            End If
            If p.Completed Then
                a.Done = True
            Else
                a.Done = False
            End If
            If p.ReminderOn Then
                a.ActivityListOn = True
                a.ActivityListUnit = 3
                a.ActivityListValue = p.ReminderValue
                ' The list date is offset from EventDate using unit 3 and the project's
                ' ReminderValue, then cut to a whole day.
                a.ActivityListDate = GetReminderDate(a.EventDate, 3, p.ReminderValue).Date
            Else
                ' Assigning 0 to this Boolean sets it to False.
                a.ActivityListOn = 0
            End If
            If p.Popup Then
                a.PopupOn = True
                ' Unlike ActivityListDate, the popup reminder is not cut to a whole day.
                a.ReminderDate = GetReminderDate(a.EventDate, 3, p.PopupValue)
            Else
                a.PopupOn = False
            End If
            am.Save(a)
        End SyncLock
        ' Disposal happens after the lock is released, and the refresh runs after that.
        If disposeAM Then
            am.Dispose()
        End If
        If Not PostponeRefresh Then
            RefreshActivityList()
        End If
    End Sub

#End Region

#Region "Project"

    ''' <summary>
    ''' Keeps the EXEMPT_ORG "Unprocessed" entry for a project. Once the project has a fully
    ''' filled-in status, the entry is deleted instead of saved.
    ''' </summary>
    Public Sub CreateActivityListEvent(ByVal p As Project, ByVal eventType As Integer, Optional ByVal PostponeRefresh As Boolean = False, Optional ByVal am As ActivityManager = Nothing)
        Dim disposeAM As Boolean = False
        If am Is Nothing Then
            am = New ActivityManager(p.EmployeeID, True)
            disposeAM = True
        End If
        Dim a As Activity
        Dim id As Integer = p.ProjectID
        ' Counts statuses linked to this project that have an employee, a description and a begin
        ' date later than 1/1/1900. The isnull defaults make a null column fail its test, so only
        ' complete statuses are counted.
        If DCount("fldStatusID", "tblProjectStatus s inner join tblProjectStatusRelation r on r.fldProjectStatusID = s.fldStatusID", "r.fldProjectID = @p0 and (isnull(fldstatusemployeeid, 0) > 0 and isnull(fldStatusDescriptionID, 0) > 0 and isnull(fldstatusbegindate, '1/1/1900') > '1/1/1900')", New SqlClient.SqlParameter("@p0", id)) > 0 Then
            Dim eventID As Integer = GetEventID(id, EXEMPT_ORG)
            If eventID > 0 Then
                a = am.GetActivity(eventID)
                If a IsNot Nothing Then am.Delete(a)
            End If
            ' This early exit disposes only a manager built here and never refreshes the list,
            ' whatever PostponeRefresh says.
            If disposeAM Then am.Dispose()
            Exit Sub
        End If
        SyncLock _activityCreateLock
            Dim itemExists As Boolean = False
            Dim eid As Integer = GetEventID(p.ProjectID, EXEMPT_ORG)
            If eid <> 0 Then
                itemExists = True
                a = am.GetActivity(eid)
                If a Is Nothing Then
                    a = am.AddNew
                End If
            Else
                a = am.AddNew()
            End If
            a.EmployeeID = p.EmployeeID
            a.EventTypeID = EXEMPT_ORG

            If Not p.Project1stExtention Then
                If p.DueDate.HasValue Then
                    a.EventDate = p.DueDate.Value
                Else
                    a.EventDate = DateTime.Now
                End If
            Else
                If Not p.Project2ndExtention Then
                    If p.FirstExtentionDueDate.HasValue Then
                        a.EventDate = p.FirstExtentionDueDate.Value
                    Else
                        a.EventDate = DateTime.Now
                    End If
                Else
                    If p.SecondExtentionDueDate.HasValue Then
                        a.EventDate = p.SecondExtentionDueDate.Value
                    Else
                        a.EventDate = DateTime.Now
                    End If
                End If
            End If
            a.EventTime = New DateTime(a.EventDate.Year, a.EventDate.Month, a.EventDate.Day, 17, 0, 0)
            a.CompanyName = GetCompanyName(p.ContactID)
            a.ContactID = p.ContactID
            ' Gets a fixed " - Unprocessed" suffix in place of the status details the type-4 entry
            ' uses.
            a.Description = p.Description & " - Unprocessed"
            a.CompletedFromActivityList = False
            a.Deleted = False
            a.EventFrom = p.ContactName
            a.ID = p.ProjectID
            a.Notes = p.Notes
            a.Priority = nz(p.Priority, 3)
            a.BudgetHours = p.BudgetHours - p.ActualHours
            If Not itemExists Then
                a.Unread = True
                a.Dismissed = False
                a.Done = False
            End If
            ' Done is only ever set to True here, so an existing entry that is already done stays
            ' done even when the project is no longer completed.
            If p.Completed Then
                a.Done = True
            End If
            ' The list reminder follows the project's Unprocessed task-list settings. The popup is
            ' switched on by UnprocessedOn but is offset by PopupValue.
            If p.UnprocessedTaskListOn Then
                a.ActivityListOn = True
                a.ActivityListUnit = 3
                a.ActivityListValue = p.UnprocessedTaskListValue
                a.ActivityListDate = GetReminderDate(a.EventDate, 3, p.UnprocessedTaskListValue).Date
            Else
                a.ActivityListOn = 0
            End If
            If p.UnprocessedOn Then
                a.PopupOn = True
                a.ReminderDate = GetReminderDate(a.EventDate, 3, p.PopupValue)
            Else
                a.PopupOn = False
            End If
            am.Save(a)
        End SyncLock
        If disposeAM Then
            am.Dispose()
        End If
        If Not PostponeRefresh Then
            RefreshActivityList()
        End If
    End Sub

    ''' <summary>
    ''' Creates or updates the type-5 entry for an assignment, keyed by StatusID. An assignment
    ''' without a begin date has its entry deleted instead.
    ''' </summary>
    Public Sub CreateActivityListEvent(ByVal a As ProjectAssignment, Optional ByVal PostponeRefresh As Boolean = False, Optional ByVal am As ActivityManager = Nothing, Optional ByVal descRefreshRequired As Boolean = False)
        If Not a.BeginDate.HasValue Then
            DeleteActivityListEvent(a, PostponeRefresh, am)
            Exit Sub
        End If
        Dim disposeAM As Boolean = False
        If am Is Nothing Then
            am = New ActivityManager(-1)
            disposeAM = True
        End If
        Dim ProjAssignmentActivityID As Byte = 0
        ' IIf evaluates both branches, so GetProjectDisplayAs and the DLookup both run every time.
        ' descRefreshRequired only decides which result is used, and the DLookup result becomes ""
        ' when null.
        Dim desc As Object = IIf(Not descRefreshRequired, DataStoreRepository.GetProjectDisplayAs(a.ProjectID), nz(DLookup("ProjectDesc", "tblProjectDescriptions", "fldProjectID = " & a.ProjectID), ""))

        ' An empty description falls back to the first project that ProjectManager loads. If it
        ' loads none, the entry is deleted and a manager built here is disposed.
        If String.IsNullOrEmpty(desc) Then
            Using pm As New ProjectManager(a.ProjectID, ProjAssignmentActivityID)
                If pm.Count = 0 Then
                    'RQF0267508 - In some cases the proj description is null or an empty string as initialized above, earlier it was throwing index out of bound exception.
                    DeleteActivityListEvent(a, PostponeRefresh, am)
                    If disposeAM Then am.Dispose()
                    Exit Sub
                End If

                desc = pm.First.ProjectDescription
            End Using
        End If

        Dim activity As Activity
        SyncLock _activityCreateLock
            Dim itemExists As Boolean = False
            Dim eventID As Integer = GetEventID(a.StatusID, 5)
            If eventID <> 0 Then
                itemExists = True
                activity = am.GetActivity(eventID)
                If activity Is Nothing Then
                    activity = am.AddNew
                End If
            Else
                activity = am.AddNew()
            End If
            activity.EmployeeID = a.EmployeeID
            activity.EventTypeID = 5
            ' Uses the end date when it is set and is not NullDate, otherwise the begin date; the
            ' time part is dropped in both cases.
            If Not a.EndDate.HasValue OrElse a.EndDate = NullDate Then
                activity.EventDate = a.BeginDate.Value.Date
            Else
                activity.EventDate = a.EndDate.Value.Date
            End If
            ' Assignment entries are pinned to 01:00 on the event day.
            activity.EventTime = New DateTime(activity.EventDate.Year, activity.EventDate.Month, activity.EventDate.Day, 1, 0, 0)
            ' Contact ID and EventFrom come from the project row and default to 0 and "" when it
            ' has none.
            activity.ContactID = nz(DLookup("fldProjectContactID", "tblProject", "fldProjectID = " & a.ProjectID), 0)
            activity.CompanyName = GetCompanyName(activity.ContactID)
            activity.Description = desc & " - " & a.Description
            activity.CompletedFromActivityList = False
            activity.Deleted = False
            activity.EventFrom = nz(DLookup("fldProjectContact", "tblProject", "fldProjectID = " & a.ProjectID), "")
            activity.ID = a.StatusID
            activity.Notes = a.Note
            activity.Priority = a.Priority
            ' Time estimate minus the hours already logged for this status, employee and project;
            ' an estimate of 8 with 3 hours logged leaves 5.
            activity.BudgetHours = a.TimeEstimate - GetAssignmentActualHours(a.StatusID, a.EmployeeID, a.ProjectID)
            If Not itemExists Then
                activity.Unread = True
                activity.Dismissed = False
                activity.Done = False
            Else
                ' A dismissal survives only if the entry was not done before or the assignment is
                ' now complete. So an entry that was done and dismissed, and whose assignment was
                ' then reopened, shows up again.
                activity.Dismissed = (Not activity.Done OrElse a.Completed) AndAlso activity.Dismissed
                activity.Done = a.Completed
            End If
            If a.Completed Then
                activity.Done = True
            End If
            If a.ReminderOn Then
                activity.ActivityListOn = True
                activity.ActivityListUnit = a.ReminderUnit
                activity.ActivityListValue = a.ReminderValue
                ' The list date is the begin date itself. ReminderUnit and ReminderValue are
                ' stored on the entry but do not shift the date here.
                activity.ActivityListDate = New Date(a.BeginDate.Value.Year, a.BeginDate.Value.Month, a.BeginDate.Value.Day)
            Else
                activity.ActivityListOn = 0
            End If
            ' Comparing a Nothing EndDate yields Nothing, and the next line turns that into False.
            ' The popup is therefore on only when EndDate has a value other than NullDate and
            ' a.Popup is set.
            Dim PopupOn As Boolean? = (a.EndDate <> NullDate)
            PopupOn = If(a.EndDate IsNot Nothing, PopupOn, False)
            PopupOn = If(a.Popup, PopupOn, False)
            If PopupOn Then
                activity.PopupOn = True
                activity.PopupValue = a.PopupReminderValue
                ' The reminder is offset from midnight of the end date using unit 3 and the
                ' assignment's popup value.
                activity.ReminderDate = GetReminderDate(New DateTime(a.EndDate.Value.Year, a.EndDate.Value.Month, a.EndDate.Value.Day), 3, a.PopupReminderValue)
            Else
                activity.PopupOn = False
            End If

            am.Save(activity)
        End SyncLock
        If disposeAM Then
            am.Dispose()
        End If
        If Not PostponeRefresh Then
            RefreshActivityList()
        End If
    End Sub

    Public Sub CreateActivityListEvent(ByVal b As BudgetInfo, Optional ByVal PostponeRefresh As Boolean = False)
    End Sub

    ''' <summary>
    ''' Applies the per-employee overload to the schedule's owner and to each associated employee,
    ''' all sharing one manager.
    ''' </summary>
    Public Sub CreateActivityListEvent(ByVal s As Schedule, Optional ByVal PostponeRefresh As Boolean = False, Optional ByVal am As ActivityManager = Nothing)
        Dim disposeAM As Boolean = False
        If am Is Nothing Then
            am = New ActivityManager(-1)
            disposeAM = True
        End If
        Dim CF As New EachSub(Of Integer)(Sub(empID) CreateActivityListEvent(s, empID, am))
        ' The owner is handled separately only when absent from AssociatedEmployees, so the loop
        ' below does not process the owner a second time.
        If Not s.AssociatedEmployees.Contains(s.EmployeeID) Then CF(s.EmployeeID)

        For Each associatedEmployee As Integer In s.AssociatedEmployees
            CF(associatedEmployee)
        Next
        If disposeAM Then
            am.Dispose()
        End If
        If Not PostponeRefresh Then
            RefreshActivityList()
        End If
    End Sub

    ''' <summary>
    ''' Creates or updates the type-17 entry for a document review. ReviewDate must have a value,
    ''' because .Value on an empty Nullable throws.
    ''' </summary>
    Public Sub CreateActivityListEvent(ByVal dr As DocumentReview, Optional ByVal PostponeRefresh As Boolean = False, Optional ByVal am As ActivityManager = Nothing)
        Dim disposeAM As Boolean = False
        If am Is Nothing Then
            am = New ActivityManager(-1)
            disposeAM = True
        End If
        Dim a As Activity
        SyncLock _activityCreateLock
            Dim itemExists As Boolean = False
            Dim eid As Integer = GetEventID(dr.DocumentReviewID, 17)
            If eid <> 0 Then
                itemExists = True
                a = am.GetActivity(eid)
                If a Is Nothing Then
                    a = am.AddNew
                End If
            Else
                a = am.AddNew()
            End If
            a.EmployeeID = dr.EmployeeID
            a.EventTypeID = 17
            a.EventDate = dr.ReviewDate.Value
            ' Review entries are pinned to 08:00 on the review day.
            a.EventTime = New DateTime(dr.ReviewDate.Value.Year, dr.ReviewDate.Value.Month, dr.ReviewDate.Value.Day, 8, 0, 0)
            ' The same document contact ID is looked up three times, for the company name, the
            ' contact and EventFrom.
            a.CompanyName = GetCompanyName(GetDocumentReviewContactID(dr.DocumentID))
            a.ContactID = GetDocumentReviewContactID(dr.DocumentID)
            a.Description = dr.Subject
            a.CompletedFromActivityList = False
            a.Deleted = False
            a.EventFrom = GetCompanyContactName(GetDocumentReviewContactID(dr.DocumentID))
            a.ID = dr.DocumentReviewID
            a.Notes = dr.Notes
            a.Priority = dr.Priority
            a.BudgetHours = dr.BudgetHours - dr.ActualHours
            If Not itemExists Then
                a.Unread = True
                a.Dismissed = False
                a.Done = False
            End If
            ' A completed review is saved as both done and deleted rather than removed. An
            ' incomplete one leaves the Done flag of an existing entry as it was.
            If dr.Completed Then
                a.Done = True
                a.Deleted = True
            End If
            If dr.ActivityListOn Then
                a.ActivityListOn = True
                ' Unlike the project overloads, the offset uses the review's own unit and value,
                ' and the result is not cut to a whole day.
                a.ActivityListDate = GetReminderDate(dr.ReviewDate.Value, dr.ActivityListUnit, dr.ActivityListValue)
                a.ActivityListUnit = dr.ActivityListUnit
                a.ActivityListValue = dr.ActivityListValue
            Else
                a.ActivityListOn = 0
            End If
            ' Only the popup unit and value are stored; no ReminderDate is computed here.
            If dr.PopupOn Then
                a.PopupOn = True
                a.PopupUnit = dr.PopupUnit
                a.PopupValue = dr.PopupValue
            Else
                a.PopupOn = False
            End If
            am.Save(a)
        End SyncLock
        If disposeAM Then
            am.Dispose()
        End If
        If Not PostponeRefresh Then
            RefreshActivityList()
        End If
    End Sub

#End Region

#Region "Calls"


    ''' <summary>
    ''' Removes the type-1 entry for a call, found by its AppointmentID, using a manager built for
    ''' CallFor. A refresh is requested whenever an ID is found, even if the activity cannot be
    ''' loaded.
    ''' </summary>
    Public Sub DeleteActivityListEvent(ByVal c As Calls, Optional ByVal PostponeRefresh As Boolean = False, Optional ByVal am As ActivityManager = Nothing)
        Dim disposeAM As Boolean = False
        If am Is Nothing Then
            am = New ActivityManager(c.CallFor, True)
            disposeAM = True
        End If
        Dim refreshList As Boolean = False
        SyncLock _activityCreateLock
            Dim eventID As Integer = GetEventID(c.AppointmentID, 1)
            If eventID <> 0 Then
                Dim a As Activity = am.GetActivity(eventID)
                If a IsNot Nothing Then
                    am.Delete(a)
                End If
                refreshList = True
            End If
        End SyncLock
        If refreshList AndAlso Not PostponeRefresh Then
            RefreshActivityList()
        End If
        If disposeAM Then
            am.Dispose()
        End If
    End Sub

#End Region

#Region "Notes"

    ''' <summary>
    ''' Removes the type-18 entry for a project note, using a manager built for the note's
    ''' ActivityListEmployeeID.
    ''' </summary>
    Public Sub DeleteActivityListEvent(ByVal pn As ProjectNotes, Optional ByVal PostponeRefresh As Boolean = False, Optional ByVal am As ActivityManager = Nothing)
        Dim disposeAM As Boolean = False
        If am Is Nothing Then
            am = New ActivityManager(pn.ActivityListEmployeeID, True)
            disposeAM = True
        End If
        Dim refreshList As Boolean = False
        SyncLock _activityCreateLock
            Dim eventID As Integer = GetEventID(pn.ProjectNoteID, 18)
            If eventID <> 0 Then
                Dim a As Activity = am.GetActivity(eventID)
                If a IsNot Nothing Then
                    am.Delete(a)
                End If
                refreshList = True
            End If
        End SyncLock
        If refreshList AndAlso Not PostponeRefresh Then RefreshActivityList()
        If disposeAM Then
            am.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Removes the type-7 entry for a note, found by its AppointmentID.
    ''' </summary>
    Public Sub DeleteActivityListEvent(ByVal n As Note, Optional ByVal PostponeRefresh As Boolean = False, Optional ByVal am As ActivityManager = Nothing)
        Dim disposeAM As Boolean = False
        If am Is Nothing Then
            am = New ActivityManager(n.ActivityListEmployeeID, True)
            disposeAM = True
        End If
        Dim refreshList As Boolean = False
        SyncLock _activityCreateLock
            Dim eventID As Integer = GetEventID(n.AppointmentID, 7)
            If eventID <> 0 Then
                Dim a As Activity = am.GetActivity(eventID)
                If a IsNot Nothing Then
                    am.Delete(a)
                End If
                refreshList = True
            End If
        End SyncLock
        If refreshList AndAlso Not PostponeRefresh Then RefreshActivityList()
        If disposeAM Then
            am.Dispose()
        End If
    End Sub

#End Region

#Region "ToDos"

    ''' <summary>
    ''' Removes the type-2 entry for a to-do, found by its AppointmentID.
    ''' </summary>
    Public Sub DeleteActivityListEvent(ByVal td As ToDo, Optional ByVal PostponeRefresh As Boolean = False, Optional ByVal am As ActivityManager = Nothing)
        Dim disposeAM As Boolean = False
        If am Is Nothing Then
            am = New ActivityManager(td.EmployeeID, True)
            disposeAM = True
        End If
        Dim refreshList As Boolean = False
        SyncLock _activityCreateLock
            Dim eventID As Integer = GetEventID(td.AppointmentID, 2)
            If eventID <> 0 Then
                Dim a As Activity = am.GetActivity(eventID)
                If a IsNot Nothing Then
                    am.Delete(a)
                End If
                refreshList = True
            End If
        End SyncLock
        If refreshList AndAlso Not PostponeRefresh Then RefreshActivityList()
        If disposeAM Then
            am.Dispose()
        End If
    End Sub

#End Region

#Region "Documents"

    ''' <summary>
    ''' Removes the LLP entry for a document, found by its DocumentID.
    ''' </summary>
    Public Sub DeleteActivityListEvent(ByVal d As Document, Optional ByVal PostponeRefresh As Boolean = False, Optional ByVal am As ActivityManager = Nothing)
        Dim disposeAM As Boolean = False
        If am Is Nothing Then
            am = New ActivityManager(d.EmployeeID, True)
            disposeAM = True
        End If
        Dim refreshList As Boolean = False
        SyncLock _activityCreateLock
            Dim eventID As Integer = GetEventID(d.DocumentID, LLP)
            If eventID <> 0 Then
                Dim a As Activity = am.GetActivity(eventID)
                If a IsNot Nothing Then
                    am.Delete(a)
                End If
                refreshList = True
            End If
        End SyncLock
        If refreshList AndAlso Not PostponeRefresh Then
            RefreshActivityList()
        End If
        If disposeAM Then
            am.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Removes every type-3 entry that carries the schedule's AppointmentID.
    ''' </summary>
    Public Sub DeleteActivityListEvent(ByVal s As Schedule, Optional ByVal PostponeRefresh As Boolean = False, Optional ByVal am As ActivityManager = Nothing)
        Dim disposeAM As Boolean = False
        If am Is Nothing Then
            am = New ActivityManager(s.EmployeeID, True)
            disposeAM = True
        End If
        Dim refreshList As Boolean = False
        SyncLock _activityCreateLock
            Dim eventID As Integer = GetEventID(s.AppointmentID, 3)
            ' More than one entry can carry the same appointment id. The lookup repeats after each
            ' delete until it returns zero or the entry cannot be loaded.
            While eventID > 0
                If eventID <> 0 Then
                    Dim a As Activity = am.GetActivity(eventID)
                    If a IsNot Nothing Then
                        am.Delete(a)
                    End If
                    refreshList = True
                    ' Without this exit, an ID that cannot be loaded would come back from
                    ' GetEventID unchanged and the loop would never end.
                    If a Is Nothing Then Exit While
                    eventID = GetEventID(s.AppointmentID, 3)
                End If
            End While
        End SyncLock
        If refreshList AndAlso Not PostponeRefresh Then
            RefreshActivityList()
        End If
        If disposeAM Then
            am.Dispose()
        End If
    End Sub

#End Region

#Region "Projects"

    ''' <summary>
    ''' Removes the type-4 entry that the first Project create overload maintains.
    ''' </summary>
    Public Sub DeleteActivityListEvent(ByVal p As Project, Optional ByVal PostponeRefresh As Boolean = False, Optional ByVal am As ActivityManager = Nothing)
        Dim disposeAM As Boolean = False
        If am Is Nothing Then
            am = New ActivityManager(p.EmployeeID, True)
            disposeAM = True
        End If
        Dim refreshList As Boolean = False
        SyncLock _activityCreateLock
            Dim eventID As Integer = GetEventID(p.ProjectID, 4)
            If eventID <> 0 Then
                Dim a As Activity = am.GetActivity(eventID)
                If a IsNot Nothing Then
                    am.Delete(a)
                End If
                refreshList = True
            End If
        End SyncLock
        If refreshList AndAlso Not PostponeRefresh Then
            RefreshActivityList()
        End If
        If disposeAM Then
            am.Dispose()
        End If
    End Sub

#End Region

#Region "Project Events"

    ''' <summary>
    ''' Forwards the project ID with the given type to the generic overload, which builds its own
    ''' manager.
    ''' </summary>
    Public Sub DeleteActivityListEvent(ByVal p As Project, ByVal eventType As Integer, Optional ByVal PostponeRefresh As Boolean = False)
        DeleteActivityListEvent(p.ProjectID, eventType, PostponeRefresh, Nothing)
    End Sub

    ''' <summary>
    ''' EventID is the source record ID, not the activity ID; eid is the activity found for that
    ''' record and EventType. A refresh happens only when an entry was found and PostponeRefresh is
    ''' False.
    ''' </summary>
    Public Sub DeleteActivityListEvent(ByVal EventID As Integer, ByVal EventType As Integer, Optional ByVal PostponeRefresh As Boolean = False, Optional ByVal am As ActivityManager = Nothing)
        Dim disposeAM As Boolean = False
        If am Is Nothing Then
            am = New ActivityManager(-1, True)
            disposeAM = True
        End If
        Dim refreshList As Boolean = False
        SyncLock _activityCreateLock
            Dim eid As Integer = GetEventID(EventID, EventType)
            If eid <> 0 Then
                Dim a As Activity = am.GetActivity(eid)
                If a IsNot Nothing Then
                    am.Delete(a)
                End If
                refreshList = True
            End If
        End SyncLock

        If Not PostponeRefresh Then
            If refreshList Then
                RefreshActivityList()
            End If
        End If
        If disposeAM Then
            am.Dispose()
        End If
    End Sub

#End Region

#Region "Project Assignments"

    ''' <summary>
    ''' Removes the type-5 entry for an assignment, found by StatusID. The assignment create
    ''' overload calls this when there is no begin date.
    ''' </summary>
    Public Sub DeleteActivityListEvent(ByVal a As ProjectAssignment, Optional ByVal PostponeRefresh As Boolean = False, Optional ByVal am As ActivityManager = Nothing)
        Dim disposeAM As Boolean = False
        If am Is Nothing Then
            am = New ActivityManager(a.EmployeeID, True)
            disposeAM = True
        End If
        Dim refreshList As Boolean = False
        SyncLock _activityCreateLock
            Dim eventID As Integer = GetEventID(a.StatusID, 5)
            If eventID <> 0 Then
                Dim aa As Activity = am.GetActivity(eventID)
                If aa IsNot Nothing Then
                    am.Delete(aa)
                End If
                refreshList = True
            End If
        End SyncLock
        If refreshList AndAlso Not PostponeRefresh Then
            RefreshActivityList()
        End If
        If disposeAM Then
            am.Dispose()
        End If
    End Sub

#End Region

#Region "Document Reviews"

    ''' <summary>
    ''' Removes the type-17 entry that the DocumentReview create overload maintains.
    ''' </summary>
    Public Sub DeleteActivityListEvent(ByVal dr As DocumentReview, Optional ByVal PostponeRefresh As Boolean = False, Optional ByVal am As ActivityManager = Nothing)
        Dim disposeAM As Boolean = False
        If am Is Nothing Then
            am = New ActivityManager(dr.EmployeeID, True)
            disposeAM = True
        End If
        Dim refreshList As Boolean = False
        SyncLock _activityCreateLock
            Dim eventID As Integer = GetEventID(dr.DocumentReviewID, 17)
            If eventID <> 0 Then
                Dim a As Activity = am.GetActivity(eventID)
                If a IsNot Nothing Then
                    am.Delete(a)
                End If
                refreshList = True
            End If
        End SyncLock
        If refreshList AndAlso Not PostponeRefresh Then
            RefreshActivityList()
        End If
        If disposeAM Then
            am.Dispose()
        End If
    End Sub

#End Region

End Module
