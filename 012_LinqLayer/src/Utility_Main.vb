' Keeps a per-employee activity list in step with source records such as calls, to-dos, notes,
' project notes, projects, assignments, documents, reviews and schedules, and also formats postal
' addresses and forwards to encryption helpers. The Create overloads find an existing activity
' through GetEventID under the shared _activityCreateLock, add one if none is found, copy the
' source fields onto it and save it. The Complete overloads load the matching activity and mark it
' done. The Uncomplete overloads reset the completion fields on the source object. Each path can
' end with RefreshActivityList, which queues a refilter of the activity form; callers doing
' batches can pass their own ActivityManager and PostponeRefresh, then refresh once.
Imports System.ComponentModel
Imports System.Data.SqlClient


Partial Public Module Utility

    ''' <summary>
    ''' Builds a one-line address by walking a format pattern one character at a time, where each
    ''' letter pulls in a field of udtAddress and every other character is copied as written.
    ''' </summary>
    Public Function GetAddressLine(udtAddress As udtAddressBlock, Optional bolIncludeAttn As Boolean = False, Optional html As Boolean = False) As String

        Dim tmpX As String = ""
        Dim s As String = "a_c, s z"
        Dim intCount As Integer
        Dim c As String

        ' A blank country or country "0" skips the table lookup and uses the default pattern.
        If Not Trim(udtAddress.fldCountry) = "" And Not udtAddress.fldCountry = "0" Then
            ' nz returns the default pattern when the country row has no fldAddressOrder value, so
            ' the loop always has a pattern to walk.
            s = nz(DLookup("fldAddressOrder", "valTblCountries", "fldCountryID = @p0", New SqlParameter("@p0", udtAddress.fldCountry)), "a_c, s z")
        Else
            s = "a_c, s z"
        End If

        ' Mid is 1-based, so the loop runs from 1 to Len(s); an empty pattern produces an empty
        ' result.
        For intCount = 1 To Len(s)

            c = Mid(s, intCount, 1)

            Select Case c

                Case "a"
                    'the a from format: a_c, s z - the street address lines
                    If Not Trim(udtAddress.fldAddress1) = "" Then
                        tmpX = tmpX & udtAddress.fldAddress1
                    End If

                    ' Address2 and Address3 are each prefixed with a comma and space whenever they
                    ' are non-blank, whether or not Address1 was written.
                    If Not Trim(udtAddress.fldAddress2) = "" Then
                        tmpX = tmpX & ", " & udtAddress.fldAddress2
                    End If

                    If Not Trim(udtAddress.fldAddress3) = "" Then
                        tmpX = tmpX & ", " & udtAddress.fldAddress3
                    End If

                Case "c"
                    'the c from format: a_c, s z - the city
                    If Not Trim(udtAddress.fldCity) = "" Then
                        tmpX = tmpX & udtAddress.fldCity
                    End If

                Case "s"
                    'the s from format: a_c, s z - the state
                    If Not Trim(udtAddress.fldState) = "" Then
                        tmpX = tmpX & udtAddress.fldState
                    End If

                Case "z"
                    'the z from format: a_c, s z - the postal code
                    If Not Trim(udtAddress.fldZip) = "" Then
                        tmpX = tmpX & udtAddress.fldZip
                    End If

                Case "k"
                    'if address is in another country, add country (K) to the end of the sZK block
                    'and remove if otherwise

                    If Not Trim(udtAddress.fldCountry) = "" Then
                        ' The default pattern contains no k, so a country name appears only when a
                        ' country's own fldAddressOrder includes k.
                        tmpX = tmpX & DLookup("fldCountryName", "valTblCountries", "fldCountryID = @p0", New SqlParameter("@p0", nz(udtAddress.fldCountry, "4")))
                    End If

                Case "_"
                    tmpX = tmpX & ", "

                ' Commas, spaces and any unrecognized letters are copied literally. Their
                ' separators are still written when the fields around them are blank, so a blank
                ' city gives "12 Main St, , IL 62701".
                Case Else
                    tmpX = tmpX & Mid(s, intCount, 1)
            End Select

        Next


        ' With the default pattern "a_c, s z" and the fields "12 Main St", "Springfield", "IL" and
        ' "62701", the steps are a, then ", ", then city, then a literal ",", a literal space,
        ' state, a literal space and zip, which gives "12 Main St, Springfield, IL 62701".
        GetAddressLine = tmpX
    End Function

    ''' <summary>
    ''' EncryptString and DecryptString pass their argument straight to ExtensionMethods and return
    ''' its result unchanged.
    ''' </summary>
    Public Function EncryptString(stringToEncrypt As String) As String

        Return ExtensionMethods.Encrypt(stringToEncrypt)

    End Function

    Public Function DecryptString(stringToDecrypt As String) As String

        Return ExtensionMethods.Decrypt(stringToDecrypt)

    End Function

    ''' <summary>
    ''' Parameterless signature used to wrap ActivityForm.Filter so that it can be handed to
    ''' Dispatcher.Invoke.
    ''' </summary>
    Private Delegate Sub BeginActivityListRefresh()

    ''' <summary>
    ''' Queued by CompleteActivityListEvent(Schedule) once an employee's copy of a completed
    ''' appointment has been saved: the employee's activity row is stored as done, so another
    ''' manager's context that still holds it open reads it completed.
    ''' </summary>
    Private Sub DelayedUpdateSchedule(ByVal employeeID As Integer, ByVal activityID As Integer)
        ' The WHERE clause needs both the event ID and the employee ID, so only that employee's
        ' row is marked done. Other employees sharing the same event ID are left alone.
        RunSQL("UPDATE tblCurrentEvents SET fldDone = 1 WHERE fldEventID = @p0 AND fldEmployeeID = @p1",
               New SqlParameter("@p0", activityID), New SqlParameter("@p1", employeeID))
    End Sub

    ''' <summary>
    ''' Does nothing while no activity form exists. Otherwise it queues the refresh instead of
    ''' filtering directly.
    ''' </summary>
    Public Sub RefreshActivityList()

        If _ActivityForm IsNot Nothing Then
            ' Dispatcher.Invoke runs Filter on the form's UI thread, which is needed because the
            ' queued work can run on a different thread.
            Queue.Add(Sub() ActivityForm.Dispatcher.Invoke(New BeginActivityListRefresh(AddressOf ActivityForm.Filter)), "RefreshActivityList", False)
        End If

    End Sub

    ''' <summary>
    ''' Marks the activity for a call's appointment as done. The call and its completion counterpart
    ''' use event type 1, the same code used when the call's activity is created.
    ''' </summary>
    Public Sub CompleteActivityListEvent(c As Calls, Optional PostponeRefresh As Boolean = False, Optional am As ActivityManager = Nothing)

        Dim bDispose As Boolean = False

        ' When the caller passes no manager, one is created for the call's owner and disposed at
        ' the end. A manager the caller passed in is never disposed here.
        If am Is Nothing Then
            am = New ActivityManager(c.CallFor, True)
            bDispose = True
        End If

        ' GetEventID returns 0 when no activity exists for this appointment and type, and in that
        ' case nothing is saved or refreshed.
        Dim intActivityID As Integer = GetEventID(c.AppointmentID(), 1)

        If intActivityID <> 0 Then
            Dim actNew As Activity = am.GetActivity(intActivityID)

            If actNew IsNot Nothing Then
                actNew.Done = True
                am.Save(actNew)

                ' Callers completing several records can pass PostponeRefresh = True and call
                ' RefreshActivityList once afterward.
                If Not PostponeRefresh Then RefreshActivityList()
            End If
        End If

        ' Disposal runs on every path that reaches this point, including when no activity was
        ' found.
        If bDispose Then am.Dispose()


    End Sub

    ''' <summary>
    ''' Same flow as the call overload, keyed by the project note's ID with event type 18. The
    ''' manager is created for empID rather than for an employee taken from the note.
    ''' </summary>
    Public Sub CompleteActivityListEvent(n As ProjectNotes, empID As Integer, Optional PostponeRefresh As Boolean = False, Optional am As ActivityManager = Nothing)

        Dim bDispose As Boolean = False

        If am Is Nothing Then
            am = New ActivityManager(empID, True)
            bDispose = True
        End If

        Dim intActivityId As Integer = GetEventID(n.ProjectNoteID(), 18)

        If intActivityId <> 0 Then
            Dim actNew As Activity = am.GetActivity(intActivityId)

            If actNew IsNot Nothing Then
                actNew.Done = True
                am.Save(actNew)

                If Not PostponeRefresh Then RefreshActivityList()
            End If
        End If

        If bDispose Then am.Dispose()

    End Sub

    ''' <summary>
    ''' Same flow, keyed by the note's AppointmentID with event type 7, the code
    ''' CreateActivityListEvent(Note) also uses. The manager is created for empID.
    ''' </summary>
    Public Sub CompleteActivityListEvent(n As Note, empID As Integer, Optional PostponeRefresh As Boolean = False, Optional am As ActivityManager = Nothing)

        Dim bDispose As Boolean = False

        If am Is Nothing Then
            am = New ActivityManager(empID, True)
            bDispose = True
        End If

        Dim intActivityId As Integer = GetEventID(n.AppointmentID(), 7)

        If intActivityId <> 0 Then
            Dim actNew As Activity = am.GetActivity(intActivityId)

            If actNew IsNot Nothing Then
                actNew.Done = True
                am.Save(actNew)

                If Not PostponeRefresh Then RefreshActivityList()
            End If
        End If

        If bDispose Then am.Dispose()

    End Sub

    Public Sub CompleteActivityListEvent(t As ToDo, Optional PostponeRefresh As Boolean = False, Optional am As ActivityManager = Nothing)

        Dim bDispose As Boolean = False

        If am Is Nothing Then
            am = New ActivityManager(t.EmployeeID(), True)
            bDispose = True
        End If

        Dim intActivityID As Integer = GetEventID(t.AppointmentID(), 2)

        If intActivityID <> 0 Then
            Dim actNew As Activity = am.GetActivity(intActivityID)

            If actNew IsNot Nothing Then
                If intActivityID <> 0 Then

                    actNew = am.GetActivity(intActivityID)

                    If actNew IsNot Nothing Then

                        actNew.Done = True

                        am.Save(actNew)

                        If Not PostponeRefresh Then RefreshActivityList()
                    End If
                End If
            End If
        End If

        If bDispose Then am.Dispose()


    End Sub

    ''' <summary>
    ''' Same flow, keyed by the document's ID with LLP as the event type.
    ''' </summary>
    Public Sub CompleteActivityListEvent(d As Document, Optional PostponeRefresh As Boolean = False, Optional am As ActivityManager = Nothing)

        Dim bDispose As Boolean = False

        If am Is Nothing Then
            am = New ActivityManager(d.EmployeeID, True)
            bDispose = True
        End If

        Dim intActivityId As Integer = GetEventID(d.DocumentID(), LLP)

        If intActivityId <> 0 Then
            Dim actNew As Activity = am.GetActivity(intActivityId)

            If actNew IsNot Nothing Then
                actNew.Done = True
                am.Save(actNew)

                If Not PostponeRefresh Then RefreshActivityList()
            End If
        End If

        If bDispose Then am.Dispose()

    End Sub

    ''' <summary>
    ''' Same flow, keyed by the review's ID with event type 17, with the manager created for the
    ''' review's employee.
    ''' </summary>
    Public Sub CompleteActivityListEvent(dr As DocumentReview, Optional PostponeRefresh As Boolean = False, Optional am As ActivityManager = Nothing)

        Dim bDispose As Boolean = False

        If am Is Nothing Then
            am = New ActivityManager(dr.EmployeeID, True)
            bDispose = True
        End If

        Dim intActivityId As Integer = GetEventID(dr.DocumentReviewID(), 17)

        If intActivityId <> 0 Then
            Dim actNew As Activity = am.GetActivity(intActivityId)

            If actNew IsNot Nothing Then
                actNew.Done = True
                am.Save(actNew)

                If Not PostponeRefresh Then RefreshActivityList()
            End If
        End If

        If bDispose Then am.Dispose()

    End Sub

    ''' <summary>
    ''' Same flow, keyed by ProjectID with event type 4.
    ''' </summary>
    Public Sub CompleteActivityListEvent(p As Project, Optional PostponeRefresh As Boolean = False, Optional am As ActivityManager = Nothing)

        Dim bDispose As Boolean = False

        If am Is Nothing Then
            am = New ActivityManager(p.EmployeeID(), True)
            bDispose = True
        End If

        Dim intActivityID As Integer = GetEventID(p.ProjectID, 4)

        If intActivityID <> 0 Then
            Dim actNew As Activity = am.GetActivity(intActivityID)

            If actNew IsNot Nothing Then
                actNew.Done = True
                am.Save(actNew)

                If Not PostponeRefresh Then RefreshActivityList()
            End If
        End If

        If bDispose Then am.Dispose()

    End Sub

    Public Sub CompleteActivityListEvent(a As ProjectAssignment, Optional PostponeRefresh As Boolean = False, Optional am As ActivityManager = Nothing)

        Dim bDispose As Boolean = False

        If am Is Nothing Then
            ' EmployeeID is nullable, and .Value throws when it is empty and no manager was passed
            ' in.
            am = New ActivityManager(a.EmployeeID.Value, True)
            bDispose = True
        End If

        ' The lookup key here is the assignment's StatusID with event type 5, not a separate
        ' assignment ID.
        Dim intActivityID As Integer = GetEventID(a.StatusID(), 5)

        If intActivityID <> 0 Then
            Dim actNew As Activity = am.GetActivity(intActivityID)

            If actNew IsNot Nothing Then
                actNew.Done = True
                am.Save(actNew)

                If Not PostponeRefresh Then RefreshActivityList()
            End If
        End If

        If bDispose Then am.Dispose()

    End Sub

    Public Sub CompleteActivityListEvent(b As BudgetInfo)

    End Sub

    ''' <summary>
    ''' Completes a schedule appointment either for each associated employee's copy or for a single
    ''' activity. It then queues a direct database update for each saved row and always refreshes
    ''' the list, because this overload has no PostponeRefresh option.
    ''' </summary>
    Public Sub CompleteActivityListEvent(s As Schedule)

        If s.AssociatedEmployees.Count > 1 Then  			'There is more than one employee associated. This is a work order.


            For Each intEmployeeID In s.AssociatedEmployees() 								'So, loop through the associated employees and add an activity for each employee with their own work order copy
                Using am As New ActivityManager(-1, False) 	'Dispose of this after each employee is completed

                    ' The third argument selects the activity belonging to this employee, because
                    ' every employee on a work order has their own copy under the same appointment
                    ' ID.
                    Dim intActivityID As Integer = GetEventID(s.AppointmentID(), 3, intEmployeeID)

                    If intActivityID <> 0 Then

                        Dim actNew As Activity = am.GetActivity(intActivityID)

                        If actNew IsNot Nothing Then

                            actNew.Done = True
                            am.Save(actNew)

                            ' The ID is copied into a local before the lambda so that the queued
                            ' call holds this iteration's value. DelayedUpdateSchedule runs later
                            ' through Queue.
                            Dim intActivityID2 As Integer = actNew.ID
                            Queue.Add(Sub() DelayedUpdateSchedule(intEmployeeID, intActivityID2), True)

                        Else
                            ' A missing activity ends the whole method at once, so later employees
                            ' are not processed and RefreshActivityList at the end is not reached.
                            Exit Sub
                        End If

                    Else
                        Exit Sub
                    End If

                End Using
            Next

        Else

            ' With one employee or none, the lookup omits the employee, and the employee ID for
            ' the delayed update is read from the loaded activity itself.
            Using am As New ActivityManager(-1, False)

                Dim intActivityID As Integer = GetEventID(s.AppointmentID(), 3)

                If intActivityID <> 0 Then

                    Dim actNew As Activity = am.GetActivity(intActivityID)

                    If actNew IsNot Nothing Then

                        actNew.Done = True
                        am.Save(actNew)

                        Dim intActivityID2 As Integer = actNew.ID
                        Dim intEmpID As Integer = 0

                        intEmpID = actNew.EmployeeID

                        Queue.Add(Sub() DelayedUpdateSchedule(intEmpID, intActivityID2), True)

                    Else
                        Exit Sub
                    End If

                Else
                    Exit Sub
                End If

            End Using

        End If

        ' Reached only when every lookup above succeeded.
        RefreshActivityList()
    End Sub

    '******************************************************************************************************************************
    Public Sub UncompleteActivityListRelatedEvent(ByRef c As Calls)

        ' Resets the call's completion fields on the object only. Nothing here saves it, so the
        ' caller must persist the change.
        c.Completed = False
        c.CompletedStaffID = 0
        c.CompletedTime = NullDate

    End Sub

    Public Sub UncompleteActivityListRelatedEvent(ByRef n As ProjectNotes)
        n.Done = False
    End Sub

    Public Sub UncompleteActivityListRelatedEvent(ByRef n As Note)
        n.Completed = False
    End Sub

    Public Sub UncompleteActivityListRelatedEvent(ByRef t As ToDo)

        ' Unlike the call overload, a to-do also has a separate CompletedDate, which is cleared
        ' together with the time.
        t.Completed = False
        t.CompletedStaffID = 0
        t.CompletedDate = NullDate
        t.CompletedTime = NullDate

    End Sub

    Public Sub UncompleteActivityListRelatedEvent(ByRef d As Document)

    End Sub

    Public Sub UncompleteActivityListRelatedEvent(ByRef dr As DocumentReview)

        dr.Completed = False

    End Sub

    Public Sub UncompleteActivityListRelatedEvent(ByRef p As Project)

        ' Reopens the project and clears who completed it and when. The project's assignments are
        ' then adjusted so that the project status is no longer closed.
        p.Completed = False

        If Not p.Completed Then
            p.CompletedByID = 0
            p.CompletedDate = Utility.NullDate

            ' The assignment manager loads every assignment for this project. Unlike the
            ' Uncomplete overloads above, this one saves through the manager itself.
            Using am As New ProjectAssignmentManager(p.ProjectID)
                With am 'when a project is uncompleted, also make sure the project status becomes anything but closed 
                    'CanAssign doesn't apply to project status, but it is only value that is not canassign
                    .RemoveAll(Function(a) a.CanAssign = False)

                    ' After the status entries are removed, the last remaining entry in the
                    ' manager's order is reopened. For example, for [A, B, status] the status is
                    ' removed and B is reopened. With nothing left, only the removal is saved.
                    If am.Count > 0 Then
                        am(am.Count - 1).Completed = False
                        am(am.Count - 1).CompletedBy = 0
                        am(am.Count - 1).CompletedDate = Nothing
                    End If

                    am.Save()

                End With
            End Using
        End If

    End Sub

    Public Sub UncompleteActivityListRelatedEvent(ByRef a As ProjectAssignment)

        a.Completed = False

    End Sub

    Public Sub UncompleteActivityListRelatedEvent(ByRef b As BudgetInfo)

    End Sub

    Public Sub UncompleteActivityListRelatedEvent(ByRef s As Schedule)

        ' Resets the schedule's completion flag, date, time and staff on the object only. Nothing
        ' here saves it.
        s.Completed = False
        s.CompletedDate = NullDate
        s.CompletedTime = NullDate
        s.CompletedStaffID = 0

    End Sub

    '******************************************************************************************************************************


    Public Sub CreateActivityListEvent(c As Calls, Optional PostponeRefresh As Boolean = False, Optional am As ActivityManager = Nothing)

        ' Creates or updates the call's activity. The manager ownership and PostponeRefresh rules
        ' are the same as in the Complete overloads.
        Dim bDispose As Boolean = False

        If am Is Nothing Then
            am = New ActivityManager(c.CallFor, True)
            bDispose = True
        End If

        Dim actNew As Activity
        Dim bolLoaded As Boolean = False

        ' The lock covers the lookup, the add and the save together, so concurrent creators cannot
        ' both find no activity and each add one for the same appointment.
        SyncLock _activityCreateLock
            Dim intActivityId As Integer = GetEventID(c.AppointmentID(), 1)

            If intActivityId <> 0 Then

                bolLoaded = True
                actNew = am.GetActivity(intActivityId)

                If actNew Is Nothing Then
                    actNew = am.AddNew
                End If

            Else

                actNew = am.AddNew
            End If

            ' Every field below is rewritten on each call, so editing a call and calling this
            ' again brings its activity up to date.
            actNew.EventTypeID = 1
            actNew.EventDate = c.CallDate.Date
            actNew.EventTime = c.CallTime
            actNew.CompanyName = GetCompanyName(c.ContactID)
            actNew.ContactID = c.ContactID

            ' With a non-zero color ID, the description becomes "<color description>:
            ' <EditString>". If the color row is missing, nz yields "", so the result starts with
            ' ": ". A zero or null TypeID gives the plain EditString.
            If c.TypeID.HasValue Then

                'If schedule color doesn't exist or was deleted the DLOOKUP function returns nothing, use if use if not nothing boolean builder
                If c.TypeID <> 0 Then
                    actNew.Description = nz(DLookup("fldScheduleColorDescription", "valTblScheduleColor", "fldScheduleColorID = @p0", New SqlParameter("@p0", c.TypeID.Value)), "") & ": " & c.EditString
                Else
                    actNew.Description = c.EditString
                End If

            Else
                actNew.Description = c.EditString
            End If
            actNew.CompletedFromActivityList = False
            actNew.Deleted = False
            actNew.EventFrom = c.CallFrom
            ' The activity's ID is set to the appointment ID of the source call.
            actNew.ID = c.AppointmentID()
            actNew.Notes = c.Notes()
            actNew.Priority = c.Priority()
            ' Stores the hours still remaining. For example, 8 budgeted and 3 actual give 5, and
            ' the value can go negative when actual hours exceed the budget.
            actNew.BudgetHours = c.BudgetHours - c.ActualHours
            ' Only a newly added activity starts out unread, not dismissed and not done; an
            ' existing one keeps those states.
            If Not bolLoaded Then
                actNew.Unread = True
                actNew.Dismissed = False
                actNew.Done = False
            End If

            ' Done is only ever raised here. Reopening a call does not clear Done on an existing
            ' activity; that is handled through the Uncomplete overloads.
            If c.Completed Then
                actNew.Done = True
            End If

            actNew.EmployeeID = c.CallFor

            ' The activity-list date is counted back from the call date plus the call's hour and
            ' minute. Seconds are dropped.
            If c.TaskList Then
                actNew.ActivityListOn = c.TaskList
                Dim ReminderTime As Date = NullDate

                If c.CallTime = #12/30/1899# Then
                    ReminderTime = #12/30/1899 1:00:00 AM# 'Eliminate 12 AM if set, becuase GetReminerDate fails on 0
                Else
                    ReminderTime = c.CallTime
                End If

                actNew.ActivityListUnit = c.ActivityUnit()
                actNew.ActivityListValue = c.ActivityValue()
                ' A call at 2:30 PM gives a base of CallDate.AddHours(14).AddMinutes(30). A call
                ' at midnight is moved to 1:00 AM, giving hour 1 and minute 0.
                actNew.ActivityListDate = GetReminderDate(c.CallDate.AddHours(ReminderTime.Hour).AddMinutes(ReminderTime.Minute), c.ActivityUnit(), c.ActivityValue())
            Else
                actNew.ActivityListOn = 0
            End If

            ' The popup reminder uses the same base time but its own unit and value.
            If c.Popup Then
                actNew.PopupOn = True
                Dim ReminderTime As Date = NullDate

                If c.CallTime = #12/30/1899# Then
                    ReminderTime = #12/30/1899 1:00:00 AM# 'Eliminate 12 AM if set, becuase GetReminerDate fails on 0
                Else
                    ReminderTime = c.CallTime
                End If

                actNew.PopupUnit = c.ReminderUnit
                actNew.PopupValue = c.ReminderValue
                actNew.ReminderDate = GetReminderDate(c.CallDate.AddHours(ReminderTime.Hour).AddMinutes(ReminderTime.Minute), c.ReminderUnit(), c.ReminderValue())
            Else
                ' Turning the popup off also clears ReminderDate to NullDate, so no stale reminder
                ' time remains.
                actNew.PopupOn = False
                actNew.ReminderDate = Utility.NullDate
            End If

            am.Save(actNew)
        End SyncLock

        ' The manager is disposed outside the lock, and the refresh is queued after disposal.
        If bDispose Then am.Dispose()

        If Not PostponeRefresh Then RefreshActivityList()
    End Sub

    ''' <summary>
    ''' Creates or updates a project note's activity, but only when the note names an activity-list
    ''' employee. The manager belongs to that employee, while the saved activity is assigned to
    ''' empID.
    ''' </summary>
    Sub CreateActivityListEvent(n As ProjectNotes, empID As Integer, Optional PostponeRefresh As Boolean = False, Optional am As ActivityManager = Nothing)

        Dim bDispose As Boolean = False

        ' Without ActivityListEmployeeID the method does nothing at all, including no refresh.
        If n.ActivityListEmployeeID.HasValue Then
            If am Is Nothing Then
                am = New ActivityManager(n.ActivityListEmployeeID.Value, True)
                bDispose = True
            End If

            Dim actNew As Activity
            Dim bolLoaded As Boolean = False
            Dim strCompanyName As String
            Dim intProjectCID As Integer
            Dim strProjectDescription As String
            Dim strProjectNotes As String

            ' The first project returned supplies the contact, the company name and the
            ' description prefix.
            Using m As New ProjectManager(n.ProjectID, CByte(1))

                If Not m Is Nothing Then
                    If m.Count > 0 Then
                        strCompanyName = GetCompanyName(m.Item(0).ContactID)
                        intProjectCID = m.Item(0).ContactID

                        ' The text is "<project description> - <initials> <text>", where the
                        ' initials appear only when SentBy > 0 and IsResult chooses Results over
                        ' Subject. For example, "Roof repair - AB Call back". Notes receives the
                        ' same text as Description.
                        If n.SentBy > 0 Then
                            Dim strStaffInitials As String = GetStaffInitials(n.SentBy)

                            If n.IsResult Then
                                strProjectDescription = m.Item(0).Description & " - " & strStaffInitials & " " & n.Results
                                strProjectNotes = m.Item(0).Description & " - " & strStaffInitials & " " & n.Results
                            Else
                                strProjectDescription = m.Item(0).Description & " - " & strStaffInitials & " " & n.Subject
                                strProjectNotes = m.Item(0).Description & " - " & strStaffInitials & " " & n.Subject
                            End If

                        Else
                            If n.IsResult Then
                                strProjectDescription = m.Item(0).Description & " - " & n.Results
                                strProjectNotes = m.Item(0).Description & " - " & n.Results
                            Else
                                strProjectDescription = m.Item(0).Description & " - " & n.Subject
                                strProjectNotes = m.Item(0).Description & " - " & n.Subject
                            End If
                        End If
                    End If
                End If

            End Using

            SyncLock _activityCreateLock
                Dim intActivityId As Integer = GetEventID(n.ProjectNoteID(), Activity.EventTypes.ActivityProjectNote)

                If intActivityId <> 0 Then
                    bolLoaded = True
                    actNew = am.GetActivity(intActivityId)

                    If actNew Is Nothing Then
                        actNew = am.AddNew
                    End If
                Else
                    actNew = am.AddNew
                End If

                actNew.EventTypeID = Activity.EventTypes.ActivityProjectNote
                ' NoteDate and NoteTime are nullable, and .Value throws if either is empty.
                actNew.EventDate = n.NoteDate.Value
                actNew.EventTime = n.NoteTime.Value
                actNew.CompanyName = strCompanyName
                actNew.ContactID = intProjectCID
                actNew.Description = strProjectDescription
                actNew.Notes = strProjectNotes
                actNew.CompletedFromActivityList = False
                ' Project note activities always get priority 3, whatever the note holds.
                actNew.Priority = 3
                actNew.Deleted = False

                If n.EmployeeID.HasValue Then
                    actNew.EventFrom = GetStaffFullName(n.EmployeeID.Value)
                Else
                    actNew.EventFrom = ""
                End If

                actNew.ID = n.ProjectNoteID()


                If Not bolLoaded Then
                    actNew.Unread = True
                    actNew.Dismissed = False
                    actNew.Done = False
                End If

                ' Unlike the call and to-do overloads, Done mirrors the note in both directions,
                ' so reopening the note also reopens an existing activity.
                If n.Done Then
                    actNew.Done = True
                Else
                    actNew.Done = False
                End If

                ' The activity is assigned to empID even though it was loaded or added through the
                ' manager of ActivityListEmployeeID.
                actNew.EmployeeID = empID

                If n.ReminderOn Then
                    actNew.ActivityListOn = n.ReminderOn
                    Dim ReminderTime As Date = NullDate

                    If n.NoteTime.Value = #12/30/1899# Then
                        ReminderTime = #12/30/1899 1:00:00 AM# 'Eliminate 12 AM if set, becuase GetReminerDate fails on 0
                    Else
                        ReminderTime = n.NoteTime.Value
                    End If

                    ' The activity-list unit and value are fixed at 3 and 1 rather than taken from
                    ' the note.
                    actNew.ActivityListUnit = 3
                    actNew.ActivityListValue = 1
                    actNew.ActivityListDate = GetReminderDate(n.NoteDate.Value.AddHours(ReminderTime.Hour).AddMinutes(ReminderTime.Minute), 3, 1)
                Else
                    actNew.ActivityListOn = 0
                End If

                am.Save(actNew)
            End SyncLock

            If bDispose Then am.Dispose()

            If Not PostponeRefresh Then RefreshActivityList()
        End If

    End Sub

    ''' <summary>
    ''' Creates or updates a note's activity. The manager belongs to the note's employee, while the
    ''' saved activity is assigned to empID.
    ''' </summary>
    Sub CreateActivityListEvent(n As Note, empID As Integer, Optional PostponeRefresh As Boolean = False, Optional am As ActivityManager = Nothing)

        Dim bDispose As Boolean = False

        If am Is Nothing Then
            am = New ActivityManager(n.EmployeeID, True)
            bDispose = True
        End If

        Dim actNew As Activity
        Dim bolLoaded As Boolean = False
        Dim strCompanyName As String
        Dim intNoteCID As Integer
        Dim strDescription As String
        Dim strNotes As String

        ' The note is reloaded by its ID, and that copy supplies the contact, the company and the
        ' EditString prefix of the description.
        Using m As New NoteManager(n.AppointmentID, NoteManager.ID_Type.NoteID, True)
            If Not m Is Nothing Then
                If m.Count > 0 Then
                    strCompanyName = GetCompanyName(m.Item(0).ContactID)
                    intNoteCID = m.Item(0).ContactID

                    ' The text is "<EditString> - <initials> <Notes>", where the initials appear
                    ' only when CreatedBy > 0. Notes receives the same text as Description.
                    If n.CreatedBy > 0 Then
                        Dim strStaffInitials As String = GetStaffInitials(n.CreatedBy)

                        strDescription = m.Item(0).EditString() & " - " & strStaffInitials & " " & n.Notes()
                        strNotes = m.Item(0).EditString() & " - " & strStaffInitials & " " & n.Notes()
                    Else
                        strDescription = m.Item(0).EditString() & " - " & n.Notes()
                        strNotes = m.Item(0).EditString() & " - " & n.Notes()
                    End If
                End If
            End If
        End Using

        SyncLock _activityCreateLock
            Dim intActivityId As Integer = GetEventID(n.AppointmentID(), 7)

            If intActivityId <> 0 Then
                bolLoaded = True
                actNew = am.GetActivity(intActivityId)

                If actNew Is Nothing Then
                    actNew = am.AddNew
                End If
            Else
                actNew = am.AddNew
            End If
            actNew.EventTypeID = 7
            actNew.EventDate = n.NoteDate
            ' The event time is built with StealTime from the note's date and its NoteTime.
            actNew.EventTime = StealTime(n.NoteDate.Date, n.NoteTime)
            actNew.CompanyName = strCompanyName
            actNew.ContactID = intNoteCID
            actNew.Description = strDescription
            actNew.Notes = strNotes
            actNew.CompletedFromActivityList = False
            actNew.Deleted = False
            actNew.Priority = 3
            actNew.EventFrom = GetStaffFullName(n.EmployeeID)
            actNew.ID = n.AppointmentID()


            If Not bolLoaded Then
                actNew.Unread = True
                actNew.Dismissed = False
                actNew.Done = False
            End If

            If n.Completed Then
                actNew.Done = True
            Else
                actNew.Done = False
            End If

            ' As with project notes, Done mirrors the note's Completed flag in both directions
            ' before this assignment.
            actNew.EmployeeID = empID

            If n.ReminderOn = True Then
                actNew.ActivityListOn = n.ReminderOn
                Dim ReminderTime As Date = NullDate

                ' A zero NoteTime is replaced with 1:00 AM. Any other time is passed through
                ' StealTime before it is combined with NoteDate for GetReminderDate.
                If n.NoteTime = #12/30/1899# Then
                    ReminderTime = #12/30/1899 1:00:00 AM# 'Eliminate 12 AM if set, becuase GetReminerDate fails on 0
                Else
                    ReminderTime = StealTime(n.NoteDate.Date, n.NoteTime)
                End If

                actNew.ActivityListUnit = n.ActivityUnit
                actNew.ActivityListValue = n.ActivityValue
                actNew.ActivityListDate = GetReminderDate(StealTime(n.NoteDate, ReminderTime), n.ActivityUnit(), n.ActivityValue())
            Else
                actNew.ActivityListOn = 0
            End If

            am.Save(actNew)
        End SyncLock

        If bDispose Then am.Dispose()

        If Not PostponeRefresh Then RefreshActivityList()
    End Sub

    ''' <summary>
    ''' Creates or updates a to-do's activity for the to-do's own employee, using event type 2, the
    ''' same code as its Complete overload.
    ''' </summary>
    Public Sub CreateActivityListEvent(t As ToDo, Optional PostponeRefresh As Boolean = False, Optional am As ActivityManager = Nothing)

        Dim bDispose As Boolean = False

        If am Is Nothing Then
            am = New ActivityManager(t.EmployeeID(), True)
            bDispose = True
        End If

        Dim actNew As Activity
        Dim bolLoaded As Boolean = False

        SyncLock _activityCreateLock
            Dim intActivityId As Integer = GetEventID(t.AppointmentID(), 2)

            If intActivityId <> 0 Then
                bolLoaded = True
                actNew = am.GetActivity(intActivityId)

                If actNew Is Nothing Then
                    actNew = am.AddNew
                End If
            Else
                actNew = am.AddNew
            End If

            ' Unlike the note overloads, the activity's employee comes from the to-do itself and
            ' not from a separate parameter.
            actNew.EmployeeID = t.EmployeeID

            actNew.EventTypeID = 2
            actNew.EventDate = t.ToDoDate.Date
            actNew.EventTime = t.ToDoTime
            actNew.CompanyName = GetCompanyName(t.ContactID)
            actNew.ContactID = t.ContactID

            If t.TypeID.HasValue Then

                If t.TypeID <> 0 Then 'value of 0 = no schedule color saved, boolean builder works for null

                    actNew.Description = nz(DLookup("fldScheduleColorDescription", "valTblScheduleColor", "fldScheduleColorID = @p0", New SqlParameter("@p0", t.TypeID.Value)), "") & ": " & t.EditString
                Else 'deleted schedule color, display the edit string

                    actNew.Description = t.EditString

                End If

            Else 'no schedule color, display edit string
                actNew.Description = t.EditString
            End If

            actNew.CompletedFromActivityList = False
            actNew.Deleted = False
            actNew.EventFrom = t.ToDoFor
            actNew.ID = t.AppointmentID()
            actNew.Notes = t.Notes()
            actNew.Priority = t.Priority
            ' Remaining hours are stored, so 6 budgeted and 2 actual give 4.
            actNew.BudgetHours = t.BudgetHours - t.ActualHours

            If Not bolLoaded Then
                actNew.Unread = True
                actNew.Dismissed = False
                actNew.Done = False
            End If

            ' As with calls, completing the to-do raises Done, but reopening it does not lower
            ' Done here.
            If t.Completed Then
                actNew.Done = True
            End If

            If t.ReminderOn Then
                actNew.ActivityListOn = t.ReminderOn
                actNew.ActivityListDate = GetReminderDate(t.ToDoDate.AddHours(t.ToDoTime.Hour).AddMinutes(t.ToDoTime.Minute), t.ActivityUnit(), t.ActivityValue())
                actNew.ActivityListUnit = t.ActivityUnit()
                actNew.ActivityListValue = t.ActivityValue()
            Else
                actNew.ActivityListOn = 0
            End If

            If t.Popup = True Then
                actNew.PopupOn = True

                actNew.ReminderDate = GetReminderDate(t.ToDoDate.AddHours(t.ToDoTime.Hour).AddMinutes(t.ToDoTime.Minute), t.ReminderUnit(), t.ReminderValue())
                actNew.PopupUnit = t.ReminderUnit()
                actNew.PopupValue = t.ReminderValue
            Else
                ' Turning the popup off here leaves any earlier ReminderDate in place, unlike the
                ' call overload, which resets it to NullDate.
                actNew.PopupOn = False
            End If

            am.Save(actNew)
        End SyncLock

        If bDispose Then am.Dispose()

        If Not PostponeRefresh Then RefreshActivityList()
    End Sub


    Public Sub CreateActivityListEvent(d As Document, Optional PostponeRefresh As Boolean = False) 'doclist for todo and project assignment

    End Sub

End Module
