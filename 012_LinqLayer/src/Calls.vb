' Wraps one tblCall row and presents its nullable columns as plain typed properties for a calendar
' display and the call screens. Each getter reads its column through nz with a fallback, usually
' 0, "", False or NullDate, and sometimes a specific default. Each setter writes only when the
' value differs or the column is still null, then sets HasChanged and, for fields that matter to
' the calendar, raises ChangeSeverity or fires DataChanged. The parameterless constructor seeds a
' fresh row through those same setters, while the other constructor adopts an existing row and
' pins its ID as Identity. The interface region turns TypeID into colours through a lookup cache
' in ScheduleManager that all instances share under one lock.
Partial Public Class Calls
    Inherits ManagedDTO
    Implements ICalendarEvent
#Region " Fields "
    ''' <summary>
    ''' Handlers get the sender ByRef, but every raise here passes Me, which cannot be assigned, so
    ''' a handler that reassigns its parameter does not change the object the event came from.
    ''' </summary>
    Public Delegate Sub CallEventHandler(ByRef sender As Calls)
    ''' <summary>
    ''' Raised only by the Completed setter, when a call is marked complete and the checklist rule
    ''' allows it.
    ''' </summary>
    Public Event CallCompleted As CallEventHandler
    ''' <summary>
    ''' Raised only by the Completed setter when completion is cleared through the allowed branch;
    ''' the blocked branch raises nothing.
    ''' </summary>
    Public Event CallUnCompleted As CallEventHandler
    ''' <summary>
    ''' Fired by the setters that change how the item looks on the calendar: BeginTime, EndTime,
    ''' EditString, BudgetHours, TypeID, ShowOnCalendar, IsAllDay and both allowed branches of
    ''' Completed.
    ''' </summary>
    Public Event DataChanged As ICalendarEventEventHandler Implements ICalendarEvent.DataChanged
    ''' <summary>
    ''' Every row-backed property dereferences this field, so it must be set before any of them is
    ''' used; Dispose sets it to Nothing, after which those properties throw NullReferenceException.
    ''' </summary>
    Private _CallsTable As tblCall
    ''' <summary>
    ''' Cached ID for Identity, so the calendar keeps one key for the item; 0 means not captured
    ''' yet.
    ''' </summary>
    Private _identity As Integer

    Public Property IsOTApiRequest As Boolean = False
    Public _otApiCreatedDate As Date = NullDate
    Public _otApiModifedDate As Date = NullDate

    ''' <summary>
    ''' Assigned only by the parameterless constructor, so IsNew is True only for objects created
    ''' from scratch, not for wrapped rows.
    ''' </summary>
    Private _isnew As Boolean = False

    Public ReadOnly Property IsNew As Boolean
        Get
            Return _isnew
        End Get
    End Property

    ''' <summary>
    ''' Shared, so the images are loaded from resources once for the type and every instance returns
    ''' the same objects from BackImage and DocImage.
    ''' </summary>
    Private Shared ReadOnly _ico As Image = My.Resources.ico_call
    Private Shared ReadOnly _doc As Image = My.Resources.Icon_Folder
#End Region
    ''' <summary>
    ''' Builds a blank call for the current employee, dated and timed now. The row is created first
    ''' because every setter below reads CallsTable. Because the defaults go through the setters,
    ''' each one finds a null column, so the new object starts with HasChanged set and with
    ''' ChangeSeverity at Major from the CallDate, CallTime and CallFor setters.
    ''' </summary>
    Sub New()
        _isnew = True
        CallsTable = New tblCall
        CreatedBy = GetEmployeeID()
        CreatedDate = Date.Now
        CallFor = GetEmployeeID()
        CallDate = Date.Now
        CallTime = Date.Now
        ' CallDate already holds only the date part, so the default reminder is midnight at the
        ' start of today.
        ReminderDateTime = CallDate.Date
        Popup = True
    End Sub
    ''' <summary>
    ''' Adopts an existing row without touching HasChanged, and captures its ID at once so Identity
    ''' stays fixed even if AppointmentID is reassigned later.
    ''' </summary>
    Public Sub New(CallTable As tblCall)
        CallsTable = CallTable
        _identity = AppointmentID
    End Sub

#Region " Properties "
    ''' <summary>
    ''' Exposes the row to the base class untyped; an assigned value is converted to tblCall on its
    ''' way into CallsTable.
    ''' </summary>
    Public Overrides Property DataSource() As Object
        Get
            Return CallsTable
        End Get
        Set(ByVal value As Object)
            CallsTable = value
        End Set
    End Property
    Public Property CallsTable() As tblCall
        Get
            Return _CallsTable
        End Get
        Set(ByVal Value As tblCall)
            _CallsTable = Value
        End Set
    End Property

    ''' <summary>
    ''' Lazily copies AppointmentID into _identity. While the row's ID is still 0, for example
    ''' before a new call is saved, each read re-reads AppointmentID. As soon as a nonzero ID is
    ''' seen it is cached, and from then on later changes to AppointmentID no longer affect
    ''' Identity.
    ''' </summary>
    Public Overloads Overrides ReadOnly Property Identity As Integer Implements ICalendarEvent.Identity
        Get 'return an ID that is unique and that remains the same for the same Calendar se gment
            If _identity = Nothing Then _identity = AppointmentID
            Return _identity
        End Get
    End Property

    ''' <summary>
    ''' Maps the row's fldCallID. Setting it flags HasChanged but leaves ChangeSeverity and the
    ''' cached _identity alone.
    ''' </summary>
    Public Property AppointmentID As Integer
        Get
            Return CallsTable.fldCallID
        End Get
        Set(value As Integer)
            If value <> AppointmentID Then
                CallsTable.fldCallID = value
                Me.HasChanged = True
            End If
        End Set
    End Property

    ''' <summary>
    ''' The null check in the setter means that assigning 0 to a null column still stores an
    ''' explicit 0 and flags a Major change, even though the getter already reported 0.
    ''' </summary>
    Public Property ContactID As Integer Implements ICalendarEvent.ContactID
        Get
            Return nz(CallsTable.fldContactID, 0)
        End Get
        Set(ByVal Value As Integer)
            If Value <> Me.ContactID OrElse CallsTable.fldContactID Is Nothing Then
                CallsTable.fldContactID = Value
                Me.HasChanged = True
                Me.ChangeSeverity = SeverityLevel.Major
            End If
        End Set
    End Property
    ''' <summary>
    ''' This is the calendar item's date
    ''' </summary>
    Public Property CallDate As Date
        Get
            Return nz(CallsTable.fldCallDate, NullDate)
        End Get
        Set(ByVal Value As Date)
            ' Only the date is compared, so assigning a value on the stored day at any clock time
            ' counts as no change.
            If Value.Date <> Me.CallDate OrElse CallsTable.fldCallDate Is Nothing Then
                ' Only the date part is stored.
                CallsTable.fldCallDate = Value.Date
                Me.HasChanged = True
                Me.ChangeSeverity = SeverityLevel.Major
            End If
        End Set
    End Property
    Public Property CallTime As Date
        Get
            Return nz(CallsTable.fldCallTime, NullDate)
        End Get
        Set(ByVal Value As Date)
            ' Times are rebuilt on the fixed base date used here and lose their milliseconds. For
            ' example, 09:15:42.700 is stored as 09:15:42, and a later assignment within that same
            ' second compares equal and writes nothing.
            Value = New Date(1899, 12, 30, Value.Hour, Value.Minute, Value.Second)
            If Value <> CallTime OrElse CallsTable.fldCallTime Is Nothing Then
                CallsTable.fldCallTime = Value
                Me.HasChanged = True
                Me.ChangeSeverity = SeverityLevel.Major
            End If
        End Set
    End Property
    ''' <summary>
    ''' Gets the string to display in the calendar control
    ''' </summary>
    Public ReadOnly Property Display As String
        Get
            ' s starts as Nothing. Appending to it yields a normal string, so without initials the
            ' result starts directly with the company name.
            Dim s As String = Nothing
            If ShowInitialsOnDisplay Then s = String.Format("{0} ", DataStoreRepository.GetEmployeeInitials(CallFor))
            ' TypeID never returns Nothing because its getter unwraps to 0, so in effect this
            ' tests for a positive type. For example, with type 4 and initials on, the result is
            ' "AB Acme - <type description> - <subject>", and with type 0 it is "Acme -
            ' <subject>".
            If TypeID IsNot Nothing AndAlso TypeID > 0 Then
                s &= String.Format("{0} - {1} - {2}", GetCompanyName(ContactID), DataStoreRepository.GetScheduleTypeDescription(TypeID.Value), Me.EditString)
            Else
                s &= String.Format("{0} - {1}", GetCompanyName(ContactID), Me.EditString)
            End If
            Return s
        End Get
    End Property
    Public Property BeginTime As Date
        Get
            ' The calendar start is assembled by StealTime from the separate date and time
            ' columns.
            Return StealTime(Me.CallDate, Me.CallTime)
        End Get
        Set(value As Date)
            ' The full value goes to both setters: CallDate keeps only its date and CallTime keeps
            ' only its time. DataChanged is raised here even when neither column actually changed.
            Me.CallDate = value
            Me.CallTime = value
            RaiseEvent DataChanged(Me)
        End Set
    End Property
    Public Property EndTime As Date
        Get
            ' The end is derived, not stored: a 09:00 begin with 1.5 budget hours ends at 10:30.
            Return Me.BeginTime.AddHours(Me.BudgetHours)
        End Get
        Set(value As Date)
            ' Moving the end rewrites the duration instead: an 11:00 end with a 09:00 begin sets
            ' BudgetHours to 2.0. The BudgetHours setter already raises DataChanged, so a change
            ' through this path fires the event twice.
            If Me.BudgetHours <> (value.Subtract(Me.BeginTime).TotalHours) Then
                Me.BudgetHours = (value.Subtract(Me.BeginTime).TotalHours)
                RaiseEvent DataChanged(Me)
            End If
        End Set
    End Property
    ''' <summary>
    ''' This is the calendar item's assignment
    ''' </summary>
    Public Property CallFor As Integer Implements ICalendarEvent.EmployeeID
        Get
            ' Serves as the calendar's employee/resource assignment through
            ' ICalendarEvent.EmployeeID.
            Return nz(CallsTable.fldFor, 0)
        End Get
        Set(ByVal Value As Integer)
            If Value <> Me.CallFor OrElse CallsTable.fldFor Is Nothing Then
                CallsTable.fldFor = Value
                Me.HasChanged = True
                Me.ChangeSeverity = SeverityLevel.Major
            End If
        End Set
    End Property
    ''' <summary>
    ''' For the call's creator to note why the contact called
    ''' </summary>
    Public Property CallFrom As String
        Get
            Return nz(CallsTable.fldFrom, "")
        End Get
        Set(ByVal Value As String)
            If Value <> Me.CallFrom OrElse CallsTable.fldFrom Is Nothing Then
                CallsTable.fldFrom = Value
                Me.HasChanged = True
            End If
        End Set
    End Property
    Public Property EditString As String
        Get
            Return nz(CallsTable.fldSubject, "")
        End Get
        Set(ByVal Value As String)
            ' The subject is truncated to 100 characters before it is compared, so a longer input
            ' whose first 100 characters match the stored subject is treated as unchanged.
            If Value.Length > 100 Then
                Value = Value.Substring(0, 100)
            End If
            If Value <> Me.EditString OrElse CallsTable.fldSubject Is Nothing Then
                CallsTable.fldSubject = Value
                Me.HasChanged = True
                ' This is the only text field that raises DataChanged, because Display includes
                ' the subject.
                RaiseEvent DataChanged(Me)
                Me.ChangeSeverity = SeverityLevel.Major
            End If
        End Set
    End Property
    ''' <summary>
    ''' Additional notes about the call
    ''' </summary>
    Public Property Notes As String
        Get
            Return nz(CallsTable.fldNotes, "")
        End Get
        Set(ByVal Value As String)
            ' Unlike the other free-text fields, a notes edit is graded as a Major change.
            If Value <> Me.Notes OrElse CallsTable.fldNotes Is Nothing Then
                CallsTable.fldNotes = Value
                Me.HasChanged = True
                Me.ChangeSeverity = SeverityLevel.Major
            End If
        End Set
    End Property
    Public Property ReturnedYourCall As Boolean
        Get
            Return nz(CallsTable.fldReturnedYourCall, False)
        End Get
        Set(ByVal Value As Boolean)
            If Value <> Me.ReturnedYourCall OrElse CallsTable.fldReturnedYourCall Is Nothing Then
                CallsTable.fldReturnedYourCall = Value
                Me.HasChanged = True
            End If
        End Set
    End Property
    Public Property PleaseCallBack As Boolean
        Get
            Return nz(CallsTable.fldPleaseCallBack, False)
        End Get
        Set(ByVal Value As Boolean)
            If Value <> Me.PleaseCallBack OrElse CallsTable.fldPleaseCallBack Is Nothing Then
                CallsTable.fldPleaseCallBack = Value
                Me.HasChanged = True
            End If
        End Set
    End Property
    Public Property WillCallagain As Boolean
        Get
            Return nz(CallsTable.fldWillCallAgain, False)
        End Get
        Set(ByVal Value As Boolean)
            If Value <> Me.WillCallagain OrElse CallsTable.fldWillCallAgain Is Nothing Then
                CallsTable.fldWillCallAgain = Value
                Me.HasChanged = True
            End If
        End Set
    End Property
    Public Property CallTaker As Integer
        Get
            Return nz(CallsTable.fldCallTaker, 0)
        End Get
        Set(ByVal Value As Integer)
            If Value <> Me.CallTaker OrElse CallsTable.fldCallTaker Is Nothing Then
                CallsTable.fldCallTaker = Value
                Me.HasChanged = True
            End If
        End Set
    End Property
    Public Property Completed As Boolean Implements ICalendarEvent.Completed
        Get
            Return nz(CallsTable.fldCompleted, False)
        End Get
        Set(ByVal Value As Boolean)
            ' The whole body runs only for a real transition; assigning the current value does
            ' nothing, not even a severity change.
            If Value <> Me.Completed Then
                ' The change is allowed when the company setting does not require checklists
                ' first, or when no checklist item is still open. This test applies in both
                ' directions, so clearing completion while items are open also falls into the
                ' blocked branch.
                If Not MyCompany.Cache(-1).MyCompany2.CompleteCheckListBeforeTask OrElse Me.CheckListItems.Where(Function(c) Not c.Completed).Count = 0 Then
                    CallsTable.fldCompleted = Value
                    If Value Then
                        ' Completion stamps who completed the call and when. The checklist items
                        ' are then all marked done and saved before either event fires, so
                        ' handlers see a saved checklist.
                        Me.CompletedStaffID = GetEmployeeID()
                        Me.CompletedTime = Date.Now
                        Me.DateCompleted = Date.Now
                        For Each c In Me.CheckListItems
                            c.Completed = True
                        Next
                        Me.CheckListItems.Save()
                        RaiseEvent CallCompleted(Me)
                        RaiseEvent DataChanged(Me)
                    Else
                        ' Un-completing clears the staff and time stamps to their null values, so
                        ' the completed strings and initials read empty again.
                        Me.CompletedStaffID = 0
                        Me.CompletedTime = NullDate
                        Me.DateCompleted = NullDate
                        RaiseEvent CallUnCompleted(Me)
                        RaiseEvent DataChanged(Me)
                    End If

                Else
                    ' Blocked: the call is left not completed with cleared stamps, and neither
                    ' completion event nor DataChanged is raised. The message is shown only when
                    ' the UI is enabled.
                    CallsTable.fldCompleted = False
                    Me.CompletedStaffID = 0
                    Me.CompletedTime = NullDate
                    Me.DateCompleted = NullDate
                    If Not DisableUI Then
                        MsgBox("You must complete all Checklist items for this Call before you can complete the Call.", MsgBoxStyle.Information, "PelriNor™")
                    End If
                End If
                ' Both branches, allowed or blocked, still grade the edit as Major and flag
                ' HasChanged.
                Me.ChangeSeverity = SeverityLevel.Major
                Me.HasChanged = True
            End If
        End Set
    End Property
    Public Property Priority As Integer
        Get
            ' Reads 3 when the column is null.
            Return nz(CallsTable.fldPriority, 3)
        End Get
        Set(ByVal Value As Integer)
            ' Unlike most setters, a null column is written only for a non-default value.
            ' Assigning 3 to a null column leaves it null and unflagged, and the getter keeps
            ' reporting 3.
            If Value <> Me.Priority OrElse (CallsTable.fldPriority Is Nothing AndAlso Value <> 3) Then
                CallsTable.fldPriority = Value
                Me.HasChanged = True
            End If
        End Set
    End Property
    Public Property DateCompleted As Date
        Get
            Return nz(CallsTable.fldCallDateCompleted, NullDate)
        End Get
        Set(ByVal Value As Date)
            If Value <> Me.DateCompleted OrElse CallsTable.fldCallDateCompleted Is Nothing Then
                CallsTable.fldCallDateCompleted = Value
                Me.HasChanged = True
            End If
        End Set
    End Property
    ''' <summary>
    ''' Results of the call
    ''' </summary>
    Public Property Results As String
        Get
            Return nz(CallsTable.fldCallResults, "")
        End Get
        Set(ByVal Value As String)
            If Value <> Me.Results OrElse CallsTable.fldCallResults Is Nothing Then
                CallsTable.fldCallResults = Value
                Me.HasChanged = True
                ' Raises the severity only up to Moderate and never lowers it, so an earlier Major
                ' edit stays Major.
                If Me.ChangeSeverity < CInt(SeverityLevel.Moderate) Then Me.ChangeSeverity = SeverityLevel.Moderate
            End If
        End Set
    End Property
    Public Property OutGoing As Boolean
        Get
            Return nz(CallsTable.fldCallOutGoing, False)
        End Get
        Set(ByVal Value As Boolean)
            If Value <> Me.OutGoing OrElse CallsTable.fldCallOutGoing Is Nothing Then
                CallsTable.fldCallOutGoing = Value
                Me.HasChanged = True
            End If
        End Set
    End Property
    Public Property ProjectID As Integer? Implements ICalendarEvent.ProjectID
        Get
            ' A null column comes back as 0, not Nothing, so callers always get a value;
            ' CallProjectString relies on this.
            Return nz(CallsTable.fldCallProjectID, 0)
        End Get
        Set(ByVal Value As Integer?)
            ' Nothing is folded into 0 first. As with Priority, assigning 0 to a null column
            ' leaves it null and does not flag a change.
            Value = Value.GetValueOrDefault
            If Value <> Me.ProjectID OrElse (CallsTable.fldCallProjectID Is Nothing AndAlso Value <> 0) Then
                CallsTable.fldCallProjectID = Value
                Me.HasChanged = True
            End If
        End Set
    End Property
    ''' <summary>
    ''' This is the reminder popup check box on the calls screen
    ''' </summary>
    Public Property Popup As Boolean
        Get
            Return nz(CallsTable.fldCallPopup, False)
        End Get
        Set(ByVal Value As Boolean)
            If Value <> Me.Popup OrElse CallsTable.fldCallPopup Is Nothing Then
                CallsTable.fldCallPopup = Value
                Me.HasChanged = True
            End If
        End Set
    End Property
    ''' <summary>
    ''' Used for reminder creation
    ''' </summary>
    Public Property ReminderDateTime As Date
        Get
            Return nz(CallsTable.fldCallReminderDateTime, NullDate)
        End Get
        Set(ByVal Value As Date)
            If Value <> Me.ReminderDateTime OrElse CallsTable.fldCallReminderDateTime Is Nothing Then
                CallsTable.fldCallReminderDateTime = Value
                Me.HasChanged = True
            End If
        End Set
    End Property
    Public Property PleaseCall As Boolean
        Get
            Return nz(CallsTable.fldPleaseCall, False)
        End Get
        Set(ByVal Value As Boolean)
            If Value <> Me.PleaseCall OrElse CallsTable.fldPleaseCall Is Nothing Then
                CallsTable.fldPleaseCall = Value
                Me.HasChanged = True
            End If
        End Set
    End Property
    Public Property WantsToSeeYou As Boolean
        Get
            Return nz(CallsTable.fldWantsToSeeYou, False)
        End Get
        Set(ByVal Value As Boolean)
            If Value <> Me.WantsToSeeYou OrElse CallsTable.fldWantsToSeeYou Is Nothing Then
                CallsTable.fldWantsToSeeYou = Value
                Me.HasChanged = True
            End If
        End Set
    End Property
    Public Property TaskList As Boolean
        Get
            Return nz(CallsTable.fldTaskList, False)
        End Get
        Set(ByVal Value As Boolean)
            If Value <> Me.TaskList OrElse CallsTable.fldTaskList Is Nothing Then
                CallsTable.fldTaskList = Value
                Me.HasChanged = True
            End If
        End Set
    End Property
    Public Property CameToSeeYou As Boolean
        Get
            Return nz(CallsTable.fldCameToSeeYou, False)
        End Get
        Set(ByVal Value As Boolean)
            If Value <> Me.CameToSeeYou OrElse CallsTable.fldCameToSeeYou Is Nothing Then
                CallsTable.fldCameToSeeYou = Value
                Me.HasChanged = True
            End If
        End Set
    End Property
    Public Property Telephoned As Boolean
        Get
            Return nz(CallsTable.fldTelephoned, False)
        End Get
        Set(ByVal Value As Boolean)
            If Value <> Me.Telephoned OrElse CallsTable.fldTelephoned Is Nothing Then
                CallsTable.fldTelephoned = Value
                Me.HasChanged = True
            End If
        End Set
    End Property
    ''' <summary>
    ''' The history entry generated for this task
    ''' </summary>
    Public Property HistoryID As Integer
        Get
            Return nz(CallsTable.fldHistoryID, 0)
        End Get
        Set(ByVal Value As Integer)
            If Value <> Me.HistoryID OrElse CallsTable.fldHistoryID Is Nothing Then
                CallsTable.fldHistoryID = Value
                Me.HasChanged = True
            End If
        End Set
    End Property
    ''' <summary>
    ''' For the Flex Schedule data transfer
    ''' </summary>
    Public Property SentToTimeCard As Boolean
        Get
            Return nz(CallsTable.fldSentToTimeCard, False)
        End Get
        Set(ByVal Value As Boolean)
            If Value <> Me.SentToTimeCard OrElse CallsTable.fldSentToTimeCard Is Nothing Then
                CallsTable.fldSentToTimeCard = Value
                Me.HasChanged = True
            End If
        End Set
    End Property
    Public Property CreatedBy As Integer
        Get
            Return nz(CallsTable.fldCreatedByID, 0)
        End Get
        Set(ByVal Value As Integer)
            If Value <> Me.CreatedBy OrElse CallsTable.fldCreatedByID Is Nothing Then
                CallsTable.fldCreatedByID = Value
                Me.HasChanged = True
            End If
        End Set
    End Property
    Public Property CreatedDate As Date
        Get
            Return nz(CallsTable.fldCreatedDate, NullDate)
        End Get
        Set(ByVal Value As Date)
            If Value <> Me.CreatedDate OrElse CallsTable.fldCreatedDate Is Nothing Then
                CallsTable.fldCreatedDate = Value
                Me.HasChanged = True
            End If
        End Set
    End Property
    ''' <summary>
    ''' EndTime depends on this value, which is why changes raise DataChanged.
    ''' </summary>
    Public Property BudgetHours As Double Implements ICalendarEvent.BudgetHours 'For no other reason than to satisfy a requirement of the Calendar Controls, Budgethours is treated 
        'By us as working hours, 
        Get
            Return nz(CallsTable.fldBudgetHours, 0)
        End Get
        Set(ByVal Value As Double)
            If Value <> Me.BudgetHours OrElse CallsTable.fldBudgetHours Is Nothing Then
                CallsTable.fldBudgetHours = Value
                Me.HasChanged = True
                RaiseEvent DataChanged(Me)
            End If
        End Set
    End Property
    Public Property ActualHours As Double Implements ICalendarEvent.ActualHours
        Get
            Return nz(CallsTable.fldActualHours, 0)
        End Get
        Set(ByVal Value As Double)
            If Value <> Me.ActualHours OrElse CallsTable.fldActualHours Is Nothing Then
                CallsTable.fldActualHours = Value
                Me.HasChanged = True
            End If
        End Set
    End Property
    Public Property CreatedTime As Date
        Get
            Return nz(CallsTable.fldCreatedTime, NullDate)
        End Get
        Set(ByVal Value As Date)
            If Value <> Me.CreatedTime OrElse CallsTable.fldCreatedTime Is Nothing Then
                CallsTable.fldCreatedTime = Value
                Me.HasChanged = True
            End If
        End Set
    End Property
    Public Property CompletedTime As Date
        Get
            Return nz(CallsTable.fldCompletedTime, NullDate)
        End Get
        Set(ByVal Value As Date)
            If Value <> Me.CompletedTime OrElse CallsTable.fldCompletedTime Is Nothing Then
                CallsTable.fldCompletedTime = Value
                Me.HasChanged = True
            End If
        End Set
    End Property
    Public Property StartTime As Date
        Get
            Return nz(CallsTable.fldStartTime, NullDate)
        End Get
        Set(ByVal Value As Date)
            If Value <> Me.StartTime OrElse CallsTable.fldStartTime Is Nothing Then
                CallsTable.fldStartTime = Value
                Me.HasChanged = True
            End If
        End Set
    End Property
    Public Property StopTime As Date
        Get
            Return nz(CallsTable.fldStopTime, NullDate)
        End Get
        Set(ByVal Value As Date)
            If Value <> Me.StopTime OrElse CallsTable.fldStopTime Is Nothing Then
                CallsTable.fldStopTime = Value
                Me.HasChanged = True
            End If
        End Set
    End Property
    Public Property ScheduleSource As Integer
        Get
            Return nz(CallsTable.fldScheduleSource, 0)
        End Get
        Set(ByVal Value As Integer)
            If Value <> Me.ScheduleSource OrElse CallsTable.fldScheduleSource Is Nothing Then
                CallsTable.fldScheduleSource = Value
                Me.HasChanged = True
            End If
        End Set
    End Property
    Public Property ScheduleSourceID As Integer
        Get
            Return nz(CallsTable.fldScheduleSourceID, 0)
        End Get
        Set(ByVal Value As Integer)
            If Value <> Me.ScheduleSourceID OrElse CallsTable.fldScheduleSourceID Is Nothing Then
                CallsTable.fldScheduleSourceID = Value
                Me.HasChanged = True
            End If
        End Set
    End Property
    Public Property EventID As Integer
        Get
            Return nz(CallsTable.fldEventID, 0)
        End Get
        Set(ByVal Value As Integer)
            If Value <> Me.EventID OrElse CallsTable.fldEventID Is Nothing Then
                CallsTable.fldEventID = Value
                Me.HasChanged = True
            End If
        End Set
    End Property
    Public Property EditedStaffID As Integer
        Get
            Return nz(CallsTable.fldCallEditedStaffID, 0)
        End Get
        Set(ByVal Value As Integer)
            If Value <> Me.EditedStaffID OrElse CallsTable.fldCallEditedStaffID Is Nothing Then
                CallsTable.fldCallEditedStaffID = Value
                Me.HasChanged = True
            End If
        End Set
    End Property
    Public Property EditedDateTime As Date
        Get
            Return nz(CallsTable.fldCallEditedDateTime, NullDate)
        End Get
        Set(ByVal Value As Date)
            If Value <> Me.EditedDateTime OrElse CallsTable.fldCallEditedDateTime Is Nothing Then
                CallsTable.fldCallEditedDateTime = Value
                Me.HasChanged = True
            End If
        End Set
    End Property
    Public Property CompletedStaffID As Integer
        Get
            Return nz(CallsTable.fldCallCompletedStaffID, 0)
        End Get
        Set(ByVal Value As Integer)
            If Value <> Me.CompletedStaffID OrElse CallsTable.fldCallCompletedStaffID Is Nothing Then
                CallsTable.fldCallCompletedStaffID = Value
                Me.HasChanged = True
            End If
        End Set
    End Property
    ''' <summary>
    ''' Unlike the other setters, this does not set HasChanged and has no null-column check.
    ''' Assigning NullDate to a null column writes nothing, because the getter already returns
    ''' NullDate.
    ''' </summary>
    Public Property ModifiedDate As Date
        Get
            Return nz(CallsTable.fldModifiedDate, NullDate)
        End Get
        Set(ByVal Value As Date)
            If Me.ModifiedDate <> Value Then
                CallsTable.fldModifiedDate = Value
            End If
        End Set
    End Property
    Public Property ModifiedBy As Integer
        Get
            Return nz(CallsTable.fldModifiedBy, 0)
        End Get
        Set(ByVal Value As Integer)
            ' Same as ModifiedDate: stamping the editor alone does not mark the object changed,
            ' and assigning 0 to a null column is a no-op.
            If Me.ModifiedBy <> Value Then
                CallsTable.fldModifiedBy = Value
            End If
        End Set
    End Property
    Public Property PhoneNumber As String
        Get
            Return nz(CallsTable.fldPhoneNumber, "")
        End Get
        Set(ByVal Value As String)
            If Value <> Me.PhoneNumber OrElse CallsTable.fldPhoneNumber Is Nothing Then
                CallsTable.fldPhoneNumber = Value
                Me.HasChanged = True
            End If
        End Set
    End Property
    Public Property Audit As String
        Get
            Return nz(CallsTable.fldAudit, "")
        End Get
        Set(ByVal value As String)
            If value <> Me.Audit OrElse CallsTable.fldAudit Is Nothing Then
                CallsTable.fldAudit = value
                Me.HasChanged = True
            End If
        End Set
    End Property

    Public Property TypeID As Integer? Implements ICalendarEvent.TypeID
        Get
            ' Unwraps to 0 when the column is null, so the nullable return never actually carries
            ' Nothing.
            Return CallsTable.fldEventTypeID.GetValueOrDefault
        End Get

        Set(ByVal Value As Integer?)
            ' Nothing is treated as 0 and a null column stays null for 0. A real change notifies
            ' the calendar and lifts severity to at least Moderate.
            Value = Value.GetValueOrDefault
            If Value <> Me.TypeID OrElse (CallsTable.fldEventTypeID Is Nothing AndAlso Value <> 0) Then
                CallsTable.fldEventTypeID = Value
                Me.HasChanged = True
                RaiseEvent DataChanged(Me)  'We're testing this here so we can trap it when the calendar is examining it's RecurDescription and UserTypeID
                If Me.ChangeSeverity < CInt(SeverityLevel.Moderate) Then Me.ChangeSeverity = SeverityLevel.Moderate
            End If
        End Set
    End Property
    Public ReadOnly Property EventTypeDescription As String
        Get
            ' Looks up the type's description by splicing the TypeID into the criteria text; a
            ' null column gives 0 and an empty result becomes "".
            Return nz(DLookup("fldScheduleColorDescription", "valTblScheduleColor", "fldScheduleColorID = " & Me.TypeID), "")
        End Get
    End Property
    Public Property OutlookEntryID As String
        Get
            Return nz(CallsTable.fldOutlookEntryID, "")
        End Get
        Set(ByVal Value As String)
            If Value <> Me.OutlookEntryID OrElse CallsTable.fldOutlookEntryID Is Nothing Then
                CallsTable.fldOutlookEntryID = Value
                Me.HasChanged = True
            End If
        End Set
    End Property
    Public Property OutlookDirty As Boolean
        Get
            Return nz(CallsTable.fldOutlookDirty, False)
        End Get
        Set(ByVal Value As Boolean)
            If Value <> Me.OutlookDirty OrElse CallsTable.fldOutlookDirty Is Nothing Then
                CallsTable.fldOutlookDirty = Value
                Me.HasChanged = True
            End If
        End Set
    End Property
    Public Property OutlookLastModified As Date
        Get
            Return nz(CallsTable.fldOutlookLastModified, NullDate)
        End Get
        Set(ByVal Value As Date)
            If Value <> Me.OutlookLastModified OrElse CallsTable.fldOutlookLastModified Is Nothing Then
                CallsTable.fldOutlookLastModified = Value
                Me.HasChanged = True
            End If
        End Set
    End Property
    Public Property CallTimeString As String
        Get
            ' NullDate marks an unset time and is shown as an empty string.
            If Me.CallTime <> NullDate Then
                CallTimeString = Me.CallTime.ToShortTimeString
            Else
                CallTimeString = ""
            End If
        End Get
        Set(ByVal Value As String)
            ' Parses the typed text into d through ValidateTime and assigns CallTime only when it
            ' succeeds, so invalid text is ignored without changing the call. Exceptions are shown
            ' when the UI is enabled, logged through HandleExceptionXML and not rethrown.
            Try
                Dim d As Date = NewDate
                If ValidateTime(Value, d, Nothing) Then
                    CallTime = d
                End If
            Catch ex As Exception
                If Not DisableUI Then
                    MsgBox(ex.Message)
                End If
                HandleExceptionXML(ex)
            End Try
        End Set
    End Property
    Public Property CallDueDate As Date
        Get
            Return nz(CallsTable.fldCallDueDate, NullDate)
        End Get
        Set(ByVal Value As Date)
            If Value <> Me.CallDueDate OrElse CallsTable.fldCallDueDate Is Nothing Then
                CallsTable.fldCallDueDate = Value
                Me.HasChanged = True
            End If
        End Set
    End Property
    Public Property ActivityUnit As Integer
        Get
            ' Reads 3 when null, which ActivityUnitString shows as "Days". With ActivityValue's
            ' default of 1, an untouched row reads as 1 Days.
            Return nz(CallsTable.fldCallActivityUnit, 3)
        End Get
        Set(ByVal Value As Integer)
            If Value <> Me.ActivityUnit OrElse CallsTable.fldCallActivityUnit Is Nothing Then
                CallsTable.fldCallActivityUnit = Value
                Me.HasChanged = True
            End If
        End Set
    End Property
    Public ReadOnly Property ActivityUnitString As String
        Get
            ' Only 1 and 2 give Minutes and Hours; 3 and every other value, including 0 or
            ' negatives, give "Days".
            Select Case ActivityUnit
                Case 1
                    ActivityUnitString = "Minutes"
                Case 2
                    ActivityUnitString = "Hours"
                Case 3
                    ActivityUnitString = "Days"
                Case Else
                    ActivityUnitString = "Days"
            End Select
        End Get
    End Property
    Public Property ActivityValue As Integer
        Get
            Return nz(CallsTable.fldCallActivityValue, 1)
        End Get
        Set(ByVal Value As Integer)
            If Value <> Me.ActivityValue OrElse CallsTable.fldCallActivityValue Is Nothing Then
                CallsTable.fldCallActivityValue = Value
                Me.HasChanged = True
            End If
        End Set
    End Property
    Public Property ReminderUnit As Integer
        Get
            ' Reads 1, shown as "Minutes". Combined with ReminderValue's default of 15, an
            ' untouched row describes a 15 Minutes reminder.
            Return nz(CallsTable.fldCallReminderUnit, 1)
        End Get
        Set(ByVal Value As Integer)
            If Value <> Me.ReminderUnit OrElse CallsTable.fldCallReminderUnit Is Nothing Then
                CallsTable.fldCallReminderUnit = Value
                Me.HasChanged = True
            End If
        End Set
    End Property
    Public ReadOnly Property ReminderUnitString As String
        Get
            ' Same mapping as ActivityUnitString: any value other than 1 or 2 is shown as "Days".
            Select Case ReminderUnit
                Case 1
                    ReminderUnitString = "Minutes"
                Case 2
                    ReminderUnitString = "Hours"
                Case 3
                    ReminderUnitString = "Days"
                Case Else
                    ReminderUnitString = "Days"
            End Select
        End Get
    End Property
    Public Property ReminderValue As Integer
        Get
            Return nz(CallsTable.fldCallReminderValue, 15)
        End Get
        Set(ByVal Value As Integer)
            If Value <> Me.ReminderValue OrElse CallsTable.fldCallReminderValue Is Nothing Then
                CallsTable.fldCallReminderValue = Value
                Me.HasChanged = True
            End If
        End Set
    End Property
    Public ReadOnly Property CompletedByString As String
        Get
            ' Shows the completer's initials, looked up from CompletedStaffID, which the Completed
            ' setter stamps and clears.
            Return GetStaffInitials(CompletedStaffID)
        End Get
    End Property
    Public ReadOnly Property CompletedDateString As String
        Get
            ' The completed date is shown as an empty string while DateCompleted is NullDate, for
            ' example after completion is cleared.
            If Me.DateCompleted <> NullDate Then
                CompletedDateString = Me.DateCompleted.ToShortDateString
            Else
                CompletedDateString = ""
            End If
        End Get
    End Property
    Public ReadOnly Property ModifiedByString As String
        Get
            ' Shows the initials of the editor stamped by ShowOnCalendar and IsAllDay.
            Return GetStaffInitials(ModifiedBy)
        End Get
    End Property
    Public ReadOnly Property ModifiedDateString As String
        Get
            ' The modified date is shown as an empty string while ModifiedDate is NullDate.
            If Me.ModifiedDate <> NullDate Then
                ModifiedDateString = Me.ModifiedDate.ToShortDateString
            Else
                ModifiedDateString = ""
            End If
        End Get
    End Property
    Public ReadOnly Property CreatedByString As String
        Get
            ' Shows the creator's initials from CreatedBy, which the parameterless constructor
            ' sets to the current employee.
            Return GetStaffInitials(CreatedBy)
        End Get
    End Property
    Public ReadOnly Property CreatedDateString As String
        Get
            ' The created date is shown as an empty string while CreatedDate is NullDate.
            If Me.CreatedDate <> NullDate Then
                CreatedDateString = Me.CreatedDate.ToShortDateString
            Else
                CreatedDateString = ""
            End If
        End Get
    End Property
    Public ReadOnly Property StartTimeString As String
        Get
            ' The start time is shown as an empty string while StartTime is NullDate.
            If Me.StartTime <> NullDate Then
                StartTimeString = Me.StartTime.ToShortTimeString
            Else
                StartTimeString = ""
            End If
        End Get
    End Property
    Public ReadOnly Property StopTimeString As String
        Get
            ' The stop time is shown as an empty string while StopTime is NullDate.
            If Me.StopTime <> NullDate Then
                StopTimeString = Me.StopTime.ToShortTimeString
            Else
                StopTimeString = ""
            End If
        End Get
    End Property
    Public ReadOnly Property CallEmployeeString() As String
        Get
            ' Shows the full name of the assigned employee from CallFor.
            Return GetStaffFullName(Me.CallFor)
        End Get
    End Property
    Public ReadOnly Property CallContactString As String
        Get
            ' Shows the company name for ContactID, the same lookup Display uses.
            Return GetCompanyName(Me.ContactID)
        End Get
    End Property
    Public ReadOnly Property CallProjectString As String
        Get
            ' .Value is read without a check because the ProjectID getter maps null to 0.
            Return DataStoreRepository.GetProjectDescription(Me.ProjectID.Value)
        End Get
    End Property
    ''' <summary>
    ''' Created on first access and then kept, so it stays tied to the AppointmentID that was
    ''' current at that moment.
    ''' </summary>
    Private _CheckListItems As CheckListManager
    Public Property CheckListItems As CheckListManager
        Get
            ' The manager is built for this call's ID on first use. Reassigning AppointmentID
            ' afterwards does not rebuild it unless the property is set explicitly.
            If _CheckListItems Is Nothing Then
                _CheckListItems = New CheckListManager(Me.AppointmentID, 1)
            End If
            Return _CheckListItems
        End Get
        Set(value As CheckListManager)
            _CheckListItems = value
        End Set
    End Property

    Property ShowOnCalendar As Boolean
        Get
            Return Utility.nz(CallsTable.ShowOnCalendar, False)
        End Get
        Set(value As Boolean)
            ' Besides flagging the change, this stamps ModifiedBy and ModifiedDate, whose own
            ' setters do not flag HasChanged. It then notifies the calendar and lifts severity to
            ' at least Moderate.
            If CallsTable.ShowOnCalendar Is Nothing OrElse ShowOnCalendar <> value Then
                CallsTable.ShowOnCalendar = value
                Me.HasChanged = True
                Me.ModifiedBy = OTMy.MyNamespace.EmployeeID
                Me.ModifiedDate = Date.Now
                RaiseEvent DataChanged(Me)
                If ChangeSeverity < SeverityLevel.Moderate Then ChangeSeverity = SeverityLevel.Moderate
            End If
        End Set
    End Property

    Property IsAllDay As Boolean
        Get
            Return Utility.nz(CallsTable.IsCalendarReminder, False)
        End Get
        Set(value As Boolean)
            ' The all-day flag is stored in the IsCalendarReminder column and follows the same
            ' stamping, notification and severity pattern as ShowOnCalendar.
            If CallsTable.IsCalendarReminder Is Nothing OrElse IsAllDay <> value Then
                CallsTable.IsCalendarReminder = value
                Me.HasChanged = True
                Me.ModifiedBy = OTMy.MyNamespace.EmployeeID
                Me.ModifiedDate = Date.Now
                RaiseEvent DataChanged(Me)
                If ChangeSeverity < SeverityLevel.Moderate Then ChangeSeverity = SeverityLevel.Moderate
            End If
        End Set
    End Property

#End Region

#Region " Interface Implementation "
    ''' <summary>
    ''' Maps TypeID to a calendar colour through a cache shared by all instances. On a miss, the
    ''' primary colour column is read first. If that is 0, the legacy colour number is matched
    ''' through EventType.getMatch, and if that is also 0 the enum's Orange member is used. The
    ''' result is cached under the TypeID, so each type hits the database once per process.
    ''' </summary>
    Private ReadOnly Property ColorID As EventType.TelerikColors
        Get
            Dim i As Integer = 0
            ' The lock is held across the database lookups, so concurrent readers wait instead of
            ' adding the same key twice. Returning from inside SyncLock still releases it.
            SyncLock ScheduleManager.schdColorLock
                If ScheduleManager.SchdColors.ContainsKey(TypeID) Then
                    Return ScheduleManager.SchdColors(Me.TypeID)
                Else
                    i = nz(DLookup("TelerikColorID", "valtblScheduleColor", "fldScheduleColorID = " & TypeID), 0)
                    If i = 0 Then
                        Dim o = nz(DLookup("fldScheduleColorNumber", "valtblScheduleColor", "fldScheduleColorID = " & TypeID), 0)
                        If o = 0 Then
                            i = EventType.TelerikColors.Orange
                        Else
                            i = EventType.getMatch(o)
                        End If
                    End If
                    ' A null type is cached under key 0 like any other, so every untyped call
                    ' shares one colour.
                    ScheduleManager.SchdColors.Add(TypeID, i)
                End If
            End SyncLock
            Return i
        End Get
    End Property

    ''' <summary>
    ''' Hands the calendar this object itself, so event-handler code can get back to the Calls
    ''' instance.
    ''' </summary>
    Public ReadOnly Property Tag As Object
        Get
            Return Me
        End Get
    End Property

    Private _recid As Integer
    ''' <summary>
    ''' Held only in memory, not in the row, so this class never persists it.
    ''' </summary>
    Public Property ResourceID As Integer
        Get
            Return _recid
        End Get
        Set(value As Integer)
            _recid = value
        End Set
    End Property

    Public ReadOnly Property BackColor As Color
        Get
            ' Derived from the cached ColorID on every read.
            Return EventType.getColorValue(ColorID)
        End Get
    End Property

    Public ReadOnly Property BackImage As Image
        Get
            Return _ico          'Here is where we would retrieve the appropriate stock icon, based on eventtypeid
        End Get
    End Property
    Public ReadOnly Property DocImage As Image
        Get
            Return _doc          'Here is where we would retrieve the appropriate stock icon, based on eventtypeid
        End Get
    End Property
    Public ReadOnly Property ForeColor As Color
        Get
            Dim tc As Color = BackColor 'Will be used in an en-up
            ' The text colour is a fixed dark grey, whatever the back colour is.
            Return Color.FromArgb(71, 71, 71)

        End Get
    End Property
    ''' <summary>
    ''' Not stored in the row; when set, Display prefixes the assigned employee's initials.
    ''' </summary>
    Friend Property ShowInitialsOnDisplay As Boolean

#End Region

#Region " IDisposable Support "
    ''' <summary>
    ''' Only drops the row reference, and only on the first call. Any row-backed property read
    ''' afterwards dereferences Nothing.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            Me.CallsTable = Nothing
        End If
        Me.disposedValue = True
    End Sub
#End Region

End Class
