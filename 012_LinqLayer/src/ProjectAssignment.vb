' Wraps one tblProjectStatus row as an editable project assignment, turning each property write
' into a row update plus bookkeeping: HasChanged is set, SetModified stamps editor and time on
' saved rows, and ChangeSeverity plus the ReminderNeedsUpdated, CurrentStatusNeedsUpdated and
' BudgetUpdated flags record what kind of change happened. Setters cascade into one another: dates
' feed the reminder value through ActivityListChanged, employee and work code feed BudgetRate
' through SetBudgetRate, and TimeEstimate and BudgetRate feed BudgetDollars. ValidateCanAssign
' keeps the stored CanAssign flag in step with employee, status description and begin date.
' ValidateBeginEndDates lets InvalidDate subscribers veto date edits, and lookup-backed properties
' query the database on each read unless cached in a field.
Imports System.Drawing
Partial Public Class ProjectAssignment
    Inherits ManagedDTO
    ''' <summary>
    ''' The handler receives the assignment whose Completed flag just flipped; it is raised only
    ''' from the Completed setter.
    ''' </summary>
    Public Delegate Sub CompletedChangedEventHandler(ByRef pa As ProjectAssignment)
    Public Event CompletedChanged As CompletedChangedEventHandler
    ''' <summary>
    ''' Raised from ValidateBeginEndDates; handlers set e.allow to True to accept a date that breaks
    ''' a project due or promised date. A begin-after-due conflict is refused whatever the handler
    ''' sets.
    ''' </summary>
    Public Event InvalidDate(ByVal intParam As InvalidDateType, ByVal e As InvalidDateEventArgs)
#Region "Class specific"
    ''' <summary>
    ''' A new assignment starts on a fresh, unsaved row, so StatusID is 0 and Identity stays 0 until
    ''' the row gets a key.
    ''' </summary>
    Public Sub New()
        MyBase.New
        _AssignmentTable = New tblProjectStatus
    End Sub
    ''' <summary>
    ''' Wraps an existing row and captures its key as Identity at once.
    ''' </summary>
    Public Sub New(AssignTable As tblProjectStatus)
        MyBase.New

        _AssignmentTable = AssignTable
        _identity = StatusID
    End Sub
    ''' <summary>
    ''' Assigning _ProjectID directly skips the ProjectID setter, so the project-description
    ''' reminder defaults are not copied in on this path.
    ''' </summary>
    Public Sub New(AssignTable As tblProjectStatus, ProjectID As Integer)
        MyBase.New
        _AssignmentTable = AssignTable
        _ProjectID = ProjectID
        _identity = StatusID
    End Sub
    Private _identity As Integer
    ''' <summary>
    ''' The key is cached once it is nonzero; while it is 0, each read retries StatusID, so a row
    ''' saved after construction reports its new key.
    ''' </summary>
    Public Overrides ReadOnly Property Identity As Integer
        Get
            If _identity = 0 Then
                _identity = StatusID
            End If
            Return _identity
        End Get
    End Property
    ''' <summary>
    ''' Exposes the row as the generic data source; the setter casts, so anything other than a
    ''' tblProjectStatus throws an InvalidCastException.
    ''' </summary>
    Public Overrides Property DataSource As Object
        Get
            Return AssignmentTable
        End Get
        Set(value As Object)
            AssignmentTable = CType(value, tblProjectStatus)
        End Set
    End Property
    ''' <summary>
    ''' Kept as Object with no initializer, so it starts as Nothing; CBool(Nothing) yields False, so
    ''' the property reads False until set.
    ''' </summary>
    Private _ReminderNeedsUpdated As Object
    Public Property ReminderNeedsUpdated As Boolean
        Get
            Return CBool(_ReminderNeedsUpdated)
        End Get
        Set(value As Boolean)
            _ReminderNeedsUpdated = value
        End Set
    End Property
    ''' <summary>
    ''' Set by the DescriptionID, EmployeeID, BeginDate and EndDate setters to show the current
    ''' status shown elsewhere should be refreshed.
    ''' </summary>
    Private _CurrentStatusNeedsUpdate As Object = False
    Public Property CurrentStatusNeedsUpdated As Boolean
        Get
            Return CBool(_CurrentStatusNeedsUpdate)
        End Get
        Set(value As Boolean)
            _CurrentStatusNeedsUpdate = value
        End Set
    End Property
    ''' <summary>
    ''' Set by TimeEstimate and BudgetDollars writes to show the budget figures have moved.
    ''' </summary>
    Private _BudgetUpdated As Object
    Public Property BudgetUpdated As Boolean
        Get
            Return CBool(_BudgetUpdated)
        End Get
        Set(value As Boolean)
            _BudgetUpdated = value
        End Set
    End Property
    Private _AssignmentTable As tblProjectStatus
    Public Property AssignmentTable As tblProjectStatus
        Get
            Return _AssignmentTable
        End Get
        Set(value As tblProjectStatus)
            _AssignmentTable = value
        End Set
    End Property
#End Region
#Region "Linked from Project Assignment Relationship Table"
    Private _ProjectID As Integer
    ''' <summary>
    ''' Lazily resolved from the relation table by StatusID when not yet known; a result of 0 means
    ''' no relation row, and the lookup runs again on the next read.
    ''' </summary>
    Public Property ProjectID As Integer
        Get
            If _ProjectID = 0 Then
                _ProjectID = Nz(DLookup("fldProjectID", "tblProjectStatusRelation", "fldProjectStatusID = " & StatusID), 0)
            End If
            Return _ProjectID
        End Get
        Set(value As Integer)
            ' Only an actual change acts; for assignments already able to be assigned, the
            ' reminder switch and interval are reset from the project description's activity-list
            ' settings, with 5 as the interval when that value is missing.
            If value <> _ProjectID Then
                _ProjectID = value
                If CanAssign Then
                    ReminderOn = Nz(DLookup("AddToActivityList", "valTblProjectDescriptions", "fldProjectDescID = " & GetProjectDescriptionID(ProjectID)), False)
                    ReminderValue = Nz(DLookup("ActivityListInterval", "valTblProjectDescriptions", "fldProjectDescID = " & GetProjectDescriptionID(ProjectID)), 5)
                End If
            End If
        End Set
    End Property
    Public ReadOnly Property ProjectDescription As String
        Get
            Return DataStoreRepository.GetProjectDescription(ProjectID)
        End Get
    End Property
    Private _ContactID As Integer
    ''' <summary>
    ''' Read from the project row on first use and kept once nonzero; feeds ContactCompanyName and
    ''' the billing-rate lookup in SetBudgetRate.
    ''' </summary>
    Public ReadOnly Property ContactID As Integer
        Get
            If _ContactID = 0 Then
                _ContactID = Nz(DLookup("fldProjectContactID", "tblProject", "fldProjectID = " & ProjectID), 0)
            End If
            Return _ContactID
        End Get
    End Property
    Public ReadOnly Property ContactCompanyName As String
        Get
            Return GetCompanyName(ContactID)
        End Get
    End Property
#End Region
#Region "Shared SourceDestinationEntity Properties"
    ''' <summary>
    ''' Every column-backed property below follows the same pattern: read the row with a default for
    ''' null, and on a real change write the row, set HasChanged and call SetModified.
    ''' </summary>
    Public Property StatusID As Integer
        Get
            Return Nz(AssignmentTable.fldStatusID, 0)
        End Get
        Set(value As Integer)
            If value <> StatusID Then
                AssignmentTable.fldStatusID = value
                Me.HasChanged = True
                SetModified()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Null and 0 are treated as the same value, so switching between them is not a change and does
    ''' not mark the row modified.
    ''' </summary>
    Public Property LocationID As Integer?
        Get
            Return CType(Nz(AssignmentTable.fldStatusLocationID, 0), Integer?)
        End Get
        Set(value As Integer?)
            If Nz(value, 0) <> LocationID Then
                AssignmentTable.fldStatusLocationID = value
                Me.HasChanged = True
                SetModified()
            End If
        End Set
    End Property
    Public Property DescriptionID As Integer?
        Get
            Return CType(Nz(AssignmentTable.fldStatusDescriptionID, 0), Integer?)
        End Get
        Set(value As Integer?)
            ' Once the assignment can be assigned, clearing the status description (null or 0) is
            ' silently ignored, which keeps CanAssign from being undone this way.
            If CanAssign AndAlso Nz(value, 0) = 0 Then
                Return
            End If
            If Nz(value, 0) <> DescriptionID Then
                AssignmentTable.fldStatusDescriptionID = value
                Me.HasChanged = True
                ReminderNeedsUpdated = True
                ' When the new description arrives and no work code is stored yet, the
                ' description's default work code is copied in; for example a description whose
                ' default work code is 12 gives the row WorkCodeID 12.
                If (value.HasValue AndAlso Nz(AssignmentTable.WorkCodeID, 0) = 0) Then AssignmentTable.WorkCodeID = Nz(DLookup("fldDefaultStatusWorkCodeID", "valtblProjectStatuses", "fldProjectStatusDescID = " & DescriptionID), 0)

                ' Must run after the column is written, since ValidateCanAssign reads
                ' DescriptionID to recompute CanAssign.
                ValidateCanAssign()
                CurrentStatusNeedsUpdated = True
                SetModified()
            End If
        End Set
    End Property
    Public Property EmployeeID As Integer?
        Get
            Return CType(Nz(AssignmentTable.fldStatusEmployeeID, 0), Integer?)
        End Get
        Set(value As Integer?)
            ' Same guard as DescriptionID: an assignable row keeps its employee when asked to
            ' clear it.
            If CanAssign AndAlso Nz(value, 0) = 0 Then
                Return
            End If
            If EmployeeID <> Nz(value, 0) Then
                AssignmentTable.fldStatusEmployeeID = value
                Me.HasChanged = True
                ReminderNeedsUpdated = True
                ValidateCanAssign()
                ' A new employee can have a different billing rate, so the rate, and through it
                ' BudgetDollars, is looked up again.
                SetBudgetRate()
                CurrentStatusNeedsUpdated = True
                SetModified()
            End If
        End Set
    End Property
    Public Property BeginDate As DateTime?
        Get
            Return AssignmentTable.fldStatusBeginDate
        End Get
        Set(value As DateTime?)
            ' Only the calendar date is kept before validation and comparison.
            If value.HasValue Then value = value.Value.Date
            ' Validation runs before anything is written; a refused date leaves the row and all
            ' flags untouched.
            If ValidateBeginEndDates(value, EndDate, True) Then
                ' The Xor catches null-to-value and value-to-null changes, because comparing a
                ' null nullable with <> does not give True.
                If (BeginDate.HasValue Xor value.HasValue) OrElse value <> BeginDate Then  ' handles nullables properly
                    AssignmentTable.fldStatusBeginDate = value
                    Me.HasChanged = True
                    ReminderNeedsUpdated = True
                    ' A begin date with no begin time gets BeginTimeString "0", so the time column
                    ' is filled through ValidateTime.
                    If value.HasValue AndAlso BeginTime Is Nothing Then BeginTimeString = "0"
                    ' A first begin date with no due date derives one from ReminderValue in
                    ' ReminderUnit; for example unit Days and value 5 gives a due date five days
                    ' after the begin date. Unit values other than the three listed leave EndDate
                    ' empty.
                    If EndDate Is Nothing AndAlso value.HasValue Then
                        Select Case ReminderUnit
                            Case ReminderUnits.Minutes
                                EndDate = value.Value.AddMinutes(ReminderValue)
                            Case ReminderUnits.Hours
                                EndDate = value.Value.AddHours(ReminderValue)
                            Case ReminderUnits.Days
                                EndDate = value.Value.AddDays(ReminderValue)
                        End Select
                    End If
                    ' Recomputes the stored reminder value as the day gap between begin and due
                    ' date; done after EndDate may have been derived so both dates exist.
                    ActivityListChanged(ReminderChanged.AssignedDate)
                    CurrentStatusNeedsUpdated = True
                    ValidateCanAssign()
                    SetModified()
                    ChangeSeverity = SeverityLevel.Major
                End If
            End If
        End Set
    End Property
    Public Property BeginDateString As String
        Get
            If BeginDate.HasValue Then
                Return BeginDate.Value.ToShortDateString
            Else
                Return ""
            End If
        End Get
        Set(value As String)
            ' A non-empty string keeps the existing begin hour and minute, or uses 08:00 when
            ' there was no begin date, before going through the BeginDate setter.
            If value > "" Then
                If BeginDate.HasValue Then
                    BeginDate = ConvertStringToDate(value).Value.AddHours(BeginDate.Value.Hour).AddMinutes(BeginDate.Value.Minute)
                Else
                    BeginDate = ConvertStringToDate(value).Value.AddHours(8)
                End If
            Else
                ' An empty string clears the begin date, which skips the derived due date and
                ' reminder steps because value has no value.
                BeginDate = Nothing
            End If
        End Set
    End Property
    Public Property EndDate As DateTime?
        Get
            Return AssignmentTable.fldStatusEndDate
        End Get
        Set(value As DateTime?)
            If value.HasValue Then value = value.Value.Date
            ' Validated against the current begin date with editingBegin False, so the due-date
            ' checks are the ones applied.
            If ValidateBeginEndDates(BeginDate, value, False) Then
                AssignmentTable.fldStatusEndDate = value
                ' Clearing the due date also clears the begin date directly on the row, without
                ' going through the BeginDate setter or its validation.
                If value Is Nothing Then AssignmentTable.fldStatusBeginDate = Nothing
                Me.HasChanged = True
                ReminderNeedsUpdated = True
                CurrentStatusNeedsUpdated = True
                ' Keeps the reminder value equal to the day gap, for example begin on day D and
                ' due on day D+7 stores 7.
                ActivityListChanged(ReminderChanged.DueDate)
                SetModified()
                ChangeSeverity = SeverityLevel.Major
            End If
        End Set
    End Property
    Public Property EndDateString As String
        Get
            If EndDate.HasValue Then Return EndDate.Value.ToShortDateString Else Return ""
        End Get
        Set(value As String)
            ' Parsing is left to ConvertStringToDate; its result, empty or not, goes through the
            ' EndDate setter and its validation.
            EndDate = ConvertStringToDate(value)
        End Set
    End Property
    Public Property BeginTime As DateTime?
        Get
            Return AssignmentTable.fldStatusBeginTime
        End Get
        Set(value As DateTime?)
            ' Nullable comparison plus Xor, as in BeginDate, so setting or clearing the time is
            ' detected.
            If value <> BeginTime OrElse ((value Is Nothing) Xor (BeginTime Is Nothing)) Then
                AssignmentTable.fldStatusBeginTime = value
                Me.HasChanged = True
                ReminderNeedsUpdated = True
                SetModified()
            End If
        End Set
    End Property
    Public Property BeginTimeString As String
        Get
            ' NullDate stands for no time, so both a null column and a stored NullDate display as
            ' an empty string.
            Dim t As DateTime = Nz(_AssignmentTable.fldStatusBeginTime, NullDate)
            If t = NullDate Then Return ""
            Return t.ToShortTimeString
        End Get
        Set(value As String)
            Try
                ' Clearing the time also truncates the begin date to its date part before clearing
                ' the time column.
                If value = "" Then
                    If BeginDate IsNot Nothing Then
                        BeginDate = BeginDate.Value.Date
                    End If
                    BeginTime = Nothing
                Else
                    Dim t As DateTime = NullDate
                    ' ValidateTime parses value into t; text it rejects leaves BeginDate and
                    ' BeginTime unchanged.
                    If ValidateTime(value, t, Nothing) Then
                        If BeginDate IsNot Nothing Then
                            BeginDate = New DateTime(BeginDate.Value.Year, BeginDate.Value.Month, BeginDate.Value.Day, t.Hour, t.Minute, 0)
                        Else
                            ' With no begin date, the time is attached to today's date through the
                            ' BeginDate setter, so date validation and its cascades apply.
                            BeginDate = New DateTime(DateTime.Now.Year, DateTime.Now.Month, DateTime.Now.Day, t.Hour, t.Minute, 0)
                        End If
                        BeginTime = t
                    End If
                End If
            Catch ex As Exception
                ' Errors are shown to the user unless the UI is disabled, and are always passed to
                ' HandleExceptionXML; the exception does not propagate to the caller.
                If Not DisableUI Then MsgBox(ex.Message)
                HandleExceptionXML(ex)
            End Try
        End Set
    End Property
    Public Property EndTime As DateTime?
        Get
            Return AssignmentTable.fldStatusEndTime
        End Get
        Set(value As DateTime?)
            ' Unlike BeginTime, an end-time change does not set ReminderNeedsUpdated.
            If value <> EndTime OrElse ((value Is Nothing) Xor (EndTime Is Nothing)) Then
                AssignmentTable.fldStatusEndTime = value
                Me.HasChanged = True
                SetModified()
            End If
        End Set
    End Property
    Public Property EndTimeString As String
        Get
            Dim t As DateTime = Nz(_AssignmentTable.fldStatusEndTime, NullDate)
            If t = NullDate Then Return ""
            Return t.ToShortTimeString
        End Get
        Set(value As String)
            Try
                If value = "" Then
                    EndTime = Nothing
                Else
                    Dim t As DateTime = NullDate
                    If ValidateTime(value, t, Nothing) Then
                        EndTime = t
                        ' BeginTime is first replaced by StealTime's result for the base date
                        ' literal, so both times are compared on that common base.
                        If BeginTime IsNot Nothing Then BeginTime = StealTime(#12/30/1899#, BeginTime.Value)
                        If BeginTime <> NullDate Then
                            ' An end earlier than the begin is resolved in two ways: a morning end
                            ' hour is moved twelve hours later, for example begin 14:00 and end
                            ' 3:00 becomes 15:00; an afternoon end pulls the begin time forward to
                            ' the end time.
                            If EndTime < BeginTime Then
                                If EndTime.Value.Hour < 12 Then
                                    EndTime = EndTime.Value.AddHours(12)
                                Else
                                    BeginTime = EndTime
                                End If
                            End If
                            ' Elapsed minutes are turned into hours rounded to two places, for
                            ' example 14:00 to 15:00 gives 60 / 60 = 1.00 hours, and 90 minutes
                            ' gives 1.50.
                            TimeActual = Math.Round(DateDiff(DateInterval.Minute, BeginTime.Value, EndTime.Value) / 60, 2)
                        End If
                    End If
                End If
            Catch ex As Exception
                If Not DisableUI Then MsgBox(ex.Message)
                HandleExceptionXML(ex)
            End Try
        End Set
    End Property
    Public Property Note As String
        Get
            Return Nz(AssignmentTable.fldStatusNote, "")
        End Get
        Set(value As String)
            ' Note changes raise ChangeSeverity to at least Moderate and never lower an already
            ' higher level; the same guard appears in the other Moderate setters.
            If value <> Note Then
                AssignmentTable.fldStatusNote = value
                Me.HasChanged = True
                ReminderNeedsUpdated = True
                SetModified()
                If ChangeSeverity < SeverityLevel.Moderate Then ChangeSeverity = SeverityLevel.Moderate
            End If
        End Set
    End Property
    Public Property Completed As Boolean
        Get
            Return Nz(AssignmentTable.fldStatusCompleted, False)
        End Get
        Set(value As Boolean)
            ' Marking complete stamps the current time and the signed-in employee from
            ' OTMy.MyNamespace; unmarking clears both stamps.
            If value <> Completed Then
                AssignmentTable.fldStatusCompleted = value
                If value Then
                    AssignmentTable.fldStatusCompletedDate = DateTime.Now
                    AssignmentTable.fldStatusCompletedBy = OTMy.MyNamespace.EmployeeID
                Else
                    AssignmentTable.fldStatusCompletedDate = Nothing
                    AssignmentTable.fldStatusCompletedBy = Nothing

                End If
                Me.HasChanged = True
                ReminderNeedsUpdated = True
                ' Raised after the row is updated, so handlers see the new completion date and
                ' completer.
                RaiseEvent CompletedChanged(Me)
                ChangeSeverity = SeverityLevel.Major
                SetModified()
            End If
        End Set
    End Property
    Public Property ReminderOn As Boolean
        Get
            Return Nz(AssignmentTable.fldStatusReminderOn, False)
        End Get
        Set(value As Boolean)
            ' Turning the reminder on with a begin date but no due date writes a due date
            ' ReminderValue days later straight to the row, bypassing EndDate's validation and its
            ' reminder recalculation.
            If value <> ReminderOn Then
                If value Then
                    If BeginDate IsNot Nothing AndAlso EndDate Is Nothing Then
                        AssignmentTable.fldStatusEndDate = BeginDate.Value.AddDays(ReminderValue)
                    End If
                End If
                AssignmentTable.fldStatusReminderOn = value
                Me.HasChanged = True
                ReminderNeedsUpdated = True
                ' The reminder switch is not part of the CanAssign rule, but ValidateCanAssign may
                ' switch the reminder and popup on when CanAssign changes to True.
                ValidateCanAssign()
                SetModified()
                If ChangeSeverity < SeverityLevel.Moderate Then ChangeSeverity = SeverityLevel.Moderate
            End If
        End Set
    End Property
    ''' <summary>
    ''' The integer is compared against ReminderUnits members in the BeginDate setter; 0 is returned
    ''' when the column is null.
    ''' </summary>
    Public Property ReminderUnit As Integer 'ReminderUnits
        Get
            Return Nz(AssignmentTable.fldStatusReminderUnit, 0)
        End Get
        Set(value As Integer)
            If value <> ReminderUnit Then
                AssignmentTable.fldStatusReminderUnit = value
                Me.HasChanged = True
                ReminderNeedsUpdated = True
                SetModified()
                If ChangeSeverity < SeverityLevel.Moderate Then ChangeSeverity = SeverityLevel.Moderate
            End If
        End Set
    End Property
    Public Property ReminderValue As Integer
        Get
            Return Nz(AssignmentTable.fldStatusReminderValue, 0)
        End Get
        Set(value As Integer)
            If value <> ReminderValue Then
                AssignmentTable.fldStatusReminderValue = value
                Me.HasChanged = True
                ReminderNeedsUpdated = True
                ' A new reminder value moves the begin date to ReminderValue days before the due
                ' date, as long as both dates already exist.
                ActivityListChanged(ReminderChanged.ReminderDays)
                SetModified()
                If ChangeSeverity < SeverityLevel.Moderate Then ChangeSeverity = SeverityLevel.Moderate
            End If
        End Set
    End Property
    Public Property Xerox As Boolean
        Get
            Return Nz(AssignmentTable.fldStatusXerox, False)
        End Get
        Set(value As Boolean)
            If value <> Xerox Then
                AssignmentTable.fldStatusXerox = value
                Me.HasChanged = True
                SetModified()
            End If
        End Set
    End Property
    Public Property ReturnVersion As String
        Get
            Return Nz(AssignmentTable.fldStatusReturnVersion, "")
        End Get
        Set(value As String)
            If value <> ReturnVersion Then
                AssignmentTable.fldStatusReturnVersion = value
                Me.HasChanged = True
                SetModified()
            End If
        End Set
    End Property
    Public Property Popup As Boolean
        Get
            Return Nz(AssignmentTable.fldStatusPopup, False)
        End Get
        Set(value As Boolean)
            If value <> Popup Then
                AssignmentTable.fldStatusPopup = value
                Me.HasChanged = True
                ReminderNeedsUpdated = True
                If ChangeSeverity < SeverityLevel.Moderate Then ChangeSeverity = SeverityLevel.Moderate
                SetModified()
            End If
        End Set
    End Property
    Public Property PopupReminderValue As Integer
        Get
            Return Nz(AssignmentTable.fldStatusPopupValue, 0)
        End Get
        Set(value As Integer)
            If value <> PopupReminderValue Then
                AssignmentTable.fldStatusPopupValue = value
                Me.HasChanged = True
                ReminderNeedsUpdated = True
                If ChangeSeverity < SeverityLevel.Moderate Then ChangeSeverity = SeverityLevel.Moderate
                SetModified()
            End If
        End Set
    End Property
    Public Property TimeEstimate As Double
        Get
            ' A zero or missing estimate falls back to the budget-hours column, so older rows that
            ' only stored budget hours still report an estimate.
            If Nz(AssignmentTable.fldStatusTimeEstimate, 0.0) = 0.0 Then Return Nz(AssignmentTable.fldStatusBudgetHours, 0.0) Else Return Nz(AssignmentTable.fldStatusTimeEstimate, 0.0)
        End Get
        Set(value As Double)
            ' The estimate and budget hours are always written together, so the getter's fallback
            ' and the value read back agree.
            If Nz(value, 0.0) <> TimeEstimate Then
                AssignmentTable.fldStatusTimeEstimate = value
                AssignmentTable.fldStatusBudgetHours = value
                Me.HasChanged = True
                ReminderNeedsUpdated = True
                BudgetUpdated = True
                ' The first nonzero estimate, or any estimate on an unsaved row, is kept as
                ' OriginalTimeEstimate for later comparison.
                If StatusID = 0 Or OriginalTimeEstimate = 0.0 Then AssignmentTable.OriginalTimeEstimate = value
                ' Budget dollars follow estimate times rate, for example 10 hours at a BudgetRate
                ' of 85 gives 850.
                BudgetDollars = Nz(value, 0.0) * BudgetRate
                SetModified()
                If ChangeSeverity < SeverityLevel.Moderate Then ChangeSeverity = SeverityLevel.Moderate
            End If
        End Set
    End Property
    Public Property TimeEstimateString As String
        Get
            ' Rounded to two places with thousands separators, for example 1234.5 displays as
            ' "1,234.50".
            Return Math.Round(TimeEstimate, 2).ToString("#,##0.00")
        End Get
        Set(value As String)
            ' Text equal to the current display is ignored, so rebinding the same string does not
            ' mark the row changed.
            If value = TimeEstimateString Then Return
            If value = "" Then
                TimeEstimate = 0.0
            Else
                TimeEstimate = Convert.ToDouble(value)
            End If
        End Set
    End Property
    Public Property TimeActual As Double
        Get
            Return Nz(AssignmentTable.fldStatusTimeActual, 0.0)
        End Get
        Set(value As Double)
            ' Also set by EndTimeString from the elapsed begin-to-end time and by Refresh from the
            ' time-card total.
            If Nz(value, 0.0) <> TimeActual Then
                AssignmentTable.fldStatusTimeActual = value
                Me.HasChanged = True
                ReminderNeedsUpdated = True
                If ChangeSeverity < SeverityLevel.Moderate Then ChangeSeverity = SeverityLevel.Moderate
                SetModified()
            End If
        End Set
    End Property
    Public Property TimeActualString As String
        Get
            Return Math.Round(TimeActual, 2).ToString("#,##0.00")
        End Get
        Set(value As String)
            If value = TimeActualString Then Return
            If value = "" Then
                TimeActual = 0.0
            Else
                TimeActual = Convert.ToDouble(value)
            End If
        End Set
    End Property
    Public ReadOnly Property OriginalTimeEstimate As Double
        Get
            Return Nz(AssignmentTable.OriginalTimeEstimate, 0.0)
        End Get
    End Property
    ''' <summary>
    ''' Can be negative, for example an estimate of 10 hours with 12.5 hours worked gives -2.5.
    ''' </summary>
    Public ReadOnly Property TimeRemaining As Double
        Get
            Return TimeEstimate - TimeActual
        End Get
    End Property
    Public Property CaseFlag As Boolean
        Get
            Return Nz(AssignmentTable.fldStatusCaseFlag, False)
        End Get
        Set(value As Boolean)
            If value <> CaseFlag Then
                AssignmentTable.fldStatusCaseFlag = value
                Me.HasChanged = True
                SetModified()
            End If
        End Set
    End Property
    Public Property SentToTimeCard As Boolean
        Get
            Return Nz(AssignmentTable.fldSentToTimeCard, False)
        End Get
        Set(value As Boolean)
            If value <> SentToTimeCard Then
                AssignmentTable.fldSentToTimeCard = value
                Me.HasChanged = True
                SetModified()
            End If
        End Set
    End Property
    Public Property CompletedDate As DateTime?
        Get
            Return AssignmentTable.fldStatusCompletedDate
        End Get
        Set(value As DateTime?)
            ' Setting a completion date also sets the Completed column to match, but unlike the
            ' Completed setter it does not raise CompletedChanged or touch CompletedBy.
            If value <> CompletedDate OrElse ((value Is Nothing) Xor (CompletedDate Is Nothing)) Then
                AssignmentTable.fldStatusCompletedDate = value
                AssignmentTable.fldStatusCompleted = value.HasValue
                ReminderNeedsUpdated = True
                Me.HasChanged = True
                ChangeSeverity = SeverityLevel.Major
                SetModified()
            End If
        End Set
    End Property
    Public Property CompletedDateString As String
        Get
            If CompletedDate.HasValue Then Return CompletedDate.Value.ToShortDateString Else Return ""
        End Get
        Set(value As String)
            CompletedDate = ConvertStringToDate(value)
        End Set
    End Property
    Public Property CreatedByID As Integer
        Get
            Return Nz(AssignmentTable.fldStatusCreatedByID, 0)
        End Get
        Set(value As Integer)
            If value <> CreatedByID Then
                AssignmentTable.fldStatusCreatedByID = value
                HasChanged = True
                SetModified()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Empty when there is no creation date; the creator's initials are added only for a positive
    ''' CreatedByID.
    ''' </summary>
    Public ReadOnly Property CreatedByString As String
        Get
            If CreatedDate Is Nothing Then Return ""
            If CreatedByID > 0 Then
                Return $"Created {CreatedDate.Value.ToShortDateString} by {GetStaffInitials(CreatedByID)}"
            Else
                Return $"Created {CreatedDate.Value.ToShortDateString}"
            End If
        End Get
    End Property
    Public Property CreatedDate As DateTime?
        Get
            Return AssignmentTable.fldCreatedDate
        End Get
        Set(value As DateTime?)
            ' Written without a change check, so even assigning the same value marks the row
            ' changed and modified.
            AssignmentTable.fldCreatedDate = value
            Me.HasChanged = True
            SetModified()
        End Set
    End Property
    Public Property CompletedBy As Integer
        Get
            Return Nz(AssignmentTable.fldStatusCompletedBy, 0)
        End Get
        Set(value As Integer)
            If value <> CompletedBy Then
                AssignmentTable.fldStatusCompletedBy = value
                HasChanged = True
                SetModified()
            End If
        End Set
    End Property
    Public Property BudgetDollars As Double
        Get
            Return Nz(AssignmentTable.fldStatusBudgetDollars, 0.0)
        End Get
        Set(value As Double)
            If value <> BudgetDollars Then
                AssignmentTable.fldStatusBudgetDollars = value
                HasChanged = True
                BudgetUpdated = True
                SetModified()
                If ChangeSeverity < SeverityLevel.Moderate Then ChangeSeverity = SeverityLevel.Moderate
            End If
        End Set
    End Property
    Public Property BudgetRate As Double
        Get
            Return Nz(AssignmentTable.BudgetRate, 0.0)
        End Get
        Set(value As Double)
            ' A new rate recomputes BudgetDollars from the current estimate, for example 12 hours
            ' at 95 gives 1140.
            If value <> BudgetRate Then
                AssignmentTable.BudgetRate = value
                HasChanged = True
                BudgetDollars = TimeEstimate * value
                SetModified()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Kept as a pass-through to TimeEstimate, so reads and writes follow all of TimeEstimate's
    ''' budget rules.
    ''' </summary>
    <Obsolete("Use TimeEstimate instead")>
    Public Property BudgetHours As Double
        Get
            Return TimeEstimate
        End Get
        Set(value As Double)
            TimeEstimate = value
        End Set
    End Property
    Public Property ActualDollars As Double
        Get
            Return Nz(AssignmentTable.fldStatusActualDollars, 0.0)
        End Get
        Set(value As Double)
            If value <> ActualDollars Then
                AssignmentTable.fldStatusActualDollars = value
                HasChanged = True
                Me.SetModified()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Average billed dollars per hour worked, for example 500 over 4 hours gives 125; with no
    ''' hours worked it returns 0 instead of dividing.
    ''' </summary>
    Public ReadOnly Property ActualRate As Double
        Get
            If TimeActual > 0 Then
                Return Math.Round(ActualDollars / TimeActual, 2)
            End If
            Return 0
        End Get
    End Property
    ''' <summary>
    ''' Same calculation as ActualRate but over the cost total that Refresh computes from time
    ''' cards.
    ''' </summary>
    Public ReadOnly Property CostRate As Double
        Get
            If TimeActual > 0 Then
                Return Math.Round(CostDollars / TimeActual, 2)
            End If
            Return 0
        End Get
    End Property
    Public Property CostDollars As Double
        Get
            Return Nz(AssignmentTable.CostDollars, 0.0)
        End Get
        Set(value As Double)
            If value <> CostDollars Then
                AssignmentTable.CostDollars = value
                HasChanged = True
                If ChangeSeverity < SeverityLevel.Moderate Then
                    ChangeSeverity = SeverityLevel.Moderate
                End If
                SetModified()
            End If
        End Set
    End Property
    Public Property Priority As Integer
        Get
            ' A null priority reads as 3.
            Return Nz(AssignmentTable.fldPriority, 3)
        End Get
        Set(value As Integer)
            If value <> Priority Then
                AssignmentTable.fldPriority = value
                HasChanged = True
                ReminderNeedsUpdated = True
                SetModified()
                If ChangeSeverity < SeverityLevel.Moderate Then ChangeSeverity = SeverityLevel.Moderate
            End If
        End Set
    End Property
    ''' <summary>
    ''' Each read runs a new lookup; nothing is cached, so repeated reads in a loop query the
    ''' database each time.
    ''' </summary>
    Public ReadOnly Property Description As String
        Get
            Return Nz(DLookup("fldProjectStatusDesc", "valtblProjectStatuses", "fldProjectStatusDescID = " & DescriptionID), "")
        End Get
    End Property
    Public ReadOnly Property LocationDesc As String
        Get
            Return Nz(DLookup("fldLocationDesc", "valTblLocation", "fldLocationID = " & LocationID), "")
        End Get
    End Property
    Public ReadOnly Property WorkCodeDesc As String
        Get
            Return GetWorkCodeDescription(WorkCodeID)
        End Get
    End Property

    Public ReadOnly Property StaffName As String
        Get
            Return GetStaffFullName(EmployeeID)
        End Get
    End Property
    Public Property DefaultWorkCodeID As Integer?
        Get
            ' When no work code is stored, the status description's default work code is returned,
            ' or 0 when none exists; the value is not written back.
            If Nz(AssignmentTable.WorkCodeID, 0) = 0 Then
                Return Nz(DLookup("fldDefaultStatusWorkCodeID", "valtblProjectStatuses", "fldProjectStatusDescID = " & DescriptionID), 0)
            Else
                Return AssignmentTable.WorkCodeID
            End If
        End Get
        Set(value As Integer?)
            WorkCodeID = Nz(value, 0)
        End Set
    End Property
    Public Property WorkCodeID As Integer?
        Get
            If Nz(AssignmentTable.WorkCodeID, 0) = 0 Then
                Return Nz(DLookup("fldDefaultStatusWorkCodeID", "valtblProjectStatuses", "fldProjectStatusDescID = " & DescriptionID), 0)
            Else
                Return AssignmentTable.WorkCodeID
            End If
        End Get
        Set(value As Integer?)
            ' The comparison uses the getter, so assigning the default that the getter already
            ' reports is not a change and nothing is written.
            If (value.HasValue Xor WorkCodeID.HasValue) OrElse value <> WorkCodeID Then
                AssignmentTable.WorkCodeID = value
                Me.HasChanged = True
                ' A new work code can carry a different billing rate, so BudgetRate and
                ' BudgetDollars are recalculated.
                SetBudgetRate()
                SetModified()
                If ChangeSeverity < SeverityLevel.Moderate Then ChangeSeverity = SeverityLevel.Moderate
            End If
        End Set
    End Property
#End Region
#Region "Shared Derived Properties"
    Public ReadOnly Property CreatedByInitials As String
        Get
            Return Nz(DLookup("fldInitials", "tblEmployees", "fldEmployeeID = " & CreatedByID), "")
        End Get
    End Property
    Public ReadOnly Property AllowViewOnPortal As Boolean
        Get
            ' Any failure during the lookup is treated as not viewable on the portal.
            Try
                Return CBool(Nz(DLookup("AllowViewOnPortal", "valTblProjectStatuses", "fldProjectStatusDescID = " & DescriptionID), False))
            Catch ex As Exception
                Return False
            End Try
        End Get
    End Property
#End Region
#Region "Read only"
    Public ReadOnly Property ProjectBudgetID As Integer
        Get
            Dim result As Integer = 0
            ' Counts matching budget rows for this employee, status description and project first,
            ' and only then fetches a status ID, leaving the result 0 when there is no match.
            If CInt(ScalarConnection.RunScalar(String.Format("SELECT COUNT(fldStatusID) FROM ProjectBudget B  WHERE ISNULL(EmployeeID, 0) = {0} AND ISNULL(AssignmentID, 0) = {1} AND ProjectID = {2}",
                                                        EmployeeID, DescriptionID, ProjectID), {})) > 0 Then
                result = CInt(ScalarConnection.RunScalar(String.Format("SELECT fldStatusID FROM tblProjectStatus S INNER JOIN tblProjectStatusRelation R ON R.fldProjectStatusID = S.fldStatusID WHERE ISNULL(EmployeeID, 0) = {0} AND ISNULL(AssignmentID, 0) = {1} AND ProjectID = {2}",
                                                        EmployeeID, DescriptionID, ProjectID), {}))
            End If
            Return result
        End Get
    End Property
    Private _HasTimeCards As Boolean?
    Public Property HasTimeCards As Boolean
        Get
            ' Counted once from time cards and cached; assigning a value replaces the cached
            ' answer without querying.
            If _HasTimeCards Is Nothing Then
                Dim strSQL As String = $"SELECT COUNT(fldTimeCardID) FROM tblTimeCard WHERE fldProjectStatusID = {StatusID}"
                _HasTimeCards = CBool(Nz(ScalarConnection.RunScalar(strSQL, {}), 0) > 0)
            End If
            Return CBool(_HasTimeCards)
        End Get
        Set(value As Boolean)
            _HasTimeCards = value
        End Set
    End Property
    Public ReadOnly Property TimeEstimateValue As Double?
        Get
            ' The raw estimate column, without the budget-hours fallback that TimeEstimate
            ' applies.
            Return AssignmentTable.fldStatusTimeEstimate
        End Get
    End Property
    Public ReadOnly Property CanAssign As Boolean
        Get
            ' A row that has never had the flag computed gets it now and is marked changed so the
            ' computed value is saved with the row.
            If AssignmentTable.CanAssign Is Nothing Then
                ValidateCanAssign()
                HasChanged = True
            End If
            Return CType(AssignmentTable.CanAssign, Boolean)
        End Get
    End Property
#End Region
#Region "Calculated"
    ''' <summary>
    ''' When True, ValidateBeginEndDates accepts every date without checking the project or raising
    ''' InvalidDate.
    ''' </summary>
    Private _DatesValidated As Boolean = False
    Public Property DatesValidated As Boolean
        Get
            Return _DatesValidated
        End Get
        Set(value As Boolean)
            _DatesValidated = value
        End Set
    End Property
    Private _RollingOver As Boolean = False
    Public Property RollingOver As Boolean
        Get
            Return _RollingOver
        End Get
        Set(value As Boolean)
            _RollingOver = value
        End Set
    End Property
    Private _AssignmentCheckListManager As CheckListManager 'CheckLists
    Public Property AssignmentCheckListManager As CheckListManager
        Get
            If _AssignmentCheckListManager Is Nothing Then
                ' Created on first use for this assignment's StatusID, so reading it before the
                ' row has a key ties it to StatusID 0.
                _AssignmentCheckListManager = New CheckListManager(StatusID, TaskTypes.Assignments)
            End If
            Return _AssignmentCheckListManager
        End Get
        Set(value As CheckListManager)
            _AssignmentCheckListManager = New CheckListManager(StatusID, TaskTypes.Assignments)
        End Set
    End Property
    Public Property ModifiedDate As DateTime?
        Get
            ' Written by SetModified together with ModifiedByID; these setters themselves do not
            ' set HasChanged.
            Return _AssignmentTable.ModifiedDate
        End Get
        Set(value As DateTime?)
            _AssignmentTable.ModifiedDate = value
        End Set
    End Property
    Public Property ModifiedByID As Integer
        Get
            Return Nz(_AssignmentTable.ModifiedByID, 0)
        End Get
        Set(value As Integer)
            _AssignmentTable.ModifiedByID = value
        End Set
    End Property
    Public ReadOnly Property ModifiedByString As String
        Get
            ' Assumes ModifiedDate has a value whenever ModifiedByID is positive, which holds when
            ' both come from SetModified.
            If ModifiedByID > 0 Then
                Return $"Modified {ModifiedDate.Value.ToShortDateString} by {GetStaffInitials(ModifiedByID)}"
            Else
                Return ""
            End If
        End Get
    End Property
    Public ReadOnly Property CompletedByString As String
        Get
            ' Assumes CompletedDate has a value when Completed is true, which the Completed and
            ' CompletedDate setters maintain.
            If Completed Then
                If CompletedBy > 0 Then
                    Return $"Completed {CompletedDate.Value.ToShortDateString} by {GetStaffInitials(CompletedBy)}"
                Else
                    Return $"Completed {CompletedDate.Value.ToShortDateString}"
                End If
            Else
                Return ""
            End If
        End Get
    End Property
    Public ReadOnly Property ModifiedCompletedString As String
        Get
            Dim str As String = ModifiedByString
            If Completed Then str = str & " " & CompletedByString
            Return str
        End Get
    End Property
    ''' <summary>
    ''' Picks the most recent event for assignable rows: completion if completed, else modification
    ''' if any, else creation, each prefixed with the status description.
    ''' </summary>
    Public ReadOnly Property LastProcessByString As String
        Get
            If CanAssign Then
                If Completed Then
                    Return $"{Description} {CompletedByString}"
                Else
                    If ModifiedDate IsNot Nothing Then
                        Return $"{Description} {ModifiedByString}"
                    Else
                        Return $"{Description} {CreatedByString}"
                    End If
                End If
            Else
                Return ""
            End If
        End Get
    End Property
    Private _IconImage As Image
    Public Property IconImage As Image
        Get
            ' Built once from the linked documents: one document shows its own image, several show
            ' the folder icon, and none gives a blank 20 by 20 bitmap.
            If _IconImage Is Nothing Then
                Using t As DocEventRelationshipManager = New DocEventRelationshipManager(StatusID, TaskTypes.Assignments)
                    ' HasDocs is only filled here, so it stays False until IconImage has been read
                    ' at least once.
                    HasDocs = t.Count > 0
                    If t.Count > 0 Then
                        Select Case t.Count
                            Case 1
                                _IconImage = t.First.DocumentImage
                            Case Else
                                _IconImage = My.Resources.Icon_Folder
                        End Select
                    Else
                        Dim bmp As Bitmap = New Bitmap(20, 20)
                        Using g As Graphics = Graphics.FromImage(bmp)
                            g.FillRectangle(Brushes.Transparent, 0, 0, 20, 20)
                        End Using
                        _IconImage = bmp
                    End If
                End Using
            End If
            Return _IconImage
        End Get
        Set(value As Image)
            ' The previous image is disposed when a different one is assigned, so callers hand
            ' ownership of the new image to this object.
            If _IconImage Is value Then Return
            If _IconImage IsNot Nothing Then _IconImage.Dispose()
            _IconImage = value
        End Set
    End Property
    Public ReadOnly Property IconImageAsBitmap As System.Windows.Media.Imaging.BitmapImage
        Get
            ' DirectCast requires the icon to be a Bitmap; any other Image type throws an
            ' InvalidCastException.
            Return GetBitmapImageFromBitmap(DirectCast(IconImage, Bitmap))
        End Get
    End Property
    Private _HasDocs As Boolean = False
    Public Property HasDocs As Boolean
        Get
            Return _HasDocs
        End Get
        Set(value As Boolean)
            _HasDocs = value
        End Set
    End Property
#End Region
    ''' <summary>
    ''' Passed to InvalidDate handlers; allow starts False and a handler sets it True to accept the
    ''' date.
    ''' </summary>
    Public Class InvalidDateEventArgs
        Public Sub New()
        End Sub

        Public Property allow As Boolean
    End Class
    ''' <summary>
    ''' Identifies which date comparison failed: begin after due, begin or due after the project due
    ''' date, or begin or due after the promised date.
    ''' </summary>
    Public Enum InvalidDateType
        BeginGTDue
        BeginGTPromised
        BeginGTProjDue
        DueGTPromised
        DueGTProjDue
    End Enum
    ''' <summary>
    ''' Tells ActivityListChanged which value was edited, so it recomputes the other one.
    ''' </summary>
    Public Enum ReminderChanged
        AssignedDate
        DueDate
        ReminderDays
    End Enum
    Public Sub ActivityListChanged(ByVal val As ReminderChanged)
        ' Does nothing unless both dates are set. Uses non-short-circuit Or, which is harmless
        ' here since both tests only read properties.
        If EndDate Is Nothing Or BeginDate Is Nothing Then Return
        Select Case val
            Case ReminderChanged.AssignedDate
                ' Assigned and due date edits both store the whole-day gap, for example begin on
                ' day D and due on day D+3 stores 3.
                AssignmentTable.fldStatusReminderValue = EndDate.Value.Subtract(BeginDate.Value).Days
            Case ReminderChanged.DueDate
                AssignmentTable.fldStatusReminderValue = EndDate.Value.Subtract(BeginDate.Value).Days
            Case ReminderChanged.ReminderDays
                ' Written directly to the row, bypassing the BeginDate setter, so no validation or
                ' further cascade runs.
                AssignmentTable.fldStatusBeginDate = EndDate.Value.AddDays(ReminderValue * -1)
        End Select
    End Sub
    ''' <summary>
    ''' Recomputes billed dollars, hours worked and cost from this assignment's time cards, each
    ''' summed in SQL and rounded to two places; going through the setters marks the row changed
    ''' only when a total actually differs.
    ''' </summary>
    Public Sub Refresh()
        Dim strSQL As String = $"SELECT SUM(fldTimeCardBillableTime * fldTimeCardBillableRate + ISNULL(fldTimeCardMarkupDollars, 0)) FROM tblTimeCard WHERE fldProjectStatusID = {StatusID}"
        ActualDollars = Math.Round(Nz(ScalarConnection.RunScalar(strSQL, {}), 0.0), 2)
        strSQL = $"SELECT SUM(fldTimeCardTotalTime) FROM tblTimeCard WHERE fldProjectStatusID = {StatusID}"
        TimeActual = Math.Round(Nz(ScalarConnection.RunScalar(strSQL, {}), 0.0), 2)
        ' Cost uses each card's staff rate, falling back to the employee burden when that rate is
        ' zero or null; cards without a billing-rate row for their employee and work code are
        ' excluded by the inner join.
        strSQL = $"SELECT SUM(fldTimeCardTotalTime * ISNULL(NULLIF(fldStaffRate, 0), isnull(fldEmployeeBurden, 0))) FROM tblTimeCard T INNER JOIN tblEmployeeBillingRates R ON T.fldTimeCardEmployeeID = R.fldBillingRateEmployeeID AND T.fldTimeCardWorkCodeID = R.fldBillingRateWorkCodeID left JOIN tblEmployees E ON T.fldTimeCardEmployeeID = E.fldEmployeeID WHERE fldProjectStatusID = {StatusID}"
        CostDollars = Math.Round(Nz(ScalarConnection.RunScalar(strSQL, {}), 0.0), 2)

    End Sub
#Region "Private Methods"
    ''' <summary>
    ''' Rows without a key are not stamped, so new records carry no modified-by information until
    ''' saved.
    ''' </summary>
    Public Sub SetModified()
        If StatusID > 0 Then
            ModifiedByID = OTMy.MyNamespace.EmployeeID
            ModifiedDate = DateTime.Now
        End If
    End Sub
    Private Sub ValidateCanAssign()
        ' The old value is kept so the project defaults below apply only on the change from not
        ' assignable to assignable.
        Dim oldCalc As Boolean = CBool(Nz(AssignmentTable.CanAssign, False))
        ' Assignable means an employee, a status description and a begin date are all present;
        ' clearing any of them through a path that allows it makes the row unassignable.
        AssignmentTable.CanAssign = EmployeeID.GetValueOrDefault <> 0 AndAlso DescriptionID.GetValueOrDefault <> 0 AndAlso BeginDate.HasValue
        If CanAssign AndAlso Not oldCalc Then
            ' On becoming assignable, a reminder or popup that is off is switched on according to
            ' the project's own settings; the first project returned by ProjectManager is used.
            Using tm As ProjectManager = New ProjectManager(ProjectID, Project.IDType.ProjectID)
                If ReminderOn = False Then
                    ReminderOn = tm.Item(0).NotUnprocessedTaskListOn
                End If
                If Popup = False Then
                    Popup = tm.Item(0).NotUnprocessedOn
                End If
            End Using
        End If
    End Sub
    Private Function ValidateBeginEndDates(dtBegin As Date?, dtEnd As Date?, editingBegin As Boolean) As Boolean
        ' Unsaved rows and rows with DatesValidated set skip validation entirely, as do projects
        ' whose description cannot be found.
        If StatusID = 0 Then Return True
        If DatesValidated Then Return True
        Dim prjD As ProjectDescriptionManager = New ProjectDescriptionManager(GetProjectDescriptionID(ProjectID))
        If prjD.Count = 0 Then Return True
        Dim e As InvalidDateEventArgs = New InvalidDateEventArgs
        ' Only checked when both dates exist; with either missing the edit is accepted.
        If dtBegin IsNot Nothing And dtEnd IsNot Nothing Then
            ' A begin date after the due date raises BeginGTDue and is refused regardless of what
            ' the handler sets in e.allow.
            If dtBegin.Value > dtEnd.Value Then
                RaiseEvent InvalidDate(InvalidDateType.BeginGTDue, e)
                Return False
            Else
                ' Project due and promised dates are checked only when the project description
                ' asks for a prompt; otherwise the dates pass.
                If prjD.Item(0).PromptIfAssignedAfterDueDate Then
                    ' Edits to the begin date check the begin date, edits to the due date check
                    ' the due date; the due date is checked before the promised date, and the
                    ' promised date only when the project has one.
                    If editingBegin Then
                        If dtBegin.Value > GetProjectDueDate(ProjectID) Then
                            RaiseEvent InvalidDate(InvalidDateType.BeginGTProjDue, e)
                        ElseIf ProjectPromisedDateHasValue(ProjectID) AndAlso dtBegin.Value > GetProjectPromisedDate(ProjectID) Then
                            RaiseEvent InvalidDate(InvalidDateType.BeginGTPromised, e)
                        Else
                            e.allow = True
                        End If
                    Else
                        If dtEnd.Value > GetProjectDueDate(ProjectID) Then
                            RaiseEvent InvalidDate(InvalidDateType.DueGTProjDue, e)
                        ElseIf ProjectPromisedDateHasValue(ProjectID) AndAlso dtEnd.Value > GetProjectPromisedDate(ProjectID) Then
                            RaiseEvent InvalidDate(InvalidDateType.DueGTPromised, e)
                        Else
                            e.allow = True
                        End If
                    End If
                Else
                    e.allow = True
                End If
                ' With a conflict, the handler's answer decides; with no handler, or one that
                ' leaves allow False, the edit is refused.
                Return e.allow
            End If
        End If
        Return True
    End Function
    Private Sub SetBudgetRate()
        If EmployeeID IsNot Nothing AndAlso WorkCodeID IsNot Nothing Then
            ' Rate depends on work code, employee, the project's contact and the project; the
            ' BudgetRate setter then recalculates BudgetDollars when the rate differs.
            BudgetRate = FindBillingRate(CInt(WorkCodeID), CInt(EmployeeID), ContactID, ProjectID)
        End If
    End Sub
#End Region
#Region "CheckList Functions"
    Public Sub CreateCheckLists()
        ' Checklist templates are chosen by this assignment's status description and its project's
        ' description; DescriptionID must have a value for the CInt conversion.
        Dim rec = New CheckListAssignmentGroupManager(CInt(DescriptionID), Utility.GetProjectDescriptionID(ProjectID))
        Dim _chkListMgr As CheckListManager = New CheckListManager
        Dim chk As CheckList
        For Each _chlg As CheckListAssignmentGroup In rec
            chk = _chkListMgr.AddNew
            chk.Description = _chlg.CheckListItemDescription
            ' Each new checklist is tied to this assignment through StatusID, so it should run
            ' after the row has a key.
            chk.AssignmentID = StatusID
            chk.TaskTypeID = 5
        Next
        ' All new checklists are saved in one call after the loop.
        _chkListMgr.Save()
    End Sub
    Public Function CreateCheckListsAsync() As Task
        ' Runs CreateCheckLists as a task; errors surface only through the returned task, so
        ' callers should await or observe it.
        Return Task.Factory.StartNew(AddressOf CreateCheckLists)
    End Function
#End Region
    Protected Overrides Sub Dispose(disposing As Boolean)
        ' The icon is disposed only on an explicit Dispose, while the row reference is released in
        ' both cases; disposedValue keeps a second call from doing anything.
        If Not Me.disposedValue Then
            If disposing Then
                If _IconImage IsNot Nothing Then
                    _IconImage.Dispose()
                    _IconImage = Nothing
                End If
            End If
            AssignmentTable = Nothing
        End If
        Me.disposedValue = True
    End Sub
End Class
