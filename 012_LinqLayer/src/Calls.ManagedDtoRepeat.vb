' Wraps one tblCall row so it can be edited as a call record and shown as a calendar item. Each
' getter reads its row field through Utility.nz with a fallback default. Most setters write only
' when the value differs or the field is still null, then set HasChanged and often raise
' ChangeSeverity. The parameterless constructor builds a new row seeded from the current employee
' and clock, while the other constructor wraps an existing row. Calendar-facing values such as
' BeginTime, EndTime, Display and BackColor are computed from stored fields. Setters that change
' what a calendar shows raise DataChanged so views can refresh.
Imports Telerik.WinControls.UI

Public Class Calls
       Inherits ManagedDTO
       Implements ICalendarEvent
       ''' <summary>
       ''' Backing field for ShowInitialsOnDisplay; when it is True, Display puts the initials of
       ''' the CallFor employee in front of the usual text.
       ''' </summary>
       Private _ShowInitialsOnDisplay As Boolean
       ''' <summary>
       ''' The sender is declared ByRef, but the class raises these events with Me, which cannot be
       ''' assigned, so a handler that reassigns sender does not replace this object.
       ''' </summary>
       Public Delegate Sub CallEventHandler(ByRef sender As Calls)
       ''' <summary>
       ''' Raised only from the Completed setter, and only after the row has accepted True and the
       ''' completion stamps have been written.
       ''' </summary>
       Public Shadows Event CallCompleted As CallEventHandler
       Public Shadows Event CallUnCompleted As CallEventHandler
       ''' <summary>
       ''' Shared images are loaded once for the type; every instance returns the same Image objects
       ''' from BackImage and DocImage, so callers must not dispose them.
       ''' </summary>
       Private Shared _ico As Image = My.Resources.ico_call
       Private Shared _doc As Image = My.Resources.Icon_Folder
       ''' <summary>
       ''' Backing store for ResourceID; it lives only in memory and is not written to the row.
       ''' </summary>
       Private _recid As Integer

       ''' <summary>
       ''' Raised with Me by setters that change what a calendar shows: BeginTime, EndTime,
       ''' EditString, BudgetHours, Completed, TypeID, ShowOnCalendar and IsAllDay.
       ''' </summary>
       Public Shadows Event DataChanged(ByVal obj As ICalendarEvent) Implements ICalendarEvent.DataChanged
       ''' <summary>
       ''' Only the parameterless constructor sets this to True; wrapping an existing row leaves it
       ''' False.
       ''' </summary>
       Private _isnew As Boolean = False
       Public ReadOnly Property IsNew As Boolean
           Get
               Return _isnew
           End Get
       End Property

       ''' <summary>
       ''' Gives the base class untyped access to the row; the setter uses CType, so assigning an
       ''' object that is not a tblCall throws InvalidCastException.
       ''' </summary>
       Public Overrides Property DataSource() As Object
           Get
               Return CallsTable
           End Get
           Set(ByVal value As Object)
               CallsTable = CType(value, tblCall)
           End Set
       End Property

       ''' <summary>
       ''' CallsTable must be assigned before any other step, because every property below
       ''' dereferences it. Each seeded field starts null, so every setter here writes its value and
       ''' sets HasChanged even though nothing has been saved yet.
       ''' </summary>
       Public Sub New()
           _isnew = True
           CallsTable = New tblCall
           CreatedBy = Utility.GetEmployeeID
           CreatedDate = Date.Now
           CallFor = Utility.GetEmployeeID
           CallDate = Date.Now
           CallTime = Date.Now
           ' Reads CallDate back after it has been set, so the reminder starts at midnight of the
           ' call day; moving this line above the CallDate assignment would make it use the
           ' null-date fallback.
           ReminderDateTime = CallDate.Date
           Popup = True
       End Sub

       ''' <summary>
       ''' Wraps a row that already exists; the identity is taken from fldCallID straight away
       ''' rather than waiting for the first Identity read.
       ''' </summary>
       Public Sub New(ByVal CallTable As tblCall)
           _isnew = False
           CallsTable = CallTable
           _identity = AppointmentID
       End Sub

       Private _CallsTable As tblCall
       Public Property CallsTable() As tblCall
           Get
               Return _CallsTable
           End Get
           Set(ByVal value As tblCall)
               _CallsTable = value
           End Set
       End Property

       ''' <summary>
       ''' For a new call _identity is 0 until a non-zero fldCallID appears, for example after an
       ''' insert assigns one; the first read after that caches it, and later changes to
       ''' AppointmentID are not picked up.
       ''' </summary>
       Public Overrides ReadOnly Property Identity() As Integer
           Get
               If _identity = 0 Then _identity = AppointmentID
               Return _identity
           End Get
       End Property
       ''' <summary>
       ''' Maps directly to fldCallID and does not change ChangeSeverity, unlike the scheduling
       ''' fields.
       ''' </summary>
       Public Property AppointmentID() As Integer
           Get
               Return CallsTable.fldCallID
           End Get
           Set(ByVal value As Integer)
               If value = AppointmentID Then Exit Property
               CallsTable.fldCallID = value
               HasChanged = True
           End Set
       End Property
       Public Property ContactID() As Integer Implements ICalendarEvent.ContactID
           Get
               Return CType(Utility.nz(CallsTable.fldContactID, 0), Integer)
           End Get
           Set(ByVal value As Integer)
               ' Setters skip the write only when the value matches AND the field already holds a
               ' value, so writing 0 into a null fldContactID still stores an explicit 0 and marks
               ' the row changed.
               If value = ContactID AndAlso CallsTable.fldContactID.HasValue Then Exit Property
               CallsTable.fldContactID = value
               HasChanged = True
               ChangeSeverity = SeverityLevel.Major
           End Set
       End Property
       Public Property CallDate() As Date
           Get
               Return Utility.nz(CallsTable.fldCallDate, Utility.NullDate)
           End Get
           Set(ByVal value As Date)
               ' Only the date part is stored and compared, so setting 15:00 on a day that is
               ' already stored is a no-op; BeginTime takes its time from CallTime instead.
               If CallDate = value.Date AndAlso CallsTable.fldCallDate.HasValue Then Exit Property
               CallsTable.fldCallDate = value.Date
               HasChanged = True
               ChangeSeverity = SeverityLevel.Major
           End Set
       End Property

       Public Property CallTime() As Date
           Get
               Return Utility.nz(CallsTable.fldCallTime, Utility.NullDate)
           End Get
           Set(ByVal value As Date)
               ' Moves the time of day onto 30 December 1899, the OLE Automation base date used
               ' for time-only values, and drops milliseconds; 14:35:20.750 on any day becomes
               ' 1899-12-30 14:35:20 before it is compared.
               value = New Date(1899, 12, 30, value.Hour, value.Minute, value.Second)
               If value = CallTime AndAlso CallsTable.fldCallTime.HasValue Then Exit Property
               CallsTable.fldCallTime = value
               HasChanged = True
               ChangeSeverity = SeverityLevel.Major
           End Set
       End Property
       Public ReadOnly Property Display As String Implements ICalendarEvent.Display
           Get
               ' desc starts as Nothing; in VB, &= treats Nothing as an empty string, so the text
               ' is built correctly whether or not the initials prefix was added.
               Dim desc As String
               If ShowInitialsOnDisplay Then desc = String.Format("{0} ", DataStoreRepository.GetEmployeeInitials(CallFor))
               ' A positive TypeID adds the schedule type description, giving "<company> - <type>
               ' - <subject>"; otherwise the text is "<company> - <subject>". Either way it may be
               ' prefixed by "<initials> ".
               If TypeID > 0 Then
                   desc &= String.Format("{0} - {1} - {2}", Utility.GetCompanyName(ContactID), DataStoreRepository.GetScheduleTypeDescription(CType(TypeID, Integer)), EditString)
               Else : desc &= String.Format("{0} - {1}", Utility.GetCompanyName(ContactID), EditString)
               End If
               Return desc
           End Get
       End Property
       Public Property BeginTime() As Date Implements ICalendarEvent.BeginTime
           Get
               ' Calendar start is produced by Utility.StealTime from the two separately stored
               ' fields, CallDate and CallTime.
               Return Utility.StealTime(CallDate, CallTime)
           End Get
           Set(ByVal value As Date)
               ' The same value feeds both setters: CallDate keeps its date part and CallTime
               ' keeps its time part. DataChanged is raised even when neither field actually
               ' changed.
               CallDate = value
               CallTime = value
               RaiseEvent DataChanged(Me)
           End Set
       End Property
       Public Property EndTime() As Date Implements ICalendarEvent.EndTime
           Get
               ' End is derived, not stored: a begin of 09:00 with BudgetHours 1.5 gives an end of
               ' 10:30.
               Return BeginTime.AddHours(BudgetHours)
           End Get
           Set(ByVal value As Date)
               ' Stores the span as BudgetHours; 09:00 to 11:15 becomes 2.25, and an end before
               ' the begin gives negative hours. The BudgetHours setter raises DataChanged itself,
               ' so a real change raises it twice.
               If BudgetHours = value.Subtract(BeginTime).TotalHours Then Exit Property
               BudgetHours = value.Subtract(BeginTime).TotalHours
               RaiseEvent DataChanged(Me)
           End Set
       End Property
       Public Property CallFor() As Integer
           Get
               Return CType(Utility.nz(CallsTable.fldFor, 0), Integer)
           End Get
           Set(ByVal value As Integer)
               If value = CallFor AndAlso CallsTable.fldFor.HasValue Then Exit Property
               CallsTable.fldFor = value
               HasChanged = True
               ChangeSeverity = SeverityLevel.Major
           End Set
       End Property

       Public Property CallFrom() As String
           Get
               Return CStr(Utility.nz(CallsTable.fldFrom, ""))
           End Get
           Set(ByVal value As String)
               ' For strings, a null field counts as different, so writing "" into a null fldFrom
               ' stores an empty string and marks the row changed.
               If value = CallFrom AndAlso Not CallsTable.fldFrom Is Nothing Then Exit Property
               CallsTable.fldFrom = value
               HasChanged = True
           End Set
       End Property
       Public Property EditString As String Implements ICalendarEvent.EditString
           Get
               Return CType(Utility.nz(CallsTable.fldSubject, ""), String)
           End Get
           Set(ByVal value As String)
               ' The subject is cut to 100 characters before the comparison, so a longer value
               ' whose first 100 characters match the stored subject is a no-op.
               If value.Length > 100 Then value = value.Substring(0, 100)
               If value = EditString AndAlso Not CallsTable.fldSubject Is Nothing Then Exit Property
               CallsTable.fldSubject = value
               HasChanged = True
               ' DataChanged fires before ChangeSeverity is raised, so handlers still see the
               ' previous severity.
               RaiseEvent DataChanged(Me)
               ChangeSeverity = SeverityLevel.Major
           End Set
       End Property
       Public Property Notes() As String
           Get
               Return CType(Utility.nz(CallsTable.fldNotes, ""), String)
           End Get
           Set(ByVal value As String)
               If value = Notes AndAlso Not CallsTable.fldNotes Is Nothing Then Exit Property
               CallsTable.fldNotes = value
               HasChanged = True
               ChangeSeverity = SeverityLevel.Major
           End Set
       End Property
       Public Property ReturnedYourCall() As Boolean
           Get
               Return CType(Utility.nz(CallsTable.fldReturnedYourCall, False), Boolean)
           End Get
           Set(ByVal value As Boolean)
               If value = ReturnedYourCall AndAlso CallsTable.fldReturnedYourCall.HasValue Then Exit Property
               CallsTable.fldReturnedYourCall = value
               HasChanged = True
           End Set
       End Property
       Public Property PleaseCallBack() As Boolean
           Get
               Return CType(Utility.nz(CallsTable.fldPleaseCallBack, False), Boolean)
           End Get
           Set(ByVal value As Boolean)
               If value = PleaseCallBack AndAlso CallsTable.fldPleaseCallBack.HasValue Then Exit Property
               CallsTable.fldPleaseCallBack = value
               HasChanged = True
           End Set
       End Property
       Public Property WillCallagain() As Boolean
           Get
               Return CType(Utility.nz(CallsTable.fldWillCallAgain, False), Boolean)
           End Get
           Set(ByVal value As Boolean)
               If value = WillCallagain AndAlso CallsTable.fldWillCallAgain.HasValue Then Exit Property
               CallsTable.fldWillCallAgain = value
               HasChanged = True
           End Set
       End Property
       Public Property CallTaker() As Integer
           Get
               Return CType(Utility.nz(CallsTable.fldCallTaker, 0), Integer)
           End Get
           Set(ByVal value As Integer)
               If value = CallTaker AndAlso CallsTable.fldCallTaker.HasValue Then Exit Property
               CallsTable.fldCallTaker = value
               HasChanged = True
           End Set
       End Property
       Public Property Completed() As Boolean Implements ICalendarEvent.Completed
           Get
               Return CType(Utility.nz(CallsTable.fldCompleted, False), Boolean)
           End Get
           Set(ByVal value As Boolean)
               ' No-op only when the state is unchanged and already stored; every other path below
               ' ends by marking the row changed at Major severity.
               If value = Completed AndAlso CallsTable.fldCompleted.HasValue Then Exit Property
               Dim OK As Boolean
               ' The company option makes completion depend on the checklist. The check runs for
               ' both True and False requests: with the option on and any unfinished item, the
               ' refusal branch stores False whichever value was asked for.
               If MyCompany.Cache.MyCompany2.CompleteCheckListBeforeTask = True Then
                   ' Reading CheckListItems may create and load the manager at this point.
                   OK = CheckListItems.Where(Function(c) Not c.Completed).Count = 0
               Else : OK = True
               End If
               If OK Then
                   CallsTable.fldCompleted = value
                   ' Completing stamps the current employee and time, marks every checklist item
                   ' complete and saves the checklist immediately, separately from any later save
                   ' of this call.
                   If value Then
                       CompletedStaffID = Utility.GetEmployeeID
                       CompletedTime = Date.Now
                       DateCompleted = Now
                       For Each li As CheckList In CheckListItems
                           li.Completed = True
                       Next
                       CheckListItems.Save()
                   Else : CompletedStaffID = 0
                       CompletedTime = Utility.NullDate
                       DateCompleted = Utility.NullDate
                   End If
                   ' Events are raised only after the row and stamps are updated, so handlers see
                   ' the new state.
                   If value Then
                       RaiseEvent CallCompleted(Me)
                       RaiseEvent DataChanged(Me)
                   Else : RaiseEvent CallUnCompleted(Me)
                       RaiseEvent DataChanged(Me)
                   End If
               Else
                   ' Refusal forces the call back to incomplete, clears the stamps and shows a
                   ' modal message box, so this setter blocks until the user dismisses it.
                   CallsTable.fldCompleted = False
                   CompletedStaffID = 0
                   CompletedTime = Utility.NullDate
                   DateCompleted = Utility.NullDate
                   MsgBox("You must complete all Checklist items for this Call before you can complete the Call.", MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "PelriNor WorkSpace™")
               End If
               ' Reached on both the accepted and the refused path, so a refused completion still
               ' marks the row changed.
               ChangeSeverity = SeverityLevel.Major
               HasChanged = True
           End Set
       End Property
       Public Property Priority() As Integer Implements ICalendarEvent.Priority
           Get
               ' A null priority reads as 3.
               Return CType(Utility.nz(CallsTable.fldPriority, 3), Integer)
           End Get
           Set(ByVal value As Integer)
               ' Writing 3 to a null priority is a no-op, so null stays null and still reads as 3.
               ' Other values are narrowed to Short, and values outside the Short range overflow
               ' during conversion.
               If value = Priority AndAlso (CallsTable.fldPriority.HasValue OrElse value = 3) Then Exit Property
               CallsTable.fldPriority = CType(value, Short)
               HasChanged = True
           End Set
       End Property

       Public Property DateCompleted() As Date
           Get
               Return Utility.nz(CallsTable.fldCallDateCompleted, Utility.NullDate)
           End Get
           Set(ByVal value As Date)
               If DateCompleted = value AndAlso CallsTable.fldCallDateCompleted.HasValue Then Exit Property
               CallsTable.fldCallDateCompleted = value
               HasChanged = True
           End Set
       End Property
       Public Property Results() As String
           Get
               Return CType(Utility.nz(CallsTable.fldCallResults, ""), String)
           End Get
           Set(ByVal value As String)
               If value = Results AndAlso Not CallsTable.fldCallResults Is Nothing Then Exit Property
               CallsTable.fldCallResults = value
               HasChanged = True
               ' Raises severity to at least Moderate but never lowers a Major level already set
               ' by another setter.
               If ChangeSeverity < SeverityLevel.Moderate Then ChangeSeverity = SeverityLevel.Moderate
           End Set
       End Property
       Public Property OutGoing() As Boolean
           Get
               Return CType(Utility.nz(CallsTable.fldCallOutGoing, False), Boolean)
           End Get
           Set(ByVal value As Boolean)
               ' Writes whenever the value differs or the stored flag is currently null.
               If value <> OutGoing OrElse Not CallsTable.fldCallOutGoing.HasValue Then
                   CallsTable.fldCallOutGoing = value
                   HasChanged = True
               End If
           End Set
       End Property
       Public Property ProjectID() As Integer? Implements ICalendarEvent.ProjectID
           Get
               ' A null project reads as 0, never as Nothing.
               Return CType(Utility.nz(CallsTable.fldCallProjectID, 0), Integer?)
           End Get
           Set(ByVal value As Integer?)
               ' Nothing is normalized to 0. With a null field, 0 is not written because the
               ' getter already returns 0, while 5 is written. With a stored 7, writing 0 stores
               ' an explicit 0.
               value = If(value.HasValue, value, 0)
               If value <> ProjectID OrElse (CallsTable.fldCallProjectID.HasValue = False AndAlso value <> 0) Then
                   CallsTable.fldCallProjectID = value
                   HasChanged = True
               End If
           End Set
       End Property
       Public Property Popup() As Boolean
           Get
               Return CType(Utility.nz(CallsTable.fldCallPopup, False), Boolean)
           End Get
           Set(ByVal value As Boolean)
               If value = Popup AndAlso CallsTable.fldCallPopup.HasValue Then Exit Property
               CallsTable.fldCallPopup = value
               HasChanged = True
           End Set
       End Property
       Public Property ReminderDateTime() As Date
           Get
               Return Utility.nz(CallsTable.fldCallReminderDateTime, Utility.NullDate)
           End Get
           Set(ByVal value As Date)
               If ReminderDateTime = value AndAlso CallsTable.fldCallReminderDateTime.HasValue Then Exit Property
               CallsTable.fldCallReminderDateTime = value
               HasChanged = True
           End Set
       End Property
       Public Property PleaseCall() As Boolean
           Get
               Return CType(Utility.nz(CallsTable.fldPleaseCall, False), Boolean)
           End Get
           Set(ByVal value As Boolean)
               If value = PleaseCall AndAlso CallsTable.fldPleaseCall.HasValue Then Exit Property
               CallsTable.fldPleaseCall = value
               HasChanged = True
           End Set
       End Property
       Public Property WantsToSeeYou() As Boolean
           Get
               Return CType(Utility.nz(CallsTable.fldWantsToSeeYou, False), Boolean)
           End Get
           Set(ByVal value As Boolean)
               If value = WantsToSeeYou AndAlso CallsTable.fldWantsToSeeYou.HasValue Then Exit Property
               CallsTable.fldWantsToSeeYou = value
               HasChanged = True
           End Set
       End Property
       Public Property TaskList() As Boolean
           Get
               Return CType(Utility.nz(CallsTable.fldTaskList, False), Boolean)
           End Get
           Set(ByVal value As Boolean)
               If value = TaskList AndAlso CallsTable.fldTaskList.HasValue Then Exit Property
               CallsTable.fldTaskList = value
               HasChanged = True
           End Set
       End Property
       Public Property CameToSeeYou() As Boolean
           Get
               Return CType(Utility.nz(CallsTable.fldCameToSeeYou, False), Boolean)
           End Get
           Set(ByVal value As Boolean)
               If value = CameToSeeYou AndAlso CallsTable.fldCameToSeeYou.HasValue Then Exit Property
               CallsTable.fldCameToSeeYou = value
               HasChanged = True
           End Set
       End Property
       Public Property Telephoned() As Boolean
           Get
               Return CType(Utility.nz(CallsTable.fldTelephoned, False), Boolean)
           End Get
           Set(ByVal value As Boolean)
               If value = Telephoned AndAlso CallsTable.fldTelephoned.HasValue Then Exit Property
               CallsTable.fldTelephoned = value
               HasChanged = True
           End Set
       End Property
       Public Property HistoryID() As Integer
           Get
               Return CType(Utility.nz(CallsTable.fldHistoryID, 0), Integer)
           End Get
           Set(ByVal value As Integer)
               If value = HistoryID AndAlso CallsTable.fldHistoryID.HasValue Then Exit Property
               CallsTable.fldHistoryID = value
               HasChanged = True
           End Set
       End Property
       Public Property SentToTimeCard() As Boolean
           Get
               Return CType(Utility.nz(CallsTable.fldSentToTimeCard, False), Boolean)
           End Get
           Set(ByVal value As Boolean)
               If value = SentToTimeCard AndAlso CallsTable.fldSentToTimeCard.HasValue Then Exit Property
               CallsTable.fldSentToTimeCard = value
               HasChanged = True
           End Set
       End Property
       Public Property CreatedBy() As Integer
           Get
               Return CType(Utility.nz(CallsTable.fldCreatedByID, 0), Integer)
           End Get
           Set(ByVal value As Integer)
               If value = CreatedBy AndAlso CallsTable.fldCreatedByID.HasValue Then Exit Property
               CallsTable.fldCreatedByID = value
               HasChanged = True
           End Set
       End Property
       Public Property CreatedDate() As Date
           Get
               Return Utility.nz(CallsTable.fldCreatedDate, Utility.NullDate)
           End Get
           Set(ByVal value As Date)
               If CreatedDate = value AndAlso CallsTable.fldCreatedDate.HasValue Then Exit Property
               CallsTable.fldCreatedDate = value
               HasChanged = True
           End Set
       End Property
	Public Property BudgetHours() As Double Implements ICalendarEvent.BudgetHours
		Get
               ' Missing budget reads as 0 hours, which makes EndTime equal BeginTime.
               Return CType(Utility.nz(CallsTable.fldBudgetHours, 0.0R), Double)
		End Get
		Set(ByVal value As Double)
			' Return inside a property setter leaves it the same way Exit Property does elsewhere.
			If value = BudgetHours AndAlso CallsTable.fldBudgetHours.HasValue Then Return
			CallsTable.fldBudgetHours = value
			HasChanged = True
               RaiseEvent DataChanged(Me)
		End Set
	End Property
	''' <summary>
	''' Unlike BudgetHours, changing actual hours raises no DataChanged, because EndTime does not
	''' depend on it.
	''' </summary>
	Property ActualHours() As Double
		Get
               Return CType(Utility.nz(CallsTable.fldActualHours, 0.0R), Double)
		End Get
		Set(ByVal value As Double)
			If value = ActualHours AndAlso CallsTable.fldActualHours.HasValue Then Exit Property
			CallsTable.fldActualHours = value
			HasChanged = True
		End Set
	End Property
       Public Property CreatedTime() As Date
           Get
               Return Utility.nz(CallsTable.fldCreatedTime, Utility.NullDate)
           End Get
           Set(ByVal value As Date)
               If CreatedTime = value AndAlso CallsTable.fldCreatedTime.HasValue Then Exit Property
               CallsTable.fldCreatedTime = value
               HasChanged = True
           End Set
       End Property
       Public Property CompletedTime() As Date
           Get
               Return Utility.nz(CallsTable.fldCompletedTime, Utility.NullDate)
           End Get
           Set(ByVal value As Date)
               If CompletedTime = value AndAlso CallsTable.fldCompletedTime.HasValue Then Exit Property
               CallsTable.fldCompletedTime = value
               HasChanged = True
           End Set
       End Property
       Public Property StartTime() As DateTime
           Get
               Return Utility.nz(CallsTable.fldStartTime, Utility.NullDate)
           End Get
           Set(ByVal value As DateTime)
               If StartTime = value AndAlso CallsTable.fldStartTime.HasValue Then Exit Property
               CallsTable.fldStartTime = value
               HasChanged = True
           End Set
       End Property
       Public Property StopTime() As DateTime
           Get
               Return Utility.nz(CallsTable.fldStopTime, Utility.NullDate)
           End Get
           Set(ByVal value As DateTime)
               If StopTime = value AndAlso CallsTable.fldStopTime.HasValue Then Exit Property
               CallsTable.fldStopTime = value
               HasChanged = True
           End Set
       End Property
       Public Property ScheduleSource() As Integer
           Get
               Return CType(Utility.nz(CallsTable.fldScheduleSource, 0), Integer)
           End Get
           Set(ByVal value As Integer)
               If value = ScheduleSource AndAlso CallsTable.fldScheduleSource.HasValue Then Exit Property
               CallsTable.fldScheduleSource = value
               HasChanged = True
           End Set
       End Property
       Public Property ScheduleSourceID() As Integer
           Get
               Return CType(Utility.nz(CallsTable.fldScheduleSourceID, 0), Integer)
           End Get
           Set(ByVal value As Integer)
               If value = ScheduleSourceID AndAlso CallsTable.fldScheduleSourceID.HasValue Then Exit Property
               CallsTable.fldScheduleSourceID = value
               HasChanged = True
           End Set
       End Property
       Public Property EventID() As Integer
           Get
               Return CType(Utility.nz(CallsTable.fldEventID, 0), Integer)
           End Get
           Set(ByVal value As Integer)
               If value = EventID AndAlso CallsTable.fldEventID.HasValue Then Exit Property
               CallsTable.fldEventID = value
               HasChanged = True
           End Set
       End Property
       Public Property EditedStaffID() As Integer
           Get
               Return CType(Utility.nz(CallsTable.fldCallEditedStaffID, 0), Integer)
           End Get
           Set(ByVal value As Integer)
               If value = EditedStaffID AndAlso CallsTable.fldCallEditedStaffID.HasValue Then Exit Property
               CallsTable.fldCallEditedStaffID = value
               HasChanged = True
           End Set
       End Property
       Public Property EditedDateTime() As Date
           Get
               Return Utility.nz(CallsTable.fldCallEditedDateTime, Utility.NullDate)
           End Get
           Set(ByVal value As Date)
               If EditedDateTime = value AndAlso CallsTable.fldCallEditedDateTime.HasValue Then Exit Property
               CallsTable.fldCallEditedDateTime = value
               HasChanged = True
           End Set
       End Property
       Public Property CompletedStaffID() As Integer
           Get
               Return CType(Utility.nz(CallsTable.fldCallCompletedStaffID, 0), Integer)
           End Get
           Set(ByVal value As Integer)
               If value = CompletedStaffID AndAlso CallsTable.fldCallCompletedStaffID.HasValue Then Exit Property
               CallsTable.fldCallCompletedStaffID = value
               HasChanged = True
           End Set
       End Property
	Public Property ModifiedDate() As Date
		Get
               Return Utility.nz(CallsTable.fldModifiedDate, Utility.NullDate)
		End Get
		Set(ByVal value As Date)
			' ModifiedDate and ModifiedBy compare without the HasValue check and never set
			' HasChanged, so writing the null-date fallback into a null field is skipped; callers
			' that stamp them, as ShowOnCalendar and IsAllDay do, set HasChanged themselves.
			If ModifiedDate = value Then Exit Property
			CallsTable.fldModifiedDate = value
		End Set
	End Property
	Public Property ModifiedBy() As Integer
		Get
			Return CType(Utility.nz(CallsTable.fldModifiedBy, 0), Integer)
		End Get
		Set(ByVal value As Integer)
			If ModifiedBy = value Then Exit Property
			CallsTable.fldModifiedBy = value
		End Set
	End Property
       Public Property PhoneNumber() As String
           Get
               Return CType(Utility.nz(CallsTable.fldPhoneNumber, ""), String)
           End Get
           Set(ByVal value As String)
               If value = PhoneNumber AndAlso Not CallsTable.fldPhoneNumber Is Nothing Then Exit Property
               CallsTable.fldPhoneNumber = value
               HasChanged = True
           End Set
       End Property
       Public Property Audit() As String
           Get
               Return CType(Utility.nz(CallsTable.fldAudit, ""), String)
           End Get
           Set(ByVal value As String)
               If value = Audit AndAlso Not CallsTable.fldAudit Is Nothing Then Exit Property
               CallsTable.fldAudit = value
               HasChanged = True
           End Set
       End Property
       Public Property TypeID As Integer? Implements ICalendarEvent.TypeID
           Get
               ' Coalesces a null type to 0, so TypeID never returns Nothing and the CInt calls in
               ' ColorID cannot fail on a null.
               Return If(CallsTable.fldEventTypeID, 0)
           End Get
           Set(ByVal value As Integer?)
               ' Follows the same null and zero rules as ProjectID, and also notifies the calendar
               ' because the type drives the colour and the Display text.
               value = If(value.HasValue, value, 0)
               If value <> TypeID OrElse (CallsTable.fldEventTypeID.HasValue = False AndAlso value <> 0) Then
                   CallsTable.fldEventTypeID = value
                   HasChanged = True
                   RaiseEvent DataChanged(Me)
                   If ChangeSeverity < SeverityLevel.Moderate Then ChangeSeverity = SeverityLevel.Moderate
               End If
           End Set
       End Property
       Public ReadOnly Property EventTypeDescription() As String
           Get
               ' Runs a database lookup on every read, with TypeID placed into the criteria text;
               ' when no row matches, the result falls back to an empty string.
               Return Utility.nz(Utility.DLookup("fldScheduleColorDescription", "valTblScheduleColor", "fldScheduleColorID = " & TypeID), "")
           End Get
       End Property
       Public Property OutlookEntryID() As String
           Get
               Return CType(Utility.nz(CallsTable.fldOutlookEntryID, ""), String)
           End Get
           Set(ByVal value As String)
               If value = OutlookEntryID AndAlso Not CallsTable.fldOutlookEntryID Is Nothing Then Exit Property
               CallsTable.fldOutlookEntryID = value
               HasChanged = True
           End Set
       End Property
       Public Property OutlookDirty() As Boolean
           Get
               Return CType(Utility.nz(CallsTable.fldOutlookDirty, False), Boolean)
           End Get
           Set(ByVal value As Boolean)
               If value = OutlookDirty AndAlso CallsTable.fldOutlookDirty.HasValue Then Exit Property
               CallsTable.fldOutlookDirty = value
               HasChanged = True
           End Set
       End Property
       Public Property OutlookLastModified() As Date
           Get
               Return Utility.nz(CallsTable.fldOutlookLastModified, Utility.NullDate)
           End Get
           Set(ByVal value As Date)
               If value = OutlookLastModified AndAlso CallsTable.fldOutlookLastModified.HasValue Then Exit Property
               CallsTable.fldOutlookLastModified = value
               HasChanged = True
           End Set
       End Property
       Public Property CallTimeString() As String
           Get
               ' A time equal to the null-date fallback displays as an empty string; otherwise the
               ' short time is formatted in the current culture.
               If Not CallTime = Utility.NullDate Then
                   Return CallTime.ToShortTimeString
               Else
                   Return ""
               End If
           End Get
           Set(ByVal Value As String)
               ' Utility.ValidateTime parses the text into temp, and CallTime changes only when it
               ' reports success. Any exception is shown in a message box instead of being passed
               ' to the caller.
               Try
                   Dim temp As Date = Utility.NewDate
                   If Utility.ValidateTime(Value, temp, Nothing) Then CallTime = temp
               Catch ex As Exception
                   MsgBox(ex.Message)
               End Try
           End Set
       End Property
       Public Property CallDueDate() As Date
           Get
               Return Utility.nz(CallsTable.fldCallDueDate, Utility.NullDate)
           End Get
           Set(ByVal value As Date)
               If CallDueDate = value AndAlso CallsTable.fldCallDueDate.HasValue Then Exit Property
               CallsTable.fldCallDueDate = value
               HasChanged = True
           End Set
       End Property
       Public Property ActivityUnit() As Integer
           Get
               ' A null activity unit reads as 3, which ActivityUnitString shows as Days.
               Return CType(Utility.nz(CallsTable.fldCallActivityUnit, 3), Integer)
           End Get
           Set(ByVal value As Integer)
               If value = ActivityUnit AndAlso CallsTable.fldCallActivityUnit.HasValue Then Exit Property
               CallsTable.fldCallActivityUnit = value
               HasChanged = True
           End Set
       End Property
       Public ReadOnly Property ActivityUnitString() As String
           Get
               ' 1 gives Minutes and 2 gives Hours; 3 and every other value, including 0, give
               ' Days.
               Select Case ActivityUnit
                   Case 1 : Return "Minutes"
                   Case 2 : Return "Hours"
                   Case 3 : Return "Days"
                   Case Else : Return "Days"
               End Select
           End Get
       End Property
       Public Property ActivityValue() As Integer
           Get
               ' A null activity value reads as 1, so a call with neither activity field set reads
               ' as 1 Days.
               Return CType(Utility.nz(CallsTable.fldCallActivityValue, 1), Integer)
           End Get
           Set(ByVal value As Integer)
               If value = ActivityValue AndAlso CallsTable.fldCallActivityValue.HasValue Then Exit Property
               CallsTable.fldCallActivityValue = value
               HasChanged = True
           End Set
       End Property
       Public Property ReminderUnit() As Integer
           Get
               ' Defaults of 1 here and 15 in ReminderValue mean a call with no reminder fields
               ' reads as 15 Minutes.
               Return CType(Utility.nz(CallsTable.fldCallReminderUnit, 1), Integer)
           End Get
           Set(ByVal value As Integer)
               If value = ReminderUnit AndAlso CallsTable.fldCallReminderUnit.HasValue Then Exit Property
               CallsTable.fldCallReminderUnit = value
               HasChanged = True
           End Set
       End Property
       Public ReadOnly Property ReminderUnitString() As String
           Get
               ' ReminderUnit values map the same way as ActivityUnitString, with unknown values
               ' falling back to Days.
               Select Case ReminderUnit
                   Case 1 : Return "Minutes"
                   Case 2 : Return "Hours"
                   Case 3 : Return "Days"
                   Case Else : Return "Days"
               End Select
           End Get
       End Property
       Public Property ReminderValue() As Integer
           Get
               Return CType(Utility.nz(CallsTable.fldCallReminderValue, 15), Integer)
           End Get
           Set(ByVal value As Integer)
               If value = ReminderValue AndAlso CallsTable.fldCallReminderValue.HasValue Then Exit Property
               CallsTable.fldCallReminderValue = value
               HasChanged = True
           End Set
       End Property
       Public ReadOnly Property CompletedByString() As String
           Get
               Return Utility.GetStaffInitials(CompletedStaffID)
           End Get
       End Property
       Public ReadOnly Property CompletedDateString() As String
           Get
               ' The null-date fallback shows as an empty string rather than as a date; the other
               ' date and time strings below follow the same rule.
               If Not DateCompleted = Utility.NullDate Then
                   Return DateCompleted.ToShortDateString
               Else
                   Return ""
               End If
           End Get
       End Property
       Public ReadOnly Property ModifiedByString() As String
           Get
               Return Utility.GetStaffInitials(ModifiedBy)
           End Get
       End Property
       Public ReadOnly Property ModifiedDateString() As String
           Get
               If Not ModifiedDate = Utility.NullDate Then
                   Return ModifiedDate.ToShortDateString
               Else
                   Return ""
               End If
           End Get
       End Property
       Public ReadOnly Property CreatedByString() As String
           Get
               Return Utility.GetStaffInitials(CreatedBy)
           End Get
       End Property
       Public ReadOnly Property CreatedDateString() As String
           Get
               If Not Me.CreatedDate = Utility.NullDate Then
                   Return CreatedDate.ToShortDateString
               Else
                   Return ""
               End If
           End Get
       End Property
       Public ReadOnly Property StartTimeString() As String
           Get
               If Not StartTime = Utility.NullDate Then
                   Return StartTime.ToShortTimeString
               Else
                   Return ""
               End If
           End Get
       End Property
       Public ReadOnly Property StopTimeString() As String
           Get
               If Not StopTime = Utility.NullDate Then
                   Return StopTime.ToShortTimeString
               Else
                   Return ""
               End If
           End Get
       End Property
       Public ReadOnly Property CallEmployeeString() As String
           Get
               Return Utility.GetStaffFullName(CallFor)
           End Get
       End Property
       Public ReadOnly Property CallContactString() As String
           Get
               Return Utility.GetCompanyName(ContactID)
           End Get
       End Property
       Public ReadOnly Property CallProjectString() As String
           Get
               Return DataStoreRepository.GetProjectDescription(ProjectID)
           End Get
       End Property
       Private _CheckListItems As CheckListManager
       Public Property CheckListItems() As CheckListManager
           Get
               ' Created on first read from AppointmentID and then cached; for a new call read
               ' before its ID is assigned, the manager keeps the ID it was created with.
               If _CheckListItems Is Nothing Then _CheckListItems = New CheckListManager(AppointmentID, 1)
               Return _CheckListItems
           End Get
           Set(value As CheckListManager)
               _CheckListItems = value
           End Set
       End Property

       Public Property ShowOnCalendar() As Boolean Implements ICalendarEvent.ShowOnCalendar
           Get
               Return CType(Utility.nz(CallsTable.ShowOnCalendar, False), Boolean)
           End Get
           Set(ByVal value As Boolean)
               ' Stamps ModifiedBy and ModifiedDate along with the flag. Those two setters do not
               ' set HasChanged, so HasChanged is set here, and the calendar is notified.
               If CallsTable.ShowOnCalendar.HasValue AndAlso ShowOnCalendar = value Then Exit Property
               CallsTable.ShowOnCalendar = value
               HasChanged = True
               ModifiedBy = My.MyNamespace.EmployeeID
               ModifiedDate = Date.Now
               RaiseEvent DataChanged(Me)
               If ChangeSeverity < SeverityLevel.Moderate Then ChangeSeverity = SeverityLevel.Moderate
           End Set
       End Property
       Public Property IsAllDay() As Boolean Implements ICalendarEvent.IsAllDay
           Get
               ' All-day status is stored in the IsCalendarReminder column; it has the same
               ' stamping and notification as ShowOnCalendar.
               Return CType(Utility.nz(CallsTable.IsCalendarReminder, False), Boolean)
           End Get
           Set(ByVal value As Boolean)
               If CallsTable.IsCalendarReminder.HasValue AndAlso IsAllDay = value Then Exit Property
               CallsTable.IsCalendarReminder = value
               HasChanged = True
               ModifiedBy = My.MyNamespace.EmployeeID
               ModifiedDate = Date.Now
               RaiseEvent DataChanged(Me)
               If ChangeSeverity < SeverityLevel.Moderate Then ChangeSeverity = SeverityLevel.Moderate
           End Set
       End Property

       ''' <summary>
       ''' Resolves the calendar colour for TypeID. It checks the shared cache first. On a miss it
       ''' uses the stored colour ID; if that is 0 it maps the colour number through
       ''' EventType.getMatch, and if that is also 0 it uses Red. The result is cached for later
       ''' calls.
       ''' </summary>
       Private ReadOnly Property ColorID() As EventType.TelerikColors
           Get
               Dim R As Integer = 0
               ' The lock is held across the database lookups, so other threads resolving colours
               ' wait. Because the check and the later Add happen under the same lock, two
               ' concurrent misses cannot add the same key twice.
               SyncLock ScheduleManager.schdColorLock
                   If ScheduleManager.SchdColors.ContainsKey(CInt(TypeID)) Then
                       R = ScheduleManager.SchdColors.Item(CInt(TypeID))
                   Else
                       R = Utility.nz(Utility.DLookup("TelerikColorID", "valtblScheduleColor", "fldScheduleColorID = " & TypeID), 0)
                       If R = 0 Then
                           Dim colorNumber As Object = Utility.nz(Utility.DLookup("fldScheduleColorNumber", "valtblScheduleColor", "fldScheduleColorID = " & TypeID), 0)
                           If colorNumber = 0 Then
                               R = EventType.TelerikColors.Red
                           Else : R = EventType.getMatch(CInt(colorNumber))
                           End If
                       End If
                       ' Every result is cached, including the Red fallback, so later changes in
                       ' the colour table are not seen until the shared dictionary is cleared.
                       ScheduleManager.SchdColors.Add(CInt(TypeID), R)
                   End If
               End SyncLock
               Return CType(R, EventType.TelerikColors)
           End Get
       End Property

#Region "Calendar Item Interfaces"
       ''' <summary>
       ''' Returns the object itself so calendar code can get back to the Calls instance from a
       ''' generic item.
       ''' </summary>
       Public ReadOnly Property Tag As Object Implements ICalendarEvent.Tag
           Get
               Return Me
           End Get
       End Property

       Public Property ResourceID As Integer Implements PelnoDex.Base.ISchedule.ResourceID
           Get
               Return _recid
           End Get
           Set(value As Integer)
               _recid = value
           End Set
       End Property
       Public ReadOnly Property BackColor As System.Drawing.Color Implements ICalendarEvent.BackColor
           Get
               ' Goes through ColorID, so the first read for a type may hit the database and wait
               ' on the shared lock.
               Return EventType.getColorValue(ColorID)
           End Get
       End Property
       Public ReadOnly Property BackImage As Image Implements ICalendarEvent.BackImage
           Get
               Return _ico
           End Get
       End Property
       Public ReadOnly Property DocImage As Image Implements ICalendarEvent.DocImage
           Get
               Return _doc
           End Get
       End Property
       Public ReadOnly Property ForeColor As System.Drawing.Color Implements ICalendarEvent.ForeColor
           Get
               Dim bk As Color = BackColor
               ' Always returns the same dark gray, ARGB 71,71,71, whatever the background colour
               ' is.
               Return Color.FromArgb(71, 71, 71)
           End Get
       End Property
       Friend Property ShowInitialsOnDisplay As Boolean
           Get
               Return _ShowInitialsOnDisplay
           End Get
           Set(value As Boolean)
               _ShowInitialsOnDisplay = value
           End Set
       End Property

#End Region
	#Region "IDisposable Support"
	''' <summary>
	''' Marks the object as disposed once and drops the row reference; after this every property
	''' that reads CallsTable dereferences Nothing, so the object must not be used again.
	''' </summary>
	Protected Overrides Sub Dispose(ByVal disposing As Boolean)
		If Not disposedValue Then
			If disposing Then
			End If

               CallsTable = Nothing
           End If
           disposedValue = True
	End Sub


	#End Region
   End Class
