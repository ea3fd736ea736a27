' Wraps one tblNote row as an auditable calendar event. Every public property reads a column
' through nz with a fallback default, and most setters write back to the same row. A typical
' setter checks IsEditable and exits when the value is unchanged. It then reports the new and old
' value through RaiseAuditableValueChanged, writes the column, sets HasChanged and raises
' ChangeSeverity. HasChanged stamps ModifiedBy and ModifiedDate when it turns on and resets
' severity when it turns off, while edit permission comes from a delegate installed when a manager
' is assigned.
Imports LinqLayer.extensionFunctions
Imports LinqLayer.Utility
Imports LinqLayer.EventType
Partial Public Class Note : Inherits Auditable : Implements ICalendarEvent, ILockableObject(Of Note)
    Public Event DataChanged As ICalendarEventEventHandler Implements ICalendarEvent.DataChanged
    ''' <summary>
    ''' Builds a note around an empty row and flags it as new; Identity stays 0 until the row gets a
    ''' NoteID.
    ''' </summary>
    Public Sub New()
        Dim NoteTable As New tblNote
        ' Set Table to control bound
        Me.NotesTable = NoteTable
        Me.IsNew = True ' Set to New Note record
    End Sub
    ''' <summary>
    ''' Wraps an existing row and caches its NoteID as the identity; the row must not be Nothing,
    ''' because NoteID reads it directly.
    ''' </summary>
    Public Sub New(ByVal NoteTable As tblNote)
        ' Set Table to control bound
        Me.NotesTable = NoteTable
        Me._identity = NoteID
    End Sub
    Public Property IsNew As Boolean
    ''' <summary>
    ''' True when no binding is set, so a note with no manager can always be edited; otherwise the
    ''' delegate runs on every read, so the answer follows the manager's current state.
    ''' </summary>
    Public ReadOnly Property IsEditable As Boolean Implements ILockableObject(Of Note).IsEditable
        Get
            If _editableBinding IsNot Nothing Then Return _editableBinding.Invoke
            Return True
        End Get
    End Property
    Public Property editableBinding As Func(Of Boolean) Implements ILockableObject(Of Note).editableBinding
        Get
            Return _editableBinding
        End Get
        Set(value As Func(Of Boolean))
            _editableBinding = value
        End Set
    End Property
    ''' <summary>
    ''' Only a NoteManager is accepted here, since CType converts the value to that type. The
    ''' installed delegate reads the manager field at call time, so if the manager is later set to
    ''' Nothing the binding stays in place but returns True.
    ''' </summary>
    Private Property ILockableObject_manager As ILockableManager(Of Note) Implements ILockableObject(Of Note).manager
        Get
            Return manager
        End Get
        Set(value As ILockableManager(Of Note))
            manager = CType(value, NoteManager)
            If manager IsNot Nothing Then
                Me.editableBinding = Function() manager Is Nothing OrElse manager.IsEditable
            End If
        End Set
    End Property
    Public Overrides Property DataSource() As Object
        Get
            ' Return Note Table Object
            Return Me.NotesTable
        End Get
        Set(value As Object)
            ' Set Note Table Object
            Me.NotesTable = CType(value, tblNote)
        End Set
    End Property
    Public Property NotesTable() As tblNote
        Get
            Return _NotesTable
        End Get
        Set(ByVal value As tblNote)
            _NotesTable = value
        End Set
    End Property
    ''' <summary>
    ''' Dirty flag for the whole note, read and written through HasChanged.
    ''' </summary>
    Dim _HasChanged As Boolean = False
    Public Property HasChanged As Boolean
        Get
            Return _HasChanged
        End Get
        Set(value As Boolean)
            ' Assigning the current value is a no-op, so the modified stamp below is written only
            ' on the False to True transition, not on every later edit.
            If _HasChanged = value Then Exit Property
            _HasChanged = value
            If value Then
                ' The ModifiedBy and ModifiedDate setters don't touch HasChanged, so calling them
                ' here doesn't re-enter this setter; both still skip the write when the note isn't
                ' editable.
                ModifiedBy = My.MyNamespace.EmployeeID
                ModifiedDate = Date.Now
            End If
            ' Turning the flag off clears severity; turning it on lifts None to Minor but keeps
            ' any higher level a caller already set.
            If Not value Then
                ChangeSeverity = SeverityLevel.None
            Else
                If ChangeSeverity = SeverityLevel.None Then ChangeSeverity = SeverityLevel.Minor
            End If
        End Set
    End Property


#Region " Linq Table Properties "
    ''' <summary>
    ''' A zero cache is re-read on each call, so a new note that later receives a NoteID, e.g. 42,
    ''' returns 0 until then and 42 from the first read after.
    ''' </summary>
    Public Overrides ReadOnly Property Identity As Integer
        Get
            If _Identity = 0 Then _Identity = Me.NoteID
            Return Me._identity
        End Get
    End Property
    Public Property NoteID() As Integer
        Get
            Return nz(Me.NotesTable.fldNoteID, 0)
        End Get
        Set(ByVal Value As Integer)
            NotesTable.fldNoteID = Value
        End Set
    End Property
#Region " General Information "
    ''' <summary>
    ''' Only this getter checks for a missing row; it then returns Nothing, which reads as 0 for an
    ''' Integer.
    ''' </summary>
    Public Property ContactID() As Integer
        Get
            If Me.NotesTable IsNot Nothing Then
                Return nz(NotesTable.fldContactID, 0)
            End If
            Return Nothing ' Table Object is nothing
        End Get
        Set(ByVal Value As Integer)
            ' Shared pattern of the audited setters: skip when locked or unchanged, report new
            ' then old value, write the column, mark dirty, then raise severity. HasChanged runs
            ' before the severity line, so its Minor bump is overwritten by Major here.
            If Not Me.IsEditable OrElse ContactID = Value Then Exit Property
            RaiseAuditableValueChanged(Me, NameOf(ContactID), Value, ContactID)
            Me.NotesTable.fldContactID = Value
            Me.HasChanged = True
            ChangeSeverity = SeverityLevel.Major
        End Set
    End Property
    Public Property EditString() As String
        Get
            Return nz(Me.NotesTable.fldNoteSubject, "")
        End Get
        Set(ByVal Value As String)
            If Not Me.IsEditable OrElse Me.EditString = Value Then Exit Property
            ' Audited under the name Subject rather than the property name, and unlike ContactID
            ' it also raises DataChanged.
            RaiseAuditableValueChanged(Me, "Subject", Value, EditString)
            Me.NotesTable.fldNoteSubject = Value
            Me.HasChanged = True
            RaiseEvent DataChanged(Me)
            ChangeSeverity = SeverityLevel.Major
        End Set
    End Property
    ''' <summary>
    ''' Builds text such as '&lt;initials&gt; &lt;company&gt; - &lt;type description&gt; -
    ''' &lt;subject&gt;'; the initials appear only when ShowInitialsOnDisplay is set, and the type
    ''' part only for a positive TypeID.
    ''' </summary>
    Public ReadOnly Property Display() As String
        Get
            ' d starts as Nothing; VB's &= treats Nothing as an empty string, so the first append
            ' works without initialising it.
            Dim d As String
            If Me.ShowInitialsOnDisplay Then
                d = $"{DataStoreRepository.GetEmployeeInitials(EmployeeID)} "
            End If
            If TypeID IsNot Nothing AndAlso TypeID > 0 Then
                d &= $"{GetCompanyName(ContactID)} - {DataStoreRepository.GetScheduleTypeDescription(TypeID)} - {EditString}"
            Else
                d &= $"{GetCompanyName(ContactID)} - {EditString}"
            End If
            Return d
        End Get
    End Property
    Public Property Notes() As String
        Get
            Return nz(Me.NotesTable.fldNoteMemo, "")
        End Get
        Set(ByVal Value As String)
            If Not Me.IsEditable OrElse Notes = Value Then Exit Property
            ' Audited under the name Memo, not Notes.
            RaiseAuditableValueChanged(Me, "Memo", Value, Notes)
            Me.NotesTable.fldNoteMemo = Value
            Me.HasChanged = True
            ChangeSeverity = SeverityLevel.Major
        End Set
    End Property
    Public Property NoteDate() As Date
        Get
            Return nz(Me.NotesTable.fldNoteDate, NullDate)
        End Get
        Set(value As Date)
            If Not Me.IsEditable OrElse NoteDate = value Then Exit Property
            RaiseAuditableValueChanged(Me, NameOf(NoteDate), value, NoteDate)
            Me.NotesTable.fldNoteDate = value
            Me.HasChanged = True
            ChangeSeverity = SeverityLevel.Major
        End Set
    End Property
    Public Property NoteTime() As Date
        Get
            Return nz(Me.NotesTable.fldNoteTime, NullDate)
        End Get
        Set(value As Date)
            If Not Me.IsEditable OrElse NoteTime = value Then Exit Property
            RaiseAuditableValueChanged(Me, NameOf(NoteTime), value, NoteTime)
            Me.NotesTable.fldNoteTime = value
            Me.HasChanged = True
            ' Moderate is set only when the current level compares below 2; a higher level already
            ' set is kept.
            If ChangeSeverity < 2 Then ChangeSeverity = SeverityLevel.Moderate
        End Set
    End Property
    ''' <summary>
    ''' Reads combine NoteDate and NoteTime through StealTime. A write stores the same full value
    ''' into both columns through their own setters, so each is audited and lock-checked separately.
    ''' DataChanged is raised after both, even when the lock made both setters exit.
    ''' </summary>
    Public Property NoteBegin As Date Implements ICalendarEvent.Begin
        Get
            Return StealTime(NoteDate, NoteTime)
        End Get
        Set(value As Date)
            NoteDate = value
            NoteTime = value
            RaiseEvent DataChanged(Me)
        End Set
    End Property
    Public Property EmployeeID() As Integer
        Get
            Return nz(Me.NotesTable.fldEmployeeID, 0)
        End Get
        Set(ByVal Value As Integer)
            If Not Me.IsEditable OrElse Me.EmployeeID = Value Then Exit Property
            RaiseAuditableValueChanged(Me, NameOf(EmployeeID), Value, EmployeeID)
            Me.NotesTable.fldEmployeeID = Value
            Me.HasChanged = True
            ChangeSeverity = SeverityLevel.Major
        End Set
    End Property
    ''' <summary>
    ''' Not audited and does not set HasChanged; the column is written on every editable assignment,
    ''' changed or not.
    ''' </summary>
    Public Property SentToTimeCard() As Boolean
        Get
            Return nz(Me.NotesTable.fldSentToTimeCard, False)
        End Get
        Set(ByVal Value As Boolean)
            If Not Me.IsEditable Then Exit Property
            Me.NotesTable.fldSentToTimeCard = Value
        End Set
    End Property
#End Region
#Region " Audit Trial "
    ''' <summary>
    ''' The modification stamps are plain writes with no audit entry and no dirty flag; the
    ''' HasChanged setter is their caller on the dirty transition.
    ''' </summary>
    Public Property ModifiedDate() As Date
        Get
            Return nz(Me.NotesTable.fldModifiedDate, NullDate)
        End Get
        Set(ByVal Value As Date)
            If Not Me.IsEditable OrElse Me.ModifiedDate = Value Then Exit Property
            Me.NotesTable.fldModifiedDate = Value
        End Set
    End Property
    Public Property ModifiedBy() As Integer
        Get
            Return nz(Me.NotesTable.fldModifiedBy, 0)
        End Get
        Set(ByVal Value As Integer)
            If Not Me.IsEditable OrElse Me.ModifiedBy = Value Then Exit Property
            Me.NotesTable.fldModifiedBy = Value
        End Set
    End Property
    ''' <summary>
    ''' The creation fields and Audit are written whenever the note is editable, with no change
    ''' check, audit entry or dirty flag.
    ''' </summary>
    Public Property CreatedDate() As Date
        Get
            Return nz(Me.NotesTable.fldCreatedDate, NullDate)
        End Get
        Set(ByVal Value As Date)
            If Not Me.IsEditable Then Exit Property
            Me.NotesTable.fldCreatedDate = Value
        End Set
    End Property
    Public Property CreatedBy() As Integer
        Get
            Return nz(Me.NotesTable.fldCreatedBy, 0)
        End Get
        Set(ByVal Value As Integer)
            If Not Me.IsEditable Then Exit Property
            Me.NotesTable.fldCreatedBy = Value
        End Set
    End Property
    Public Property Audit() As String
        Get
            Return nz(Me.NotesTable.fldAudit, "")
        End Get
        Set(ByVal Value As String)
            If Not Me.IsEditable Then Exit Property
            Me.NotesTable.fldAudit = Value
        End Set
    End Property
#End Region
    ''' <summary>
    ''' The three Outlook fields follow the same plain-write pattern: an editable check only, with
    ''' no audit and no HasChanged.
    ''' </summary>
    Public Property OutlookDirty() As Boolean
        Get
            Return nz(Me.NotesTable.fldOutlookDirty, False)
        End Get
        Set(ByVal Value As Boolean)
            If Not Me.IsEditable Then Exit Property
            Me.NotesTable.fldOutlookDirty = Value
        End Set
    End Property
    Public Property OutlookEntryID() As String
        Get
            Return nz(Me.NotesTable.fldOutlookEntryID, "")
        End Get
        Set(ByVal Value As String)
            If Not Me.IsEditable Then Exit Property
            Me.NotesTable.fldOutlookEntryID = Value
        End Set
    End Property
    Public Property OutlookLastModified() As Date
        Get
            Return nz(Me.NotesTable.fldOutlookLastModified, NullDate)
        End Get
        Set(ByVal Value As Date)
            If Not Me.IsEditable Then Exit Property
            Me.NotesTable.fldOutlookLastModified = Value
        End Set
    End Property
#End Region
#Region "Reminder Fields"
    ''' <summary>
    ''' A null column reads as 0. With the column null and value 0, the getter already reads 0 and
    ''' value isn't Nothing, so the setter exits and the column stays null.
    ''' </summary>
    Public Property TypeID As Integer? Implements ICalendarEvent.TypeID
        Get
            Return nz(_NotesTable.EventTypeID, 0)
        End Get
        Set(value As Integer?)
            ' Comparing with Nothing yields Nothing, and GetValueOrDefault turns that into False,
            ' so clearing a stored type is checked on its own. A null column reads as 0.
            If Not Me.IsEditable OrElse Not ((Me.TypeID <> value).GetValueOrDefault OrElse (value Is Nothing AndAlso _NotesTable.EventTypeID IsNot Nothing)) Then Exit Property
            ' Audited under the column name EventTypeID; DataChanged is raised because BackColor
            ' and EventTypeDescription both derive from this value.
            RaiseAuditableValueChanged(Me, "EventTypeID", value, TypeID)
            _NotesTable.EventTypeID = value
            HasChanged = True
            RaiseEvent DataChanged(Me)
            If ChangeSeverity < SeverityLevel.Minor Then ChangeSeverity = SeverityLevel.Minor
        End Set
    End Property
    ''' <summary>
    ''' Looks up the description for the current TypeID; a missing row yields an empty string.
    ''' </summary>
    Public ReadOnly Property EventTypeDescription As String Implements ICalendarEvent.EventTypeDescription
        Get
            Return nz(
                DLookup("fldScheduleColorDescription", "valTblScheduleColor",
                    $"fldScheduleColorID = {TypeID}"), "")
        End Get
    End Property
    Public Property ReminderOn As Boolean
        Get
            Return nz(_NotesTable.ReminderOn, False)
        End Get
        Set(value As Boolean)
            If Not Me.IsEditable OrElse Me.ReminderOn = value Then Exit Property
            RaiseAuditableValueChanged(Me, NameOf(ReminderOn), value, ReminderOn)
            _NotesTable.ReminderOn = value
            HasChanged = True
        End Set
    End Property
    ''' <summary>
    ''' Uses the same null-aware comparison as TypeID: a null column reads as 0, and clearing a
    ''' stored value is detected separately.
    ''' </summary>
    Public Property ActivityListEmployeeID As Integer? Implements ICalendarEvent.ActivityListEmployeeID
        Get
            Return nz(_NotesTable.ActivityListEmployeeID, 0)
        End Get
        Set(value As Integer?)
            If Not Me.IsEditable OrElse Not ((Me.ActivityListEmployeeID <> value).GetValueOrDefault OrElse (value Is Nothing AndAlso _NotesTable.ActivityListEmployeeID IsNot Nothing)) Then Exit Property
            RaiseAuditableValueChanged(Me, NameOf(ActivityListEmployeeID), value, ActivityListEmployeeID)
            _NotesTable.ActivityListEmployeeID = value
            HasChanged = True
        End Set
    End Property
    ''' <summary>
    ''' An empty column reads as 1, and an empty ActivityUnit reads as 3, which ActivityUnitString
    ''' shows as Days; so an unset pair displays as value 1 with unit Days.
    ''' </summary>
    Public Property ActivityValue As Integer
        Get
            Return nz(_NotesTable.ActivityValue, 1)
        End Get
        Set(value As Integer)
            If Not Me.IsEditable OrElse Me.ActivityValue = value Then Exit Property
            RaiseAuditableValueChanged(Me, NameOf(ActivityValue), value, ActivityValue)
            _NotesTable.ActivityValue = value
            HasChanged = True
        End Set
    End Property
    Public Property ActivityUnit As Integer
        Get
            Return nz(_NotesTable.ActivityUnit, 3)
        End Get
        Set(value As Integer)
            If Not Me.IsEditable OrElse Me.ActivityUnit = value Then Exit Property
            RaiseAuditableValueChanged(Me, NameOf(ActivityUnit), value, ActivityUnit)
            _NotesTable.ActivityUnit = value
            HasChanged = True
        End Set
    End Property
    ''' <summary>
    ''' Maps 1 to Minutes, 2 to Hours and 3 to Days; any other code also falls back to Days.
    ''' </summary>
    Public ReadOnly Property ActivityUnitString As String
        Get
            Dim Unit As String
            Select Case ActivityUnit
                Case 1 : Unit = "Minutes"
                Case 2 : Unit = "Hours"
                Case 3 : Unit = "Days"
                Case Else : Unit = "Days"
            End Select
            Return Unit
        End Get
    End Property
    ''' <summary>
    ''' Unlike most setters, there is no IsEditable check. The early exit needs both an equal value
    ''' and a non-null column, so assigning False to a null column still writes False, clears the
    ''' completion fields and raises NoteUnCompleted.
    ''' </summary>
    Public Property Completed As Boolean
        Get
            Return nz(_NotesTable.Completed, False)
        End Get
        Set(value As Boolean)
            If value = Completed AndAlso _NotesTable.Completed.HasValue Then Exit Property
            RaiseAuditableValueChanged(Me, NameOf(Completed), value, Completed)
            _NotesTable.Completed = value
            ' Completing stamps the current employee and time; uncompleting resets the staff to 0
            ' and both dates to NullDate. Each of these goes through its own audited setter.
            If value Then
                CompletedStaffID = GetEmployeeID()
                CompletedTime = DateTime.Now ' Run after ID to ensure Initials
                CompletedDate = DateTime.Now
            Else
                CompletedStaffID = 0
                CompletedTime = NullDate
                CompletedDate = NullDate
            End If
            ' Exactly one of NoteCompleted or NoteUnCompleted fires per accepted change, followed
            ' by DataChanged.
            If value Then RaiseEvent NoteCompleted(Me) Else RaiseEvent NoteUnCompleted(Me)
            RaiseEvent DataChanged(Me)
            ' Severity is set before HasChanged; the HasChanged setter only lifts None to Minor,
            ' so Major remains.
            ChangeSeverity = SeverityLevel.Major
            HasChanged = True
        End Set
    End Property
    ''' <summary>
    ''' The completion fields have no IsEditable check, so the Completed setter can update them on a
    ''' locked note.
    ''' </summary>
    Public Property CompletedStaffID As Integer
        Get
            Return nz(_NotesTable.CompletedStaffID, 0)
        End Get
        Set(value As Integer)
            If value = CompletedStaffID Then Exit Property
            RaiseAuditableValueChanged(Me, NameOf(CompletedStaffID), value, CompletedStaffID)
            _NotesTable.CompletedStaffID = value
            HasChanged = True
        End Set
    End Property
    Public Property CompletedDate As Date
        Get
            Return nz(_NotesTable.CompletedDate, NullDate)
        End Get
        Set(value As Date)
            If value = CompletedDate Then Exit Property
            RaiseAuditableValueChanged(Me, NameOf(CompletedDate), value, CompletedDate)
            _NotesTable.CompletedDate = value
            HasChanged = True
        End Set
    End Property
    Public Property CompletedTime As Date
        Get
            Return nz(_NotesTable.CompletedTime, NullDate)
        End Get
        Set(value As Date)
            If value = CompletedTime Then Exit Property
            RaiseAuditableValueChanged(Me, NameOf(CompletedTime), value, CompletedTime)
            _NotesTable.CompletedTime = value
            HasChanged = True
        End Set
    End Property
#End Region
#Region " Support Fields "
    ''' <summary>
    ''' Resolves employee initials by DLookup; an ID with no matching row yields an empty string.
    ''' </summary>
    Public ReadOnly Property CreatedByString() As String
        Get
            Return nz(DLookup("fldInitials", "tblEmployees", "fldEmployeeID = " & CStr(Me.CreatedBy)), "")
        End Get
    End Property
    ''' <summary>
    ''' NullDate marks an unset date, which shows as an empty string.
    ''' </summary>
    Public ReadOnly Property CreatedDateString() As String
        Get
            If Me.CreatedDate <> NullDate Then
                Return CreatedDate.ToShortDateString
            Else
                Return ""
            End If
        End Get
    End Property
    Public ReadOnly Property ModifiedByString() As String
        Get
            Return nz(DLookup("fldInitials", "tblEmployees", "fldEmployeeID = " & CStr(Me.ModifiedBy)), "")
        End Get
    End Property
    Public ReadOnly Property ModifiedDateString() As String
        Get
            If Me.ModifiedDate <> NullDate Then
                Return ModifiedDate.ToShortDateString
            Else
                Return ""
            End If
        End Get
    End Property
    Public ReadOnly Property CompletedByString() As String
        Get
            Return nz(DLookup("fldInitials", "tblEmployees", "fldEmployeeID = " & CStr(Me.CompletedStaffID)), "")
        End Get
    End Property
    Public ReadOnly Property CompletedDateString() As String
        Get
            If Me.CompletedDate <> NullDate Then
                Return CompletedDate.ToShortDateString
            Else
                Return ""
            End If
        End Get
    End Property
    ''' <summary>
    ''' Shows the time part only; an unset NoteTime shows as empty.
    ''' </summary>
    Public Property TimeString() As String
        Get

            If Me.NoteTime <> NullDate Then
                Return NoteTime.ToShortTimeString
            Else
                Return ""
            End If
        End Get
        Set(ByVal Value As String)
            ' ValidateTime parses the text into cal. NoteTime changes only when it reports
            ' success, and any exception is shown in a message box instead of reaching the caller.
            If Not Me.IsEditable Then Exit Property
            Dim cal As Date = Nothing
            Try
                If Utility.ValidateTime(Value, cal, Nothing) Then Me.NoteTime = cal
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try
        End Set
    End Property
    Public ReadOnly Property ContactString() As String
        Get
            Return Utility.GetCompanyName(Me.ContactID)
        End Get
    End Property
    Public ReadOnly Property StaffString() As String
        Get
            Return Utility.GetStaffInitials(Me.EmployeeID)
        End Get
    End Property
    ''' <summary>
    ''' Flattens the memo to one line: LF, tab and CR each become a space, so a CRLF pair turns into
    ''' two spaces, e.g. 'a' CR LF 'b' becomes 'a  b'.
    ''' </summary>
    Public ReadOnly Property MemoString() As String
        Get
            Return Me.Notes.Replace(vbLf, " ").Replace(vbTab, " ").Replace(vbCr, " ")
        End Get
    End Property
#End Region
#Region " Calendar Event Fields "
    ''' <summary>
    ''' The early exit requires a non-null column, so the first assignment always writes and is
    ''' audited with the raw old value, which may be Nothing.
    ''' </summary>
    Public Property ShowOnCalendar() As Boolean
        Get
            Return nz(Me.NotesTable.ShowOnCalendar, False)
        End Get
        Set(ByVal Value As Boolean)
            If Me.NotesTable.ShowOnCalendar IsNot Nothing AndAlso Me.ShowOnCalendar = Value Then Exit Property
            Me.RaiseAuditableValueChanged(Me, NameOf(ShowOnCalendar), Value, Me.NotesTable.ShowOnCalendar)
            Me.NotesTable.ShowOnCalendar = Value
            Me.HasChanged = True
            ' The stamps are written here directly because the HasChanged setter only stamps on
            ' its False to True transition; this refreshes them on every accepted change.
            Me.ModifiedBy = My.MyNamespace.EmployeeID
            Me.ModifiedDate = Date.Now
            RaiseEvent DataChanged(Me)
            If ChangeSeverity < 2 Then ChangeSeverity = SeverityLevel.Moderate
        End Set
    End Property
    ''' <summary>
    ''' Backed by the IsCalendarReminder column and audited under that name. Severity isn't set
    ''' here, though HasChanged still lifts None to Minor when it turns on.
    ''' </summary>
    Public Property IsAllDay() As Boolean
        Get
            Return nz(Me.NotesTable.IsCalendarReminder, False)
        End Get
        Set(ByVal Value As Boolean)
            If Me.NotesTable.IsCalendarReminder IsNot Nothing AndAlso Me.IsAllDay = Value Then Exit Property
            Me.RaiseAuditableValueChanged(Me, "IsCalendarReminder", Value, Me.NotesTable.IsCalendarReminder)
            Me.NotesTable.IsCalendarReminder = Value
            Me.HasChanged = True
            Me.ModifiedBy = My.MyNamespace.EmployeeID
            Me.ModifiedDate = Date.Now
            RaiseEvent DataChanged(Me)
            ' Reminder tied to note. Do not change severity

        End Set
    End Property
    ''' <summary>
    ''' These three values live only on the object and are never written to the row.
    ''' </summary>
    Public Property BudgetHours As Double Implements ICalendarEvent.BudgetHours
    Public Property ActualHours As Double Implements ICalendarEvent.ActualHours
    Property ProjectID As Integer? Implements ICalendarEvent.ProjectID

    ''' <summary>
    ''' Resolves the calendar color once per TypeID and caches it in ScheduleManager.SchdColors. The
    ''' lookup and the Add run under the same lock, so two callers of this property can't add the
    ''' same key twice; returning inside SyncLock still releases the lock.
    ''' </summary>
    Private ReadOnly Property ColorID As EventType.TelerikColors
        Get
            Dim id As Integer = 0
            SyncLock ScheduleManager.schdColorLock
                If ScheduleManager.SchdColors.ContainsKey(TypeID) Then
                    id = ScheduleManager.SchdColors(TypeID)
                    Return id
                End If
                ' Prefers the stored TelerikColorID. If that is 0 or missing, the numeric color is
                ' matched through EventType.getMatch, and when that is also 0 the fallback 8 is
                ' used.
                id = Utility.nz(Utility.DLookup("TelerikColorID", "valtblScheduleColor", "fldScheduleColorID = " & TypeID), 0)
                If id = 0 Then
                    Dim color As Object = Utility.nz(Utility.DLookup("fldScheduleColorNumber", "valtblScheduleColor", "fldScheduleColorID = " & TypeID), 0)
                    If color = 0 Then
                        id = 8
                    Else
                        id = EventType.getMatch(CInt(color))
                    End If
                End If
                ' Cached values, including the fallback, are never refreshed by this property.
                ScheduleManager.SchdColors.Add(TypeID, id)
            End SyncLock
            Return id
        End Get
    End Property
    ''' <summary>
    ''' The calendar item carries the note itself, so handlers can cast back to Note.
    ''' </summary>
    Public ReadOnly Property Tag As Object Implements ICalendarEvent.Tag
        Get
            Return Me
        End Get
    End Property

    ''' <summary>
    ''' Shadows the base Table member, so it answers tblNotes only when accessed through a Note
    ''' reference.
    ''' </summary>
    Public Shadows ReadOnly Property Table As String
        Get
            Return "tblNotes"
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
    Public ReadOnly Property BackColor As System.Drawing.Color Implements ICalendarEvent.BackColor
        Get
            Return getColorValue(Me.ColorID)
        End Get
    End Property
    Public ReadOnly Property BackImage As System.Drawing.Image Implements ICalendarEvent.BackImage
        Get
            Return _ico
        End Get
    End Property
    ''' <summary>
    ''' Shared images load once from resources, and the same instance is returned for every note.
    ''' </summary>
    Private Shared ReadOnly _ico As System.Drawing.Image = My.Resources.ico_note
    Private Shared ReadOnly _doc As System.Drawing.Image = My.Resources.Icon_Folder
    Public ReadOnly Property DocImage As System.Drawing.Image Implements ICalendarEvent.DocImage
        Get
            Return _doc
        End Get
    End Property
    ''' <summary>
    ''' Returns the same dark gray for every note, whatever BackColor is.
    ''' </summary>
    Public ReadOnly Property ForeColor As System.Drawing.Color Implements ICalendarEvent.ForeColor
        Get
            Dim eventBackColor = Me.BackColor
            Return System.Drawing.Color.FromArgb(71, 71, 71)
        End Get
    End Property

    ''' <summary>
    ''' No IsEditable check and no audit; a null column or a different value is written and marks
    ''' the note dirty.
    ''' </summary>
    Public Property IsPermanent As Boolean Implements ICalendarEvent.IsPermanent
        Get
            Return nz(_NotesTable.IsPermanent, False)
        End Get
        Set(value As Boolean)
            If _NotesTable.IsPermanent Is Nothing OrElse value <> _NotesTable.IsPermanent Then
                _NotesTable.IsPermanent = value
                HasChanged = True
            End If
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Read by Display to prefix the employee initials; visible only within the assembly.
    ''' </summary>
    Friend Property ShowInitialsOnDisplay As Boolean

    Public Overrides Function ToString() As String
        Return $"LinqLayer.Note : NoteID={NoteID}, ContactID={ContactID}"
    End Function

    ''' <summary>
    ''' Drops the reference to the wrapped row on the first call only; later calls just keep
    ''' disposedValue True.
    ''' </summary>
    Protected Overrides Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            Me.NotesTable = Nothing
        End If
        Me.disposedValue = True
    End Sub

End Class
