Public Class ToDo
    Inherits Auditable
    Implements ICalendarEvent

    Public Delegate Sub ToDoEventHandler(ByVal TodoID As Integer)

    Public Event ToDoCompleted As ToDoEventHandler
    Public Event ToDoUnCompleted As ToDoEventHandler


    Private Shared _ico As Drawing.Image = My.Resources.Resources.ico_todo
    Private Shared _doc As Drawing.Image = My.Resources.Resources.Icon_Folder
    Private _recid As Integer
    Private _IsNew As Boolean

#Region "ICalendarEvent Properties"

    Private _HasChanged As Boolean = False
    ''' <summary>
    ''' Raised by the setters that affect how the event is drawn (subject, begin/end times, budget
    ''' and actual hours, type, ShowOnCalendar, IsAllDay). Most other setters change the row without
    ''' raising it.
    ''' </summary>
    Public Event DataChanged(obj As ICalendarEvent) Implements ICalendarEvent.DataChanged
    Public Property IsNew As Boolean Implements ICalendarEvent.IsNew
        Get
            Return _IsNew
        End Get
        Set(value As Boolean)
            _IsNew = value
        End Set
    End Property

    ''' <summary>
    ''' Which is used throughout the reservation application where the DataSource is the database table
    ''' </summary>
    Public Overrides ReadOnly Property Identity() As Integer
        Get
            If _identity = 0 Then
                _identity = ToDoID
            End If
            Return _identity
        End Get
    End Property
    Public Overrides Property DataSource As Object
        Get
            Return ToDoTable
        End Get
        Set(value As Object)
            ' DirectCast means any object that is not a tblToDo throws InvalidCastException here,
            ' while Nothing is accepted and clears the row reference.
            ToDoTable = DirectCast(value, tblToDo)
        End Set
    End Property

    Private _ToDoTable As tblToDo
    Public Property ToDoTable As tblToDo
        Get
            Return _ToDoTable
        End Get
        Set(value As tblToDo)
            _ToDoTable = value
        End Set
    End Property

    Public Property ToDoID As Integer
        Get
            If ToDoTable IsNot Nothing Then
                Return Utility.nz(ToDoTable.fldToDoID, 0)
            End If
            Return 0
        End Get
        Set(value As Integer)

        End Set
    End Property

    Public Property ContactID As Integer
        Get
            Return Utility.nz(ToDoTable.fldToDoContactID, 0)
        End Get
        Set(value As Integer)
            ' The pattern used by most setters: compare the current value with the new one and set
            ' HasChanged only on a difference. Writing the same value never clears HasChanged. The
            ' column is written either way.
            If Me.ContactID <> value Then
                HasChanged = True
            End If
            ToDoTable.fldToDoContactID = value
            ' ChangeSeverity is set to Major on every assignment, even when the value did not
            ' change, unlike Results and BudgetHours, which only raise it to at least Moderate.
            ChangeSeverity = SeverityLevel.Major
        End Set
    End Property

    Public Property Notes As String
        Get
            Return Utility.nz(ToDoTable.fldToDoNotes, "")
        End Get
        Set(value As String)
            If Notes <> value Then
                HasChanged = True
            End If
            ToDoTable.fldToDoNotes = value
            ChangeSeverity = SeverityLevel.Major
        End Set
    End Property

    Public Property EditString() As String Implements ICalendarEvent.EditString
        Get
            Return Utility.nz(ToDoTable.fldToDoSubject, "")
        End Get
        Set(value As String)
            ' The subject is capped at 100 characters before comparison and storage. For example,
            ' a 150-character string is cut to its first 100 characters, and HasChanged compares
            ' against the cut value.
            If value.Length > 100 Then
                value = value.Substring(0, 100)
            End If
            If Me.EditString <> value Then
                HasChanged = True
            End If
            ToDoTable.fldToDoSubject = value
            ' DataChanged is raised on every assignment here, even when the subject is unchanged.
            RaiseEvent DataChanged(Me)
            ChangeSeverity = SeverityLevel.Major
        End Set
    End Property

    Public ReadOnly Property Display() As String
        Get
            Dim s As String = ""
            ' The text is built as optional "<initials> ", then "<company> - <type description> -
            ' <subject>" when a type is set, or "<company> - <subject>" otherwise.
            ' ShowInitialsOnDisplay defaults to False, so the initials are omitted unless a caller
            ' turns the prefix on.
            If ShowInitialsOnDisplay = True Then
                s = $"{DataStoreRepository.GetEmployeeInitials(EmployeeID)} "
            End If
            ' The TypeID getter always returns a value (0 when the column is empty), so in
            ' practice this branch is chosen by TypeID > 0. For example, a type of 0 drops the
            ' middle description segment.
            If TypeID.HasValue AndAlso TypeID > 0 Then
                s &= $"{Utility.GetCompanyName(ContactID)} - {DataStoreRepository.GetScheduleTypeDescription(TypeID)} - {EditString}"
            Else
                s &= $"{Utility.GetCompanyName(ContactID)} - {EditString}"
            End If
            Return s
        End Get
    End Property

    Public Property ToDoDate As Date Implements ICalendarEvent.BeginDate
        Get
            Return Utility.nz(ToDoTable.fldToDoDate, Utility.NullDate)
        End Get
        Set(value As Date)
            If Me.ToDoDate <> value.Date Then
                HasChanged = True
            End If
            ToDoTable.fldToDoDate = value.Date
            ChangeSeverity = SeverityLevel.Major
        End Set
    End Property
    Public Property ToDoTime As Date
        Get
            Return Utility.nz(ToDoTable.fldToDoTime, Utility.NullDate)
        End Get
        Set(value As Date)
            ' The time is rebased onto 30 Dec 1899 and keeps only hours and minutes. For example,
            ' 5 Jan 14:37:52 is stored as 30 Dec 1899 14:37, so seconds are dropped and two inputs
            ' that differ only in seconds compare equal.
            Dim t As New Date(1899, 12, 30)
            t = t.AddHours(value.Hour).AddMinutes(value.Minute)
            If Me.ToDoTime <> t Then
                HasChanged = True
            End If
            ToDoTable.fldToDoTime = t
            ChangeSeverity = SeverityLevel.Major
        End Set
    End Property
    Public Property BeginTime As Date Implements ICalendarEvent.BeginTime
        Get
            ' BeginTime is built on each read from the separate date and time columns via
            ' Utility.StealTime, so it always reflects whatever those two columns currently hold.
            Return Utility.StealTime(ToDoDate, ToDoTime)
        End Get
        Set(value As Date)
            ToDoDate = value
            ToDoTime = value
            RaiseEvent DataChanged(Me)
        End Set
    End Property
    Public Property EndTime As Date Implements ICalendarEvent.EndTime
        Get
            ' The end time is never stored; it is BeginTime plus BudgetHours. For example, a 09:00
            ' start with BudgetHours 2.5 yields 11:30.
            Return BeginTime.AddHours(BudgetHours)
        End Get
        Set(value As Date)
            ' Setting the end rewrites BudgetHours as the difference from BeginTime. For example,
            ' with a 09:00 start, an end of 11:30 stores 2.5; an end before the start stores a
            ' negative number. When BudgetHours actually changes, its own setter raises
            ' DataChanged too, so listeners can see two notifications.
            BudgetHours = value.Subtract(BeginTime).TotalHours
            RaiseEvent DataChanged(Me)
        End Set
    End Property
    Public Property EmployeeID As Integer Implements ICalendarEvent.EmployeeID
        Get
            Return Utility.nz(ToDoTable.fldToDoEmployeeID, 0)
        End Get
        Set(value As Integer)
            If Me.EmployeeID <> value Then HasChanged = True
            ToDoTable.fldToDoEmployeeID = value
            ChangeSeverity = SeverityLevel.Major
        End Set
    End Property

    Public ReadOnly Property EmployeeString As String

        Get
            Return Utility.GetStaffFullName(EmployeeID)
        End Get
    End Property

    Public Property Priority As Integer
        Get
            Return Utility.nz(ToDoTable.fldToDoPriority, 0)
        End Get
        Set(value As Integer)
            If Priority <> value Then
                HasChanged = True
            End If
            ' Priority and most of the setters after it change HasChanged only and leave
            ' ChangeSeverity and DataChanged untouched.
            ToDoTable.fldToDoPriority = value
        End Set
    End Property

    Public ReadOnly Property Completed As Boolean
        Get
            ' Completed is read-only here; nothing in this class writes fldToDoCompleted.
            Return Utility.nz(ToDoTable.fldToDoCompleted, False)
        End Get
    End Property


    Public Property ToDoFor As String
        Get
            Return Utility.nz(ToDoTable.fldToDoFor, "")
        End Get
        Set(value As String)
            If Me.ToDoFor <> value Then
                HasChanged = True
            End If
            ToDoTable.fldToDoFor = value
        End Set
    End Property
    Public Property CompletedDate As Date
        Get
            Return Utility.nz(ToDoTable.fldToDoDateCompleted, Utility.NullDate)
        End Get
        Set(value As Date)
            If CompletedDate <> value Then
                HasChanged = True
            End If
            ToDoTable.fldToDoDateCompleted = value
        End Set
    End Property

    Public Property ReminderOn As Boolean Implements ICalendarEvent.ReminderOn
        Get
            Return Utility.nz(ToDoTable.fldToDoReminderOn, False)
        End Get
        Set(value As Boolean)
            If Me.ReminderOn <> value Then
                HasChanged = True
            End If
            ToDoTable.fldToDoReminderOn = value
        End Set
    End Property

    Public Property ReminderUnit As Integer Implements ICalendarEvent.ReminderUnit
        Get
            Return Utility.nz(ToDoTable.fldToDoReminderUnit, 0)
        End Get
        Set(value As Integer)
            If Me.ReminderUnit <> value Then
                HasChanged = True
            End If
            ToDoTable.fldToDoReminderUnit = value
        End Set
    End Property
    Public ReadOnly Property ReminderUnitString As String
        Get
            ' Only 1 and 2 map to "Minutes" and "Hours"; 3 and every other value, including 0,
            ' read as "Days".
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
    Public Property ReminderValue As Integer Implements ICalendarEvent.ReminderValue
        Get
            Return Utility.nz(ToDoTable.fldToDoReminderValue, 0)
        End Get
        Set(value As Integer)
            If Me.ReminderValue <> value Then
                HasChanged = True
            End If
            ToDoTable.fldToDoReminderValue = value
        End Set
    End Property
    Public Property Results As String
        Get
            Return Utility.nz(ToDoTable.fldToDoResults, "")
        End Get
        Set(value As String)
            If Results <> value Then
                HasChanged = True
            End If
            ToDoTable.fldToDoResults = value
            ' Results only raises ChangeSeverity to Moderate when it is currently lower, so an
            ' earlier Major from another setter is kept.
            If ChangeSeverity < SeverityLevel.Moderate Then ChangeSeverity = SeverityLevel.Moderate
        End Set
    End Property

    Public Property ProjectID As Integer?
        Get
            Return Utility.nz(ToDoTable.fldToDoProjectID, 0)
        End Get
        Set(value As Integer?)
            ' With a value, the new id is compared and stored as is. With Nothing, the change test
            ' treats the current project as empty only when it reads 0, and Nothing itself is
            ' written to the column.
            If value.HasValue Then
                If Me.ProjectID <> value Then
                    HasChanged = True
                End If
                ToDoTable.fldToDoProjectID = value
            Else
                If Me.ProjectID <> 0 Then
                    HasChanged = True
                End If
                ToDoTable.fldToDoProjectID = value
            End If
        End Set
    End Property

    Public ReadOnly Property ProjectString As String
        Get
            ' The description is looked up on every read using the current ProjectID.
            Return DataStoreRepository.GetProjectDescription(Me.ProjectID)
        End Get
    End Property

    Public Property ToDoNew As Boolean
        Get
            Return Utility.nz(ToDoTable.fldToDoNew, False)
        End Get
        Set(value As Boolean)
            If Me.ToDoNew <> value Then
                HasChanged = True
            End If
            ToDoTable.fldToDoNew = value
        End Set
    End Property

    Public Property ReminderDateTime As Date
        Get
            Return Utility.nz(ToDoTable.fldToDoReminderDateTime, Utility.NullDate)
        End Get
        Set(value As Date)
            If ReminderDateTime <> value Then
                HasChanged = True
            End If
            ToDoTable.fldToDoReminderDateTime = value
        End Set
    End Property

    Public Property CreatedByID As Integer
        Get
            Return Utility.nz(ToDoTable.fldToDoCreatedByID, 0)
        End Get
        Set(value As Integer)
            If Me.CreatedByID <> value Then
                HasChanged = True
            End If
            ToDoTable.fldToDoCreatedByID = value
        End Set
    End Property

    Public Property Popup As Boolean
        Get
            Return Utility.nz(ToDoTable.fldToDoPopup, False)
        End Get
        Set(value As Boolean)
            If Me.Popup <> value Then
                HasChanged = True
            End If
            ToDoTable.fldToDoPopup = value
        End Set
    End Property


    Public Property Recurring As Boolean
        Get
            Return Utility.nz(ToDoTable.fldToDoRecuring, False)
        End Get
        Set(value As Boolean)
            If Me.Recurring <> value Then
                HasChanged = True
            End If
            ToDoTable.fldToDoRecuring = value
        End Set
    End Property

    Public Property Maker As Integer
        Get
            Return Utility.nz(ToDoTable.fldToDoMaker, 0)
        End Get
        Set(value As Integer)
            If Me.Maker <> value Then
                HasChanged = True
            End If
            ToDoTable.fldToDoMaker = value
        End Set
    End Property

    Public Property HistoryID As Integer
        Get
            Return Utility.nz(ToDoTable.fldHistoryID, 0)
        End Get
        Set(value As Integer)
            If Me.HistoryID <> value Then
                HasChanged = True
            End If
            ToDoTable.fldHistoryID = value
        End Set
    End Property

    Public Property SentToTimeCard As Boolean
        Get
            Return Utility.nz(ToDoTable.fldSentToTimeCard, False)
        End Get
        Set(value As Boolean)
            If Me.SentToTimeCard <> value Then
                HasChanged = True
            End If
            ToDoTable.fldSentToTimeCard = value
        End Set
    End Property

    Public Property CreatedDate As Date
        Get
            Return Utility.nz(ToDoTable.fldCreatedDate, Utility.NullDate)
        End Get
        Set(value As Date)
            If CreatedDate <> value Then
                HasChanged = True
            End If
            ToDoTable.fldCreatedDate = value
        End Set
    End Property

    Public Property IsArchived As Boolean
        Get
            Return Utility.nz(ToDoTable.IsArchived, False)
        End Get
        Set(value As Boolean)
            If IsArchived <> value Then
                HasChanged = True
            End If
            ToDoTable.IsArchived = value
        End Set
    End Property

    Public Property IsDeleted As Boolean
        Get
            Return Utility.nz(ToDoTable.IsDeleted, False)
        End Get
        Set(value As Boolean)
            If IsDeleted <> value Then
                HasChanged = True
            End If
            ToDoTable.IsDeleted = value
        End Set
    End Property

    Public Property IsDirty As Boolean
        Get
            Return Utility.nz(ToDoTable.IsDirty, False)
        End Get
        Set(value As Boolean)
            If IsDirty <> value Then
                HasChanged = True
            End If
            ToDoTable.IsDirty = value
        End Set
    End Property

    Public Property IsPrivate As Boolean
        Get
            Return Utility.nz(ToDoTable.IsPrivate, False)
        End Get
        Set(value As Boolean)
            If IsPrivate <> value Then
                HasChanged = True
            End If
            ToDoTable.IsPrivate = value
        End Set
    End Property

    Public Property UniqueID As Integer
        Get
            Return Utility.nz(ToDoTable.UniqueID, 0)
        End Get
        Set(value As Integer)
            If UniqueID <> value Then
                HasChanged = True
            End If
            ToDoTable.UniqueID = value
        End Set
    End Property

    Public Property BudgetHours As Double
        Get
            Return Utility.nz(ToDoTable.fldBudgetHours, 0.0)
        End Get
        Set(value As Double)
            ' Unlike most setters, this one writes the column, raises DataChanged and bumps
            ' ChangeSeverity only when the value differs, so assigning the same hours is a no-op.
            ' EndTime depends on this value.
            If BudgetHours <> value Then
                HasChanged = True
                ToDoTable.fldBudgetHours = value
                RaiseEvent DataChanged(Me)
                If ChangeSeverity < SeverityLevel.Moderate Then ChangeSeverity = SeverityLevel.Moderate
            End If
        End Set
    End Property

    Public Property ActualHours As Double
        Get
            Return Utility.nz(ToDoTable.fldActualHours, 0.0)
        End Get
        Set(value As Double)
            ' ActualHours follows the same write-only-on-difference rule and raises DataChanged,
            ' but does not touch ChangeSeverity.
            If ActualHours <> value Then
                HasChanged = True
                ToDoTable.fldActualHours = value
                RaiseEvent DataChanged(Me)
            End If
        End Set
    End Property

    Public Property CreatedTime As Date
        Get
            Return Utility.nz(ToDoTable.fldCreatedTime, Utility.NullDate)
        End Get
        Set(value As Date)
            If CreatedTime <> value Then
                HasChanged = True
            End If
            ToDoTable.fldCreatedTime = value
        End Set
    End Property
    Public Property CompletedTime As Date
        Get
            Return Utility.nz(ToDoTable.fldCompletedTime, Utility.NullDate)
        End Get
        Set(value As Date)
            If CompletedTime <> value Then
                HasChanged = True
            End If
            ToDoTable.fldCompletedTime = value
        End Set
    End Property
    Public Property StartTime As Date
        Get
            Return Utility.nz(ToDoTable.fldStartTime, Utility.NullDate)
        End Get
        Set(value As Date)
            If StartTime <> value Then
                HasChanged = True
            End If
            ToDoTable.fldStartTime = value
        End Set
    End Property

    Public Property StopTime As Date
        Get
            Return Utility.nz(ToDoTable.fldStopTime, Utility.NullDate)
        End Get
        Set(value As Date)
            If StopTime <> value Then
                HasChanged = True
            End If
            ToDoTable.fldStopTime = value
        End Set
    End Property


    Public Property CreatedStaffID As Integer
        Get
            Return Utility.nz(ToDoTable.fldToDoCreatedStaffID, 0)
        End Get
        Set(value As Integer)
            If Me.CreatedStaffID <> value Then
                HasChanged = True
            End If
            ToDoTable.fldToDoCreatedStaffID = value
        End Set
    End Property
    Public Property EditedStaffID As Integer
        Get
            Return Utility.nz(ToDoTable.fldToDoEditedStaffID, 0)
        End Get
        Set(value As Integer)
            If Me.EditedStaffID <> value Then
                HasChanged = True
            End If
            ToDoTable.fldToDoEditedStaffID = value
        End Set
    End Property
    Public Property CompletedStaffID As Integer
        Get
            Return Utility.nz(ToDoTable.fldToDoCompletedStaffID, 0)
        End Get
        Set(value As Integer)
            If Me.CompletedStaffID <> value Then
                HasChanged = True
            End If
            ToDoTable.fldToDoCompletedStaffID = value
        End Set
    End Property
    Public Property EditedDateTime As Date
        Get
            Return Utility.nz(ToDoTable.fldToDoEditedDateTime, Utility.NullDate)
        End Get
        Set(value As Date)
            ' This stamp is written only when HasChanged is already true, so it must be set after
            ' the data setters have run; stamping an unchanged record silently leaves the old
            ' value in place.
            If HasChanged Then
                ToDoTable.fldToDoEditedDateTime = value
            End If
        End Set
    End Property

    Public Property ModifiedDate As Date
        Get
            Return Utility.nz(ToDoTable.fldModifiedDate, Utility.NullDate)
        End Get
        Set(value As Date)
            ' Same rule as EditedDateTime: ignored unless HasChanged is true, which is why
            ' ShowOnCalendar and IsAllDay set HasChanged before calling this.
            If HasChanged Then
                ToDoTable.fldModifiedDate = value
            End If
        End Set
    End Property
    Public Property ModifiedBy As Integer
        Get
            Return Utility.nz(ToDoTable.fldModifiedBy, 0)
        End Get
        Set(value As Integer)
            If HasChanged Then
                ToDoTable.fldModifiedBy = value
            End If
        End Set
    End Property

    Public Property CreatedBy As Integer
        Get
            Return Utility.nz(ToDoTable.fldCreatedBy, 0)
        End Get
        Set(value As Integer)
            ' CreatedBy marks the record changed on every assignment, because of the unconditional
            ' HasChanged = True after the write, regardless of this comparison.
            If Me.CreatedBy <> value Then
                HasChanged = True
            End If
            ToDoTable.fldCreatedBy = value
            HasChanged = True
        End Set
    End Property
    Public Property PhoneNumber As String
        Get
            Return Utility.nz(ToDoTable.fldPhoneNumber, "")
        End Get
        Set(value As String)
            ' Old and new numbers are compared after Utility.StripNumber, so inputs that differ
            ' only in what that call removes do not mark a change. The stored value is always the
            ' stripped number reformatted by Utility.FormatPhoneNumber.
            If Utility.StripNumber(PhoneNumber) <> Utility.StripNumber(value) Then HasChanged = True
            ToDoTable.fldPhoneNumber = Utility.FormatPhoneNumber(Utility.StripNumber(value))
        End Set
    End Property
    Public Property Audit As String
        Get
            Return Utility.nz(ToDoTable.fldAudit, "")
        End Get
        Set(value As String)
            If Audit <> value Then
                HasChanged = True
            End If
            ToDoTable.fldAudit = value
        End Set
    End Property

    Public Property TypeID As Integer? Implements ICalendarEvent.TypeID
        Get
            ' An empty column reads as 0, so this Integer? property never returns Nothing; callers
            ' checking HasValue always get True.
            Dim EventType As Integer =
                    If(ToDoTable.fldEventTypeID.HasValue, ToDoTable.fldEventTypeID.Value, 0)
            Return EventType
        End Get
        Set(value As Integer?)
            ' Nothing is not stored as Nothing: that branch writes 0 into fldEventTypeID, unlike
            ' ProjectID. Both branches raise DataChanged even when the type did not change.
            If value.HasValue Then
                If TypeID <> value Then
                    HasChanged = True
                End If
                ToDoTable.fldEventTypeID = value
                RaiseEvent DataChanged(Me)
            Else
                If TypeID <> 0 Then
                    HasChanged = True
                End If
                ToDoTable.fldEventTypeID = 0
                RaiseEvent DataChanged(Me)
            End If
        End Set
    End Property

    Public ReadOnly Property EventTypeDescription As String

        Get
            ' The description is looked up on every read, with TypeID inserted into the filter
            ' text; an unset type queries id 0.
            Return Utility.nz(Utility.DLookup("fldScheduleColorDescription", "valTblScheduleColor",
                                              $"fldScheduleColorID = {TypeID}"), "")
        End Get

    End Property

    Public Property OutlookEntryID As String
        Get
            Return Utility.nz(ToDoTable.fldOutlookEntryID, "")
        End Get
        Set(value As String)
            If OutlookEntryID <> value Then
                HasChanged = True
            End If
            ToDoTable.fldOutlookEntryID = value
        End Set
    End Property

    Public Property OutlookDirty As Boolean
        Get
            Return Utility.nz(ToDoTable.fldOutlookDirty, False)
        End Get
        Set(value As Boolean)
            If OutlookDirty <> value Then
                HasChanged = True
            End If
            ToDoTable.fldOutlookDirty = value
        End Set
    End Property

    Public Property OutlookLastModified As Date
        Get
            Return Utility.nz(ToDoTable.fldOutlookLastModified, Utility.NullDate)
        End Get
        Set(value As Date)
            If OutlookLastModified <> value Then
                HasChanged = True
            End If
            ToDoTable.fldOutlookLastModified = value
        End Set
    End Property

    Public Property RecurOn As Boolean
        Get
            Return Utility.nz(ToDoTable.RecurOn, False)
        End Get
        Set(value As Boolean)
            If RecurOn <> value Then
                HasChanged = True
            End If
            ToDoTable.RecurOn = value
        End Set
    End Property

    Public Property RecurUnit As Integer
        Get
            ' The second argument 3 here matches "Days" in the unit mapping used by
            ' ReminderUnitString and AcitvityUnitString, and RecurValue uses 1.
            Return Utility.nz(ToDoTable.RecurUnit, 3)
        End Get
        Set(value As Integer)
            If RecurUnit <> value Then
                HasChanged = True
            End If
            ToDoTable.RecurUnit = value
        End Set
    End Property

    Public Property RecurValue As Integer
        Get
            Return Utility.nz(ToDoTable.RecurValue, 1)
        End Get
        Set(value As Integer)
            If RecurValue <> value Then
                HasChanged = True
            End If
            ToDoTable.RecurValue = value
        End Set
    End Property

    Public Property RecurToDoID As Integer
        Get
            Return Utility.nz(_ToDoTable.RecurToDoID, 0)
        End Get
        Set(value As Integer)
            If RecurToDoID <> value Then
                HasChanged = True
            End If
            _ToDoTable.RecurToDoID = value
        End Set
    End Property

    Public Property ToDoDueDate As Date
        Get
            Return Utility.nz(_ToDoTable.fldToDoDueDate, Utility.NullDate)
        End Get
        Set(value As Date)
            If ToDoDueDate <> value Then
                HasChanged = True
            End If
            _ToDoTable.fldToDoDueDate = value
        End Set
    End Property

    Public Property ActivityUnit As Integer
        Get
            Return Utility.nz(ToDoTable.fldActivityUnit, 3)
        End Get
        Set(value As Integer)
            If ActivityUnit <> value Then
                HasChanged = True
            End If
            ToDoTable.fldActivityUnit = value
        End Set
    End Property
    Public ReadOnly Property AcitvityUnitString As String
        Get
            ' Same mapping as ReminderUnitString: only 1 and 2 give "Minutes" and "Hours", and
            ' anything else reads as "Days".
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

    Public Property ActivityValue As Integer
        Get
            Return Utility.nz(ToDoTable.fldActivityValue, 1)
        End Get
        Set(value As Integer)
            If ActivityValue <> value Then
                HasChanged = True
            End If
            ToDoTable.fldActivityValue = value
        End Set
    End Property

    Public ReadOnly Property CreatedByString As String
        Get
            ' The creator's initials are looked up in tblEmployees on each read, keyed by
            ' CreatedBy. The ModifiedBy and CompletedStaffID variants below follow the same
            ' pattern.
            Return Utility.nz(Utility.DLookup("fldInitials", "tblEmployees", "fldEmployeeID = " & CreatedBy), "")
        End Get
    End Property

    Public ReadOnly Property CreatedDateString As String
        Get
            ' Utility.NullDate marks "no date" and is shown as an empty string. Any other date is
            ' formatted with ToShortDateString, so the text follows the current culture.
            If CreatedDate <> Utility.NullDate Then
                Return CreatedDate.ToShortDateString
            Else
                Return ""
            End If
        End Get
    End Property

    Public ReadOnly Property ModifiedByString As String
        Get
            Return Utility.nz(Utility.DLookup("fldInitials", "tblEmployees", "fldEmployeeID = " & ModifiedBy), "")
        End Get
    End Property

    Public ReadOnly Property ModifiedDateString As String
        Get

            If ModifiedDate <> Utility.NullDate Then
                Return ModifiedDate.ToShortDateString
            Else
                Return ""
            End If
        End Get

    End Property

    Public ReadOnly Property CompletedByString As String
        Get
            Return Utility.nz(Utility.DLookup("fldInitials", "tblEmployees", "fldEmployeeID = " & CompletedStaffID), "")
        End Get
    End Property

    Public ReadOnly Property CompletedDateString As String
        Get
            If CompletedDate <> Utility.NullDate Then
                Return CompletedDate.ToShortDateString
            Else
                Return ""
            End If
        End Get
    End Property

    Public Property TodoTimeString As String
        Get
            Return ToDoTime.ToShortTimeString
        End Get
        Set(value As String)
            Try

                Dim temp As Date = Utility.NewDate

                If Utility.ValidateTime(value, temp, Nothing) Then
                    If TodoTimeString <> temp Then
                        HasChanged = True
                    End If
                    ToDoTime = temp
                End If

            Catch ex As Exception
                ' Any exception while setting the time is shown to the user in a message box and
                ' not rethrown, so callers never see a failure from this setter.
                MsgBox(ex.Message)
            End Try
        End Set
    End Property

    Public ReadOnly Property StartTimeString As String
        Get
            ' Same NullDate convention as the date strings, but formatted as a short time with
            ' ToShortTimeString.
            If StartTime <> Utility.NullDate Then
                Return StartTime.ToShortTimeString
            Else
                Return ""
            End If
        End Get
    End Property

    Public ReadOnly Property StopTimeString As String
        Get
            If StopTime <> Utility.NullDate Then
                Return StopTime.ToShortTimeString
            Else
                Return ""
            End If
        End Get
    End Property

    Private _CheckListItems As CheckListManager
    Public Property CheckListItems As CheckListManager
        Get
            If _CheckListItems Is Nothing Then
                _CheckListItems = New CheckListManager(ToDoID, 2)
            End If
            Return _CheckListItems
        End Get
        Set(value As CheckListManager)
            _CheckListItems = value
        End Set
    End Property

    Public Property ShowOnCalendar As Boolean

        Get
            Return Utility.nz(ToDoTable.ShowOnCalendar, False)
        End Get
        Set(value As Boolean)
            ' A null column always counts as a change, so the first assignment writes and audits
            ' even when value is False. The audit event receives the new value and the old column
            ' value, before the write.
            If IsNothing(ToDoTable.ShowOnCalendar) OrElse Me.ShowOnCalendar <> value Then
                RaiseAuditableValueChanged(Me, "ShowOnCalendar", value, ToDoTable.ShowOnCalendar)
                ToDoTable.ShowOnCalendar = value
                HasChanged = True
                ' HasChanged is set just above so these stamps take effect, because the ModifiedBy
                ' and ModifiedDate setters ignore writes while HasChanged is false.
                ModifiedBy = My.MyNamespace.EmployeeID
                ModifiedDate = Date.Now

                RaiseEvent DataChanged(Me)
                If ChangeSeverity < SeverityLevel.Moderate Then ChangeSeverity = SeverityLevel.Moderate
            End If
        End Set
    End Property

    Public Property IsAllDay As Boolean
        Get
            Return Utility.nz(ToDoTable.IsCalendarReminder, False)
        End Get
        Set(value As Boolean)
            ' IsAllDay is stored in the IsCalendarReminder column and audited under that column
            ' name, with the same null-counts-as-change and stamp ordering as ShowOnCalendar.
            If IsNothing(ToDoTable.IsCalendarReminder) OrElse Me.IsAllDay <> value Then
                RaiseAuditableValueChanged(Me, "IsCalendarReminder", value, ToDoTable.IsCalendarReminder)
                ToDoTable.IsCalendarReminder = value
                HasChanged = True
                ModifiedBy = My.MyNamespace.EmployeeID
                ModifiedDate = Date.Now

                RaiseEvent DataChanged(Me)
                If ChangeSeverity < SeverityLevel.Moderate Then ChangeSeverity = SeverityLevel.Moderate
            End If
        End Set
    End Property
#End Region

#Region "Scheduler Stuff"

    Private ReadOnly Property ColorID As EventType.TelerikColors
        Get
            Dim c As Integer = 0
            Dim a As Object

            ' The color per TypeID is cached in ScheduleManager.SchdColors. The ContainsKey check
            ' and the Add happen inside one lock, so two threads missing the same TypeID cannot
            ' both reach Add; the database lookups also run inside the lock.
            SyncLock ScheduleManager.schdColorLock
                If ScheduleManager.SchdColors.ContainsKey(TypeID) Then
                    c = ScheduleManager.SchdColors(TypeID)
                Else
                    c =
                        Utility.nz(
                            Utility.DLookup("TelerikColorID", "valtblScheduleColor",
                                    "fldScheduleColorID = " & TypeID), 0)
                    ' Fallback order on a cache miss: first TelerikColorID; if that reads 0,
                    ' fldScheduleColorNumber mapped through EventType.getMatch; if that also reads
                    ' 0, the constant 8.
                    If c = 0 Then
                        a =
                            Utility.nz(
                                Utility.DLookup("fldScheduleColorNumber", "valtblScheduleColor",
                                        "fldScheduleColorID = " & TypeID), 0)
                        If a = 0 Then
                            c = 8
                        Else
                            c = EventType.getMatch(a)
                        End If
                    End If
                    ' The result is cached even when it came from the final fallback, so later
                    ' reads for the same TypeID skip both lookups until the shared dictionary is
                    ' cleared elsewhere.
                    ScheduleManager.SchdColors.Add(TypeID, c)
                End If

            End SyncLock
            Return CType(c, EventType.TelerikColors)
        End Get
    End Property
    Public ReadOnly Property Tag As Object Implements ICalendarEvent.Tag
        Get
            Return Me
        End Get

    End Property

    Public ReadOnly Property Table As String Implements ICalendarEvent.Table
        Get
            Return "tblToDos"
        End Get
    End Property

    Public Property ResourceID As Integer Implements ICalendarEvent.ResourceID
        Get
            Return _recid
        End Get
        Set(value As Integer)
            _recid = value
        End Set

    End Property

    Public ReadOnly Property BackColor As Color Implements ICalendarEvent.BackColor
        Get
            ' BackColor goes through ColorID on every read, so the first read for a new TypeID
            ' triggers the lookups and fills the shared cache.
            Return EventType.getColorValue(ColorID)
        End Get
    End Property
    Public ReadOnly Property BackImage As System.Drawing.Image Implements ICalendarEvent.BackImage
        Get
            Return _ico
        End Get
    End Property
    Public ReadOnly Property DocImage As System.Drawing.Image Implements ICalendarEvent.DocImage
        Get
            Return _doc
        End Get
    End Property
    Public ReadOnly Property ForeColor As Color Implements ICalendarEvent.ForeColor
        Get
            Dim c As Color = BackColor
            ' The foreground is the same ARGB (71, 71, 71) for every event, whatever its
            ' background.
            Return System.Drawing.Color.FromArgb(71, 71, 71)
        End Get
    End Property

    Public Property ShowInitialsOnDisplay As Boolean

    Public ReadOnly Property ContactNameString As String
        Get
            ' A contact id of 0 gives an empty string without a lookup, unlike Display, which
            ' always passes ContactID to Utility.GetCompanyName.
            If Utility.nz(ToDoTable.fldToDoContactID, 0) <> 0 Then
                Return Utility.GetCompanyName(ToDoTable.fldToDoContactID)
            Else
                Return ""
            End If
        End Get
    End Property

#End Region

    Sub New()
        IsNew = True
        ToDoTable = New tblToDo()
        ' Each of these setters compares against the fresh row first, so the assignments leave
        ' HasChanged set for the new record. CreatedBy also sets it unconditionally.
        CreatedBy = Utility.GetEmployeeID()
        CreatedByID = Utility.GetEmployeeID()
        EmployeeID = Utility.GetEmployeeID()
        CreatedDate = Date.Now
        ReminderOn = True
        ReminderDateTime = ToDoDate.Date
        Popup = True
        ' Unit 1 with value 15 corresponds to "Minutes" in ReminderUnitString, so new to-dos start
        ' with a 15-unit reminder, popup on.
        ReminderUnit = 1
        ReminderValue = 15

    End Sub

    ''' <summary>
    ''' Adopts an existing row without touching any column, so HasChanged, ChangeSeverity and IsNew
    ''' keep their defaults.
    ''' </summary>
    Sub New(ByVal tdTable As tblToDo)

        ToDoTable = tdTable
        ' The identity is cached immediately from the row's id, so Identity does not need its lazy
        ' fill for loaded records.
        _identity = ToDoID
    End Sub


    Protected Overrides Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            Me.ToDoTable = Nothing
        End If
        Me.disposedValue = True
    End Sub

End Class
