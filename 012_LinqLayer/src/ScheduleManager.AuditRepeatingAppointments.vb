' This part of the schedule manager handles grouped appointments: staff added to a shared
' multiple-staff group, repeating series created, updated or deleted as a unit, plus lookups and
' availability checks. Group and series rows are inserted and submitted first, so that their
' database-generated IDs can be stamped onto member appointments before those are saved. Series
' edits and deletes work on every tblSchedules row that shares a repeat ID. The code also touches
' the in-memory list of Schedule items held by the manager. Event handlers are attached and
' detached in matched pairs, and Dispose detaches them all.
Imports System.Data.Linq.SqlClient

Partial Public Class ScheduleManager
	Inherits IAuditManager(Of Schedule)
	Implements IDisposable
	''' <summary>
	''' Add the employee to the multiple staff schedule
	''' </summary>
	''' <param name="s"></param>
	''' <param name="empID"></param>
	''' <remarks></remarks>
	Public Sub AddStaffToAppointment(ByVal s As Schedule, ByVal empID As Integer)
		' A ScheduleMultipleID of 0 means the appointment is not yet in a group. A group row is
		' then built from its fields, and the new ID is written back to s so that later calls
		' reuse the same group.
		Dim muID = s.ScheduleMultipleID
		If muID = 0 Then
			Dim schMU As New tblScheduleMultiple
			With schMU
				.fldContactID = s.ContactID
				.fldContactName = s.ContactName
				.fldCreatedBy = GetEmployeeID()
				.fldCreationDate = Date.Now
				.fldDisplayAs = s.EditString
				.fldDurationHr = s.DurationHr
				.fldDurationMin = s.DurationMin
				' Start and end date are both the single ScheduleDate, so the new group covers one
				' day.
				.fldEndDate = s.ScheduleDate
				.fldNotes = s.Notes
				.fldPersonal = s.Personal
				.fldPopup = s.Popup
				.fldPrintClientReminder = s.PrintClientReminder
				.fldProjectID = s.ProjectID
				.fldReminderOn = s.ReminderOn
				.fldReminderTime = s.ReminderTime
				.fldReminderUnit = s.ReminderUnit
				.fldReminderValue = s.ReminderValue
				.fldRemindEveryDay = True
				.fldScheduleTypeID = s.TypeID
				.fldStartDate = s.ScheduleDate
				.fldTime = s.ScheduleBeginTime
				db.tblScheduleMultiples.InsertOnSubmit(schMU)
				' The insert must be submitted before the next line reads fldScheduleMultipleID,
				' because LINQ to SQL fills the generated key only after SubmitChanges.
				SubmitChanges(db)
				muID = .fldScheduleMultipleID
				s.ScheduleMultipleID = muID
			End With
		End If
		' The group's existing staff rows are checked first, and the method leaves early if empID
		' is already linked. Calling it twice for the same employee therefore adds no second row.
		Dim dt = ScalarConnection.DTable("SELECT * FROM tblScheduleMultipleStaff WHERE fldScheduleMultipleID = " & muID)
		For Each dr As DataRow In dt.Rows
			If dr("fldStaffID") = empID Then
				Exit Sub
			End If
		Next
		Dim stf As New tblScheduleMultipleStaff
		With stf
			.fldScheduleMultipleID = muID
			.fldStaffID = empID
		End With
		db.tblScheduleMultipleStaffs.InsertOnSubmit(stf)
		SubmitChanges(db)

	End Sub
#Region "Repeating Events"
	''' <summary>
	''' Create the records for the repeating events.
	''' </summary>
	''' <param name="data"></param>
	''' <param name="dates"></param>
	''' <remarks></remarks>
	Public Sub CreateRepeatingAppointment(ByRef data As RepeatingApptData, ByRef dates As List(Of Date))
		' The repeat row is created and submitted before the loop so that every generated
		' occurrence can carry its ID. Each date in dates becomes one new Schedule from AddNew.
		Dim repID As Integer = CreateRepeatingRecord(data)
		' The lock is taken on the list object itself, so other code that locks the same list
		' cannot change it while it is being walked.
		SyncLock dates
			For Each d As DateTime In dates
				Dim newSch = AddNew()
				newSch.EmployeeID = data.EmployeeID
				newSch.ContactID = data.ContactID
				newSch.ContactName = data.ContactName
				newSch.Location = data.LocationID
				newSch.TypeID = data.ScheduleTypeID
				newSch.StatusCodeID = data.StatusID
				newSch.ProjectID = data.ProjectID

				' Begin and end come from StealTime applied to each date and the root's times. The
				' durations below are then forced back to the root's values if SetBeginEndTime
				' left different ones.
				newSch.SetBeginEndTime(StealTime(d, data.Root.BeginTime), StealTime(d, data.Root.EndTime), False)

				If newSch.DurationHr <> data.Root.DurationHr Then
					newSch.DurationHr = data.Root.DurationHr
				End If
				If newSch.DurationMin <> data.Root.DurationMin Then
					newSch.DurationMin = data.Root.DurationMin
				End If
				newSch.WorkCodeID = data.WorkCodeID
				newSch.EditString = data.DisplayAs
				newSch.Notes = data.Notes
				newSch.ScheduleRepeatID = repID
				newSch.CreatedDate = Date.Now
				newSch.Priority = data.Priority

				newSch.ReminderOn = data.ReminderOn
				newSch.ReminderUnit = data.ReminderUnit
				newSch.ReminderValue = data.ReminderValue

				newSch.Popup = data.PopupOn
				newSch.PopupUnit = data.PopupUnit
				newSch.PopupValue = data.PopupValue
				' IsAllDay is only assigned when true; otherwise the new item keeps whatever value
				' AddNew gave it.
				If data.IsAllDay Then newSch.IsAllDay = data.IsAllDay

				If data.MultiEmployees IsNot Nothing Then
					newSch.AssociatedEmployees = data.MultiEmployees
				End If

			Next
		End SyncLock
		' The root joins the series through the same ID. A single Save after the loop persists all
		' the new occurrences together.
		data.Root.ScheduleRepeatID = repID
		Save()
	End Sub
	''' <summary>
	''' Create a repeating record record.
	''' </summary>
	''' <param name="data"></param>
	''' <returns></returns>
	''' <remarks></remarks>
	Private Function CreateRepeatingRecord(ByRef data As RepeatingApptData) As Integer
		Dim rptSchedule As New tblScheduleRepeat
		With rptSchedule
			.fldCreatedDate = Date.Now
			.fldCreatedStaffID = GetEmployeeID()
			.fldDisplayAs = data.DisplayAs
			.fldLocationID = data.LocationID
			.fldScheduleContactID = data.ContactID
			.fldScheduleEmployeeID = data.EmployeeID
			.fldScheduleProjectID = data.ProjectID
			.fldScheduleTypeID = data.ScheduleTypeID
			.fldStatusID = data.StatusID
			.fldWorkCodeID = data.WorkCodeID
			.IsAllDay = data.IsAllDay
		End With
		db.tblScheduleRepeats.InsertOnSubmit(rptSchedule)
		SubmitChanges(db)
		' The key is read only after SubmitChanges, which fills it from the database.
		Return rptSchedule.fldScheduleRepeatID
	End Function
	''' <summary>
	''' Update all appointments connected to this appointment.
	''' </summary>
	''' <param name="appt"></param>
	''' <remarks></remarks>
	Public Sub UpdateRepeatingAppointments(ByRef appt As Schedule)
		'' If this is part of a repeating schedule, go update all the events that fall within the unmodified days.

		Dim repeatID = appt.ScheduleRepeatID
		Dim tSched = (From x In db.tblSchedules Where x.fldScheduleRepeatID = repeatID)
		Dim rptSch = (From x In db.tblScheduleRepeats Where x.fldScheduleRepeatID = repeatID)
		' Count runs the repeat-row query. When no repeat row matches, as with an ID of 0 or a
		' deleted series, nothing is changed at all.
		If rptSch.Count = 0 Then Exit Sub
		'' Update the scheduleRepeat record
		For Each r In rptSch
			With r
				.fldDisplayAs = appt.EditString
				.fldLocationID = appt.Location
				.fldScheduleContactID = appt.ContactID
				.fldScheduleEmployeeID = appt.EmployeeID
				.fldScheduleProjectID = appt.ProjectID
				.fldScheduleTypeID = appt.TypeID
				.fldStatusID = appt.StatusCodeID
				.fldWorkCodeID = appt.WorkCodeID
				.IsAllDay = appt.IsAllDay
			End With
		Next
		'' Update the tblSchedule records that haven't been modified from their scheduleRepeat information
		For Each s In tSched
			Dim itm As New Schedule(s)
			' Completed occurrences keep their own values, and appt itself is skipped; every other
			' occurrence is overwritten with appt's fields.
			If (itm.Completed = False) And (appt.ScheduleID <> itm.ScheduleID) Then
				'' Unmodified, so we can update
				AddHandlers(itm)
				' Each occurrence's times go through StealTime with appt's times, the same pairing
				' used when the series was built. ScheduleDate is then reset to the new begin.
				itm.SetBeginEndTime(StealTime(itm.BeginTime, appt.BeginTime), StealTime(itm.EndTime, appt.EndTime), False)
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
				Save(itm)
				RemoveHandlers(itm)
			End If
		Next

		' This commits the edits made to the tracked tblScheduleRepeat rows in the first loop.
		SubmitChanges(db)
	End Sub

	''' <summary>
	''' Delete all of the appointments that occur within this repeating schedule
	''' </summary>
	''' <param name="repeatID"></param>
	''' <remarks></remarks>
	Public Sub DeleteRepeatingGroup(ByVal repeatID As Integer)
		Dim rptSch = (From x In db.tblScheduleRepeats Where x.fldScheduleRepeatID = repeatID)
		' Completed occurrences are kept. The Is Nothing test also selects rows whose completed
		' flag is null, which a plain <> True comparison would leave out in SQL.
		Dim tSched = (From x In db.tblSchedules Where x.fldScheduleRepeatID = repeatID And (x.fldScheduleCompleted <> True OrElse x.fldScheduleCompleted Is Nothing))

		Dim idList = (From x In tSched Select x.fldScheduleID)
		' Matching items are dropped from the in-memory list, so the manager no longer holds
		' appointments that are about to be deleted.
		RemoveAll(Function(x) idList.Contains(x.ScheduleID))

		Dim currentEventQuery As String = ""
		For Each cal As tblSchedule In tSched
			If currentEventQuery <> "" Then currentEventQuery += vbNewLine
			' One DELETE statement per occurrence is joined with newlines into a single batch, run
			' only when at least one occurrence matched.
			currentEventQuery += $"DELETE FROM tblCurrentEvents WHERE fldEventTypeID = {3L} AND fldID = {cal.fldScheduleID};"

		Next
		If currentEventQuery <> "" Then RunSQL(currentEventQuery)
		' The Count checks skip empty deletes. Repeat and schedule rows are removed in the one
		' SubmitChanges below, and the activity list is refreshed afterwards.
		If rptSch.Count > 0 Then db.tblScheduleRepeats.DeleteAllOnSubmit(rptSch)
		If tSched.Count > 0 Then db.tblSchedules.DeleteAllOnSubmit(tSched)

		SubmitChanges(db)
		'' Update the activities list 
		RefreshActivityList()
	End Sub
#End Region
	''' <summary>
	''' Walks every loaded appointment; paired with RemoveHandlers() below.
	''' </summary>
	Private Sub AddHandlers()
		For Each appt In Me
			AddHandlers(appt)
		Next
	End Sub
	Private Sub RemoveHandlers()
		For Each appt In Me
			RemoveHandlers(appt)
		Next
	End Sub

	Private Sub AddHandlers(itm As Schedule)
		' Both multiple-group events share MultipleGroupHandler. Any handler added here needs a
		' matching removal in RemoveHandlers(itm).
		AddHandler itm.AppointmentCompleted, AddressOf AppointmentCompletedHandler
		AddHandler itm.CreateRepeatingGroupRequested, AddressOf CreateRepeatingGroupHandler
		AddHandler itm.CreateMultipleGroupRequested, AddressOf MultipleGroupHandler
		AddHandler itm.UpdateMultipleGroupRequested, AddressOf MultipleGroupHandler
		AddHandler itm.UpdateRepeatingGroupRequested, AddressOf UpdateRepeatingHandler
		AddHandler itm.SomethingImportantChanged, AddressOf SomethingHandler
	End Sub
	Private Sub RemoveHandlers(itm As Schedule)

		RemoveHandler itm.AppointmentCompleted, AddressOf AppointmentCompletedHandler
		RemoveHandler itm.CreateRepeatingGroupRequested, AddressOf CreateRepeatingGroupHandler
		RemoveHandler itm.CreateMultipleGroupRequested, AddressOf MultipleGroupHandler
		RemoveHandler itm.UpdateMultipleGroupRequested, AddressOf MultipleGroupHandler
		RemoveHandler itm.UpdateRepeatingGroupRequested, AddressOf UpdateRepeatingHandler
		RemoveHandler itm.SomethingImportantChanged, AddressOf SomethingHandler
		' After the six named handlers are removed, the item is also passed to
		' cEventHelper.RemoveAllEventHandlers.
		cEventHelper.RemoveAllEventHandlers(itm)

	End Sub
	Friend Sub OnAppointmentCompleted(ByRef appt As Schedule)
		' The flag is set before the event is raised, so handlers already see it set.
		NeedToNotifyOthers = True
		RaiseEvent AppointmentCompleted(appt)
	End Sub
	Friend Sub Appointment_SomethingImportantChanged(appt As Schedule)
		NeedToNotifyOthers = True
		' NotifyList is changed only under its lock, and the Contains test keeps each appointment
		' in it at most once.
		SyncLock NotifyList
			If NotifyList.Contains(appt) = False Then NotifyList.Add(appt)
		End SyncLock
	End Sub
	Private Function AlreadyInList(scheduleID As Integer, employeeID As Integer) As Boolean
		Dim itm As Long
		' Counts in-memory items matching both IDs; any count above zero means true.
		itm = (Aggregate x In Me
			   Where x.ScheduleID = scheduleID And x.EmployeeID = employeeID
			   Into LongCount())

		Return itm > 0
	End Function
	''' <summary>
	''' Returns a single appointment.  If appointment is not already in the Manager list, we'll add it to both the list and the manager.
	''' </summary>
	''' <param name="scheduleID"></param>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Function [Get](scheduleID As Integer) As Schedule
		' The loaded list is searched first. Only on a miss is the database read, and a found row
		' is wrapped and added. The result is Nothing when neither source has the ID.
		Dim sch As Schedule = Me.FirstOrDefault(Function(x) x.ScheduleID = scheduleID)
		If sch Is Nothing Then
			Dim row = db.tblSchedules.FirstOrDefault(Function(x) x.fldScheduleID = scheduleID)
			If row IsNot Nothing Then
				sch = New Schedule(row)
				Add(sch)
			End If
		End If
		Return sch
	End Function
	''' <summary>
	''' Determines if the date/time is available.  Returns true if it is available.  Otherwise, false.  
	''' </summary>
	''' <param name="employeeID">Employee to check for</param>
	''' <param name="dtDateTime">DateTime to check for</param>
	''' <returns>Boolean</returns>
	''' <remarks></remarks>
	Public Shared Function IsTimeAvailable(ByVal employeeID As Integer, ByVal dtDateTime As Date) As Boolean
		' With no availability rows for that date, every time counts as available. With rows, the
		' time must fall in some span with begin <= time < end. For a 9:00–17:00 span, 9:00 is
		' available and 17:00 is not.
		IsTimeAvailable = True
		Using am As New AvailabilityManager(employeeID, dtDateTime.Date)
			If am.Count > 0 Then
				IsTimeAvailable = False
				For Each a As Availability In am
					If a.AvailablilityBegin <= dtDateTime AndAlso a.AvailabilityEnd > dtDateTime Then IsTimeAvailable = True
				Next
			End If
		End Using
	End Function
	''' <summary>
	''' Determines if the date/time is available.  Returns true if it is available.  Otherwise, false.  
	''' </summary>
	''' <param name="employeeID">Employee to check for</param>
	''' <param name="dtDuration">DateTimeDuration to check for</param>
	''' <returns>Boolean</returns>
	''' <remarks></remarks>
	Public Shared Function IsTimeAvailable(ByVal employeeID As Integer, ByVal dtDuration As DateTimeDuration) As Boolean
		IsTimeAvailable = True
		Using am As New AvailabilityManager(employeeID, dtDuration.Date)
			If am.Count > 0 Then
				IsTimeAvailable = False
				''' If the endTime fits within an Available time span or matches the end time
				For Each a As Availability In am
					' Either check passing is enough. The end may equal a span's end, while the
					' start must be before it. For a 9:00–12:00 span, an 11:00–13:00 appointment
					' passes on its start even though it runs past the span.
					If a.AvailablilityBegin < dtDuration.EndDateTime AndAlso a.AvailabilityEnd >= dtDuration.EndDateTime Then
						IsTimeAvailable = True
					End If
					If a.AvailablilityBegin <= dtDuration.DateTime AndAlso a.AvailabilityEnd > dtDuration.DateTime Then
						IsTimeAvailable = True
					End If
				Next
			End If
		End Using
	End Function

	Public Shared Function IsAvailabilitySet(ByVal employeeID As Integer, ByVal dt As Date) As Boolean
		IsAvailabilitySet = True
		Using am As New AvailabilityManager(employeeID, dt)
			' The initial True is always overwritten; the result is just whether any availability
			' rows exist for that date.
			IsAvailabilitySet = am.Count > 0
		End Using
	End Function
	Public Function GetScheduleByID(ByVal ScheduleID As Integer) As Schedule
		' Only the loaded list is searched; unlike Get, a miss returns Nothing without reading the
		' database.
		Dim IsNotHoliday = (From x As Schedule In Me Where x.ScheduleID = ScheduleID)
		If IsNotHoliday.Count > 0 Then Return IsNotHoliday(0)
		Return Nothing
	End Function

	Public Sub GetApptsInRange(ByVal dtBegin As Date, dtEnd As Date)
		' Both range ends are inclusive. Rows whose ID is already loaded are skipped, so repeated
		' calls add no duplicates.
		Dim cal = (From x In db.tblSchedules Where (x.fldScheduleDate >= dtBegin) And (x.fldScheduleDate <= dtEnd))
		Dim myids = (From x As Schedule In Me Select x.ScheduleID).ToList
		For Each c In cal
			If Not myids.Contains(c.fldScheduleID) Then
				'' This appointment is not currently in the list
				Me.Add(New Schedule(c))
			End If
		Next
	End Sub

	Private Function GetExcludedContactList() As List(Of Integer)
		Dim excludedIDs As New List(Of Integer)
		' The new empty list is replaced by the cached setting, which is returned as is.
		excludedIDs = CachedSettings.ScheduleExcludedContactIDs

		Return excludedIDs
	End Function
	''' <summary>
	''' This routine will convert appointments outside of the activity list criteria to "posted" unreminded appointments.
	''' </summary>
	''' <remarks></remarks>
	Public Sub ValidateActivityListSettings()
		Dim itms = Where(Function(x)
							 Return x.ReminderOn
						 End Function)
		For Each itm In itms
			If itm.ReminderOn Then
				' Reminders whose unit and value are both 1 or less are changed to unit 3 and
				' value 15 before the reminder time is recomputed.
				If CInt(itm.ReminderUnit) <= 1 AndAlso CInt(itm.ReminderValue) <= 1 Then
					itm.ReminderUnit = 3
					itm.ReminderValue = 15
				End If
				itm.ReminderTime = GetReminderDate(itm.ReminderTime, itm.ReminderUnit, itm.ReminderValue)
			End If
		Next
		' One Save persists every reminder changed in the loop.
		Save()
	End Sub

	Public Sub Dispose() Implements IDisposable.Dispose
		' Handlers are removed from each loaded item and from the manager itself before the base
		' class is disposed.
		RemoveHandlers()
		cEventHelper.RemoveAllEventHandlers(Me)
		MyBase.Dispose()
	End Sub
End Class
