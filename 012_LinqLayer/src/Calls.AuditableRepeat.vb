' Wraps one tblCall row as an auditable calendar item. Each property reads a nullable column
' through nz with a fallback default. Each setter writes back only when the value really differs
' or the column is still null, reports the old and new values through RaiseAuditableValueChanged,
' and sets HasChanged and, for some fields, ChangeSeverity. The ICalendarEvent members build the
' calendar view from those columns: BeginTime comes from the date and time columns, EndTime adds
' BudgetHours, and the colour comes from a lock-guarded shared cache keyed by TypeID. Completed
' works with the checklist manager and raises CallCompleted or CallUnCompleted. Dispose drops the
' row, after which no column-backed property can be read.
Imports otSchedule
Imports otSchedule.ScheduleManager

''' <summary>
''' Every column-backed member goes through CallsTable, so that property must hold a row before any
''' of them is used. The class keeps no copy of the values.
''' </summary>
Public Class Calls
    Inherits Auditable
    Implements ICalendarEvent

    ''' <summary>
    ''' The sender is passed ByRef, so a handler can replace the caller's reference to the call.
    ''' </summary>
    Public Delegate Sub CallEventHandler(ByRef sender As Calls)

    ''' <summary>
    ''' Raised only by the Completed setter, after the completion stamps are written and the
    ''' checklist items have been saved.
    ''' </summary>
    Public Event CallCompleted As CallEventHandler
    ''' <summary>
    ''' Raised only by the Completed setter when a call is set back to not completed, after the
    ''' completion stamps are cleared.
    ''' </summary>
    Public Event CallUnCompleted As CallEventHandler
    ''' <summary>
    ''' Raised only by the BeginTime, EndTime, EditString, Completed, BudgetHours, TypeID,
    ''' ShowOnCalendar and IsAllDay setters. Changes to any other property do not notify calendar
    ''' listeners.
    ''' </summary>
    Public Event DataChanged As ICalendarEventEventHandler Implements ICalendarEvent.DataChanged

    ''' <summary>
    ''' Shared by every instance, so all calls hand out the same bitmap objects through BackImage
    ''' and DocImage.
    ''' </summary>
    Private Shared _ico As Drawing.Bitmap = My.Resources.ico_call
    Private Shared _doc As Drawing.Bitmap = My.Resources.Icon_Folder

    ''' <summary>
    ''' Builds a blank call. Each assignment below goes through its setter, and the fresh row's null
    ''' columns make every setter write, so each default is also reported as an audit change.
    ''' </summary>
    Sub New()
        _isnew = True
        ' The row has to exist before the setters below run, because each of them reads and writes
        ' CallsTable.
        CallsTable = New tblCall

        CreatedBy = GetEmployeeID()
        CreatedDate = Date.Now
        CallFor = GetEmployeeID()
        CallDate = Date.Now
        ' CallTime keeps only the hour, minute and second of now. CallDate above keeps only the
        ' date part, so BeginTime later recombines the two.
        CallTime = Date.Now
        ' Depends on CallDate being assigned first. With the lines swapped, CallDate would still
        ' return NullDate and the reminder would start at NullDate's date.
        ReminderDateTime = CallDate.Date
        Popup = True

    End Sub
    ''' <summary>
    ''' Wraps an existing row without firing any setter, so loading a call records no audit changes
    ''' and leaves HasChanged alone.
    ''' </summary>
    Sub New(CallTable As tblCall)
        _isnew = False
        CallsTable = CallTable
        ' Reads fldCallID from the row just assigned, so the row has to be set before this line.
        _identity = CallID
    End Sub


    Private _isnew As Boolean = False

    Public ReadOnly Property IsNew As Boolean
        Get
            Return _isnew
        End Get
    End Property



    ''' <summary>
    ''' The setter assigns an Object to the tblCall-typed CallsTable, so anything that is not a
    ''' tblCall fails with a cast error at run time.
    ''' </summary>
    Public Overrides Property DataSource() As Object
        Get
            Return CallsTable
        End Get
        Set(value As Object)
            CallsTable = value
        End Set
    End Property

    Public Property CallsTable As tblCall


    Private _identity As Integer

    ''' <summary>
    ''' Caches CallID the first time it reads nonzero. A new call reads 0 until fldCallID is filled
    ''' in, and after that the cached value no longer follows later changes to CallID.
    ''' </summary>
    Public Overrides ReadOnly Property Identity As Integer
        Get
            If _identity = 0 Then
                _identity = CallID
            End If
            Return _identity
        End Get
    End Property

    Public Property CallID() As Integer
        Get
            Return CallsTable.fldCallID
        End Get
        Set(ByVal value As Integer)
            ' Unlike the other setters, this writes no audit entry and leaves ChangeSeverity
            ' untouched.
            If value <> Me.CallID Then
                CallsTable.fldCallID = value
                HasChanged = True
            End If
        End Set
    End Property
    Public Property ContactID() As Integer
        Get
            Return nz(CallsTable.fldContactID, 0)
        End Get
        Set(ByVal value As Integer)
            ' The null test makes the first write of a value equal to the default still land. For
            ' example, assigning 0 to a null fldContactID stores an explicit 0 and records an
            ' audit change.
            If value <> Me.ContactID OrElse CallsTable.fldContactID Is Nothing Then
                ' The old value is read through the getter before the column is overwritten.
                ' Swapping this call with the assignment would report the new value as the old
                ' one.
                RaiseAuditableValueChanged(Me, "ContactID", value, ContactID)
                CallsTable.fldContactID = value
                HasChanged = True
                ChangeSeverity = SeverityLevel.Major
            End If
        End Set
    End Property
    Public Property CallDate() As Date
        Get
            Return nz(CallsTable.fldCallDate, NullDate)
        End Get
        Set(ByVal value As Date)
            ' Drops the time of day, so a value at 14:35 on some day is stored and compared as
            ' midnight of that day. Changing only the time therefore counts as no change.
            value = value.Date
            If value <> CallDate OrElse CallsTable.fldCallDate Is Nothing Then
                RaiseAuditableValueChanged(Me, "CallDate", value, CallDate)
                CallsTable.fldCallDate = value.Date
                HasChanged = True
                ChangeSeverity = SeverityLevel.Major
            End If
        End Set
    End Property
    Public Property CallTime() As Date
        Get
            Return nz(CallsTable.fldCallTime, NullDate)
        End Get
        Set(ByVal value As Date)
            ' Keeps hour, minute and second and moves them onto one fixed base day, dropping the
            ' milliseconds. Two times on different days with the same clock reading compare equal,
            ' so no change is recorded.
            value = New Date(1899, 12, 30, value.Hour, value.Minute, value.Second)
            If value <> CallTime OrElse CallsTable.fldCallTime Is Nothing Then
                RaiseAuditableValueChanged(Me, "CallTime", value, CallTime)
                CallsTable.fldCallTime = value
                HasChanged = True
                ChangeSeverity = SeverityLevel.Major
            End If
        End Set
    End Property

    ''' <summary>
    ''' Builds "[initials ]company - type description - subject", leaving out the type part when
    ''' TypeID is 0. The initials prefix appears only when ShowInitialsOnDisplay is set.
    ''' </summary>
    Public ReadOnly Property Display As String Implements ICalendarEvent.Display
        Get
            Dim s As String

            ' When the flag is off, s stays Nothing. VB string concatenation treats Nothing as an
            ' empty string, so the += below still works.
            If ShowInitialsOnDisplay Then s = $"{DataStoreRepository.GetEmployeeInitials(CallFor)} "


            If TypeID > 0 Then
                s += $"{Utility.GetCompanyName(ContactID)} - {DataStoreRepository.GetScheduleTypeDescription(TypeID)} - {EditString}"
            Else
                s += $"{Utility.GetCompanyName(ContactID)} - {EditString}"
            End If
            Return s
        End Get
    End Property

    Public Property BeginTime As Date Implements ICalendarEvent.BeginTime
        Get
            ' The date comes from CallDate and the clock time from CallTime. Utility.StealTime
            ' merges them.
            Return Utility.StealTime(CallDate, CallTime)
        End Get
        Set(value As Date)
            ' The same value goes to both setters: CallDate keeps only its date and CallTime keeps
            ' only its clock time. BudgetHours is not touched, so EndTime moves with BeginTime and
            ' the duration stays the same.
            CallDate = value
            CallTime = value
            RaiseEvent DataChanged(Me)
        End Set
    End Property

    Public Property EndTime As Date Implements ICalendarEvent.EndTime
        Get
            ' Duration is BudgetHours. For example, a 9:00 start with BudgetHours 1.5 ends at
            ' 10:30.
            Return BeginTime.AddHours(Me.BudgetHours)
        End Get
        Set(value As Date)
            ' Converts the new end into a duration from the current BeginTime. For example, begin
            ' 9:00 and end 11:30 give 2.5 hours, and an end before the begin gives a negative
            ' value.
            If BudgetHours = value.Subtract(BeginTime).TotalHours Then
                Exit Property
            Else
                ' The BudgetHours setter raises DataChanged itself, so listeners get that event
                ' and then the one on the next line.
                BudgetHours = value.Subtract(BeginTime).TotalHours
                RaiseEvent DataChanged(Me)
            End If
        End Set
    End Property

    Public Property CallFor() As Integer
        Get
            Return nz(CallsTable.fldFor, 0)
        End Get
        Set(ByVal value As Integer)
            If value <> CallFor OrElse CallsTable.fldFor Is Nothing Then
                RaiseAuditableValueChanged(Me, "CallFor", value, CallFor)
                CallsTable.fldFor = value
                HasChanged = True
                ChangeSeverity = SeverityLevel.Major
            End If
        End Set
    End Property
    Public Property CallFrom() As String
        Get
            Return nz(CallsTable.fldFrom, "")
        End Get
        Set(ByVal value As String)
            If value <> CallFrom OrElse CallsTable.fldFrom Is Nothing Then
                RaiseAuditableValueChanged(Me, "CallFrom", value, CallFrom)
                CallsTable.fldFrom = value
                HasChanged = True
            End If
        End Set
    End Property

    Public Property EditString() As String
        Get
            Return nz(CallsTable.fldSubject, "")
        End Get
        Set(ByVal value As String)
            ' Cuts the subject to its first 100 characters before comparing. A longer string that
            ' shares those 100 characters with the stored subject is treated as unchanged.
            If value.Length > 100 Then value = value.Substring(0, 100)
            If value <> EditString OrElse CallsTable.fldSubject Is Nothing Then
                ' The audit entry uses the name "Subject" rather than the property name.
                RaiseAuditableValueChanged(Me, "Subject", value, EditString)
                CallsTable.fldSubject = value
                HasChanged = True
                RaiseEvent DataChanged(Me)
                ChangeSeverity = SeverityLevel.Major
            End If
        End Set
    End Property
    Public Property Notes() As String
        Get
            Return nz(CallsTable.fldNotes, "")
        End Get
        Set(ByVal value As String)
            If value <> Notes OrElse CallsTable.fldNotes Is Nothing Then
                RaiseAuditableValueChanged(Me, "Notes", value, Notes)
                CallsTable.fldNotes = value
                HasChanged = True
                ChangeSeverity = SeverityLevel.Major
            End If
        End Set
    End Property
    Public Property ReturnedYourCall() As Boolean
        Get
            Return nz(CallsTable.fldReturnedYourCall, False)
        End Get
        Set(ByVal value As Boolean)
            If value <> ReturnedYourCall OrElse CallsTable.fldReturnedYourCall Is Nothing Then
                RaiseAuditableValueChanged(Me, "ReturnedYourCall", value, ReturnedYourCall)
                CallsTable.fldReturnedYourCall = value
                HasChanged = True
            End If
        End Set
    End Property
    Public Property PleaseCallBack() As Boolean
        Get
            Return nz(CallsTable.fldPleaseCallBack, False)
        End Get
        Set(ByVal value As Boolean)
            If value <> PleaseCallBack OrElse CallsTable.fldPleaseCallBack Is Nothing Then
                RaiseAuditableValueChanged(Me, "PleaseCallBack", value, PleaseCallBack)
                CallsTable.fldPleaseCallBack = value
                HasChanged = True
            End If
        End Set
    End Property
    Public Property WillCallagain() As Boolean
        Get
            Return nz(CallsTable.fldWillCallAgain, False)
        End Get
        Set(ByVal value As Boolean)
            If value <> WillCallagain OrElse CallsTable.fldWillCallAgain Is Nothing Then
                RaiseAuditableValueChanged(Me, "WillCallAgain", value, WillCallagain)
                CallsTable.fldWillCallAgain = value
                HasChanged = True
            End If
        End Set
    End Property

    Public Property CallTaker() As Integer
        Get
            Return nz(CallsTable.fldCallTaker, 0)
        End Get
        Set(ByVal value As Integer)
            If value <> CallTaker OrElse CallsTable.fldCallTaker Is Nothing Then
                RaiseAuditableValueChanged(Me, "CallTaker", value, CallTaker)
                CallsTable.fldCallTaker = value
                HasChanged = True
            End If
        End Set
    End Property
    Public Property Completed() As Boolean
        Get
            Return nz(CallsTable.fldCompleted, False)
        End Get
        Set(ByVal value As Boolean)
            If value <> Completed OrElse CallsTable.fldCompleted Is Nothing Then
                ' With the company setting on, completion is refused while any checklist item is
                ' still open. The column is forced to False and the completion stamps are cleared.
                ' No audit entry or completion event is raised, and a message box is shown
                ' instead.
                If MyCompany.Cache(-1).MyCompany2.CompleteCheckListBeforeTask AndAlso (From c As CheckList In CheckListItems Where Not c.Completed).Count() > 0 Then
                    CallsTable.fldCompleted = False
                    CompletedStaffID = 0
                    CompletedTime = NullDate
                    DateCompleted = NullDate
                    MsgBox("You must complete all Checklist items for this Call before you can complete the Call.", vbInformation, "PelriNor WorkSpace™")
                Else
                    RaiseAuditableValueChanged(Me, "Completed", value, Completed)
                    CallsTable.fldCompleted = value
                    If value Then
                        ' Stamps the completing employee and the current time. Unchecking later
                        ' clears all three stamps back to 0 and NullDate.
                        CompletedStaffID = GetEmployeeID()
                        CompletedTime = Date.Now
                        DateCompleted = Date.Now

                        ' Completing the call also completes every checklist item and saves them
                        ' at once. Unchecking the call does not reopen the items.
                        For Each c In CheckListItems
                            c.Completed = True
                        Next
                        CheckListItems.Save()
                        RaiseEvent CallCompleted(Me)
                        RaiseEvent DataChanged(Me)
                    Else
                        CompletedStaffID = 0
                        CompletedTime = NullDate
                        DateCompleted = NullDate

                        RaiseEvent CallUnCompleted(Me)
                        RaiseEvent DataChanged(Me)
                    End If
                End If
                ' Runs in both branches, including the refused one, so any attempted change to
                ' Completed marks the call Major and changed.
                ChangeSeverity = SeverityLevel.Major
                HasChanged = True
            End If
        End Set
    End Property

    Public Property Priority() As Integer
        Get
            ' A null column reads as 3, the default priority.
            Return nz(CallsTable.fldPriority, 3)
        End Get
        Set(ByVal value As Integer)
            ' Assigning 3 to a null column is skipped, so the column stays null and still reads 3.
            ' Any other value, say 1, is stored as a Short.
            If value <> Priority OrElse (CallsTable.fldPriority Is Nothing AndAlso value <> 3) Then
                RaiseAuditableValueChanged(Me, "Priority", value, Priority)
                CallsTable.fldPriority = CShort(value)
                HasChanged = True
            End If
        End Set
    End Property
    Public Property DateCompleted() As Date
        Get
            Return nz(CallsTable.fldCallDateCompleted, NullDate)
        End Get
        Set(ByVal value As Date)
            If value <> DateCompleted OrElse CallsTable.fldCallDateCompleted Is Nothing Then
                RaiseAuditableValueChanged(Me, "DateCompleted", value, DateCompleted)
                CallsTable.fldCallDateCompleted = value
                HasChanged = True
            End If
        End Set
    End Property


    Public Property Results() As String
        Get
            Return nz(CallsTable.fldCallResults, "")
        End Get
        Set(ByVal value As String)
            If value <> Results OrElse CallsTable.fldCallResults Is Nothing Then
                RaiseAuditableValueChanged(Me, "Results", value, Results)
                CallsTable.fldCallResults = value
                HasChanged = True
                ' Raises ChangeSeverity to Moderate only when it is currently lower. A higher
                ' level already set by another property is kept.
                If ChangeSeverity < SeverityLevel.Moderate Then ChangeSeverity = SeverityLevel.Moderate
            End If
        End Set
    End Property
    Public Property OutGoing() As Boolean
        Get
            Return nz(CallsTable.fldCallOutGoing, False)
        End Get
        Set(ByVal value As Boolean)
            If value <> OutGoing OrElse CallsTable.fldCallOutGoing Is Nothing Then
                RaiseAuditableValueChanged(Me, "OutGoing", value, OutGoing)
                CallsTable.fldCallOutGoing = value
                HasChanged = True
            End If
        End Set
    End Property
    Public Property ProjectID() As Integer? Implements ICalendarEvent.ProjectID
        Get
            ' Returns 0 rather than Nothing when no project is linked, so callers of this nullable
            ' property never get Nothing.
            Return nz(CallsTable.fldCallProjectID, 0)
        End Get
        Set(ByVal value As Integer?)
            ' Treats Nothing and 0 the same. Clearing the project on a row whose column is still
            ' null leaves the column null.
            value = If(value Is Nothing, 0, value)
            If value <> Me.ProjectID OrElse (CallsTable.fldCallProjectID Is Nothing AndAlso value <> 0) Then
                RaiseAuditableValueChanged(Me, "ProjectID", value, ProjectID)
                CallsTable.fldCallProjectID = value
                HasChanged = True

            End If
        End Set
    End Property
    Public Property Popup() As Boolean
        Get
            Return nz(CallsTable.fldCallPopup, False)
        End Get
        Set(ByVal value As Boolean)
            If value <> Popup OrElse CallsTable.fldCallPopup Is Nothing Then
                RaiseAuditableValueChanged(Me, "Popup", value, Popup)
                CallsTable.fldCallPopup = value
                HasChanged = True
            End If
        End Set
    End Property
    Public Property ReminderDateTime() As Date
        Get
            Return nz(CallsTable.fldCallReminderDateTime, NullDate)
        End Get
        Set(ByVal value As Date)
            If value <> ReminderDateTime OrElse CallsTable.fldCallReminderDateTime Is Nothing Then
                RaiseAuditableValueChanged(Me, "ReminderDateTime", value, ReminderDateTime)
                CallsTable.fldCallReminderDateTime = value
                HasChanged = True
            End If
        End Set
    End Property
    Public Property PleaseCall() As Boolean
        Get
            Return nz(CallsTable.fldPleaseCall, False)
        End Get
        Set(ByVal value As Boolean)
            If value <> PleaseCall OrElse CallsTable.fldPleaseCall Is Nothing Then
                RaiseAuditableValueChanged(Me, "PleaseCall", value, PleaseCall)
                CallsTable.fldPleaseCall = value
                HasChanged = True
            End If
        End Set
    End Property
    Public Property WantsToSeeYou() As Boolean
        Get
            Return nz(CallsTable.fldWantsToSeeYou, False)
        End Get
        Set(ByVal value As Boolean)
            If value <> WantsToSeeYou OrElse CallsTable.fldWantsToSeeYou Is Nothing Then
                RaiseAuditableValueChanged(Me, "WantsToSeeYou", value, WantsToSeeYou)
                CallsTable.fldWantsToSeeYou = value
                HasChanged = True
            End If
        End Set
    End Property
    Public Property TaskList() As Boolean
        Get
            Return nz(CallsTable.fldTaskList, False)
        End Get
        Set(ByVal value As Boolean)
            If value <> TaskList OrElse CallsTable.fldTaskList Is Nothing Then
                RaiseAuditableValueChanged(Me, "TaskList", value, TaskList)
                CallsTable.fldTaskList = value
                HasChanged = True
            End If
        End Set
    End Property
    Public Property CameToSeeYou() As Boolean
        Get
            Return nz(CallsTable.fldCameToSeeYou, False)
        End Get
        Set(ByVal value As Boolean)
            If value <> CameToSeeYou OrElse CallsTable.fldCameToSeeYou Is Nothing Then
                RaiseAuditableValueChanged(Me, "CameToSeeYou", value, CameToSeeYou)
                CallsTable.fldCameToSeeYou = value
                HasChanged = True
            End If
        End Set
    End Property
    Public Property Telephoned() As Boolean
        Get
            Return nz(CallsTable.fldTelephoned, False)
        End Get
        Set(ByVal value As Boolean)
            If value <> Telephoned OrElse CallsTable.fldTelephoned Is Nothing Then
                RaiseAuditableValueChanged(Me, "Telephoned", value, Telephoned)
                CallsTable.fldTelephoned = value
                HasChanged = True
            End If
        End Set
    End Property

    Public Property HistoryID() As Integer
        Get
            Return nz(CallsTable.fldHistoryID, 0)
        End Get
        Set(ByVal value As Integer)
            If value <> HistoryID OrElse CallsTable.fldHistoryID Is Nothing Then
                RaiseAuditableValueChanged(Me, "HistoryID", value, HistoryID)
                CallsTable.fldHistoryID = value
                HasChanged = True
            End If
        End Set
    End Property
    Public Property SentToTimeCard() As Boolean
        Get
            Return nz(CallsTable.fldSentToTimeCard, False)
        End Get
        Set(ByVal value As Boolean)
            If value <> SentToTimeCard OrElse CallsTable.fldSentToTimeCard Is Nothing Then
                RaiseAuditableValueChanged(Me, "SentToTimeCard", value, SentToTimeCard)
                CallsTable.fldSentToTimeCard = value
                HasChanged = True
            End If
        End Set
    End Property

    Public Property CreatedBy() As Integer
        Get
            Return nz(CallsTable.fldCreatedByID, 0)
        End Get
        Set(ByVal value As Integer)
            ' A new call sets this from GetEmployeeID in the constructor.
            If value <> CreatedBy OrElse CallsTable.fldCreatedByID Is Nothing Then
                RaiseAuditableValueChanged(Me, "CreatedBy", value, CreatedBy)
                CallsTable.fldCreatedByID = value
                HasChanged = True
            End If
        End Set
    End Property
    Public Property CreatedDate() As Date
        Get
            Return nz(CallsTable.fldCreatedDate, NullDate)
        End Get
        Set(ByVal value As Date)
            If value <> CreatedDate OrElse CallsTable.fldCreatedDate Is Nothing Then
                RaiseAuditableValueChanged(Me, "CreatedDate", value, CreatedDate)
                CallsTable.fldCreatedDate = value
                HasChanged = True
            End If
        End Set
    End Property

    Public Property BudgetHours As Double
        Get
            Return nz(CallsTable.fldBudgetHours, 0.0)
        End Get
        Set(ByVal value As Double)
            If value <> BudgetHours OrElse CallsTable.fldBudgetHours Is Nothing Then
                RaiseAuditableValueChanged(Me, "BudgetHours", value, BudgetHours)
                CallsTable.fldBudgetHours = value
                HasChanged = True
                RaiseEvent DataChanged(Me)
            End If
        End Set
    End Property

    Public Property ActualHours() As Double
        Get
            Return nz(CallsTable.fldActualHours, 0.0)
        End Get
        Set(ByVal value As Double)
            If value <> ActualHours OrElse CallsTable.fldActualHours Is Nothing Then
                RaiseAuditableValueChanged(Me, "ActualHours", value, ActualHours)
                CallsTable.fldActualHours = value
                HasChanged = True
            End If
        End Set
    End Property

    Public Property CreatedTime() As Date
        Get
            Return nz(CallsTable.fldCreatedTime, NullDate)
        End Get
        Set(ByVal value As Date)
            If Not value = CreatedTime OrElse CallsTable.fldCreatedTime Is Nothing Then
                RaiseAuditableValueChanged(Me, "CreatedTime", value, CreatedTime)
                CallsTable.fldCreatedTime = value
                HasChanged = True
            End If
        End Set
    End Property
    Public Property CompletedTime() As Date
        Get
            Return nz(CallsTable.fldCompletedTime, NullDate)
        End Get
        Set(ByVal value As Date)
            If value <> CompletedTime OrElse CallsTable.fldCompletedTime Is Nothing Then
                RaiseAuditableValueChanged(Me, "CompletedTime", value, CompletedTime)
                CallsTable.fldCompletedTime = value
                HasChanged = True
            End If
        End Set
    End Property
    Public Property StartTime() As Date
        Get
            Return nz(CallsTable.fldStartTime, NullDate)
        End Get
        Set(ByVal value As Date)
            If value <> StartTime OrElse CallsTable.fldStartTime Is Nothing Then
                RaiseAuditableValueChanged(Me, "StartTime", value, StartTime)
                CallsTable.fldStartTime = value
                HasChanged = True
            End If
        End Set
    End Property
    Public Property StopTime() As Date
        Get
            Return nz(CallsTable.fldStopTime, NullDate)
        End Get
        Set(ByVal value As Date)
            If value <> StopTime OrElse CallsTable.fldStopTime Is Nothing Then
                RaiseAuditableValueChanged(Me, "StopTime", value, StopTime)
                CallsTable.fldStopTime = value
                HasChanged = True
            End If
        End Set
    End Property

    Public Property ScheduleSource() As Integer
        Get
            Return nz(CallsTable.fldScheduleSource, 0)
        End Get
        Set(ByVal value As Integer)
            If value <> Me.ScheduleSource OrElse CallsTable.fldScheduleSource Is Nothing Then
                RaiseAuditableValueChanged(Me, "ScheduleSource", value, ScheduleSource)
                CallsTable.fldScheduleSource = value
                HasChanged = True
            End If
        End Set
    End Property
    Public Property ScheduleSourceID() As Integer
        Get
            Return nz(CallsTable.fldScheduleSourceID, 0)
        End Get
        Set(ByVal value As Integer)
            If value <> Me.ScheduleSourceID OrElse CallsTable.fldScheduleSourceID Is Nothing Then
                RaiseAuditableValueChanged(Me, "ScheduleSourceID", value, ScheduleSourceID)
                CallsTable.fldScheduleSourceID = value
                HasChanged = True
            End If
        End Set
    End Property

    Public Property EventID() As Integer
        Get
            Return nz(CallsTable.fldEventID, 0)
        End Get
        Set(ByVal value As Integer)
            If value <> Me.EventID OrElse CallsTable.fldEventID Is Nothing Then
                RaiseAuditableValueChanged(Me, "EventID", value, EventID)
                CallsTable.fldEventID = value
                HasChanged = True
            End If
        End Set
    End Property

    Public Property EditedStaffID() As Integer
        Get
            Return nz(CallsTable.fldCallEditedStaffID, 0)
        End Get
        Set(ByVal value As Integer)
            If value <> EditedStaffID OrElse CallsTable.fldCallEditedStaffID Is Nothing Then
                RaiseAuditableValueChanged(Me, "EditedStaffID", value, EditedStaffID)
                CallsTable.fldCallEditedStaffID = value
                HasChanged = True
            End If
        End Set
    End Property
    Public Property EditedDateTime() As Date
        Get
            Return nz(CallsTable.fldCallEditedDateTime, NullDate)
        End Get
        Set(ByVal value As Date)
            If value <> EditedDateTime OrElse CallsTable.fldCallEditedDateTime Is Nothing Then
                RaiseAuditableValueChanged(Me, "EditedDateTime", value, EditedDateTime)
                CallsTable.fldCallEditedDateTime = value
                HasChanged = True
            End If
        End Set
    End Property

    Public Property CompletedStaffID() As Integer
        Get
            Return nz(CallsTable.fldCallCompletedStaffID, 0)
        End Get
        Set(ByVal value As Integer)
            If value <> CompletedStaffID OrElse CallsTable.fldCallCompletedStaffID Is Nothing Then
                RaiseAuditableValueChanged(Me, "CompletedStaffID", value, CompletedStaffID)
                CallsTable.fldCallCompletedStaffID = value
                HasChanged = True
            End If
        End Set
    End Property

    Public Property ModifiedDate() As Date
        Get
            Return nz(CallsTable.fldModifiedDate, NullDate)
        End Get
        Set(ByVal value As Date)
            ' Unlike most setters, this has no null test and does not set HasChanged. Writing the
            ' nz default to a null column does nothing, and a changed stamp alone does not mark
            ' the call as changed.
            If ModifiedDate <> value Then
                RaiseAuditableValueChanged(Me, "ModifiedDate", value, ModifiedDate)
                CallsTable.fldModifiedDate = value
            End If
        End Set
    End Property
    Public Property ModifiedBy() As Integer
        Get
            Return nz(CallsTable.fldModifiedBy, 0)
        End Get
        Set(ByVal value As Integer)
            ' Same as ModifiedDate: no null test and no HasChanged. ShowOnCalendar and IsAllDay
            ' set this together with ModifiedDate.
            If Me.ModifiedBy <> value Then
                RaiseAuditableValueChanged(Me, "ModifiedBy", value, ModifiedBy)
                CallsTable.fldModifiedBy = value
            End If
        End Set
    End Property


    Public Property PhoneNumber() As String
        Get
            Return nz(CallsTable.fldPhoneNumber, "")
        End Get
        Set(ByVal value As String)
            If value <> Me.PhoneNumber OrElse CallsTable.fldPhoneNumber Is Nothing Then
                RaiseAuditableValueChanged(Me, "PhoneNumber", value, PhoneNumber)
                CallsTable.fldPhoneNumber = value
                HasChanged = True
            End If
        End Set
    End Property
    Public Property Audit() As String
        Get
            Return nz(CallsTable.fldAudit, "")
        End Get
        Set(ByVal value As String)
            ' Writes the column without calling RaiseAuditableValueChanged, so changing the audit
            ' text is never itself recorded as an audit change.
            If value <> Audit OrElse CallsTable.fldAudit Is Nothing Then
                CallsTable.fldAudit = value
                HasChanged = True
            End If
        End Set
    End Property

    Public Property TypeID As Integer? Implements ICalendarEvent.TypeID
        Get
            ' Returns 0 instead of Nothing when the column is null, which is what lets Display and
            ' ColorID treat a missing type as 0.
            Return If(CallsTable.fldEventTypeID Is Nothing, 0, CallsTable.fldEventTypeID)
        End Get
        Set(value As Integer?)
            ' Nothing and 0 both mean no type. A null column stays null when 0 is assigned, and
            ' only a nonzero value turns it into an explicit value.
            value = If(value Is Nothing, 0, value)
            If value <> TypeID OrElse (CallsTable.fldEventTypeID Is Nothing AndAlso value <> 0) Then
                RaiseAuditableValueChanged(Me, "EventTypeID", value, TypeID)
                CallsTable.fldEventTypeID = value
                HasChanged = True
                RaiseEvent DataChanged(Me)
                If ChangeSeverity < SeverityLevel.Moderate Then ChangeSeverity = SeverityLevel.Moderate

            End If
        End Set
    End Property

    Public ReadOnly Property EventTypeDescription As String
        Get
            ' TypeID is concatenated into the criteria, so an unset type looks up id 0. A lookup
            ' that finds nothing gives an empty string.
            Return nz(DLookup("fldScheduleColorDescription", "valTblScheduleColor", "fldScheduleColorID = " & TypeID), "")
        End Get
    End Property

    Public Property OutlookEntryID() As String
        Get
            Return nz(CallsTable.fldOutlookEntryID, "")
        End Get
        Set(ByVal value As String)
            ' None of the OutlookEntryID, OutlookDirty or OutlookLastModified setters calls
            ' RaiseAuditableValueChanged. They only write the column and set HasChanged.
            If value <> OutlookEntryID OrElse CallsTable.fldOutlookEntryID Is Nothing Then
                CallsTable.fldOutlookEntryID = value
                HasChanged = True
            End If
        End Set
    End Property

    Public Property OutlookDirty() As Boolean
        Get
            Return nz(CallsTable.fldOutlookDirty, False)
        End Get
        Set(ByVal value As Boolean)
            If value <> OutlookDirty OrElse CallsTable.fldOutlookDirty Is Nothing Then
                CallsTable.fldOutlookDirty = value
                HasChanged = True
            End If
        End Set
    End Property

    Public Property OutlookLastModified() As Date
        Get
            Return nz(CallsTable.fldOutlookLastModified, NullDate)
        End Get
        Set(ByVal value As Date)
            If value <> OutlookLastModified OrElse CallsTable.fldOutlookLastModified Is Nothing Then
                CallsTable.fldOutlookLastModified = value
                HasChanged = True
            End If
        End Set
    End Property

    Public Property CallTimeString() As String
        'Returns/Sets the fldtime string (example "6:00 AM")
        Get
            ' A call with no stored time reads NullDate here and shows as an empty string rather
            ' than a formatted time.
            If CallTime <> NullDate Then
                Return (Me.CallTime.ToShortTimeString)
            Else
                Return ""
            End If
        End Get

        Set(ByVal value As String)
            Try
                Dim d As Date = NewDate
                ' CallTime changes only when ValidateTime accepts the text and fills d. A rejected
                ' string leaves the stored time alone, and any exception is shown to the user in a
                ' message box instead of being rethrown.
                If ValidateTime(value, d, Nothing) Then
                    CallTime = d
                End If
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try
        End Set
    End Property


    Public Property CallDueDate() As Date
        Get
            Return nz(CallsTable.fldCallDueDate, NullDate)
        End Get
        Set(ByVal value As Date)
            If value <> CallDueDate OrElse CallsTable.fldCallDueDate Is Nothing Then
                RaiseAuditableValueChanged(Me, "CallDueDate", value, CallDueDate)
                CallsTable.fldCallDueDate = value
                HasChanged = True
            End If
        End Set
    End Property

    Public Property ActivityUnit() As Integer
        Get
            ' A null column reads as 3, which ActivityUnitString shows as "Days".
            Return nz(CallsTable.fldCallActivityUnit, 3)
        End Get
        Set(ByVal value As Integer)
            If value <> ActivityUnit OrElse CallsTable.fldCallActivityUnit Is Nothing Then
                RaiseAuditableValueChanged(Me, "ActivityUnit", value, ActivityUnit)
                CallsTable.fldCallActivityUnit = value
                HasChanged = True
            End If
        End Set
    End Property
    Public ReadOnly Property ActivityUnitString() As String
        Get
            ' Unit codes: 1 is Minutes, 2 is Hours, and 3 or any other number falls back to Days.
            Select Case ActivityUnit
                Case 1
                    Return "Minutes"
                Case 2
                    Return "Hours"
                Case 3
                    Return "Days"
                Case Else
                    Return "Days"
            End Select
        End Get
    End Property
    Public Property ActivityValue() As Integer
        Get
            Return nz(CallsTable.fldCallActivityValue, 1)
        End Get
        Set(ByVal value As Integer)
            If value <> ActivityValue OrElse CallsTable.fldCallActivityValue Is Nothing Then
                RaiseAuditableValueChanged(Me, "ActivityValue", value, ActivityValue)
                CallsTable.fldCallActivityValue = value
                HasChanged = True
            End If
        End Set
    End Property

    Public Property ReminderUnit() As Integer
        Get
            ' With no stored unit or value, the reminder reads as 15 (ReminderValue) in unit 1,
            ' which ReminderUnitString shows as Minutes.
            Return nz(CallsTable.fldCallReminderUnit, 1)
        End Get
        Set(ByVal value As Integer)
            If value <> ReminderUnit OrElse CallsTable.fldCallReminderUnit Is Nothing Then
                RaiseAuditableValueChanged(Me, "ReminderUnit", value, ReminderUnit)
                CallsTable.fldCallReminderUnit = value
                HasChanged = True
            End If
        End Set
    End Property


    Public ReadOnly Property ReminderUnitString() As String
        Get
            ' Uses the same code mapping as ActivityUnitString: 1 Minutes, 2 Hours, everything
            ' else Days.
            Select Case ReminderUnit
                Case 1
                    Return "Minutes"
                Case 2
                    Return "Hours"
                Case 3
                    Return "Days"
                Case Else
                    Return "Days"
            End Select
        End Get
    End Property

    Public Property ReminderValue() As Integer
        Get
            Return nz(CallsTable.fldCallReminderValue, 15)
        End Get
        Set(ByVal value As Integer)
            If value <> ReminderValue OrElse CallsTable.fldCallReminderValue Is Nothing Then
                RaiseAuditableValueChanged(Me, "ReminderValue", value, ReminderValue)
                CallsTable.fldCallReminderValue = value
                HasChanged = True
            End If
        End Set
    End Property

    Public ReadOnly Property CompletedByString() As String
        Get
            Return GetStaffInitials(CompletedStaffID)
        End Get
    End Property
    Public ReadOnly Property CompletedDateString() As String
        Get
            ' Completion stamps cleared by the Completed setter are NullDate, so an uncompleted
            ' call shows an empty string here.
            If DateCompleted <> NullDate Then
                Return DateCompleted.ToShortDateString
            Else
                Return ""
            End If
        End Get
    End Property
    Public ReadOnly Property ModifiedByString() As String
        Get
            Return GetStaffInitials(ModifiedBy)
        End Get
    End Property
    Public ReadOnly Property ModifiedDateString() As String
        Get
            If ModifiedDate <> NullDate Then
                Return ModifiedDate.ToShortDateString
            Else
                Return ""
            End If
        End Get
    End Property
    Public ReadOnly Property CreatedByString() As String
        Get
            Return GetStaffInitials(CreatedBy)
        End Get
    End Property
    Public ReadOnly Property CreatedDateString() As String
        Get
            If CreatedDate <> NullDate Then
                Return CreatedDate.ToShortDateString
            Else
                Return ""
            End If
        End Get
    End Property

    Public ReadOnly Property StartTimeString() As String
        Get
            If StartTime <> NullDate Then
                Return (Me.StartTime.ToShortTimeString)
            Else
                Return ""
            End If
        End Get
    End Property
    Public ReadOnly Property StopTimeString() As String
        Get
            If StopTime <> NullDate Then
                Return (Me.StopTime.ToShortTimeString)
            Else
                Return ""
            End If
        End Get

    End Property

    Public ReadOnly Property CallEmployeeString() As String
        Get
            Return GetStaffFullName(Me.CallFor)
        End Get
    End Property

    Public ReadOnly Property CallContactString() As String
        Get
            Return GetCompanyName(ContactID)
        End Get
    End Property

    Public ReadOnly Property CallProjectString() As String
        Get
            ' ProjectID's getter never returns Nothing, so .Value always yields a number, with 0
            ' when no project is linked.
            Return DataStoreRepository.GetProjectDescription(ProjectID.Value)
        End Get
    End Property
    Public Property CheckListItems() As CheckListManager
        Get
            ' Created on first access from the current CallID with the argument 1, so it is bound
            ' to whatever CallID holds at that moment. The Completed setter reaches the checklist
            ' through this property.
            If _CheckListItems Is Nothing Then
                _CheckListItems = New CheckListManager(CallID, 1)
            End If
            Return _CheckListItems
        End Get
        Set(ByVal value As CheckListManager)
            _CheckListItems = value
        End Set
    End Property

    Private _CheckListItems As CheckListManager
    Public Property ShowOnCalendar As Boolean Implements ICalendarEvent.ShowOnCalendar
        Get
            Return nz(CallsTable.ShowOnCalendar, False)
        End Get
        Set(value As Boolean)
            ' The null test comes first, so the first write always lands even when the value
            ' matches the False default.
            If CallsTable.ShowOnCalendar Is Nothing OrElse ShowOnCalendar <> value Then
                ' Passes the raw nullable column as the old value instead of the getter, so an
                ' audit entry for a never-set flag carries Nothing rather than False.
                RaiseAuditableValueChanged(Me, "ShowOnCalendar", value, CallsTable.ShowOnCalendar)

                CallsTable.ShowOnCalendar = value
                HasChanged = True
                ' Changing calendar visibility also stamps the current employee and time as the
                ' last modification, which most other setters do not do.
                ModifiedBy = My.MyNamespace.EmployeeID
                ModifiedDate = Date.Now
                RaiseEvent DataChanged(Me)
                If ChangeSeverity < SeverityLevel.Moderate Then ChangeSeverity = SeverityLevel.Moderate
            End If
        End Set
    End Property

    Public Property IsAllDay As Boolean Implements ICalendarEvent.IsAllDay
        Get
            ' IsAllDay is stored in the IsCalendarReminder column, and the audit entry below uses
            ' that column name.
            Return nz(CallsTable.IsCalendarReminder, False)
        End Get
        Set(value As Boolean)
            If CallsTable.IsCalendarReminder Is Nothing OrElse IsAllDay <> value Then
                RaiseAuditableValueChanged(Me, "IsCalendarReminder", value, CallsTable.IsCalendarReminder)

                CallsTable.IsCalendarReminder = value
                HasChanged = True
                ModifiedBy = My.MyNamespace.EmployeeID
                ModifiedDate = Date.Now
                RaiseEvent DataChanged(Me)
                If ChangeSeverity < SeverityLevel.Moderate Then ChangeSeverity = SeverityLevel.Moderate
            End If
        End Set
    End Property
    ''' <summary>
    ''' Resolves the colour for this call's TypeID once per type and caches it in the shared
    ''' SchdColors map, so later calls for the same type skip both database lookups.
    ''' </summary>
    Private ReadOnly Property ColorID() As EventType.TelerikColors
        Get
            Dim t As Integer = 0
            ' The check and the Add run under one lock, so two threads cannot both miss the cache
            ' and add the same TypeID. Returning from inside SyncLock still releases the lock.
            SyncLock schdColorLock
                If SchdColors.ContainsKey(TypeID) Then
                    t = SchdColors(TypeID)
                    Return CType(t, EventType.TelerikColors)
                End If

                ' The colour enum column is tried first. A missing or 0 value falls through to the
                ' numeric colour column below.
                t = nz(DLookup("TelerikColorID", "valtblScheduleColor", "fldScheduleColorID = " & TypeID), 0)

                If t = 0 Then
                    Dim u As Object = nz(DLookup("fldScheduleColorNumber", "valtblScheduleColor", "fldScheduleColorID = " & TypeID), 0)

                    ' With neither column set, the colour falls back to 8. Otherwise
                    ' EventType.getMatch maps the stored colour number onto the enum.
                    If u = 0 Then
                        t = 8
                    Else
                        t = EventType.getMatch(u)
                    End If
                End If
                SchdColors.Add(TypeID, t)
            End SyncLock
            Return CType(t, EventType.TelerikColors)
        End Get
    End Property

    Public ReadOnly Property Tag As Object Implements ICalendarEvent.Tag
        Get
            ' Returns the call itself, so calendar code holding only the ICalendarEvent can get
            ' back to the full object.
            Return Me
        End Get
    End Property

    ''' <summary>
    ''' Shadows the base member, so the name "tblCalls" is seen only through a Calls or
    ''' ICalendarEvent reference.
    ''' </summary>
    Public Shadows ReadOnly Property Table As String Implements ICalendarEvent.Table
        Get
            Return "tblCalls"
        End Get
    End Property

    Private _recid As Integer

    ''' <summary>
    ''' Kept only in memory in _recid and never written to CallsTable, so it is not saved with the
    ''' row and starts at 0 on every new instance.
    ''' </summary>
    Public Property ResourceID As Integer Implements ICalendarEvent.ResourceID
        Get
            Return _recid
        End Get
        Set(value As Integer)
            _recid = value
        End Set
    End Property


    Public ReadOnly Property BackColor As Drawing.Color Implements ICalendarRenderableItem.BackColor
        Get
            ' Goes through ColorID, so the first call for a type may query the database and fill
            ' the shared colour cache.
            Return EventType.getColorValue(ColorID)
        End Get
    End Property

    Public ReadOnly Property BackImage As Drawing.Image Implements ICalendarRenderableItem.BackImage
        Get
            Return _ico
        End Get
    End Property


    Public ReadOnly Property DocImage As Drawing.Image Implements ICalendarRenderableItem.DocImage
        Get
            Return _doc
        End Get
    End Property


    Public ReadOnly Property ForeColor As Drawing.Color Implements ICalendarRenderableItem.ForeColor
        Get
            Dim S As System.Drawing.Color = BackColor

            ' Always returns the same dark grey, whatever the back colour is.
            Return Drawing.Color.FromArgb(71, 71, 71)
        End Get
    End Property

    ''' <summary>
    ''' Read only by Display, to decide whether the assigned employee's initials start the display
    ''' text.
    ''' </summary>
    Friend Property ShowInitialsOnDisplay As Boolean

    ''' <summary>
    ''' After this runs, CallsTable is Nothing, so any column-backed property reached afterwards
    ''' fails with a null reference. Repeat calls skip the clearing because disposedValue is already
    ''' set.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            Me.CallsTable = Nothing
        End If

        Me.disposedValue = True
    End Sub


End Class
