Imports System.Data.SqlClient

''' <summary>
''' One appointment: wraps a tblSchedule row. ScheduleManager listens to the events below to keep
''' repeating and multiple-staff groups, reminders and the calendar in step.
''' </summary>
Partial Public Class Schedule
    Inherits ManagedDTO

#Region " Fields "
    Public Event AppointmentCompleted(ByRef appt As Schedule)
    Public Delegate Sub CreateRepeatingGroupEventHandler(ByRef data As ScheduleManager.RepeatingApptData, ByRef dates As List(Of Date))
    Public Event CreateRepeatingGroupRequested As CreateRepeatingGroupEventHandler
    Public Delegate Sub MultipleGroupEventHandler(ByRef appt As Schedule, ByRef data As ScheduleManager.MultipleApptData)
    Public Event CreateMultipleGroupRequested As MultipleGroupEventHandler
    Public Event UpdateMultipleGroupRequested As MultipleGroupEventHandler
    Public Event UpdateRepeatingGroupRequested(ByRef appt As Schedule)
    Public Delegate Sub AppointmentItemDelegate(appt As Schedule)
    ''' <summary>
    ''' Raised when something the calendar shows changes: times, date, staff, contact, subject,
    ''' type, all-day, completion or cancellation.
    ''' </summary>
    Public Event SomethingImportantChanged As AppointmentItemDelegate

    Private _ScheduleTable As tblSchedule
    Private _identity As Integer
    Private _associatedEmployees As List(Of Integer)

    Public Property IsNew As Boolean
    Public Property IsOTApiRequest As Boolean = False
    Public _otApiCreatedDate As Date = NullDate
    Public _otApiModifedDate As Date = NullDate

    ''' <summary>
    ''' Set by the loaders: the contact is on the company's excluded list, or the list is shown in
    ''' month view. Neither is stored.
    ''' </summary>
    Public Property IsInExcludedList As Boolean
    Public Property MonthView As Boolean
    ''' <summary>
    ''' The staff member this copy of the appointment stands for. A multiple-staff appointment is
    ''' loaded once per staff member; 0 means the primary employee.
    ''' </summary>
    Public Property ResourceID As Integer
    ''' <summary>
    ''' Set when a change needs the activity list and reminders redone; ScheduleManager clears it.
    ''' </summary>
    Public Property ReminderNeedsUpdated As Boolean
    ''' <summary>
    ''' Which edges were moved and whether the duration was edited since loading. ScheduleManager
    ''' reconciles begin, end and duration from these before saving.
    ''' </summary>
    Public Property MovedBeginTime As Boolean
    Public Property MovedEndTime As Boolean
    Public Property DurationChanged As Boolean
#End Region

    ''' <summary>
    ''' A new appointment belongs to the current employee, who is also its maker.
    ''' </summary>
    Public Sub New()
        IsNew = True
        ScheduleTable = New tblSchedule
        EmployeeID = GetEmployeeID()
        Maker = GetEmployeeID()
        CreatedDate = Date.Now
    End Sub
    Public Sub New(ByVal tbl As tblSchedule)
        ScheduleTable = tbl
        _identity = AppointmentID
    End Sub
    Public Sub New(ByVal tbl As tblSchedule, ByVal employeeID As Integer)
        Me.New(tbl)
        ResourceID = employeeID
    End Sub

#Region " Properties "
    Public Overrides Property DataSource() As Object
        Get
            Return ScheduleTable
        End Get
        Set(ByVal value As Object)
            ScheduleTable = CType(value, tblSchedule)
        End Set
    End Property
    Public Property ScheduleTable As tblSchedule
        Get
            Return _ScheduleTable
        End Get
        Set(ByVal value As tblSchedule)
            _ScheduleTable = value
            _associatedEmployees = Nothing
        End Set
    End Property
    Public Overrides ReadOnly Property Identity As Integer
        Get
            If _identity = 0 Then _identity = AppointmentID
            Return _identity
        End Get
    End Property

    Public ReadOnly Property AppointmentID As Integer
        Get
            If ScheduleTable Is Nothing Then Return 0
            Return nz(ScheduleTable.fldScheduleID, 0)
        End Get
    End Property
    Public ReadOnly Property ScheduleID As Integer
        Get
            Return AppointmentID
        End Get
    End Property

    Public Property ContactID As Integer
        Get
            Return nz(ScheduleTable.fldScheduleContactID, 0)
        End Get
        Set(ByVal Value As Integer)
            If Value <> Me.ContactID OrElse ScheduleTable.fldScheduleContactID Is Nothing Then
                ScheduleTable.fldScheduleContactID = Value
                MajorChange()
            End If
        End Set
    End Property
    ''' <summary>
    ''' The person the appointment is with, as typed; FindAppointmentEmail matches it against the
    ''' contact's alternate contacts and dependants.
    ''' </summary>
    Public Property ContactName As String
        Get
            Return nz(ScheduleTable.fldContactName, "")
        End Get
        Set(ByVal Value As String)
            If Value <> Me.ContactName OrElse ScheduleTable.fldContactName Is Nothing Then
                ScheduleTable.fldContactName = Value
                Me.HasChanged = True
            End If
        End Set
    End Property
    Public Property EmployeeID As Integer
        Get
            Return nz(ScheduleTable.fldScheduleEmployeeID, 0)
        End Get
        Set(ByVal Value As Integer)
            If Value <> Me.EmployeeID OrElse ScheduleTable.fldScheduleEmployeeID Is Nothing Then
                ScheduleTable.fldScheduleEmployeeID = Value
                _associatedEmployees = Nothing
                MajorChange()
            End If
        End Set
    End Property
    Public Property Maker As Integer
        Get
            Return nz(ScheduleTable.fldScheduleMaker, 0)
        End Get
        Set(ByVal Value As Integer)
            If Value <> Me.Maker OrElse ScheduleTable.fldScheduleMaker Is Nothing Then
                ScheduleTable.fldScheduleMaker = Value
                Me.HasChanged = True
            End If
        End Set
    End Property

    ''' <summary>
    ''' The appointment's day, stored without its time. Date-range loads filter on it.
    ''' </summary>
    Public Property ScheduleDate As Date
        Get
            Return nz(ScheduleTable.fldScheduleDate, NullDate)
        End Get
        Set(ByVal Value As Date)
            If Value.Date <> Me.ScheduleDate OrElse ScheduleTable.fldScheduleDate Is Nothing Then
                ScheduleTable.fldScheduleDate = Value.Date
                MajorChange()
            End If
        End Set
    End Property
    ''' <summary>
    ''' The start's time of day on the base date 1899-12-30, seconds dropped.
    ''' </summary>
    Public Property ScheduleTime As Date
        Get
            Return nz(ScheduleTable.fldScheduleBeginTime, NullDate)
        End Get
        Set(ByVal Value As Date)
            Value = New Date(1899, 12, 30, Value.Hour, Value.Minute, 0)
            If Value <> Me.ScheduleTime OrElse ScheduleTable.fldScheduleBeginTime Is Nothing Then
                ScheduleTable.fldScheduleBeginTime = Value
                MajorChange()
            End If
        End Set
    End Property
    Public ReadOnly Property ScheduleBeginTime As Date
        Get
            Return ScheduleTime
        End Get
    End Property
    ''' <summary>
    ''' Setting the start also sets ScheduleDate and ScheduleTime, so date-range loads and the
    ''' time lookups find the moved appointment.
    ''' </summary>
    Public Property BeginTime As Date
        Get
            Return nz(ScheduleTable.fldScheduleBegin, NullDate)
        End Get
        Set(ByVal Value As Date)
            If Value <> Me.BeginTime OrElse ScheduleTable.fldScheduleBegin Is Nothing Then
                ScheduleTable.fldScheduleBegin = Value
                ScheduleDate = Value
                ScheduleTime = Value
                MovedBeginTime = True
                MajorChange()
            End If
        End Set
    End Property
    Public Property EndTime As Date
        Get
            Return nz(ScheduleTable.fldScheduleEnd, NullDate)
        End Get
        Set(ByVal Value As Date)
            If Value <> Me.EndTime OrElse ScheduleTable.fldScheduleEnd Is Nothing Then
                ScheduleTable.fldScheduleEnd = Value
                ScheduleTable.fldScheduleEndTime = New Date(1899, 12, 30, Value.Hour, Value.Minute, 0)
                MovedEndTime = True
                MajorChange()
            End If
        End Set
    End Property
    Public Property ScheduleBegin As Date
        Get
            Return BeginTime
        End Get
        Set(ByVal Value As Date)
            BeginTime = Value
        End Set
    End Property
    Public Property ScheduleEnd As Date
        Get
            Return EndTime
        End Get
        Set(ByVal Value As Date)
            EndTime = Value
        End Set
    End Property
    ''' <summary>
    ''' Sets both edges. With updateDuration the stored hours and minutes follow the new span,
    ''' e.g. 09:00 to 10:45 gives 1 and 45; without it they are left as they are.
    ''' </summary>
    Public Sub SetBeginEndTime(ByVal beginTime As Date, ByVal endTime As Date, ByVal updateDuration As Boolean)
        Me.BeginTime = beginTime
        Me.EndTime = endTime
        If updateDuration Then
            Dim span As TimeSpan = endTime.Subtract(beginTime)
            DurationHr = Convert.ToInt32(Math.Floor(span.TotalHours))
            DurationMin = span.Minutes
        End If
    End Sub

    Public Property DurationHr As Integer
        Get
            Return nz(ScheduleTable.fldScheduleDurationHr, 0)
        End Get
        Set(ByVal Value As Integer)
            If Value <> Me.DurationHr OrElse ScheduleTable.fldScheduleDurationHr Is Nothing Then
                ScheduleTable.fldScheduleDurationHr = Value
                Me.HasChanged = True
            End If
        End Set
    End Property
    Public Property DurationMin As Integer
        Get
            Return nz(ScheduleTable.fldScheduleDurationMin, 0)
        End Get
        Set(ByVal Value As Integer)
            If Value <> Me.DurationMin OrElse ScheduleTable.fldScheduleDurationMin Is Nothing Then
                ScheduleTable.fldScheduleDurationMin = Value
                Me.HasChanged = True
            End If
        End Set
    End Property
    ''' <summary>
    ''' Hours booked against the appointment (the activity list's hours), not its duration.
    ''' </summary>
    Public Property BudgetHours As Double
        Get
            Return nz(ScheduleTable.fldBudgetHours, 0.0)
        End Get
        Set(ByVal Value As Double)
            If Value <> Me.BudgetHours OrElse ScheduleTable.fldBudgetHours Is Nothing Then
                ScheduleTable.fldBudgetHours = Value
                Me.HasChanged = True
                ReminderNeedsUpdated = True
            End If
        End Set
    End Property
    ''' <summary>
    ''' The duration as the calendar edits it. Setting a different span rewrites DurationHr and
    ''' DurationMin (26 h 30 min gives 26 and 30) and marks DurationChanged.
    ''' </summary>
    Public Property TelerikDuration As TimeSpan
        Get
            Return New TimeSpan(DurationHr, DurationMin, 0)
        End Get
        Set(ByVal Value As TimeSpan)
            If Value <> Me.TelerikDuration Then
                DurationHr = Convert.ToInt32(Math.Floor(Value.TotalHours))
                DurationMin = Value.Minutes
                DurationChanged = True
            End If
        End Set
    End Property

    ''' <summary>
    ''' The subject shown on the calendar.
    ''' </summary>
    Public Property EditString As String
        Get
            Return nz(ScheduleTable.fldDisplayAs, "")
        End Get
        Set(ByVal Value As String)
            If Value <> Me.EditString OrElse ScheduleTable.fldDisplayAs Is Nothing Then
                ScheduleTable.fldDisplayAs = Value
                MajorChange()
            End If
        End Set
    End Property
    Public Property DisplayAs As String
        Get
            Return EditString
        End Get
        Set(ByVal Value As String)
            EditString = Value
        End Set
    End Property
    Public Property Notes As String
        Get
            Return nz(ScheduleTable.fldScheduleNotes, "")
        End Get
        Set(ByVal Value As String)
            If Value <> Me.Notes OrElse ScheduleTable.fldScheduleNotes Is Nothing Then
                ScheduleTable.fldScheduleNotes = Value
                Me.HasChanged = True
                ReminderNeedsUpdated = True
            End If
        End Set
    End Property
    Public Property PhoneNumber As String
        Get
            Return nz(ScheduleTable.fldPhoneNumber, "")
        End Get
        Set(ByVal Value As String)
            If Value <> Me.PhoneNumber OrElse ScheduleTable.fldPhoneNumber Is Nothing Then
                ScheduleTable.fldPhoneNumber = Value
                Me.HasChanged = True
            End If
        End Set
    End Property
    Public Property Priority As Integer
        Get
            Return nz(ScheduleTable.fldPriority, 3)
        End Get
        Set(ByVal Value As Integer)
            If Value <> Me.Priority OrElse ScheduleTable.fldPriority Is Nothing Then
                ScheduleTable.fldPriority = Value
                Me.HasChanged = True
                ReminderNeedsUpdated = True
            End If
        End Set
    End Property

    ''' <summary>
    ''' The event type (a valTblScheduleColor row). A null column reads as 0.
    ''' </summary>
    Public Property TypeID As Integer?
        Get
            Return nz(ScheduleTable.fldScheduleTypeID, 0)
        End Get
        Set(ByVal Value As Integer?)
            Value = Value.GetValueOrDefault
            If Value <> Me.TypeID OrElse ScheduleTable.fldScheduleTypeID Is Nothing Then
                ScheduleTable.fldScheduleTypeID = Value
                MajorChange()
            End If
        End Set
    End Property
    Public Property ScheduleTypeID As Integer?
        Get
            Return TypeID
        End Get
        Set(ByVal Value As Integer?)
            TypeID = Value
        End Set
    End Property
    Public ReadOnly Property EventTypeID As Integer
        Get
            Return TypeID.GetValueOrDefault
        End Get
    End Property
    Public ReadOnly Property ScheduleTypeDesc As String
        Get
            Return DataStoreRepository.GetScheduleTypeDescription(TypeID.GetValueOrDefault)
        End Get
    End Property
    ''' <summary>
    ''' The colour as an ARGB value; new appointments start light green.
    ''' </summary>
    Public Property ScheduleTypeColor As Integer
        Get
            Return nz(ScheduleTable.fldScheduleTypeColor, 0)
        End Get
        Set(ByVal Value As Integer)
            If Value <> Me.ScheduleTypeColor OrElse ScheduleTable.fldScheduleTypeColor Is Nothing Then
                ScheduleTable.fldScheduleTypeColor = Value
                Me.HasChanged = True
            End If
        End Set
    End Property
    Public Property StatusCodeID As Integer?
        Get
            Return nz(ScheduleTable.fldScheduleStatusID, 0)
        End Get
        Set(ByVal Value As Integer?)
            Value = Value.GetValueOrDefault
            If Value <> Me.StatusCodeID OrElse ScheduleTable.fldScheduleStatusID Is Nothing Then
                ScheduleTable.fldScheduleStatusID = Value
                Me.HasChanged = True
            End If
        End Set
    End Property
    Public ReadOnly Property StatusCodeDesc As String
        Get
            Return nz(DLookup("fldDescription", "valtblEventStatuses", "fldEventStatusID = @p0", New SqlParameter("@p0", StatusCodeID.GetValueOrDefault)), "")
        End Get
    End Property
    Public Property WorkCodeID As Integer?
        Get
            Return nz(ScheduleTable.fldWorkCodeID, 0)
        End Get
        Set(ByVal Value As Integer?)
            Value = Value.GetValueOrDefault
            If Value <> Me.WorkCodeID OrElse ScheduleTable.fldWorkCodeID Is Nothing Then
                ScheduleTable.fldWorkCodeID = Value
                Me.HasChanged = True
            End If
        End Set
    End Property
    Public ReadOnly Property WorkCodeDesc As String
        Get
            Return DataStoreRepository.GetWorkCodeDescription(WorkCodeID.GetValueOrDefault)
        End Get
    End Property
    Public Property ProjectID As Integer?
        Get
            Return nz(ScheduleTable.fldScheduleProjectID, 0)
        End Get
        Set(ByVal Value As Integer?)
            Value = Value.GetValueOrDefault
            If Value <> Me.ProjectID OrElse (ScheduleTable.fldScheduleProjectID Is Nothing AndAlso Value <> 0) Then
                ScheduleTable.fldScheduleProjectID = Value
                Me.HasChanged = True
            End If
        End Set
    End Property
    Public ReadOnly Property ProjectDesc As String
        Get
            Return DataStoreRepository.GetProjectDescription(ProjectID.GetValueOrDefault)
        End Get
    End Property
    ''' <summary>
    ''' The location id (a valTblLocations row).
    ''' </summary>
    Public Property Location As Integer
        Get
            Return nz(ScheduleTable.fldLocation, 0)
        End Get
        Set(ByVal Value As Integer)
            If Value <> Me.Location OrElse ScheduleTable.fldLocation Is Nothing Then
                ScheduleTable.fldLocation = Value
                Me.HasChanged = True
            End If
        End Set
    End Property
    Public ReadOnly Property LocationDescription As String
        Get
            Return nz(DLookup("fldLocationDesc", "valTblLocation", "fldLocationID = @p0", New SqlParameter("@p0", Location)), "")
        End Get
    End Property
    Public Property IsAllDay As Boolean
        Get
            Return nz(ScheduleTable.IsAllDay, False)
        End Get
        Set(ByVal Value As Boolean)
            If Value <> Me.IsAllDay OrElse ScheduleTable.IsAllDay Is Nothing Then
                ScheduleTable.IsAllDay = Value
                MajorChange()
            End If
        End Set
    End Property
    Public Property Personal As Boolean
        Get
            Return nz(ScheduleTable.fldSchedulePersonal, False)
        End Get
        Set(ByVal Value As Boolean)
            If Value <> Me.Personal OrElse ScheduleTable.fldSchedulePersonal Is Nothing Then
                ScheduleTable.fldSchedulePersonal = Value
                Me.HasChanged = True
            End If
        End Set
    End Property
    Public Property PrintClientReminder As Boolean
        Get
            Return nz(ScheduleTable.fldPrintClientReminder, False)
        End Get
        Set(ByVal Value As Boolean)
            If Value <> Me.PrintClientReminder OrElse ScheduleTable.fldPrintClientReminder Is Nothing Then
                ScheduleTable.fldPrintClientReminder = Value
                Me.HasChanged = True
            End If
        End Set
    End Property
    Public Property Recur As Boolean
        Get
            Return nz(ScheduleTable.fldScheduleRecur, False)
        End Get
        Set(ByVal Value As Boolean)
            If Value <> Me.Recur OrElse ScheduleTable.fldScheduleRecur Is Nothing Then
                ScheduleTable.fldScheduleRecur = Value
                Me.HasChanged = True
            End If
        End Set
    End Property
    Public Property RecurValue As Integer
        Get
            Return nz(ScheduleTable.fldScheduleRecurValue, 0)
        End Get
        Set(ByVal Value As Integer)
            If Value <> Me.RecurValue OrElse ScheduleTable.fldScheduleRecurValue Is Nothing Then
                ScheduleTable.fldScheduleRecurValue = Value
                Me.HasChanged = True
            End If
        End Set
    End Property

#Region " Reminders "
    Public Property Popup As Boolean
        Get
            Return nz(ScheduleTable.fldSchedulePopup, False)
        End Get
        Set(ByVal Value As Boolean)
            If Value <> Me.Popup OrElse ScheduleTable.fldSchedulePopup Is Nothing Then
                ScheduleTable.fldSchedulePopup = Value
                Me.HasChanged = True
                ReminderNeedsUpdated = True
            End If
        End Set
    End Property
    Public Property PopupUnit As Integer
        Get
            Return nz(ScheduleTable.fldSchedulePopupUnit, 0)
        End Get
        Set(ByVal Value As Integer)
            If Value <> Me.PopupUnit OrElse ScheduleTable.fldSchedulePopupUnit Is Nothing Then
                ScheduleTable.fldSchedulePopupUnit = Value
                Me.HasChanged = True
                ReminderNeedsUpdated = True
            End If
        End Set
    End Property
    Public Property PopupValue As Integer
        Get
            Return nz(ScheduleTable.fldSchedulePopupValue, 0)
        End Get
        Set(ByVal Value As Integer)
            If Value <> Me.PopupValue OrElse ScheduleTable.fldSchedulePopupValue Is Nothing Then
                ScheduleTable.fldSchedulePopupValue = Value
                Me.HasChanged = True
                ReminderNeedsUpdated = True
            End If
        End Set
    End Property
    Public Property ReminderOn As Boolean
        Get
            Return nz(ScheduleTable.fldScheduleReminderOn, False)
        End Get
        Set(ByVal Value As Boolean)
            If Value <> Me.ReminderOn OrElse ScheduleTable.fldScheduleReminderOn Is Nothing Then
                ScheduleTable.fldScheduleReminderOn = Value
                Me.HasChanged = True
                ReminderNeedsUpdated = True
            End If
        End Set
    End Property
    Public Property ReminderUnit As Integer
        Get
            Return nz(ScheduleTable.fldScheduleReminderUnit, 0)
        End Get
        Set(ByVal Value As Integer)
            If Value <> Me.ReminderUnit OrElse ScheduleTable.fldScheduleReminderUnit Is Nothing Then
                ScheduleTable.fldScheduleReminderUnit = Value
                Me.HasChanged = True
                ReminderNeedsUpdated = True
            End If
        End Set
    End Property
    Public Property ReminderValue As Integer
        Get
            Return nz(ScheduleTable.fldScheduleReminderValue, 0)
        End Get
        Set(ByVal Value As Integer)
            If Value <> Me.ReminderValue OrElse ScheduleTable.fldScheduleReminderValue Is Nothing Then
                ScheduleTable.fldScheduleReminderValue = Value
                Me.HasChanged = True
                ReminderNeedsUpdated = True
            End If
        End Set
    End Property
    Public Property ReminderTime As Date
        Get
            Return nz(ScheduleTable.fldScheduleReminderTime, NullDate)
        End Get
        Set(ByVal Value As Date)
            If Value <> Me.ReminderTime OrElse ScheduleTable.fldScheduleReminderTime Is Nothing Then
                ScheduleTable.fldScheduleReminderTime = Value
                Me.HasChanged = True
                ReminderNeedsUpdated = True
            End If
        End Set
    End Property
#End Region

#Region " Status "
    Public Property Confirmed As Boolean
        Get
            Return nz(ScheduleTable.fldScheduleConfirmed, False)
        End Get
        Set(ByVal Value As Boolean)
            If Value <> Me.Confirmed OrElse ScheduleTable.fldScheduleConfirmed Is Nothing Then
                ScheduleTable.fldScheduleConfirmed = Value
                ScheduleTable.fldScheduleConfirmedDateTime = If(Value, Date.Now, CType(Nothing, Date?))
                Me.HasChanged = True
            End If
        End Set
    End Property
    Public ReadOnly Property ConfirmedDateTime As Date
        Get
            Return nz(ScheduleTable.fldScheduleConfirmedDateTime, NullDate)
        End Get
    End Property
    ''' <summary>
    ''' Whether a confirmation call is linked to this appointment; deleting that call clears it.
    ''' </summary>
    Public Property ConfirmationCall As Boolean
        Get
            Return nz(ScheduleTable.fldScheduleConfirmationCall, False)
        End Get
        Set(ByVal Value As Boolean)
            If Value <> Me.ConfirmationCall OrElse ScheduleTable.fldScheduleConfirmationCall Is Nothing Then
                ScheduleTable.fldScheduleConfirmationCall = Value
                Me.HasChanged = True
            End If
        End Set
    End Property
    Public Property Cancelled As Boolean
        Get
            Return nz(ScheduleTable.fldScheduleCancelled, False)
        End Get
        Set(ByVal Value As Boolean)
            If Value <> Me.Cancelled OrElse ScheduleTable.fldScheduleCancelled Is Nothing Then
                ScheduleTable.fldScheduleCancelled = Value
                MajorChange()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Completing stamps who and when, then raises AppointmentCompleted; reopening clears the
    ''' stamps. Either way the activity list entry is redone on the next save.
    ''' </summary>
    Public Property Completed As Boolean
        Get
            Return nz(ScheduleTable.fldScheduleCompleted, False)
        End Get
        Set(ByVal Value As Boolean)
            If Value <> Me.Completed Then
                ScheduleTable.fldScheduleCompleted = Value
                MajorChange()
                If Value Then
                    Me.CompletedStaffID = GetEmployeeID()
                    Me.CompletedDate = Date.Now
                    Me.CompletedTime = Date.Now
                    RaiseEvent AppointmentCompleted(Me)
                Else
                    Me.CompletedStaffID = 0
                    Me.CompletedDate = NullDate
                    Me.CompletedTime = NullDate
                End If
            End If
        End Set
    End Property
    Public Property CompletedDate As Date
        Get
            Return nz(ScheduleTable.fldScheduleCompletedDate, NullDate)
        End Get
        Set(ByVal Value As Date)
            If Value <> Me.CompletedDate OrElse ScheduleTable.fldScheduleCompletedDate Is Nothing Then
                ScheduleTable.fldScheduleCompletedDate = Value
                Me.HasChanged = True
            End If
        End Set
    End Property
    Public Property CompletedTime As Date
        Get
            Return nz(ScheduleTable.fldScheduleCompletedTime, NullDate)
        End Get
        Set(ByVal Value As Date)
            If Value <> Me.CompletedTime OrElse ScheduleTable.fldScheduleCompletedTime Is Nothing Then
                ScheduleTable.fldScheduleCompletedTime = Value
                Me.HasChanged = True
            End If
        End Set
    End Property
    Public Property CompletedStaffID As Integer
        Get
            Return nz(ScheduleTable.fldScheduleCompletedStaffID, 0)
        End Get
        Set(ByVal Value As Integer)
            If Value <> Me.CompletedStaffID OrElse ScheduleTable.fldScheduleCompletedStaffID Is Nothing Then
                ScheduleTable.fldScheduleCompletedStaffID = Value
                Me.HasChanged = True
            End If
        End Set
    End Property
#End Region

#Region " Common "
    Public Property CreatedDate As Date
        Get
            Return nz(ScheduleTable.fldCreatedDate, NullDate)
        End Get
        Set(ByVal Value As Date)
            If Value <> Me.CreatedDate OrElse ScheduleTable.fldCreatedDate Is Nothing Then
                ScheduleTable.fldCreatedDate = Value
                Me.HasChanged = True
            End If
        End Set
    End Property
    Public Property CreatedTime As Date
        Get
            Return nz(ScheduleTable.fldCreatedTime, NullDate)
        End Get
        Set(ByVal Value As Date)
            If Value <> Me.CreatedTime OrElse ScheduleTable.fldCreatedTime Is Nothing Then
                ScheduleTable.fldCreatedTime = Value
                Me.HasChanged = True
            End If
        End Set
    End Property
    Public Property ModifiedDate As Date
        Get
            Return nz(ScheduleTable.fldModifiedDate, NullDate)
        End Get
        Set(ByVal Value As Date)
            If Value <> Me.ModifiedDate OrElse ScheduleTable.fldModifiedDate Is Nothing Then
                ScheduleTable.fldModifiedDate = Value
                Me.HasChanged = True
            End If
        End Set
    End Property
    Public Property ModifiedBy As Integer
        Get
            Return nz(ScheduleTable.fldModifiedBy, 0)
        End Get
        Set(ByVal Value As Integer)
            If Value <> Me.ModifiedBy OrElse ScheduleTable.fldModifiedBy Is Nothing Then
                ScheduleTable.fldModifiedBy = Value
                Me.HasChanged = True
            End If
        End Set
    End Property
#End Region

#Region " Groups "
    Public Property ScheduleRepeatID As Integer
        Get
            Return nz(ScheduleTable.fldScheduleRepeatID, 0)
        End Get
        Set(ByVal Value As Integer)
            If Value <> Me.ScheduleRepeatID OrElse ScheduleTable.fldScheduleRepeatID Is Nothing Then
                ScheduleTable.fldScheduleRepeatID = Value
                Me.HasChanged = True
            End If
        End Set
    End Property
    Public Property ScheduleMultipleID As Integer
        Get
            Return nz(ScheduleTable.fldScheduleMultipleID, 0)
        End Get
        Set(ByVal Value As Integer)
            If Value <> Me.ScheduleMultipleID OrElse ScheduleTable.fldScheduleMultipleID Is Nothing Then
                ScheduleTable.fldScheduleMultipleID = Value
                _associatedEmployees = Nothing
                Me.HasChanged = True
            End If
        End Set
    End Property

    ''' <summary>
    ''' Every employee on the appointment, the primary one first: the staff rows of its
    ''' multiple-staff group, or only the primary employee when it has no group.
    ''' Setting a different list asks the manager to create the group (no group yet) or to
    ''' rewrite its staff rows (UpdateMultipleGroupRequested).
    ''' </summary>
    Public Property AssociatedEmployees As List(Of Integer)
        Get
            If _associatedEmployees Is Nothing Then
                _associatedEmployees = New List(Of Integer)
                If EmployeeID <> 0 Then _associatedEmployees.Add(EmployeeID)
                If ScheduleMultipleID <> 0 Then
                    Using dt = ScalarConnection.DTable("SELECT fldStaffID FROM tblScheduleMultipleStaff WHERE fldScheduleMultipleID = @p0", New SqlParameter("@p0", ScheduleMultipleID))
                        For Each row As DataRow In dt.Rows
                            Dim staffID As Integer = nz(row("fldStaffID"), 0)
                            If staffID <> 0 AndAlso Not _associatedEmployees.Contains(staffID) Then _associatedEmployees.Add(staffID)
                        Next
                    End Using
                End If
            End If
            Return _associatedEmployees
        End Get
        Set(ByVal value As List(Of Integer))
            Dim newList As New List(Of Integer)(value.Distinct)
            If newList.Count = AssociatedEmployees.Count AndAlso Not newList.Except(AssociatedEmployees).Any Then Exit Property
            _associatedEmployees = newList
            MajorChange()
            Dim data = ToMultipleApptData(newList)
            If ScheduleMultipleID = 0 Then
                If newList.Count > 1 Then RaiseEvent CreateMultipleGroupRequested(Me, data)
            Else
                RaiseEvent UpdateMultipleGroupRequested(Me, data)
            End If
        End Set
    End Property

    ''' <summary>
    ''' The group request for this appointment's own day and details with the given staff.
    ''' </summary>
    Private Function ToMultipleApptData(employees As List(Of Integer)) As ScheduleManager.MultipleApptData
        Dim data As New ScheduleManager.MultipleApptData
        data.template = Me
        data.Employees = employees
        data.ContactID = ContactID
        data.ContactName = ContactName
        data.DisplayAs = EditString
        data.Notes = Notes
        data.StartDate = BeginTime.Date
        data.EndDate = BeginTime.Date
        data.ApptTime = BeginTime
        data.DurationHr = DurationHr
        data.DurationMin = DurationMin
        data.IsAllDay = IsAllDay
        data.Personal = Personal
        data.PrintClientReminder = PrintClientReminder
        data.ProjectID = ProjectID.GetValueOrDefault
        data.ScheduleTypeID = TypeID.GetValueOrDefault
        data.PopupOn = Popup
        data.ReminderOn = ReminderOn
        data.ReminderUnit = ReminderUnit
        data.ReminderValue = ReminderValue
        data.reminderTime = ReminderTime
        Return data
    End Function

    ''' <summary>
    ''' Asks the manager holding this appointment to create a repeating series on the given days,
    ''' with this appointment as the root.
    ''' </summary>
    Public Sub RequestRepeatingGroup(ByVal data As ScheduleManager.RepeatingApptData, ByVal dates As List(Of Date))
        data.Root = Me
        RaiseEvent CreateRepeatingGroupRequested(data, dates)
    End Sub
    ''' <summary>
    ''' Asks the manager to copy this appointment's edits to the open members of its series.
    ''' </summary>
    Public Sub RequestRepeatingGroupUpdate()
        If ScheduleRepeatID <> 0 Then RaiseEvent UpdateRepeatingGroupRequested(Me)
    End Sub
#End Region
#End Region

    ''' <summary>
    ''' A change the calendar and the activity list must show.
    ''' </summary>
    Private Sub MajorChange()
        Me.HasChanged = True
        Me.ChangeSeverity = SeverityLevel.Major
        ReminderNeedsUpdated = True
        RaiseEvent SomethingImportantChanged(Me)
    End Sub

    Protected Overrides Sub Dispose(disposing As Boolean)
        If Not disposedValue Then
            ScheduleTable = Nothing
        End If
        disposedValue = True
    End Sub

End Class
