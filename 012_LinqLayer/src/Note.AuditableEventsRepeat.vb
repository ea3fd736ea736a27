''' <summary>
''' Wraps one tblNote row as an auditable note that can be shown as a calendar event and locked by a
''' manager. Each property reads its column from NotesTable. Most setters first check IsEditable and
''' skip unchanged values. They then pass the new and old value to RaiseAuditableValueChanged, write
''' the column, set HasChanged and adjust ChangeSeverity. HasChanged stamps ModifiedBy and
''' ModifiedDate when it first turns true, and assigning a manager binds editability to that
''' manager. Calendar views read text, times and colors through the ICalendarEvent members, with
''' colors cached per type in ScheduleManager.
''' </summary>
Public Class Note : Inherits LinqLayer.Auditable
    Implements ICalendarEvent
    Implements ILockableObject(Of Note)

    ''' <summary>
    ''' Loaded once for the class and shared by every note; BackImage returns it for each calendar
    ''' item.
    ''' </summary>
    Private Shared _ico As Object = My.Resources.ico_note
    ''' <summary>
    ''' Shared the same way and returned by DocImage.
    ''' </summary>
    Private Shared _doc As Object = My.Resources.Icon_Folder
    ''' <summary>
    ''' Backing field for HasChanged, written only by its setter so that stamping and severity
    ''' follow each transition.
    ''' </summary>
    Private _HasChanged As Boolean = False
    ''' <summary>
    ''' Holds ProjectID in memory only; nothing here writes it to NotesTable.
    ''' </summary>
    Private _fakeproperty1 As Integer?
    ''' <summary>
    ''' Holds ResourceID in memory only; it is not stored in the row.
    ''' </summary>
    Private _recid As Integer

    ''' <summary>
    ''' Signature of NoteCompleted and NoteUnCompleted, which the Completed setter raises with this
    ''' note.
    ''' </summary>
    Public Delegate Sub NoteEventHandler(ByRef note As Note)

    '#Events
#Region "Events"
    ''' <summary>
    ''' Raised by the Completed setter when it writes True, just before DataChanged.
    ''' </summary>
    Public Event NoteCompleted As NoteEventHandler
    ''' <summary>
    ''' Raised by the Completed setter when it writes False, just before DataChanged.
    ''' </summary>
    Public Event NoteUnCompleted As NoteEventHandler
    ''' <summary>
    ''' Raised after edits that change what a calendar shows: subject, start, type, completion,
    ''' calendar visibility and the all-day flag.
    ''' </summary>
    Public Event DataChanged(sender As ICalendarEvent) Implements ICalendarEvent.DataChanged
#End Region
    '#Methods
#Region "Methods"
    'New -- Note: this will ALWAYS instantiate a new tblNote object
    Public Sub New()
        ' Starts from an empty row and marks the note as new; the table-wrapping constructor
        ' leaves IsNew False.
        Dim t As New tblNote
        NotesTable = t
        IsNew = True
    End Sub
    Public Sub New(ByVal NoteTable As tblNote)
        ' Wraps an existing row, so IsNew keeps its default of False.
        NotesTable = NoteTable

        ' Caches the key now; Identity re-reads NoteID later while this cache is still 0.
        _identity = NoteID
    End Sub
#End Region
    '#Properties
#Region "Properties"
    Public Property IsNew As Boolean
    Public ReadOnly Property IsEditable As Boolean Implements ILockableObject(Of Note).IsEditable
        Get
            ' With no binding the note is editable; otherwise the binding is asked on every read,
            ' so a manager's lock state is seen as it changes.
            Return _editableBinding Is Nothing OrElse _editableBinding.Invoke()
        End Get
    End Property
    Public Property editableBinding As Func(Of Boolean) Implements ILockableObject(Of Note).editableBinding
    ''' <summary>
    ''' Field behind manager1; the closure built in that setter reads this field each time it runs,
    ''' not the value it held when bound.
    ''' </summary>
    Private manager As NoteManager
    Private Property manager1 As ILockableManager(Of Note) Implements ILockableObject(Of Note).manager
        Get
            Return manager
        End Get
        Set(value As ILockableManager(Of Note))
            manager = value
            ' A binding is made only when a manager is given; if the field is later set to
            ' Nothing, the old closure stays and its Nothing check makes the note editable again.
            If manager IsNot Nothing Then editableBinding = Function() manager Is Nothing OrElse manager.IsEditable
        End Set
    End Property
    ''' <summary>
    ''' Exposes the wrapped row to the base class as a plain Object; reading and writing both go
    ''' through NotesTable.
    ''' </summary>
    Public Overrides Property DataSource As Object
        Get
            Return NotesTable
        End Get
        Set(value As Object)
            NotesTable = value
        End Set
    End Property
    Public Property NotesTable As tblNote
    Public Property HasChanged() As Boolean
        Get
            Return _HasChanged
        End Get
        Set(ByVal value As Boolean)
            ' Only a real transition does anything, so later edits that set HasChanged = True
            ' again keep the first ModifiedBy and ModifiedDate stamp.
            If _HasChanged <> value Then
                _HasChanged = value
                If value Then
                    ' These go through the ModifiedBy and ModifiedDate setters, so a note that is
                    ' not editable keeps its old stamp.
                    Me.ModifiedBy = My.MyNamespace.EmployeeID
                    Me.ModifiedDate = DateTime.Now
                End If
                If value Then
                    ' Lifts severity to at least Minor without lowering a higher level; a setter
                    ' that then assigns Major overrides it, so a ContactID edit goes None, Minor,
                    ' then Major.
                    If Me.ChangeSeverity = LinqLayer.SeverityLevel.None Then Me.ChangeSeverity = LinqLayer.SeverityLevel.Minor
                Else
                    ' Clearing HasChanged also resets severity to None.
                    ChangeSeverity = SeverityLevel.None
                End If
            End If

        End Set
    End Property
    Public Overrides ReadOnly Property Identity As Integer
        Get
            ' A new note has NoteID 0 until its row gets a key, so a zero cache is re-read on each
            ' call and kept once a nonzero ID appears.
            If _identity = 0 Then _identity = NoteID
            Return _identity
        End Get
    End Property
    Public Property NoteID As Integer
        Get
            Return nz(NotesTable.fldNoteID, 0)
        End Get
        Set(value As Integer)
            NotesTable.fldNoteID = value
        End Set
    End Property

    Public Property ContactID As Integer
        Get
            ' Returns 0 when no row is attached instead of reading through Nothing.
            If Not (NotesTable Is Nothing) Then
                Return nz(NotesTable.fldContactID, 0)
            Else : Return 0
            End If
        End Get
        Set(ByVal value As Integer)
            If Not IsEditable Then Exit Property
            If ContactID = value Then Exit Property
            ' The old value is read through the getter before the column is written, so the audit
            ' sees the stored value; every audited setter below keeps this order.
            RaiseAuditableValueChanged(Me, "ContactID", value, ContactID)
            NotesTable.fldContactID = value
            HasChanged = True
            ' Overrides the Minor that HasChanged may have set, since a contact change is graded
            ' Major.
            ChangeSeverity = LinqLayer.SeverityLevel.Major
        End Set
    End Property
    ''' <summary>
    ''' EditString is the subject column and is audited as "Subject"; its setter also raises
    ''' DataChanged because Display embeds it.
    ''' </summary>
    Public Property EditString As String
        Get
            Return nz(NotesTable.fldNoteSubject, "")
        End Get
        Set(ByVal value As String)
            If Not IsEditable Then Exit Property
            If EditString = value Then Exit Property
            RaiseAuditableValueChanged(Me, "Subject", value, EditString)
            NotesTable.fldNoteSubject = value
            HasChanged = True
            RaiseEvent DataChanged(sender:=Me)
            ChangeSeverity = LinqLayer.SeverityLevel.Major
        End Set
    End Property
    Public ReadOnly Property Display() As String
        Get
            Dim myString As String
            ' Initials come first, followed by one space.
            If ShowInitialsOnDisplay Then
                myString = String.Format("{0} ", DataStoreRepository.GetEmployeeInitials(EmployeeID))
            End If
            ' With initials AB and TypeID 4 the text reads "AB <company> - <type description> -
            ' <subject>"; with TypeID 0 the type part and its dash are dropped, giving "AB
            ' <company> - <subject>".
            If TypeID IsNot Nothing AndAlso TypeID > 0 Then
                myString += String.Format("{0} - {1} - {2}", GetCompanyName(ContactID), DataStoreRepository.GetScheduleTypeDescription(TypeID), editstring)
            Else
                myString += String.Format("{0} - {1}", GetCompanyName(ContactID), editstring)
            End If

            Return myString
        End Get
    End Property
    ''' <summary>
    ''' Memo column, audited as "Memo"; MemoString flattens it for single-line display.
    ''' </summary>
    Public Property Notes As String
        Get
            Return nz(NotesTable.fldNoteMemo, "")
        End Get
        Set(ByVal value As String)
            If Not IsEditable Then Exit Property
            If Notes = value Then Exit Property
            RaiseAuditableValueChanged(Me, "Memo", value, Notes)
            NotesTable.fldNoteMemo = value
            HasChanged = True
            ChangeSeverity = LinqLayer.SeverityLevel.Major
        End Set
    End Property
    Public Property NoteDate() As Date
        Get
            Return nz(NotesTable.fldNoteDate, NullDate)
        End Get
        Set(ByVal value As Date)
            If Not IsEditable Then Exit Property
            If NoteDate = value Then Exit Property
            RaiseAuditableValueChanged(Me, "NoteDate", value, NoteDate)
            NotesTable.fldNoteDate = value
            HasChanged = True
            ChangeSeverity = LinqLayer.SeverityLevel.Major
        End Set
    End Property
    ''' <summary>
    ''' Time edits raise severity only to Moderate, while date edits set Major.
    ''' </summary>
    Public Property NoteTime() As Date
        Get
            Return nz(NotesTable.fldNoteTime, NullDate)
        End Get
        Set(ByVal value As Date)
            If Not IsEditable Then Exit Property
            If NoteTime = value Then Exit Property
            RaiseAuditableValueChanged(Me, "NoteTime", value, NoteTime)
            NotesTable.fldNoteTime = value
            HasChanged = True
            ' Raises severity to Moderate but keeps Major if an earlier edit set it.
            If ChangeSeverity < SeverityLevel.Moderate Then ChangeSeverity = LinqLayer.SeverityLevel.Moderate

        End Set
    End Property
    ''' <summary>
    ''' Start of the calendar event, built by StealTime from the separate date and time columns.
    ''' </summary>
    Public Property NoteBegin() As Date Implements ICalendarEvent.StartBinding
        Get
            Return StealTime(NoteDate, NoteTime)
        End Get
        Set(ByVal value As Date)
            ' The same value feeds both columns, and each setter checks editability and audits on
            ' its own; one DataChanged then covers the combined change.
            Me.NoteDate = value
            Me.NoteTime = value
            RaiseEvent DataChanged(sender:=Me)
        End Set
    End Property
    Public Property EmployeeID() As Integer
        Get
            Return nz(NotesTable.fldEmployeeID, 0)
        End Get
        Set(ByVal value As Integer)
            If Not IsEditable Then Exit Property
            If EmployeeID = value Then Exit Property
            RaiseAuditableValueChanged(Me, "EmployeeID", value, EmployeeID)
            NotesTable.fldEmployeeID = value
            HasChanged = True
            ChangeSeverity = LinqLayer.SeverityLevel.Major
        End Set
    End Property
    ''' <summary>
    ''' This setter, and those of CreatedDate, CreatedBy, Audit and the Outlook fields, write
    ''' straight to the row with no change check, audit or HasChanged.
    ''' </summary>
    Public Property SentToTimeCard() As Boolean
        Get
            Return nz(NotesTable.fldSentToTimeCard, False)
        End Get
        Set(ByVal value As Boolean)
            If Not IsEditable Then Exit Property
            NotesTable.fldSentToTimeCard = value
        End Set
    End Property
    ''' <summary>
    ''' ModifiedDate and ModifiedBy neither audit nor touch HasChanged, which lets the HasChanged
    ''' setter call them while stamping.
    ''' </summary>
    Public Property ModifiedDate() As Date
        Get
            Return nz(NotesTable.fldModifiedDate, NullDate)
        End Get
        Set(ByVal value As Date)
            If Not IsEditable Then Exit Property
            If ModifiedDate = value Then Exit Property
            NotesTable.fldModifiedDate = value
        End Set
    End Property
    Public Property ModifiedBy() As Integer
        Get
            Return nz(NotesTable.fldModifiedBy, 0)
        End Get
        Set(ByVal value As Integer)
            If Not IsEditable Then Exit Property
            If ModifiedBy = value Then Exit Property
            NotesTable.fldModifiedBy = value
        End Set
    End Property
    Public Property CreatedDate() As Date
        Get
            Return nz(NotesTable.fldCreatedDate, NullDate)
        End Get
        Set(ByVal value As Date)
            If Not IsEditable Then Exit Property
            NotesTable.fldCreatedDate = value
        End Set
    End Property
    Public Property CreatedBy() As Integer
        Get
            Return nz(NotesTable.fldCreatedBy, 0)
        End Get
        Set(ByVal value As Integer)
            If Not IsEditable Then Exit Property
            NotesTable.fldCreatedBy = value
        End Set
    End Property
    Public Property Audit() As String
        Get
            Return nz(NotesTable.fldAudit, "")
        End Get
        Set(ByVal value As String)
            If Not IsEditable Then Exit Property
            NotesTable.fldAudit = value
        End Set
    End Property
    Public Property OutlookDirty() As Boolean
        Get
            Return nz(NotesTable.fldOutlookDirty, False)
        End Get
        Set(ByVal value As Boolean)
            If Not IsEditable Then Exit Property
            NotesTable.fldOutlookDirty = value
        End Set
    End Property
    Public Property OutlookEntryID() As String
        Get
            Return nz(NotesTable.fldOutlookEntryID, "")
        End Get
        Set(ByVal value As String)
            If Not IsEditable Then Exit Property
            NotesTable.fldOutlookEntryID = value
        End Set
    End Property
    Public Property OutlookLastModified() As Date
        Get
            Return nz(NotesTable.fldOutlookLastModified, NullDate)
        End Get
        Set(ByVal value As Date)
            If Not IsEditable Then Exit Property
            NotesTable.fldOutlookLastModified = value
        End Set
    End Property
    Public Property TypeID() As Integer?
        Get
            ' Reads through _NotesTable, the backing field of the NotesTable auto property, so it
            ' is the same row NotesTable returns.
            Return nz(_NotesTable.EventTypeID, 0)
        End Get
        Set(ByVal value As Integer?)
            If Not IsEditable Then Exit Property
            ' With Integer?, setting Nothing makes the lifted <> yield Nothing, which If treats as
            ' False, so clearing a stored type is checked on its own.
            If TypeID <> value OrElse (value Is Nothing AndAlso _NotesTable.EventTypeID IsNot Nothing) Then
                RaiseAuditableValueChanged(Me, "EventTypeID", value, TypeID)
                _NotesTable.EventTypeID = value
                HasChanged = True
                ' The type feeds ColorID and Display, so calendar views are told.
                RaiseEvent DataChanged(sender:=Me)
                ' Raises severity only to Minor, keeping any higher level.
                If ChangeSeverity < SeverityLevel.Minor Then ChangeSeverity = SeverityLevel.Minor
            End If
        End Set
    End Property
    Public ReadOnly Property EventTypeDescription() As String
        Get
            ' The criteria are built by concatenation, so TypeID 5 gives "fldScheduleColorID = 5".
            Return nz(DLookup("fldScheduleColorDescription", "valTblScheduleColor", "fldScheduleColorID = " & TypeID), "")
        End Get
    End Property
    Public Property ReminderOn() As Boolean
        Get
            Return nz(_NotesTable.ReminderOn, False)

        End Get
        Set(ByVal value As Boolean)
            If Not IsEditable Then Exit Property
            If ReminderOn = value Then Exit Property
            ' Marks HasChanged but leaves ChangeSeverity at whatever HasChanged set.
            RaiseAuditableValueChanged(Me, "ReminderOn", value, ReminderOn)
            _NotesTable.ReminderOn = value
            HasChanged = True
        End Set
    End Property
    Public Property ActivityListEmployeeID() As Integer?
        Get
            Return nz(_NotesTable.ActivityListEmployeeID, 0)

        End Get
        Set(ByVal value As Integer?)
            If Not IsEditable Then Exit Property
            ' As with TypeID, clearing is checked on its own.
            If ActivityListEmployeeID <> value OrElse (value Is Nothing AndAlso _NotesTable.ActivityListEmployeeID IsNot Nothing) Then
                RaiseAuditableValueChanged(Me, "ActivityListEmployeeID", value, ActivityListEmployeeID)
                _NotesTable.ActivityListEmployeeID = value
                HasChanged = True
            End If

        End Set
    End Property
    Public Property ActivityValue() As Integer
        Get
            ' ActivityValue and ActivityUnit mark HasChanged only, with no DataChanged and no
            ' severity of their own.
            Return nz(_NotesTable.ActivityValue, 1)

        End Get
        Set(ByVal value As Integer)
            If Not IsEditable Then Exit Property
            If ActivityValue <> value Then
                RaiseAuditableValueChanged(Me, "ActivityValue", value, ActivityValue)
                _NotesTable.ActivityValue = value
                HasChanged = True

            End If

        End Set
    End Property
    Public Property ActivityUnit() As Integer
        Get
            ' The fallback passed with the column is 3, which ActivityUnitString shows as Days.
            Return nz(_NotesTable.ActivityUnit, 3)

        End Get
        Set(ByVal value As Integer)
            If Not IsEditable Then Exit Property
            If ActivityUnit <> value Then
                RaiseAuditableValueChanged(Me, "ActivityUnit", value, ActivityUnit)
                _NotesTable.ActivityUnit = value
                HasChanged = True

            End If

        End Set
    End Property
    Public ReadOnly Property ActivityUnitString As String
        Get
            ' Code 1 gives Minutes, 2 gives Hours, and 3 or any other code gives Days.
            Select Case Me.ActivityUnit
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
    Public Property Completed() As Boolean
        Get
            Return nz(_NotesTable.Completed, False)
        End Get
        Set(ByVal value As Boolean)


            ' The early exit also needs a non-null column, so the first assignment on a row with
            ' no stored value is written even when it equals what the getter returned.
            If value = Me.Completed AndAlso _NotesTable.Completed IsNot Nothing Then Exit Property
            RaiseAuditableValueChanged(Me, "Completed", value, Me.Completed)
            _NotesTable.Completed = value
            ' Completing stamps the current employee, time and date; uncompleting sets the staff
            ' ID to 0 and both dates to NullDate.
            If value Then
                Me.CompletedStaffID = GetEmployeeID()
                Me.CompletedTime = Date.Now()
                Me.CompletedDate = Date.Now
            Else
                CompletedStaffID = 0
                CompletedTime = NullDate
                CompletedDate = NullDate
            End If
            ' Handlers run after the stamps are written but before ChangeSeverity is set to Major.
            If value = True Then RaiseEvent NoteCompleted(Me)
            If value = True Then RaiseEvent DataChanged(sender:=Me)
            If value = False Then RaiseEvent NoteUnCompleted(Me)
            If value = False Then RaiseEvent DataChanged(sender:=Me)

            ' A completion change always counts as Major.
            ChangeSeverity = LinqLayer.SeverityLevel.Major
            HasChanged = True
        End Set
    End Property
    Public Property CompletedStaffID() As Integer
        Get
            Return nz(_NotesTable.CompletedStaffID, 0)
        End Get
        Set(value As Integer)
            ' The three Completed* setters compare against their getter and set HasChanged on the
            ' same line as the write.
            If value <> CompletedStaffID Then
                RaiseAuditableValueChanged(Me, "CompletedStaffID", value, CompletedStaffID)
                _NotesTable.CompletedStaffID = value : HasChanged = True
            End If
        End Set
    End Property
    Public Property CompletedDate() As Date
        Get
            Return nz(_NotesTable.CompletedDate, NullDate)
        End Get
        Set(value As Date)
            ' NullDate equals NullDate, so clearing an already empty date does nothing.
            If value <> CompletedDate Then
                RaiseAuditableValueChanged(Me, "CompletedDate", value, CompletedDate)
                _NotesTable.CompletedDate = value : HasChanged = True
            End If
        End Set
    End Property
    Public Property CompletedTime() As Date
        Get
            Return nz(_NotesTable.CompletedTime, NullDate)
        End Get
        Set(value As Date)
            If value <> CompletedTime Then
                RaiseAuditableValueChanged(Me, "CompletedTime", value, CompletedTime)
                _NotesTable.CompletedTime = value : HasChanged = True
            End If
        End Set
    End Property
    Public ReadOnly Property CreatedByString As String
        Get
            ' Initials are looked up in tblEmployees by CreatedBy; ModifiedByString and
            ' CompletedByString do the same for their IDs.
            Return nz(DLookup("fldInitials", "tblEmployees", "fldEmployeeID = " & CreatedBy), "")
        End Get
    End Property
    Public ReadOnly Property CreatedDateString As String
        Get
            ' A NullDate shows as empty text, and the other date strings follow the same rule.
            If CreatedDate <> NullDate Then Return CreatedDate.ToShortDateString() Else Return ""
        End Get
    End Property
    Public ReadOnly Property ModifiedByString As String
        Get
            Return nz(DLookup("fldInitials", "tblEmployees", "fldEmployeeID = " & ModifiedBy), "")
        End Get
    End Property
    Public ReadOnly Property ModifiedDateString As String
        Get
            If ModifiedDate <> NullDate Then Return ModifiedDate.ToShortDateString() Else Return ""
        End Get
    End Property
    Public ReadOnly Property CompletedByString As String
        Get
            Return nz(DLookup("fldInitials", "tblEmployees", "fldEmployeeID = " & CompletedStaffID), "")
        End Get
    End Property
    Public ReadOnly Property CompletedDateString As String
        Get
            If CompletedDate <> NullDate Then Return CompletedDate.ToShortDateString() Else Return ""
        End Get
    End Property
    '#formatting property for the form. It's just easier to correctly edit a string than it is a date, apparently.
    Public Property TimeString As String
        Get
            ' A NullDate time shows as empty text.
            If NoteTime <> NullDate Then Return NoteTime.ToShortTimeString() Else Return ""
        End Get
        Set(value As String)
            If Not IsEditable Then Exit Property
            Dim t As DateTime = Nothing
            Try
                ' ValidateTime fills t; a False result leaves NoteTime unchanged, and any
                ' exception is shown in a message box instead of reaching the caller.
                If ValidateTime(value, t, Nothing) Then NoteTime = t Else Exit Property
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try
        End Set
    End Property
    Public ReadOnly Property ContactString As String
        Get
            Return GetCompanyName(ContactID)
        End Get
    End Property
    Public ReadOnly Property StaffString As String
        Get
            Return GetStaffInitials(EmployeeID)
        End Get
    End Property
    Public ReadOnly Property MemoString As String
        Get
            ' CR and LF are replaced separately, so "a" CR LF "b" becomes "a", two spaces, "b".
            Return Me.Notes.Replace(vbLf, " ").Replace(vbTab, " ").Replace(vbCr, " ")
        End Get
    End Property
    Public Property ShowOnCalendar() As Boolean
        Get
            Return nz(NotesTable.ShowOnCalendar, False)

        End Get
        Set(ByVal value As Boolean)
            ' Exits only when the column already holds a value equal to the new one, so a null
            ' column is always written; the raw column is passed as the old value, so the audit
            ' may receive Nothing.
            If Not NotesTable.ShowOnCalendar Is Nothing AndAlso ShowOnCalendar = value Then Exit Property
            RaiseAuditableValueChanged(Me, "ShowOnCalendar", value, NotesTable.ShowOnCalendar)
            NotesTable.ShowOnCalendar = value
            HasChanged = True
            ' Stamped here directly because HasChanged stamps only on its first transition to
            ' True.
            Me.ModifiedBy = My.MyNamespace.EmployeeID
            Me.ModifiedDate = DateTime.Now
            RaiseEvent DataChanged(sender:=Me)
            If ChangeSeverity < LinqLayer.SeverityLevel.Moderate Then ChangeSeverity = LinqLayer.SeverityLevel.Moderate
        End Set
    End Property
    Public Property IsAllDay() As Boolean
        Get
            Return nz(NotesTable.IsCalendarReminder, False)

        End Get
        Set(ByVal value As Boolean)
            ' IsAllDay is stored in IsCalendarReminder and audited under that column name; it
            ' leaves ChangeSeverity to HasChanged.
            If Not NotesTable.IsCalendarReminder Is Nothing AndAlso IsAllDay = value Then Exit Property
            RaiseAuditableValueChanged(Me, "IsCalendarReminder", value, NotesTable.IsCalendarReminder)
            NotesTable.IsCalendarReminder = value
            HasChanged = True
            Me.ModifiedBy = My.MyNamespace.EmployeeID
            Me.ModifiedDate = DateTime.Now
            RaiseEvent DataChanged(sender:=Me)
        End Set
    End Property
    ''' <summary>
    ''' BudgetHours and ActualHours live in memory only.
    ''' </summary>
    Public Property BudgetHours As Double Implements ICalendarEvent.BudgetHours
    Public Property ActualHours As Double Implements ICalendarEvent.ActualHours
    Public Property ProjectID As Integer? Implements ICalendarEvent.ProjectID
        Get
            Return _fakeproperty1
        End Get
        Set(value As Integer?)
            _fakeproperty1 = value
        End Set
    End Property
    Private ReadOnly Property ColorID As EventType.TelerikColors
        Get
            Dim temp As Integer = 0
            ' The lock makes the lookup and the Add one step for concurrent callers sharing the
            ' cache.
            SyncLock ScheduleManager.schdColorLock
                If ScheduleManager.SchdColors.ContainsKey(TypeID) Then
                    temp = ScheduleManager.SchdColors(TypeID)
                Else
                    ' TelerikColorID is used first; if it is 0, fldScheduleColorNumber is mapped
                    ' through EventType.getMatch, and if that number is also 0, 8 is used.
                    temp = nz(DLookup("TelerikColorID", "valtblScheduleColor", "fldScheduleColorID = " & TypeID), 0)
                    If temp = 0 Then
                        Dim t = nz(DLookup("fldScheduleColorNumber", "valtblScheduleColor", "fldScheduleColorID = " & TypeID), 0)
                        If t = 0 Then
                            temp = 8
                        Else
                            temp = EventType.getMatch(t)
                        End If
                    End If
                    ' Stores whichever value was chosen, so later notes of the same type skip both
                    ' lookups.
                    ScheduleManager.SchdColors.Add(TypeID, temp)
                End If
            End SyncLock

            Return temp

        End Get
    End Property
    Public ReadOnly Property Tag As Object Implements ICalendarEvent.Tag
        Get
            Return Me
        End Get
    End Property
    Public ReadOnly Property Table As String Implements ICalendarEvent.Table
        Get
            Return "tblNotes"
        End Get
    End Property
    Public Property ResourceID As Integer Implements ICalendarEvent.ResourceID
        Get
            Return _recid
        End Get
        Set(dummy As Integer)
            _recid = dummy
        End Set
    End Property
    Public ReadOnly Property BackColor As System.Drawing.Color Implements ICalendarEvent.BackColor
        Get
            ' The back color follows the type's cached ColorID.
            Return EventType.getColorValue(ColorID)

        End Get
    End Property
    Public ReadOnly Property BackImage As System.Drawing.Image Implements ICalendarEvent.Image
        Get
            Return _ico
        End Get
    End Property
    Public ReadOnly Property DocImage As System.Drawing.Image Implements ICalendarEvent.DocImage
        Get
            Return _doc
        End Get
    End Property
    Public ReadOnly Property ForeColor As System.Drawing.Color Implements ICalendarEvent.ForeColor
        Get
            Dim tele = BackColor
            'go for medium color
            Return System.Drawing.Color.FromArgb(71, 71, 71)


        End Get
    End Property
    Public Property IsPermanent() As Boolean
        Get
            Return nz(_NotesTable.IsPermanent, False)

        End Get
        Set(ByVal value As Boolean)

            ' Exits only when a stored value equals the new one; the write is not audited.
            If _NotesTable.IsPermanent IsNot Nothing AndAlso value = _NotesTable.IsPermanent Then Exit Property
            _NotesTable.IsPermanent = value
            HasChanged = True

        End Set
    End Property
    Private _ShowInitialsOnDisplay As Boolean
    ''' <summary>
    ''' Friend, so only code in this assembly can make Display prefix the employee's initials.
    ''' </summary>
    Friend Property ShowInitialsOnDisplay As Boolean
        Get
            Return _ShowInitialsOnDisplay
        End Get
        Set(value As Boolean)
            _ShowInitialsOnDisplay = value
        End Set
    End Property
#End Region

    Public Overrides Function ToString() As String
        ' A note with ID 12 and contact 7 gives "LinqLayer.Note : NoteID=12, ContactID=7".
        Return String.Format("LinqLayer.Note : NoteID={0}, ContactID={1}", NoteID, ContactID)
    End Function

#Region "IDisposable Support"
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overrides Sub Dispose(disposing As Boolean)
        ' The only cleanup is dropping the row reference; the flag is set afterward, so a repeat
        ' call skips it.
        If Not Me.disposedValue Then

            NotesTable = Nothing

        End If
        Me.disposedValue = True
    End Sub

#End Region

End Class
