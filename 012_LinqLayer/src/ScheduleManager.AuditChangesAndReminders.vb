' Saves Schedule appointments through the shared LINQ data context and then does the follow-up
' work: moving confirmation calls for appointments flagged to notify participants, writing audit
' records, raising added and modified events, and keeping reminder activity events in step. The
' Save overloads stage each appointment, pass the changed ones to CommitChanges, and then update
' reminders for one appointment or for every flagged one. Repeating-appointment requests create or
' reuse a group record, make one Schedule per day in the date range, remove group rows outside
' that range, and rewrite the group's staff rows. The group record is submitted before any
' appointment points at its ID.
Imports System.Data.Linq
Imports System.Data.Linq.SqlClient
Imports Utilities.DataTypes.ExtensionMethods
Imports Utilities

Partial Public Class ScheduleManager
    Implements IAuditManager(Of Schedule), IDisposable

#Region "Change Handlers"
    ''' <summary>
    ''' The notify set is taken from the batch before the submit, and confirmation calls are changed
    ''' only after the appointments are written.
    ''' </summary>
    Private Sub CommitChanges(ByVal ParamArray changed() As Schedule)
        Dim Notifiables = changed.Where(Function(z) z.NotifyParticipants).ToList
        SubmitChanges(db)
        If Notifiables.Count > 0 Then
            ' Company settings are loaded once and shared by every notifiable appointment in the
            ' batch.
            Using MyCompany As New MyCompany(GetEmployeeCompanyID(GetEmployeeID))
                For Each a In Notifiables
                    Using aCalls As New CallsManager(a.ScheduleID, CallsManager.ID_Type.ConfirmationID)
                        ' Only the first confirmation call is moved. An appointment with no
                        ' confirmation calls is skipped.
                        If aCalls.Count > 0 Then
                            ' The call starts at the appointment's BeginTime and is moved earlier
                            ' by the configured amount. For example, BeginTime 10:00 with value 2
                            ' and unit 2 gives 08:00. A value of zero or less, or a unit outside 1
                            ' to 3, leaves the call at BeginTime.
                            Dim callDateTime As Date = a.BeginTime
                            If MyCompany.MyCompany1.ScheduleConfirmationValue > 0 Then
                                Select Case MyCompany.MyCompany1.ScheduleConfirmationUnit
                                    Case 1
                                        callDateTime = callDateTime.AddMinutes(0 - MyCompany.MyCompany1.ScheduleConfirmationValue)
                                    Case 2
                                        callDateTime = callDateTime.AddHours(0 - MyCompany.MyCompany1.ScheduleConfirmationValue)
                                    Case 3
                                        callDateTime = callDateTime.AddDays(0 - MyCompany.MyCompany1.ScheduleConfirmationValue)
                                End Select
                            End If
                            ' The call's date and time are stored separately: the time is built by
                            ' StealTime against a fixed base date, and ReminderDateTime keeps the
                            ' full value.
                            aCalls(0).CallDate = callDateTime.Date
                            aCalls(0).CallTime = StealTime(New DateTime(1899, 12, 30), callDateTime)
                            aCalls(0).ReminderDateTime = callDateTime
                            aCalls.Save(aCalls(0))
                        End If
                    End Using
                Next
            End Using
        End If

        ' Auditing and events run after the submit and only for items with HasChanged set. Both
        ' flags are reset so that a later commit of the same item does not raise them again.
        For Each itm In changed
            If itm.HasChanged Then
                SaveAudit(itm)
                If itm.IsNew Then
                    RaiseAdded(itm)
                    itm.IsNew = False
                Else
                    RaiseModified(itm)
                End If
                itm.HasChanged = False

                ' NotifyList is shared, so it is locked. Each listed item raises
                ' CalendarUpdateNotifyRequested once and is then removed.
                SyncLock NotifyList
                    If NotifyList.Contains(itm) Then
                        RaiseEvent CalendarUpdateNotifyRequested(itm)
                        NotifyList.Remove(itm)
                    End If
                End SyncLock
            End If

        Next
    End Sub

    Public Overrides Sub Save() Implements IAuditManager(Of Schedule).Save
        Save(False)
    End Sub

    ''' <summary>
    ''' StageChanges decides, item by item, whether anything must be written. If nothing changed,
    ''' neither the commit nor the reminder pass runs.
    ''' </summary>
    Public Overloads Sub Save(ByVal useProgress As Boolean)
        Dim changed As New List(Of Schedule)
        For Each appt As Schedule In Me
            If StageChanges(appt) Then
                changed.Add(appt)
            End If
        Next
        If changed.Count > 0 Then
            CommitChanges(changed.ToArray)
            UpdateReminders(useProgress)
        End If
    End Sub

    ''' <summary>
    ''' Saves like Save(appointment) but skips UpdateReminders, so ReminderNeedsUpdated keeps its
    ''' value and the activity list is not refreshed.
    ''' </summary>
    Public Sub SaveWithoutReminderUpdate(ByVal appointment As Schedule)
        If appointment Is Nothing Then Exit Sub
        If StageChanges(appointment) Then
            CommitChanges(New Schedule() {appointment})
            RaiseEvent AppointmentUpdated(appointment)
        End If
    End Sub


    Public Overrides Sub Save(ByVal appointment As Schedule) Implements IAuditManager(Of Schedule).Save
        Save(appointment, False)
    End Sub

    ''' <summary>
    ''' With delayRefresh set to True, a caller can save several appointments and refresh the
    ''' activity list once afterwards.
    ''' </summary>
    Public Overloads Sub Save(ByVal appointment As Schedule, ByVal delayRefresh As Boolean)
        If appointment Is Nothing Then Exit Sub
        If StageChanges(appointment) Then
            CommitChanges(New Schedule() {appointment})
            UpdateReminders(appointment, delayRefresh)
            RaiseEvent AppointmentUpdated(appointment)
        End If
    End Sub

    ''' <summary>
    ''' Acts only on the appointment's activity list event. Nothing in this manager's collection is
    ''' changed or saved.
    ''' </summary>
    Public Shared Sub Cancel(ByVal Appointment As Schedule)
        DeleteActivityListEvent(Appointment, False, Nothing)
    End Sub
#End Region

#Region "Refresh Handlers"
    ''' <summary>
    ''' There are three cases: an item already loaded is refreshed from the database, a row that
    ''' exists but is not loaded is added, and otherwise matching items are removed.
    ''' </summary>
    Public Overrides Sub RefreshItem(itemID As Integer)
        Dim itm = FirstOrDefault(Function(a) a.ScheduleID = itemID)
        If itm Is Nothing Then
            Dim tItm = db.tblSchedules.FirstOrDefault(Function(a) a.fldScheduleID = itemID)
            If tItm IsNot Nothing Then
                Add(New Schedule(tItm))
            Else
                RemoveAll(Function(a) a.ScheduleID = itemID)
            End If
        Else
            RefreshItem(itm)
        End If
    End Sub

    Public Overrides Sub RefreshItem(itm As Schedule) Implements IAuditManager(Of Schedule).RefreshItem
        ' OverwriteCurrentValues throws away unsaved in-memory edits to the row, so HasChanged is
        ' cleared to match.
        db.Refresh(RefreshMode.OverwriteCurrentValues, itm.ScheduleTable)
        itm.HasChanged = False
    End Sub

    Public Sub Clear()
        'blocks the event from double-removing
        For Each sched In Me
            ' Handlers are detached before the base Clear empties the list.
            RemoveHandlers(sched)
        Next
        MyBase.Clear()
    End Sub
#End Region

#Region "Reminder Functions"
    Private Overloads Sub UpdateReminders(ByVal Appointment As Schedule, Optional ByVal DelayRefresh As Boolean = False)
        Me.UpdateReminderInternal(Appointment)
        If Not DelayRefresh Then RefreshActivityList()
    End Sub

    ''' <summary>
    ''' Only appointments flagged ReminderNeedsUpdated are processed, and progress counts against
    ''' that subset: 3 flagged out of 50 shows 1/3, 2/3, 3/3. The activity list is refreshed once at
    ''' the end.
    ''' </summary>
    Private Overloads Sub UpdateReminders(ByVal showProgress As Boolean)
        Dim cProg As Integer = 0
        Dim cMax As Integer = Count
        Dim af As New List(Of Schedule)
        af.AddRange(Where(Function(f) f.ReminderNeedsUpdated))
        cMax = af.Count
        For Each appointment As Schedule In af
            UpdateReminderInternal(appointment)
            If showProgress Then
                cProg += 1
                DisplayProgress("Updating...", cMax, cProg, True, True)
            End If
        Next
        If showProgress Then HideProgress()
        RefreshActivityList()
    End Sub

    ''' <summary>
    ''' A completed or cancelled appointment has its event completed. Otherwise an event is created
    ''' only when Popup or ReminderOn is set. The flag is cleared at the end, so a repeat call does
    ''' nothing.
    ''' </summary>
    Private Overloads Sub UpdateReminderInternal(ByVal Appointment As Schedule)
        If Appointment.ReminderNeedsUpdated Then
            If Appointment.Completed OrElse Appointment.Cancelled Then
                Utility.CompleteActivityListEvent(Appointment)
            Else
                If Appointment.Popup OrElse Appointment.ReminderOn Then
                    Utility.CreateActivityListEvent(Appointment, False, Nothing)
                End If
            End If
            ' Finds this appointment's current events that belong to employees no longer
            ' associated with it, so that those employees lose the entry.
            Using dt As DataTable = DTable("select fldEventID from tblCurrentEvents where fldID = " & Appointment.ScheduleID & " and fldEventTypeID = 3 and fldEmployeeID not in (" & Appointment.AssociatedEmployees.ToDelimitedString(",") & ")")
                If dt.Rows.Count > 0 Then
                    Dim s As List(Of Integer) = dt.Rows.Cast(Of Object).Select(Function(f) CInt(CType(f, DataRow)("fldEventID"))).ToList
                    Using activities As New ActivityManager(s)
                        'this way, if it is NOT the last event for the current user, it remains on THEIR list.
                        While activities.Count > 0
                            ' The loop always deletes the first item and so depends on Delete
                            ' removing it from the manager.
                            activities.Delete(activities(0))
                        End While
                    End Using
                End If

            End Using

            Appointment.ReminderNeedsUpdated = False
        End If
    End Sub

#End Region

#Region "Repeating Morphers"

    ''' <summary>
    ''' A ScheduleMultipleID of 0 means the appointment is not yet in a group: a group record is
    ''' created and the template is saved with its ID. An existing group keeps its ID, and the
    ''' template is not saved here.
    ''' </summary>
    Public Overloads Sub ProcessMultiApptRequest(ByRef appt As Schedule, ByRef data As MultipleApptData)
        Dim MID As Integer = appt.ScheduleMultipleID
        If MID = 0 Then
            MID = CreateMultiApptRecord(data)
            appt.ScheduleMultipleID = MID
            ' When there is only one employee, the template is assigned to that employee.
            If data.Employees.Count = 1 Then appt.EmployeeID = data.Employees(0)

            Me.Save(appt)
        End If

        CreateAppointmentsForGroup(data, MID)


        AssociateEmployeesToGroup(MID, data.Employees)
    End Sub

    Public Overloads Sub ProcessMultiApptRequest(ByRef data As MultipleApptData)
        ' If the current employee is not in the list, the template goes to the first listed
        ' employee.
        If Not data.Employees.Contains(GetEmployeeID) Then
            data.template.EmployeeID = data.Employees(0)
        End If
        ProcessMultiApptRequest(data.template, data)
    End Sub

    ''' <summary>
    ''' The record is submitted at once so that its generated ID can be returned and stamped on the
    ''' appointments.
    ''' </summary>
    Private Function CreateMultiApptRecord(ByRef data As MultipleApptData) As Integer
        Dim mRec As New tblScheduleMultiple
        With mRec
            .fldContactID = data.ContactID
            .fldContactName = data.ContactName
            .fldDisplayAs = data.DisplayAs
            .fldDurationHr = data.DurationHr
            .fldDurationMin = data.DurationMin
            .fldEndDate = data.EndDate
            .fldNotes = data.Notes
            .fldPersonal = data.Personal
            .fldPopup = data.PopupOn
            .fldPrintClientReminder = data.PrintClientReminder
            .fldProjectID = data.ProjectID
            .fldReminderOn = data.ReminderOn
            .fldReminderUnit = data.ReminderUnit
            .fldReminderValue = data.ReminderValue
            .fldRemindEveryDay = data.RemindEveryDay
            .fldScheduleTypeID = data.ScheduleTypeID
            .fldStartDate = data.StartDate
            .fldTime = data.ApptTime
            .IsAllDay = data.IsAllDay

        End With

        db.tblScheduleMultiples.InsertOnSubmit(mRec)
        SubmitChanges(db)
        Return mRec.fldScheduleMultipleID
    End Function

    Private Sub CreateAppointmentsForGroup(ByRef data As MultipleApptData, ByVal mID As Integer)
        Dim DateList As New List(Of Date)
        'If they have the same date, we will save a little processing.
        If data.StartDate.Date = data.EndDate.Date Then
            DateList.Add(data.StartDate.Date)
        Else
            Dim checkDate As Date = data.StartDate.Date
            'Changed the add logic so that the final date is actually processed.
            Do Until checkDate > data.EndDate.Date
                If checkDate <= data.EndDate.Date Then
                    DateList.Add(checkDate)
                End If
                checkDate = checkDate.AddDays(1)
            Loop
        End If

        ' The query is deferred, so each Count and the loop below run against the current database
        ' rows.
        Dim query = From s In db.tblSchedules _
                       Where s.fldScheduleMultipleID = mID

        For Each dt As Date In DateList
            Dim test As Date = dt 'added directly for clarity.
            ' A day that already has a row in the group is skipped, so running the request again
            ' does not create duplicates.
            If query.Count(Function(f) f.fldScheduleDate.Value.Date = test) = 0 Then
                Dim s As Schedule = AddNew()
                s.ContactID = data.ContactID
                s.ContactName = data.ContactName
                s.ScheduleDate = dt
                s.ScheduleTime = data.ApptTime

                ' ApptTime 14:30 on a given date gives BeginTime 14:30. A duration of 1 hour 15
                ' minutes gives EndTime 15:45. Seconds in ApptTime are dropped.
                s.BeginTime = dt.AddHours(data.ApptTime.Hour).AddMinutes(data.ApptTime.Minute)
                s.EndTime = s.BeginTime.AddHours(data.DurationHr).AddMinutes(data.DurationMin)
                s.DurationHr = data.DurationHr
                s.DurationMin = data.DurationMin
                s.Notes = data.Notes
                ' New appointments go to the first employee, and AssociateEmployeesToGroup later
                ' checks every assignment against the list.
                s.EmployeeID = data.Employees(0)
                s.ReminderOn = data.ReminderOn
                s.ReminderTime = data.reminderTime
                s.ReminderUnit = data.ReminderUnit
                s.ReminderValue = data.ReminderValue
                s.EditString = data.DisplayAs
                s.Personal = data.Personal
                s.PrintClientReminder = data.PrintClientReminder
                s.ProjectID = data.ProjectID
                s.TypeID = data.ScheduleTypeID
                s.ScheduleMultipleID = mID
                If data.IsAllDay Then s.IsAllDay = True
            End If
        Next

        Dim extras As New List(Of Schedule)
        ' Rows whose date is no longer in the range, for example after the end date is moved
        ' earlier, are deleted.
        For Each aAppt In query
            Dim mAppt As New Schedule(aAppt)
            If Not DateList.Contains(aAppt.fldScheduleDate.Value.Date) Then
                extras.Add(mAppt)
            End If
        Next

        For Each ext In extras
            Me.Delete(ext)
        Next

        ' One Save commits every appointment added above and updates reminders.
        Save()
    End Sub

    'Sync Staff List, Delete/Add empty slots as needed.
    Private Sub AssociateEmployeesToGroup(ByVal mID As Integer, ByVal employees As List(Of Integer))
        ' An empty list leaves the existing staff rows untouched.
        If employees.Count < 1 Then Exit Sub

        ' Staff rows are replaced rather than merged: all are deleted, then one row is inserted
        ' per list entry, so a repeated ID is inserted twice.
        RunSQL("DELETE FROM tblScheduleMultipleStaff WHERE fldScheduleMultipleID = " & mID)

        For Each EmpID As Integer In employees
            RunSQL(String.Format("INSERT INTO tblScheduleMultipleStaff (fldScheduleMultipleID, fldStaffID) VALUES ({0}, {1})", mID, EmpID))
        Next


        ' A separate manager loads the group's appointments. Any assigned to an employee no longer
        ' in the list moves to the first employee.
        Using mySchedule As New ScheduleManager(mID, ScheduleManager.ID_Type.MultipleID)
            For Each appt In mySchedule
                If Not employees.Contains(appt.EmployeeID) Then appt.EmployeeID = employees(0)
            Next
            mySchedule.Save()
        End Using
    End Sub

    ''' <summary>
    ''' Removes a whole group: its appointments leave memory, their activity events are deleted and
    ''' Deleted is raised for each, then the staff rows, group record and appointment rows are
    ''' deleted in one submit.
    ''' </summary>
    Public Sub DeleteMultipleApptGroup(ByVal MultiID As Integer)
        Dim mutipleRecId = MultiID
        Dim queryMultiRecq = From s In db.tblScheduleMultiples
                         Where s.fldScheduleMultipleID = mutipleRecId

        Dim querySchedStaff = From dt In db.tblScheduleMultipleStaffs
                       Where dt.fldScheduleMultipleID = mutipleRecId

        Dim querySchedl = From s In db.tblSchedules
                   Where s.fldScheduleMultipleID = mutipleRecId

        ' ToList loads the IDs once, so the in-memory removal does not query again for each item.
        Dim schedIds = (From s In querySchedl Select s.fldScheduleID).ToList

        Dim CalLIn = schedIds

        Me.RemoveAll(Function(m) CalLIn.Contains(m.ScheduleID))

        For Each c In querySchedl
            Dim con As New Schedule(c)
            DeleteActivityListEvent(con, False, Nothing)
            RaiseDeleted(con)
        Next
        ' Each Count check runs the query, and all queued deletions are written together by the
        ' single SubmitChanges below.
        If querySchedStaff.Count > 0 Then db.tblScheduleMultipleStaffs.DeleteAllOnSubmit(querySchedStaff)
        If queryMultiRecq.Count > 0 Then db.tblScheduleMultiples.DeleteAllOnSubmit(queryMultiRecq)
        If querySchedl.Count > 0 Then db.tblSchedules.DeleteAllOnSubmit(querySchedl)


        SubmitChanges(db)
    End Sub

    ''' <summary>
    ''' Inserts one staff row per employee in the request and submits them together.
    ''' </summary>
    Private Sub CreateMultipleStaffRecords(ByRef data As MultipleApptData, ByVal multiID As Integer)
        Dim mStaff As New List(Of tblScheduleMultipleStaff)
        For Each empID As Integer In data.Employees
            Dim mStaffItem As New tblScheduleMultipleStaff
            mStaffItem.fldScheduleMultipleID = multiID
            mStaffItem.fldStaffID = empID
            mStaff.Add(mStaffItem)
        Next

        db.tblScheduleMultipleStaffs.InsertAllOnSubmit(mStaff)
        SubmitChanges(db)
    End Sub

#End Region

End Class
