' Wraps one tblCall row as a call object that can be audited and shown on a calendar, with each
' column exposed as a typed property. Getters pass the column through Utility.nz so a null column
' reads as a fixed default. Most setters compare against that default-filled value, report the new
' and old values through RaiseAuditableValueChanged, write the row, and set HasChanged. Some
' setters also raise ChangeSeverity or fire DataChanged. The ICalendarEvent and ISchedulerEvent
' members build the scheduler view from the same row: BeginTime comes from CallDate plus CallTime,
' EndTime adds BudgetHours, and colours come from a shared per-type cache in ScheduleManager.
Imports System.Windows.Forms
Imports Telerik.WinControls.UI
Imports Telerik.WinControls.Data
Imports System.Windows


Partial Public Class Calls
    Inherits Auditable
    Implements ICalendarEvent

    ''' <summary>
    ''' Loaded once for the type and shared by every instance; DocImage returns _doc and BackImage
    ''' returns _ico, so callers must not dispose these bitmaps.
    ''' </summary>
    Private Shared _doc As Drawing.Bitmap = My.Resources.Icon_Folder
    Private Shared _ico As Drawing.Bitmap = My.Resources.ico_call


    ''' <summary>
    ''' In the shown code, _isnew is set to True only by the parameterless constructor.
    ''' </summary>
    Public ReadOnly Property IsNew() As Boolean
        Get
            Return _isnew
        End Get
    End Property


    ''' <summary>
    ''' Builds an unsaved call for the current employee. CallsTable must be assigned first because
    ''' every property below reads and writes it. Every column of the new row starts null, so each
    ''' assignment here goes through the setter's null test, raises an audit event and sets
    ''' HasChanged. The new call therefore starts out dirty.
    ''' </summary>
    Public Sub New()
        _isnew = True
        CallsTable = New tblCall
        CreatedBy = Utility.GetEmployeeID
        CreatedDate = Date.Now
        CallFor = Utility.GetEmployeeID()
        CallDate = Date.Now
        CallTime = Date.Now
        ' This reads CallDate back after it was stored, and the CallDate setter keeps only the
        ' date part. The reminder therefore starts at midnight of today.
        ReminderDateTime = CallDate.Date
        Popup = True
    End Sub

    ''' <summary>
    ''' Wraps an existing row and seeds the cached identity from its fldCallID. Nothing is audited
    ''' or marked changed here.
    ''' </summary>
    Public Sub New(ByVal CallTable As tblCall)
        CallsTable = CallTable
        _identity = CallID
    End Sub

#Region " Declarations "
    ''' <summary>
    ''' The untyped view of the row used by the Auditable base. The setter assigns Value to the
    ''' tblCall property, so it must hold a tblCall, or the conversion fails at run time.
    ''' </summary>
    Overrides Property DataSource() As Object
        Get
            Return CallsTable
        End Get
        Set(ByVal Value As Object)
            CallsTable = Value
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
    ''' Caches CallID on first use. While the cache is zero, for example for a new row whose ID is
    ''' still 0, every read checks CallID again. Once the cache is nonzero, later changes to CallID
    ''' are not picked up.
    ''' </summary>
    Overrides ReadOnly Property Identity() As Integer
        Get
            If _identity = 0 Then _identity = CallID
            Return _identity
        End Get
    End Property
#End Region


    ''' <summary>
    ''' Changing the key marks the object dirty but raises no audit event.
    ''' </summary>
    Property CallID() As Integer
        Get
            Return CallsTable.fldCallID
        End Get
        Set(ByVal Value As Integer)
            If Value <> CallID Then
                CallsTable.fldCallID = Value
                HasChanged = True
            End If
        End Set
    End Property

    Property ContactID() As Integer
        Get
            Return Utility.nz(CallsTable.fldContactID, 0)
        End Get
        Set(ByVal Value As Integer)
            ' The null test forces a write even when the value equals the default. For example,
            ' with fldContactID null the getter returns 0, and setting 0 still stores 0, logs the
            ' change and sets severity to Major.
            If Not Value = ContactID OrElse CallsTable.fldContactID Is Nothing Then
                RaiseAuditableValueChanged(Me, "ContactID", Value, ContactID)
                CallsTable.fldContactID = Value
                HasChanged = True
                ChangeSeverity = Auditable.SeverityLevel.Major
            End If
        End Set
    End Property


    Property CallDate() As Date
        Get
            Return Utility.nz(CallsTable.fldCallDate, Utility.NullDate)
        End Get
        Set(ByVal Value As Date)
            ' Only the calendar date matters. A value of 14:30 on some day compares and stores as
            ' midnight of that day, so changing only the time of day never counts as a CallDate
            ' change.
            If Value.Date <> CallDate OrElse CallsTable.fldCallDate Is Nothing Then
                RaiseAuditableValueChanged(Me, "CallDate", Value, CallDate)
                CallsTable.fldCallDate = Value.Date
                HasChanged = True
                ChangeSeverity = Auditable.SeverityLevel.Major
            End If
        End Set
    End Property


    Property CallTime() As Date
        Get
            Return Utility.nz(CallsTable.fldCallTime, Utility.NullDate)
        End Get
        Set(ByVal Value As Date)
            ' Keeps hour, minute and second on a fixed base date and drops the day and the
            ' milliseconds. Two values on different days with the same clock time compare equal,
            ' so only the time of day is stored and audited.
            Value = New Date(1899, 12, 30, Value.Hour, Value.Minute, Value.Second)
            If Value <> CallTime OrElse CallsTable.fldCallTime Is Nothing Then
                RaiseAuditableValueChanged(Me, "CallTime", Value, CallTime)
                CallsTable.fldCallTime = Value
                HasChanged = True
                ChangeSeverity = Auditable.SeverityLevel.Major
            End If
        End Set
    End Property

    ''' <summary>
    ''' Calendar label. It is an optional "initials " prefix, then the company name, then the
    ''' schedule type description when TypeID is positive, then the subject, joined by " - ". With
    ''' initials off, no type and subject "Follow up", the result is "&lt;company&gt; - Follow up".
    ''' Each read queries the company name and type description again.
    ''' </summary>
    ReadOnly Property Display() As String

        Get
            Dim retstr As String = ""
            If ShowInitialsOnDisplay Then
                retstr = String.Format("{0} ", DataStoreRepository.GetEmployeeInitials(CallFor))
            End If
            ' The TypeID getter coalesces null to 0, so in practice the > 0 test decides which
            ' format is used.
            If TypeID IsNot Nothing AndAlso TypeID > 0 Then
                retstr = retstr & String.Format("{0} - {1} - {2}", Utility.GetCompanyName(ContactID), DataStoreRepository.GetScheduleTypeDescription(TypeID), EditString)
            Else
                retstr = retstr & String.Format("{0} - {1}", Utility.GetCompanyName(ContactID), EditString)
            End If

            Return retstr

        End Get

    End Property

    ''' <summary>
    ''' Calendar start, built from the separately stored date and time columns through
    ''' Utility.StealTime.
    ''' </summary>
    Public Property BeginTime() As Date Implements ICalendarEvent.BeginTime
        Get
            Return Utility.StealTime(CallDate, CallTime)
        End Get
        Set(ByVal value As Date)
            ' One value feeds both setters: CallDate keeps its date part and CallTime keeps its
            ' clock time. DataChanged fires even when neither column changed.
            CallDate = value
            CallTime = value
            RaiseEvent DataChanged(Me)
        End Set
    End Property

    ''' <summary>
    ''' Not stored. The end is always BeginTime plus BudgetHours, so moving the start moves the end
    ''' as well.
    ''' </summary>
    Public Property EndTime() As Date Implements ICalendarEvent.EndTime
        Get
            Return BeginTime.AddHours(BudgetHours)
        End Get
        Set(ByVal value As Date)
            ' Stores the new end as a duration. With a start of 09:00 and an end set to 10:30,
            ' BudgetHours becomes 1.5. The BudgetHours setter raises DataChanged itself, so a real
            ' change fires that event twice.
            If BudgetHours <> value.Subtract(BeginTime).TotalHours Then
                BudgetHours = value.Subtract(BeginTime).TotalHours
                ' currently callled because of calendar
                RaiseEvent DataChanged(Me)
            End If
        End Set
    End Property

    ''' <summary>
    ''' The employee the call belongs to. Display uses it for initials and CallEmployeeString uses
    ''' it for the full name.
    ''' </summary>
    Property CallFor() As Integer
        Get
            Return Utility.nz(CallsTable.fldFor, 0)
        End Get
        Set(ByVal Value As Integer)
            If Not Value = CallFor OrElse CallsTable.fldFor Is Nothing Then
                RaiseAuditableValueChanged(Me, "CallFor", Value, CallFor)
                CallsTable.fldFor = Value
                HasChanged = True
                ChangeSeverity = Auditable.SeverityLevel.Major
            End If
        End Set
    End Property

    Property CallFrom() As String
        Get
            Return Utility.nz(CallsTable.fldFrom, "")
        End Get
        Set(ByVal Value As String)
            If Value <> CallFrom OrElse CallsTable.fldFrom Is Nothing Then
                RaiseAuditableValueChanged(Me, "CallFrom", Value, CallFrom)
                CallsTable.fldFrom = Value
                HasChanged = True
            End If
        End Set
    End Property

    ''' <summary>
    ''' Value must not be Nothing, because its length is read first. Input is cut to 100 characters
    ''' before the comparison, so two long strings that share their first 100 characters count as no
    ''' change. DataChanged fires because the subject appears in the calendar label.
    ''' </summary>
    Property EditString() As String Implements ICalendarEvent.Subject
        Get
            Return Utility.nz(CallsTable.fldSubject, "")
        End Get
        Set(ByVal Value As String)

            If Value.Length > 100 Then
                Value = Value.Substring(0, 100)
            End If

            If Value <> EditString OrElse CallsTable.fldSubject Is Nothing Then
                RaiseAuditableValueChanged(Me, "Subject", Value, EditString)
                CallsTable.fldSubject = Value
                HasChanged = True
                RaiseEvent DataChanged(Me)
                ChangeSeverity = Auditable.SeverityLevel.Major
            End If
        End Set
    End Property

    Property Notes() As String
        Get
            Return Utility.nz(CallsTable.fldNotes, "")
        End Get
        Set(ByVal Value As String)
            If Value <> Notes OrElse CallsTable.fldNotes Is Nothing Then
                RaiseAuditableValueChanged(Me, "Notes", Value, Notes)
                CallsTable.fldNotes = Value
                HasChanged = True
                ChangeSeverity = Auditable.SeverityLevel.Major
            End If
        End Set
    End Property


    Property ReturnedYourCall() As Boolean
        Get
            Return Utility.nz(CallsTable.fldReturnedYourCall, False)
        End Get
        Set(ByVal Value As Boolean)
            If Value <> ReturnedYourCall OrElse CallsTable.fldReturnedYourCall Is Nothing Then
                RaiseAuditableValueChanged(Me, "ReturnedYourCall", Value, ReturnedYourCall)
                CallsTable.fldReturnedYourCall = Value
                HasChanged = True
            End If
        End Set
    End Property

    Property PleaseCallBack() As Boolean
        Get
            Return Utility.nz(CallsTable.fldPleaseCallBack, False)
        End Get
        Set(ByVal Value As Boolean)
            If Value <> PleaseCallBack OrElse CallsTable.fldPleaseCallBack Is Nothing Then
                RaiseAuditableValueChanged(Me, "PleaseCallBack", Value, PleaseCallBack)
                CallsTable.fldPleaseCallBack = Value
                HasChanged = True
            End If
        End Set
    End Property

    Property WillCallagain() As Boolean
        Get
            Return Utility.nz(CallsTable.fldWillCallAgain, False)
        End Get
        Set(ByVal Value As Boolean)
            If Value <> WillCallagain OrElse CallsTable.fldWillCallAgain Is Nothing Then
                RaiseAuditableValueChanged(Me, "WillCallAgain", Value, WillCallagain)
                CallsTable.fldWillCallAgain = Value
                HasChanged = True
            End If
        End Set
    End Property

    Property CallTaker() As Integer
        Get
            Return Utility.nz(CallsTable.fldCallTaker, 0)
        End Get
        Set(ByVal Value As Integer)
            If Not Value = CallTaker OrElse CallsTable.fldCallTaker Is Nothing Then
                RaiseAuditableValueChanged(Me, "CallTaker", Value, CallTaker)
                CallsTable.fldCallTaker = Value
                HasChanged = True
            End If
        End Set
    End Property

    ''' <summary>
    ''' Read-only here; no shown code writes fldCompleted.
    ''' </summary>
    ReadOnly Property Completed() As Boolean
        Get
            Return Utility.nz(CallsTable.fldCompleted, False)
        End Get
    End Property

    ''' <summary>
    ''' A null column reads as 3. Unlike most setters, assigning 3 to a null column writes nothing
    ''' and raises no audit event, because the null branch also requires Value &lt;&gt; 3. Any other
    ''' value is written.
    ''' </summary>
    Property Priority() As Integer
        Get
            Return Utility.nz(CallsTable.fldPriority, 3)
        End Get
        Set(ByVal Value As Integer)
            If Not Value = Priority OrElse (CallsTable.fldPriority Is Nothing AndAlso Value <> 3) Then
                RaiseAuditableValueChanged(Me, "Priority", Value, Priority)
                CallsTable.fldPriority = Value
                HasChanged = True
            End If
        End Set
    End Property

    ''' <summary>
    ''' Unlike CallDate, the full date and time are stored and compared.
    ''' </summary>
    Property DateCompleted() As Date
        Get
            Return Utility.nz(CallsTable.fldCallDateCompleted, Utility.NullDate)
        End Get
        Set(ByVal Value As Date)
            If Value <> DateCompleted OrElse CallsTable.fldCallDateCompleted Is Nothing Then
                RaiseAuditableValueChanged(Me, "DateCompleted", Value, DateCompleted)
                CallsTable.fldCallDateCompleted = Value
                HasChanged = True
            End If
        End Set
    End Property

    Property Results() As String
        Get
            Return Utility.nz(CallsTable.fldCallResults, "")
        End Get
        Set(ByVal Value As String)
            If Value <> Results OrElse CallsTable.fldCallResults Is Nothing Then
                RaiseAuditableValueChanged(Me, "Results", Value, Results)
                CallsTable.fldCallResults = Value
                HasChanged = True
                ' Only raises the severity. If it is already Moderate or higher, for example Major
                ' from a subject edit, it is left as it is.
                If ChangeSeverity < Auditable.SeverityLevel.Moderate Then ChangeSeverity = Auditable.SeverityLevel.Moderate
            End If
        End Set
    End Property

    Property OutGoing() As Boolean
        Get
            Return Utility.nz(CallsTable.fldCallOutGoing, False)
        End Get
        Set(ByVal Value As Boolean)
            If Value <> OutGoing OrElse CallsTable.fldCallOutGoing Is Nothing Then
                RaiseAuditableValueChanged(Me, "OutGoing", Value, OutGoing)
                CallsTable.fldCallOutGoing = Value
                HasChanged = True
            End If
        End Set
    End Property

    ''' <summary>
    ''' Declared nullable for the interface but never returns Nothing; a null column reads as 0.
    ''' </summary>
    Property ProjectID() As Integer? Implements ICalendarEvent.ProjectID
        Get
            Return Utility.nz(CallsTable.fldCallProjectID, 0)
        End Get
        Set(ByVal Value As Integer?)
            ' Coalescing first keeps the comparisons below from involving Nothing. As with
            ' Priority, setting 0 on a null column writes nothing, while any other value is
            ' written and audited.
            Value = If(Value, 0)
            If Value <> ProjectID OrElse (CallsTable.fldCallProjectID Is Nothing AndAlso Value <> 0) Then
                RaiseAuditableValueChanged(Me, "ProjectID", Value, ProjectID)
                CallsTable.fldCallProjectID = Value
                HasChanged = True
            End If
        End Set
    End Property

    ''' <summary>
    ''' The parameterless constructor sets this to True; a null column on a loaded row reads as
    ''' False.
    ''' </summary>
    Property Popup() As Boolean
        Get
            Return Utility.nz(CallsTable.fldCallPopup, False)
        End Get
        Set(ByVal Value As Boolean)
            If Value <> Popup OrElse CallsTable.fldCallPopup Is Nothing Then
                RaiseAuditableValueChanged(Me, "Popup", Value, Popup)
                CallsTable.fldCallPopup = Value
                HasChanged = True
            End If
        End Set
    End Property

    ''' <summary>
    ''' Stored with its full time, unlike CallDate. New calls start at midnight of the call date.
    ''' </summary>
    Property ReminderDateTime() As Date
        Get
            Return Utility.nz(CallsTable.fldCallReminderDateTime, Utility.NullDate)
        End Get
        Set(ByVal Value As Date)
            If Value <> ReminderDateTime OrElse CallsTable.fldCallReminderDateTime Is Nothing Then
                RaiseAuditableValueChanged(Me, "ReminderDateTime", Value, ReminderDateTime)
                CallsTable.fldCallReminderDateTime = Value
                HasChanged = True
            End If
        End Set
    End Property

    Property PleaseCall() As Boolean
        Get
            Return Utility.nz(CallsTable.fldPleaseCall, False)
        End Get
        Set(ByVal Value As Boolean)
            If Value <> PleaseCall OrElse CallsTable.fldPleaseCall Is Nothing Then
                RaiseAuditableValueChanged(Me, "PleaseCall", Value, PleaseCall)
                CallsTable.fldPleaseCall = Value
                HasChanged = True
            End If
        End Set
    End Property

    Property WantsToSeeYou() As Boolean
        Get
            Return Utility.nz(CallsTable.fldWantsToSeeYou, False)
        End Get
        Set(ByVal Value As Boolean)
            If Value <> WantsToSeeYou OrElse CallsTable.fldWantsToSeeYou Is Nothing Then
                RaiseAuditableValueChanged(Me, "WantsToSeeYou", Value, WantsToSeeYou)
                CallsTable.fldWantsToSeeYou = Value
                HasChanged = True
            End If
        End Set
    End Property

    Property TaskList() As Boolean
        Get
            Return Utility.nz(CallsTable.fldTaskList, False)
        End Get
        Set(ByVal Value As Boolean)
            If Value <> TaskList OrElse CallsTable.fldTaskList Is Nothing Then
                RaiseAuditableValueChanged(Me, "TaskList", Value, TaskList)
                CallsTable.fldTaskList = Value
                HasChanged = True
            End If
        End Set
    End Property


    Property CameToSeeYou() As Boolean
        Get
            Return Utility.nz(CallsTable.fldCameToSeeYou, False)
        End Get
        Set(ByVal Value As Boolean)
            If Value <> CameToSeeYou OrElse CallsTable.fldCameToSeeYou Is Nothing Then
                RaiseAuditableValueChanged(Me, "CameToSeeYou", Value, CameToSeeYou)
                CallsTable.fldCameToSeeYou = Value
                HasChanged = True
            End If
        End Set
    End Property

    Property Telephoned() As Boolean
        Get
            Return Utility.nz(CallsTable.fldTelephoned, False)
        End Get
        Set(ByVal Value As Boolean)
            If Value <> Telephoned OrElse CallsTable.fldTelephoned Is Nothing Then
                RaiseAuditableValueChanged(Me, "Telephoned", Value, Telephoned)
                CallsTable.fldTelephoned = Value
                HasChanged = True
            End If
        End Set
    End Property

#Region "Shouldlike Type Fields"

    ''' <summary>
    ''' Same null-forcing pattern as ContactID, but without a severity change.
    ''' </summary>
    Property HistoryID() As Integer
        Get
            Return Utility.nz(CallsTable.fldHistoryID, 0)
        End Get
        Set(ByVal Value As Integer)
            If Not Value = HistoryID OrElse CallsTable.fldHistoryID Is Nothing Then
                RaiseAuditableValueChanged(Me, "HistoryID", Value, HistoryID)
                CallsTable.fldHistoryID = Value
                HasChanged = True
            End If
        End Set
    End Property

    Property SentToTimeCard() As Boolean
        Get
            Return Utility.nz(CallsTable.fldSentToTimeCard, False)
        End Get
        Set(ByVal Value As Boolean)
            If Not Value = SentToTimeCard OrElse CallsTable.fldSentToTimeCard Is Nothing Then
                RaiseAuditableValueChanged(Me, "SentToTimeCard", Value, SentToTimeCard)
                CallsTable.fldSentToTimeCard = Value
                HasChanged = True
            End If
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Set to the current employee by the parameterless constructor. Loaded rows keep their stored
    ''' value.
    ''' </summary>
    Property CreatedBy() As Integer
        Get
            Return Utility.nz(CallsTable.fldCreatedByID, 0)
        End Get
        Set(ByVal Value As Integer)
            If Not Value = CreatedBy OrElse CallsTable.fldCreatedByID Is Nothing Then
                RaiseAuditableValueChanged(Me, "CreatedBy", Value, CreatedBy)
                CallsTable.fldCreatedByID = Value
                HasChanged = True
            End If
        End Set
    End Property

    Property CreatedDate() As Date
        Get
            Return Utility.nz(CallsTable.fldCreatedDate, Utility.NullDate)
        End Get
        Set(ByVal Value As Date)
            If Value <> CreatedDate OrElse CallsTable.fldCreatedDate Is Nothing Then
                RaiseAuditableValueChanged(Me, "CreatedDate", Value, CreatedDate)
                CallsTable.fldCreatedDate = Value
                HasChanged = True
            End If
        End Set
    End Property

    ''' <summary>
    ''' EndTime is derived from this value. DataChanged fires so that a calendar view can resize the
    ''' entry.
    ''' </summary>
    Property BudgetHours() As Double
        Get
            Return Utility.nz(CallsTable.fldBudgetHours, 0.0)
        End Get
        Set(ByVal Value As Double)
            If Value <> BudgetHours OrElse CallsTable.fldBudgetHours Is Nothing Then
                RaiseAuditableValueChanged(Me, "BudgetHours", Value, BudgetHours)
                CallsTable.fldBudgetHours = Value
                HasChanged = True
                RaiseEvent DataChanged(Me)
            End If
        End Set
    End Property

    Property ActualHours() As Double
        Get
            Return Utility.nz(CallsTable.fldActualHours, 0.0)
        End Get
        Set(ByVal Value As Double)
            If Value <> ActualHours OrElse CallsTable.fldActualHours Is Nothing Then
                RaiseAuditableValueChanged(Me, "ActualHours", Value, ActualHours)
                CallsTable.fldActualHours = Value
                HasChanged = True
            End If
        End Set
    End Property

    Property CreatedTime() As Date
        Get
            Return Utility.nz(CallsTable.fldCreatedTime, Utility.NullDate)
        End Get
        Set(ByVal Value As Date)
            If Value <> CreatedTime OrElse CallsTable.fldCreatedTime Is Nothing Then
                RaiseAuditableValueChanged(Me, "CreatedTime", Value, CreatedTime)
                CallsTable.fldCreatedTime = Value
                HasChanged = True
            End If
        End Set
    End Property

    Property CompletedTime() As Date
        Get
            Return Utility.nz(CallsTable.fldCompletedTime, Utility.NullDate)
        End Get
        Set(ByVal Value As Date)
            If Value <> CompletedTime OrElse CallsTable.fldCompletedTime Is Nothing Then
                RaiseAuditableValueChanged(Me, "CompletedTime", Value, CompletedTime)
                CallsTable.fldCompletedTime = Value
                HasChanged = True
            End If
        End Set
    End Property

    Property StartTime() As Date
        Get
            Return Utility.nz(CallsTable.fldStartTime, Utility.NullDate)
        End Get
        Set(ByVal Value As Date)
            If Value <> StartTime OrElse CallsTable.fldStartTime Is Nothing Then
                RaiseAuditableValueChanged(Me, "StartTime", Value, StartTime)
                CallsTable.fldStartTime = Value
                HasChanged = True
            End If
        End Set
    End Property

    Property StopTime() As Date
        Get
            Return Utility.nz(CallsTable.fldStopTime, Utility.NullDate)
        End Get
        Set(ByVal Value As Date)
            If Value <> StopTime OrElse CallsTable.fldStopTime Is Nothing Then
                RaiseAuditableValueChanged(Me, "StopTime", Value, StopTime)
                CallsTable.fldStopTime = Value
                HasChanged = True
            End If
        End Set
    End Property

    Property ScheduleSource() As Integer
        Get
            Return Utility.nz(CallsTable.fldScheduleSource, 0)
        End Get
        Set(ByVal Value As Integer)
            If Value <> ScheduleSource OrElse CallsTable.fldScheduleSource Is Nothing Then
                RaiseAuditableValueChanged(Me, "ScheduleSource", Value, ScheduleSource)
                CallsTable.fldScheduleSource = Value
                HasChanged = True
            End If
        End Set
    End Property

    Property ScheduleSourceID() As Integer
        Get
            Return Utility.nz(CallsTable.fldScheduleSourceID, 0)
        End Get
        Set(ByVal Value As Integer)
            If Value <> ScheduleSourceID OrElse CallsTable.fldScheduleSourceID Is Nothing Then
                RaiseAuditableValueChanged(Me, "ScheduleSourceID", Value, ScheduleSourceID)
                CallsTable.fldScheduleSourceID = Value
                HasChanged = True
            End If
        End Set
    End Property

    Property EventID() As Integer
        Get
            Return Utility.nz(CallsTable.fldEventID, 0)
        End Get
        Set(ByVal Value As Integer)
            If Value <> EventID OrElse CallsTable.fldEventID Is Nothing Then
                RaiseAuditableValueChanged(Me, "EventID", Value, EventID)
                CallsTable.fldEventID = Value
                HasChanged = True
            End If
        End Set
    End Property

    Property EditedStaffID() As Integer
        Get
            Return Utility.nz(CallsTable.fldCallEditedStaffID, 0)
        End Get
        Set(ByVal Value As Integer)
            If Value <> EditedStaffID OrElse CallsTable.fldCallEditedStaffID Is Nothing Then
                RaiseAuditableValueChanged(Me, "EditedStaffID", Value, EditedStaffID)
                CallsTable.fldCallEditedStaffID = Value
                HasChanged = True
            End If
        End Set
    End Property

    Property EditedDateTime() As Date
        Get
            Return Utility.nz(CallsTable.fldCallEditedDateTime, Utility.NullDate)
        End Get
        Set(ByVal Value As Date)
            If Value <> EditedDateTime OrElse CallsTable.fldCallEditedDateTime Is Nothing Then
                RaiseAuditableValueChanged(Me, "EditedDateTime", Value, EditedDateTime)
                CallsTable.fldCallEditedDateTime = Value
                HasChanged = True
            End If
        End Set
    End Property

    Property CompletedStaffID() As Integer
        Get
            Return Utility.nz(CallsTable.fldCallCompletedStaffID, 0)
        End Get
        Set(ByVal Value As Integer)
            If Value <> CompletedStaffID OrElse CallsTable.fldCallCompletedStaffID Is Nothing Then
                RaiseAuditableValueChanged(Me, "CompletedStaffID", Value, CompletedStaffID)
                CallsTable.fldCallCompletedStaffID = Value
                HasChanged = True
            End If
        End Set
    End Property

    ''' <summary>
    ''' The setter audits but never sets HasChanged, so it does not make the call dirty on its own.
    ''' A null column reads as NullDate, so assigning NullDate writes nothing. ShowOnCalendar and
    ''' IsAllDay call it only after they have already set HasChanged.
    ''' </summary>
    Property ModifiedDate() As Date
        Get
            Return Utility.nz(CallsTable.fldModifiedDate, Utility.NullDate)
        End Get
        Set(ByVal Value As Date)
            If ModifiedDate <> Value Then
                RaiseAuditableValueChanged(Me, "ModifiedDate", Value, ModifiedDate)
                CallsTable.fldModifiedDate = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same rules as ModifiedDate: audited, HasChanged untouched, and with a null column reading 0,
    ''' assigning 0 writes nothing.
    ''' </summary>
    Property ModifiedBy() As Integer
        Get
            Return Utility.nz(CallsTable.fldModifiedBy, 0)
        End Get
        Set(ByVal Value As Integer)
            If ModifiedBy <> Value Then
                RaiseAuditableValueChanged(Me, "ModifiedBy", Value, ModifiedBy)
                CallsTable.fldModifiedBy = Value
            End If
        End Set
    End Property

    Property PhoneNumber() As String
        Get
            Return Utility.nz(CallsTable.fldPhoneNumber, "")
        End Get
        Set(ByVal Value As String)
            If Value <> PhoneNumber OrElse CallsTable.fldPhoneNumber Is Nothing Then
                RaiseAuditableValueChanged(Me, "PhoneNumber", Value, PhoneNumber)
                CallsTable.fldPhoneNumber = Value
                HasChanged = True
            End If
        End Set
    End Property

    ''' <summary>
    ''' Written without an audit event, unlike most columns; only HasChanged is set.
    ''' </summary>
    Property Audit() As String
        Get
            Return Utility.nz(CallsTable.fldAudit, "")
        End Get
        Set(ByVal Value As String)
            If Value <> Audit OrElse CallsTable.fldAudit Is Nothing Then
                CallsTable.fldAudit = Value
                HasChanged = True
            End If
        End Set
    End Property

    ''' <summary>
    ''' Uses If() instead of Utility.nz but follows the same null-as-0 rule as ProjectID.
    ''' DataChanged fires because the type drives both Display and the calendar colour. Severity
    ''' rises to at least Moderate.
    ''' </summary>
    Public Property TypeID() As Integer? Implements ICalendarEvent.TypeID
        Get
            Return If(CallsTable.fldEventTypeID, 0)
        End Get
        Set(ByVal Value As Integer?)
            Value = If(Value, 0)
            If Value <> TypeID OrElse (CallsTable.fldEventTypeID Is Nothing AndAlso Value <> 0) Then
                RaiseAuditableValueChanged(Me, "EventTypeID", Value, TypeID)
                CallsTable.fldEventTypeID = Value
                HasChanged = True
                RaiseEvent DataChanged(Me)
                If ChangeSeverity < Auditable.SeverityLevel.Moderate Then ChangeSeverity = Auditable.SeverityLevel.Moderate
            End If
        End Set
    End Property

    ReadOnly Property EventTypeDescription() As String Implements ICalendarEvent.EventTypeDescription
        Get
            ' A database lookup on every read, with TypeID appended to the criteria text. No
            ' description, or a null one, returns an empty string.
            Return Utility.nz(Utility.DLookup("fldScheduleColorDescription", "valTblScheduleColor", "fldScheduleColorID = " & TypeID), "")
        End Get
    End Property

    ''' <summary>
    ''' This and the next two properties set HasChanged without raising an audit event.
    ''' </summary>
    Property OutlookEntryID() As String
        Get
            Return Utility.nz(CallsTable.fldOutlookEntryID, "")
        End Get
        Set(ByVal Value As String)
            If Value <> OutlookEntryID OrElse CallsTable.fldOutlookEntryID Is Nothing Then
                CallsTable.fldOutlookEntryID = Value
                HasChanged = True
            End If
        End Set
    End Property

    Property OutlookDirty() As Boolean
        Get
            Return Utility.nz(CallsTable.fldOutlookDirty, False)
        End Get
        Set(ByVal Value As Boolean)
            If Value <> OutlookDirty OrElse CallsTable.fldOutlookDirty Is Nothing Then
                CallsTable.fldOutlookDirty = Value
                HasChanged = True
            End If
        End Set
    End Property

    Property OutlookLastModified() As Date
        Get
            Return Utility.nz(CallsTable.fldOutlookLastModified, Utility.NullDate)
        End Get
        Set(ByVal Value As Date)
            If Value <> OutlookLastModified OrElse CallsTable.fldOutlookLastModified Is Nothing Then
                CallsTable.fldOutlookLastModified = Value
                HasChanged = True
            End If
        End Set
    End Property

    ''' <summary>
    ''' String form of CallTime for editing; NullDate shows as blank.
    ''' </summary>
    Property CallTimeString() As String

        Get
            If CallTime <> Utility.NullDate Then
                Return CallTime.ToShortTimeString
            Else
                Return ""
            End If
        End Get

        Set(ByVal value As String)
            ' Text that Utility.ValidateTime rejects leaves CallTime unchanged. Any exception is
            ' shown in a message box and not rethrown, so the caller never sees the failure.
            Try
                Dim d As Date = Utility.NewDate()
                If Utility.ValidateTime(value, d) Then CallTime = d
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try
        End Set

    End Property

    Property CallDueDate() As Date
        Get
            Return Utility.nz(CallsTable.fldCallDueDate, Utility.NullDate)
        End Get
        Set(ByVal Value As Date)
            If Value <> CallDueDate OrElse CallsTable.fldCallDueDate Is Nothing Then
                RaiseAuditableValueChanged(Me, "CallDueDate", Value, CallDueDate)
                CallsTable.fldCallDueDate = Value
                HasChanged = True
            End If
        End Set
    End Property

    ''' <summary>
    ''' A null column reads as 3. ActivityUnitString maps 1 to Minutes, 2 to Hours, and 3 or any
    ''' other value to Days.
    ''' </summary>
    Property ActivityUnit() As Integer
        Get
            Return Utility.nz(CallsTable.fldCallActivityUnit, 3)
        End Get
        Set(ByVal Value As Integer)
            If Value <> ActivityUnit OrElse CallsTable.fldCallActivityUnit Is Nothing Then
                RaiseAuditableValueChanged(Me, "ActivityUnit", Value, ActivityUnit)
                CallsTable.fldCallActivityUnit = Value
                HasChanged = True
            End If
        End Set
    End Property

    ReadOnly Property ActivityUnitString() As String
        Get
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


    ''' <summary>
    ''' A null column reads as 1, so an unset activity reads as 1 Days.
    ''' </summary>
    Property ActivityValue() As Integer
        Get
            Return Utility.nz(CallsTable.fldCallActivityValue, 1)
        End Get
        Set(ByVal Value As Integer)
            If Value <> ActivityValue OrElse CallsTable.fldCallActivityValue Is Nothing Then
                RaiseAuditableValueChanged(Me, "ActivityValue", Value, ActivityValue)
                CallsTable.fldCallActivityValue = Value
                HasChanged = True
            End If
        End Set
    End Property

    ''' <summary>
    ''' A null column reads as 1. ReminderUnitString maps it the same way as ActivityUnitString, so
    ''' unset reminder fields read as 15 Minutes.
    ''' </summary>
    Property ReminderUnit() As Integer
        Get
            Return Utility.nz(CallsTable.fldCallReminderUnit, 1)
        End Get
        Set(ByVal Value As Integer)
            If Value <> Me.ReminderUnit OrElse CallsTable.fldCallReminderUnit Is Nothing Then
                RaiseAuditableValueChanged(Me, "ReminderUnit", Value, Me.ReminderUnit)
                CallsTable.fldCallReminderUnit = Value
                HasChanged = True
            End If
        End Set
    End Property

    ReadOnly Property ReminderUnitString() As String
        Get
            Select Case Me.ReminderUnit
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

    ''' <summary>
    ''' A null column reads as 15.
    ''' </summary>
    Property ReminderValue() As Integer
        Get
            Return Utility.nz(CallsTable.fldCallReminderValue, 15)
        End Get
        Set(ByVal Value As Integer)
            If Value <> ReminderValue OrElse CallsTable.fldCallReminderValue Is Nothing Then
                RaiseAuditableValueChanged(Me, "ReminderValue", Value, ReminderValue)
                CallsTable.fldCallReminderValue = Value
                HasChanged = True
            End If
        End Set
    End Property

    ''' <summary>
    ''' Looks up initials on every read. A null CompletedStaffID reaches the lookup as 0.
    ''' </summary>
    ReadOnly Property CompletedByString() As String
        Get
            Return Utility.GetStaffInitials(CompletedStaffID)
        End Get
    End Property

    ''' <summary>
    ''' This and the other *DateString and *TimeString properties return blank instead of formatting
    ''' NullDate.
    ''' </summary>
    ReadOnly Property CompletedDateString() As String
        Get
            If DateCompleted <> Utility.NullDate Then
                Return DateCompleted.ToShortDateString
            Else
                Return ""
            End If
        End Get
    End Property

    ReadOnly Property ModifiedByString() As String
        Get
            Return Utility.GetStaffInitials(ModifiedBy)
        End Get
    End Property


    ReadOnly Property ModifiedDateString() As String
        Get
            If ModifiedDate <> Utility.NullDate Then
                Return ModifiedDate.ToShortDateString
            Else
                Return ""
            End If
        End Get
    End Property

    ReadOnly Property CreatedByString() As String
        Get
            Return Utility.GetStaffInitials(CreatedBy)
        End Get
    End Property

    ReadOnly Property CreatedDateString() As String
        Get
            If CreatedDate <> Utility.NullDate Then
                Return CreatedDate.ToShortDateString
            Else
                Return ""
            End If
        End Get
    End Property


    ReadOnly Property StartTimeString() As String
        Get
            If StartTime <> Utility.NullDate Then
                Return StartTime.ToShortTimeString
            Else
                Return ""
            End If
        End Get
    End Property


    ReadOnly Property StopTimeString() As String
        Get
            If StopTime <> Utility.NullDate Then
                Return StopTime.ToShortTimeString
            Else
                Return ""
            End If
        End Get
    End Property

    ''' <summary>
    ''' Set by Dispose. After that the row reference is gone.
    ''' </summary>
    Public disposedValue As Boolean = False        ' To detect redundant calls

    ReadOnly Property CallEmployeeString() As String

        Get
            Return Utility.GetStaffFullName(CallFor)
        End Get

    End Property


    ReadOnly Property CallContactString() As String

        Get
            Return Utility.GetCompanyName(ContactID)
        End Get

    End Property


    ReadOnly Property CallProjectString() As String

        Get
            Return DataStoreRepository.GetProjectDescription(ProjectID)
        End Get

    End Property

    ''' <summary>
    ''' Built lazily from the CallID at first access, with 1 as the second argument, and then
    ''' cached. If first accessed before a new call has its ID, the manager keeps ID 0 until the
    ''' setter replaces it.
    ''' </summary>
    Public Property CheckListItems As CheckListManager
        Get
            If _CheckListItems Is Nothing Then
                _CheckListItems = New CheckListManager(Me.CallID, 1)
            End If
            Return _CheckListItems
        End Get
        Set(value As CheckListManager)
            _CheckListItems = value
        End Set

    End Property

    Public Property ShowOnCalendar As Boolean Implements ICalendarEvent.ShowOnCalendar
        Get
            Return Utility.nz(CallsTable.ShowOnCalendar, False)
        End Get
        Set(ByVal Value As Boolean)
            ' Besides the usual audit, this change also stamps ModifiedBy and ModifiedDate. The
            ' old value passed to the audit is the raw nullable column, not the getter's default.
            If CallsTable.ShowOnCalendar Is Nothing OrElse ShowOnCalendar <> Value Then
                RaiseAuditableValueChanged(Me, "ShowOnCalendar", Value, CallsTable.ShowOnCalendar)
                CallsTable.ShowOnCalendar = Value
                HasChanged = True
                ModifiedBy = My.MyNamespace.EmployeeID
                ModifiedDate = Date.Now
                RaiseEvent DataChanged(Me)
                If ChangeSeverity < Auditable.SeverityLevel.Moderate Then ChangeSeverity = Auditable.SeverityLevel.Moderate
            End If
        End Set
    End Property


    ''' <summary>
    ''' Stored in the IsCalendarReminder column and audited under that column name. Otherwise it
    ''' follows the same rules as ShowOnCalendar.
    ''' </summary>
    Public Property IsAllDay As Boolean Implements ICalendarEvent.IsAllDay
        Get
            Return Utility.nz(CallsTable.IsCalendarReminder, False)
        End Get

        Set(ByVal Value As Boolean)
            If CallsTable.IsCalendarReminder Is Nothing OrElse IsAllDay <> Value Then
                RaiseAuditableValueChanged(Me, "IsCalendarReminder", Value, CallsTable.IsCalendarReminder)
                CallsTable.IsCalendarReminder = Value
                HasChanged = True
                ModifiedBy = My.MyNamespace.EmployeeID
                ModifiedDate = Date.Now
                RaiseEvent DataChanged(Me)
                If ChangeSeverity < Auditable.SeverityLevel.Moderate Then ChangeSeverity = Auditable.SeverityLevel.Moderate
            End If
        End Set
    End Property

    ''' <summary>
    ''' Resolves the scheduler colour for TypeID through ScheduleManager.SchdColors. On a cache miss
    ''' it tries TelerikColorID, then fldScheduleColorNumber mapped through EventType.getMatch, and
    ''' falls back to Cyan when both are 0. The result is cached, so each type is looked up once for
    ''' the life of the dictionary. The lock covers both the check and the Add; without it, two
    ''' threads missing on the same type could both call Add, and the second Add would throw on the
    ''' duplicate key.
    ''' </summary>
    Private ReadOnly Property ColorID() As EventType.TelerikColors
        Get
            Dim retval As Integer = 0
            SyncLock ScheduleManager.schdColorLock
                If ScheduleManager.SchdColors.ContainsKey(TypeID) Then
                    retval = ScheduleManager.SchdColors(TypeID)
                Else
                    retval = Utility.nz(Utility.DLookup("TelerikColorID", "valtblScheduleColor", "fldScheduleColorID = " & TypeID), 0)
                    If retval = 0 Then
                        'Set a default color if there is no color assigned to the reservation type
                        Dim ColorNum = Utility.nz(Utility.DLookup("fldScheduleColorNumber", "valtblScheduleColor", "fldScheduleColorID = " & TypeID), 0)
                        If ColorNum = 0 Then
                            retval = EventType.TelerikColors.Cyan
                        Else
                            retval = EventType.getMatch(ColorNum)
                        End If
                    End If
                    ScheduleManager.SchdColors.Add(TypeID, retval)
                End If
            End SyncLock
            Return retval
        End Get
    End Property



    ''' <summary>
    ''' Returns the call itself, so code that receives the scheduler event can get back to this
    ''' object.
    ''' </summary>
    ReadOnly Property Tag As Object Implements Telerik.WinControls.ISchedulerEvent.Tag
        Get
            Return Me
        End Get
    End Property

    Public ReadOnly Property Table As String Implements Telerik.WinControls.ISchedulerEvent.Table
        Get
            Return "tblCalls"
        End Get
    End Property

    ''' <summary>
    ''' Held only in memory in _recid and never written to the row, so it is lost when the call is
    ''' reloaded.
    ''' </summary>
    Public Property ResourceID As Integer Implements ICalendarEvent.ResourceID
        Get
            Return _recid
        End Get
        Set(value As Integer)
            _recid = value
        End Set
    End Property


    ''' <summary>
    ''' Depends on ColorID, so the first read for a new type may hit the database.
    ''' </summary>
    Public ReadOnly Property BackColor() As Drawing.Color _
        Implements Telerik.WinControls.ISchedulerEvent.BackColor
        Get
            Return EventType.getColorValue(ColorID)
        End Get
    End Property

    Public ReadOnly Property BackImage() As Drawing.Image Implements Telerik.WinControls.ISchedulerEvent.BackImage
        Get
            Return _ico
        End Get
    End Property

    Public ReadOnly Property DocImage() As Drawing.Image Implements Telerik.WinControls.ISchedulerEvent.DocImage
        Get
            Return _doc
        End Get
    End Property

    ''' <summary>
    ''' Always the same dark grey, whatever the event type or background colour.
    ''' </summary>
    ReadOnly Property ForeColor As Drawing.Color Implements Telerik.WinControls.ISchedulerEvent.ForeColor
        Get
            Dim col As Drawing.Color = Me.BackColor
            Return Drawing.Color.FromArgb(71, 71, 71)
        End Get
    End Property

    ''' <summary>
    ''' In-memory flag only; Display prepends the CallFor initials when it is True.
    ''' </summary>
    Friend Property ShowInitialsOnDisplay As Boolean


    ''' <summary>
    ''' Drops the row reference on the first call only. After disposal, any property that reads
    ''' CallsTable throws a NullReferenceException.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            CallsTable = Nothing
        End If
        Me.disposedValue = True
    End Sub

End Class
