' Wraps one tblNote row held in NotesTable and exposes its columns as typed properties, so a note
' can be shown on the calendar through ICalendarEvent and in grids through the string properties.
' Most setters follow one pattern: they bail out when IsEditable is False or the value is
' unchanged, write the column, set HasChanged and raise ChangeSeverity, and fields the calendar
' draws also raise DataChanged. HasChanged in turn stamps ModifiedBy and ModifiedDate. IsEditable
' defers to whatever NoteManager is attached through the ILockableObject manager property.
' Schedule colours are resolved from the database once per TypeID and cached in the shared
' ScheduleManager.SchdColors dictionary.
Imports Telerik.WinControls.UI

'Linq-layer class for tblNote
Partial Public Class Note
    Inherits ManagedDTO
    Implements ICalendarEvent, ILockableObject(Of Note)
    ''' <summary>
    ''' Raised with the note itself by the setters of calendar-visible fields (subject, begin, type,
    ''' completion, visibility, all-day), so a listener can redraw that one item.
    ''' </summary>
    Public Shadows Event DataChanged(ByVal nt As ICalendarEvent) Implements ICalendarEvent.DataChanged
    Public Sub New()
        ' A blank row marks a note not yet saved; the other constructor leaves IsNew at its
        ' default of False.
        Me.NotesTable = New tblNote()
        IsNew = True
    End Sub
    Public Sub New(ByVal NoteTable As tblNote)
        'Initialize the note...assign virtual (link) properties, if any... 
        Me.NotesTable = NoteTable
        ' Seeds the cached identity from the row's note ID; for a row without an ID this is 0, and
        ' Identity tries again later.
        Me._identity = AppointmentID
    End Sub

    Public Property IsNew As Boolean
    ''' <summary>
    ''' Gets or Sets whether the object can be modified.
    ''' </summary>
    ''' <remarks>Because this is a CalendarEvent class, the idea of locking out an object has to be done in a custom manner.  Instead, Manager objects can register and deregister the object 
    ''' to/(and)/from the ‘editableBinding’ property making the property value dependent on Manager.IsEditable.</remarks>
    Public Shadows ReadOnly Property IsEditable As Boolean
        Get
            ' The binding is invoked on every read, so editability follows the attached manager's
            ' current state rather than a value captured at registration.
            Return If(Me.editableBinding Is Nothing, True, Me.editableBinding.Invoke)
        End Get
    End Property
    ''' <summary>
    ''' Set by the ILockableObject manager setter to read the manager's IsEditable; Nothing means
    ''' the note is always editable.
    ''' </summary>
    Public Shadows Property editableBinding As Func(Of Boolean)
    Private Property ILockableObject_manager As ILockableManager(Of Note) Implements ILockableObject(Of Note).manager
        Get
            Return manager
        End Get
        Set(value As ILockableManager(Of Note))
            ' Only a NoteManager is accepted, and any other ILockableManager fails the cast.
            ' Assigning Nothing removes the binding, so the note is editable again.
            manager = CType(value, NoteManager)
            If manager IsNot Nothing Then Me.editableBinding = Function() manager.IsEditable Else Me.editableBinding = Nothing
        End Set
    End Property
    Public Overrides Property DataSource As Object
        Get
            Return Me.NotesTable
        End Get
        Set(value As Object)
            ' Any object that is not a tblNote makes CType throw an InvalidCastException here.
            Me.NotesTable = CType(value, tblNote)
        End Set
    End Property
    Public Property NotesTable As tblNote
    Public Shadows Property HasChanged As Boolean
        Get
            Return _HasChanged
        End Get
        Set(value As Boolean)
            ' Only a real transition acts, so repeated True assignments from several setters stamp
            ' the modification once and keep any higher severity already set. Example: from False
            ' with severity None, setting True gives Minor, a following Major assignment then
            ' stands, and setting False later resets it to None.
            If _HasChanged <> value Then
                _HasChanged = value
                If value Then
                    ' These go through the ModifiedBy and ModifiedDate setters, which skip the
                    ' write when the note is locked, so setters that don't check IsEditable
                    ' themselves (such as Completed) can turn the flag True without updating the
                    ' stamps.
                    ModifiedBy = My.MyNamespace.EmployeeID
                    ModifiedDate = DateTime.Now
                End If
                If value Then
                    If ChangeSeverity = SeverityLevel.None Then ChangeSeverity = SeverityLevel.Minor
                Else
                    ChangeSeverity = SeverityLevel.None
                End If
            End If
        End Set
    End Property

    'Linq Properites
    Public Overrides ReadOnly Property Identity As Integer
        Get
            ' 0 means not yet known, so a new note keeps re-reading AppointmentID until the row
            ' gets an ID; after that the ID stays cached and later changes to AppointmentID no
            ' longer show here.
            If _identity = 0 Then _identity = Me.AppointmentID
            Return _identity
        End Get
    End Property
    Public Property AppointmentID As Integer
        Get
            Return nz(Me.NotesTable.fldNoteID, 0)
        End Get
        Set(ByVal value As Integer)
            Me.NotesTable.fldNoteID = value
        End Set
    End Property

    Public Overloads Property ContactID As Integer
        Get
            ' The only row-backed getter that checks for a missing row, which is the state Dispose
            ' leaves behind; the others dereference NotesTable directly.
            If NotesTable Is Nothing Then Return 0
            Return nz(Me.NotesTable.fldContactID, 0)
        End Get
        Set(ByVal value As Integer)
            If Not Me.IsEditable Then Exit Property
            If Me.ContactID <> value Then
                Me.NotesTable.fldContactID = value
                ' HasChanged runs first and may set Minor; the next line then overrides it with
                ' Major.
                Me.HasChanged = True
                ChangeSeverity = SeverityLevel.Major
            End If
        End Set
    End Property

    Public Overloads Property EditString As String Implements ICalendarEvent.EditString
        Get
            Return nz(Me.NotesTable.fldNoteSubject, "")
        End Get
        Set(ByVal value As String)
            If Not Me.IsEditable Then Exit Property
            If Me.EditString = value Then Exit Property
            Me.NotesTable.fldNoteSubject = value
            Me.HasChanged = True
            ' DataChanged fires before severity becomes Major, so a handler reading ChangeSeverity
            ' still sees the level HasChanged left.
            RaiseEvent DataChanged(Me)
            ChangeSeverity = SeverityLevel.Major
        End Set
    End Property

    Public Shadows ReadOnly Property Display As String Implements ICalendarEvent.Display
        Get
            Dim s As String
            ' s starts as Nothing when initials are off, and VB concatenation treats Nothing as an
            ' empty string, so the &= below still works. With initials on and a type the result is
            ' "<initials> <company> - <type> - <subject>"; with TypeID 0 it is "<company> -
            ' <subject>".
            If Me.ShowInitialsOnDisplay Then s = String.Format("{0} ", DataStoreRepository.GetEmployeeInitials(Me.EmployeeID))
            If Me.TypeID > 0 Then
                s &= String.Format("{0} - {1} - {2}", Utility.GetCompanyName(Me.ContactID), DataStoreRepository.GetScheduleTypeDescription(Me.TypeID), Me.EditString)
            Else
                s &= String.Format("{0} - {1}", Utility.GetCompanyName(Me.ContactID), Me.EditString)
            End If
            'Standardized so that all description text is tabbed from Appointment Description.  
            'Show Staff Initials, Company Name, Schedule Type (if any), Appointment Description.
            Return s
        End Get
    End Property

    Public Property Notes As String
        Get
            Return nz(Me.NotesTable.fldNoteMemo, "")
        End Get
        Set(ByVal value As String)
            If Not Me.IsEditable Then Exit Property
            ' Same pattern as the other content setters: an unchanged memo returns early, so
            ' HasChanged and the Major severity are set only on a real edit.
            If Me.Notes = value Then Exit Property
            Me.NotesTable.fldNoteMemo = value
            Me.HasChanged = True
            ChangeSeverity = SeverityLevel.Major
        End Set
    End Property
    Public Property NoteDate As Date
        Get
            Return nz(Me.NotesTable.fldNoteDate, NullDate)
        End Get
        Set(ByVal value As Date)
            If Not Me.IsEditable Then Exit Property
            If Me.NoteDate = value Then Exit Property
            Me.NotesTable.fldNoteDate = value
            Me.HasChanged = True
            ChangeSeverity = SeverityLevel.Major
        End Set
    End Property
    Public Property NoteTime As Date
        Get
            Return nz(Me.NotesTable.fldNoteTime, NullDate)
        End Get
        Set(ByVal value As Date)
            If Not Me.IsEditable Then Exit Property
            If Me.NoteTime = value Then Exit Property
            Me.NotesTable.fldNoteTime = value
            Me.HasChanged = True
            ' A time change raises severity to at least Moderate but never lowers a Major set
            ' earlier.
            If Me.ChangeSeverity < SeverityLevel.Moderate Then Me.ChangeSeverity = SeverityLevel.Moderate
        End Set
    End Property
    Public Property NoteBegin As Date Implements ICalendarEvent.EventDate
        Get
            ' The calendar's event date is rebuilt from the separate date and time columns through
            ' StealTime.
            Return StealTime(Me.NoteDate, Me.NoteTime)
        End Get
        Set(value As Date)
            ' Both columns get the full value. NoteDate sets Major first, so the at-least-Moderate
            ' rule in NoteTime leaves it Major. DataChanged is raised even when the note is locked
            ' and both setters returned early.
            Me.NoteDate = value
            Me.NoteTime = value
            RaiseEvent DataChanged(Me)
        End Set
    End Property
    Public Property EmployeeID As Integer Implements ICalendarEvent.EmployeeID
        Get
            Return nz(Me.NotesTable.fldEmployeeID, 0)
        End Get
        Set(ByVal value As Integer)
            If Not Me.IsEditable Then Exit Property
            ' Changing the employee also changes the initials that Display and StaffString show.
            If Me.EmployeeID = value Then Exit Property
            Me.NotesTable.fldEmployeeID = value
            Me.HasChanged = True
            ChangeSeverity = SeverityLevel.Major
        End Set
    End Property
    Public Property SentToTimeCard As Boolean
        Get
            Return nz(Me.NotesTable.fldSentToTimeCard, False)
        End Get
        Set(ByVal value As Boolean)
            If Not Me.IsEditable Then Exit Property
            ' Unlike most setters, this one writes without an unchanged check and without setting
            ' HasChanged, so a change here alone does not mark the note as changed.
            Me.NotesTable.fldSentToTimeCard = value
        End Set
    End Property

    Public Shadows Property ModifiedDate As Date

        Get
            Return nz(Me.NotesTable.fldModifiedDate, NullDate)
        End Get
        Set(ByVal value As Date)
            If Not Me.IsEditable Then Exit Property
            If Me.ModifiedDate <> value Then
                Me.NotesTable.fldModifiedDate = value
            End If
        End Set
    End Property
    Public Shadows Property ModifiedBy As Integer
        Get
            Return nz(Me.NotesTable.fldModifiedBy, 0)
        End Get
        Set(ByVal value As Integer)
            If Not Me.IsEditable Then Exit Property
            If Me.ModifiedBy = value Then Exit Property
            Me.NotesTable.fldModifiedBy = value
        End Set
    End Property
    Public Shadows Property CreatedDate As Date
        Get
            Return nz(Me.NotesTable.fldCreatedDate, NullDate)
        End Get
        Set(ByVal value As Date)
            If Not Me.IsEditable Then Exit Property
            ' Like the audit and Outlook fields below, this writes straight to the row without
            ' touching HasChanged or ChangeSeverity.
            Me.NotesTable.fldCreatedDate = value
        End Set
    End Property
    Public Shadows Property CreatedBy As Integer
        Get
            Return nz(Me.NotesTable.fldCreatedBy, 0)
        End Get
        Set(ByVal value As Integer)
            If Not Me.IsEditable Then Exit Property
            Me.NotesTable.fldCreatedBy = value
        End Set
    End Property
    Public Shadows Property Audit As String
        Get
            Return nz(Me.NotesTable.fldAudit, "")
        End Get
        Set(ByVal value As String)
            If Not Me.IsEditable Then Exit Property
            Me.NotesTable.fldAudit = value
        End Set
    End Property
    Public Shadows Property OutlookDirty As Boolean
        Get
            Return nz(Me.NotesTable.fldOutlookDirty, False)
        End Get
        Set(ByVal value As Boolean)
            If Not Me.IsEditable Then Exit Property
            Me.NotesTable.fldOutlookDirty = value
        End Set
    End Property
    Public Shadows Property OutlookEntryID As String
        Get
            Return nz(Me.NotesTable.fldOutlookEntryID, "")
        End Get
        Set(ByVal value As String)
            If Not Me.IsEditable Then Exit Property
            Me.NotesTable.fldOutlookEntryID = value
        End Set
    End Property
    Public Shadows Property OutlookLastModified As Date
        Get
            Return nz(Me.NotesTable.fldOutlookLastModified, NullDate)
        End Get
        Set(ByVal value As Date)
            If Not Me.IsEditable Then Exit Property
            Me.NotesTable.fldOutlookLastModified = value
        End Set
    End Property
    Public Property TypeID As Integer? Implements ICalendarEvent.TypeID
        Get
            Return nz(Me._NotesTable.EventTypeID, 0)
        End Get
        Set(ByVal value As Integer?)
            If Not Me.IsEditable Then Exit Property
            ' When value is Nothing, TypeID <> value yields Nothing, which If treats as False, so
            ' the first clause is what detects clearing a type that was set. Severity is only
            ' raised to at least Minor here.
            If (value Is Nothing AndAlso Me._NotesTable.EventTypeID IsNot Nothing) OrElse Me.TypeID <> value Then
                Me._NotesTable.EventTypeID = value
                Me.HasChanged = True
                RaiseEvent DataChanged(Me)
                If Me.ChangeSeverity < SeverityLevel.Minor Then Me.ChangeSeverity = SeverityLevel.Minor
            End If
        End Set
    End Property
    Public ReadOnly Property EventTypeDescription As String Implements ICalendarEvent.EventTypeDescriptionString
        Get
            ' Reads the description for the current TypeID from valTblScheduleColor, the same
            ' table ColorID reads its colour columns from.
            Return nz(DLookup("fldScheduleColorDescription", "valTblScheduleColor", "fldScheduleColorID = " & Me.TypeID), "")
        End Get
    End Property

    Public Property ReminderOn As Boolean
        Get
            Return nz(Me._NotesTable.ReminderOn, False)
        End Get
        Set(ByVal value As Boolean)
            If Not Me.IsEditable Then Exit Property
            If Me.ReminderOn <> value Then
                Me._NotesTable.ReminderOn = value
                Me.HasChanged = True
            End If
        End Set
    End Property
    Public Property ActivityListEmployeeID As Integer?
        Get
            Return nz(Me._NotesTable.ActivityListEmployeeID, 0)
        End Get
        Set(ByVal value As Integer?)
            If Not Me.IsEditable Then Exit Property
            ' Uses the same null-aware comparison as TypeID: without the first clause, clearing a
            ' set employee to Nothing would count as no change.
            If (value Is Nothing AndAlso Me._NotesTable.ActivityListEmployeeID IsNot Nothing) OrElse Me.ActivityListEmployeeID <> value Then
                Me._NotesTable.ActivityListEmployeeID = value
                Me.HasChanged = True
            End If
        End Set
    End Property
    Public Property ActivityValue As Integer
        Get
            Return nz(Me._NotesTable.ActivityValue, 1)
        End Get
        Set(ByVal value As Integer)
            If Not Me.IsEditable Then Exit Property
            If Me.ActivityValue <> value Then
                Me._NotesTable.ActivityValue = value
                Me.HasChanged = True
            End If
        End Set
    End Property
    Public Property ActivityUnit As Integer
        Get
            ' The codes that ActivityUnitString reads are 1 for minutes, 2 for hours and 3 for
            ' days.
            Return nz(Me._NotesTable.ActivityUnit, 3) 'Default to days
        End Get
        Set(ByVal value As Integer)
            If Not Me.IsEditable Then Exit Property
            If Me.ActivityUnit <> value Then
                Me._NotesTable.ActivityUnit = value
                Me.HasChanged = True
            End If
        End Set
    End Property
    Public ReadOnly Property ActivityUnitString As String
        Get
            ' Any code outside 1 to 3, such as 0 or 4, also displays as "Days", matching the
            ' default above.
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
    Public Property Completed As Boolean
        Get
            Return nz(Me._NotesTable.Completed, False)
        End Get
        Set(ByVal value As Boolean)
            ' The HasValue clause makes the first assignment stick even when it equals the value
            ' read. For example, setting False on a row whose column is null writes False and
            ' resets the completion stamps. This setter does not check IsEditable.
            If value <> Me.Completed OrElse Not Me._NotesTable.Completed.HasValue Then
                Me._NotesTable.Completed = value
                If value Then
                    ' Completing records the staff member from GetEmployeeID, and both date and
                    ' time come from the current moment; uncompleting resets them to 0 and
                    ' NullDate.
                    Me.CompletedStaffID = GetEmployeeID()
                    Me.CompletedTime = DateTime.Now
                    Me.CompletedDate = DateTime.Now
                Else
                    Me.CompletedStaffID = 0
                    Me.CompletedTime = NullDate
                    Me.CompletedDate = NullDate
                End If
                ' Each real change fires exactly one of NoteCompleted or NoteUnCompleted, chosen
                ' from the value just stored.
                If Me.Completed Then RaiseEvent NoteCompleted(Me) Else RaiseEvent NoteUnCompleted(Me)
                RaiseEvent DataChanged(Me)
                ChangeSeverity = SeverityLevel.Major
                HasChanged = True
            End If
        End Set
    End Property
    Public Property CompletedStaffID As Integer
        Get
            Return nz(Me._NotesTable.CompletedStaffID, 0)
        End Get
        Set(ByVal value As Integer)
            If Equals(value, Me.CompletedStaffID) Then Exit Property
            Me._NotesTable.CompletedStaffID = value
            Me.HasChanged = True
        End Set
    End Property
    Public Property CompletedDate As Date
        Get
            Return nz(Me._NotesTable.CompletedDate, NullDate)
        End Get
        Set(ByVal value As Date)
            If value <> Me.CompletedDate Then
                Me._NotesTable.CompletedDate = value
                Me.HasChanged = True
            End If
        End Set
    End Property
    Public Property CompletedTime As Date
        Get
            Return nz(Me._NotesTable.CompletedTime, NullDate)
        End Get
        Set(ByVal value As Date)
            If value <> Me.CompletedTime Then
                Me._NotesTable.CompletedTime = value
                Me.HasChanged = True
            End If
        End Set
    End Property

    'End Linq properties
    'For Grid
    Public ReadOnly Property CreatedByString As String
        Get
            ' Looks up the creator's initials in tblEmployees by ID on every read;
            ' ModifiedByString and CompletedByString below do the same per-read lookup.
            Return nz(DLookup("fldInitials", "tblEmployees", "fldEmployeeID = " & CreatedBy), "")
        End Get
    End Property
    Public ReadOnly Property CreatedDateString As String
        Get
            ' NullDate marks an unset date, which shows as an empty cell instead of a placeholder
            ' date.
            If Me.CreatedDate = NullDate Then Return "" Else Return Me.CreatedDate.ToShortDateString
        End Get
    End Property
    Public ReadOnly Property ModifiedByString As String
        Get
            Return nz(DLookup("fldInitials", "tblEmployees", "fldEmployeeID = " & ModifiedBy), "")
        End Get
    End Property
    Public ReadOnly Property ModifiedDateString As String
        Get
            If Me.ModifiedDate = NullDate Then Return "" Else Return Me.ModifiedDate.ToShortDateString
        End Get
    End Property
    Public ReadOnly Property CompletedByString As String
        Get
            Return nz(DLookup("fldInitials", "tblEmployees", "fldEmployeeID = " & Me.CompletedStaffID), "")
        End Get
    End Property
    Public ReadOnly Property CompletedDateString As String
        Get
            If Me.CompletedDate = NullDate Then Return "" Else Return Me.CompletedDate.ToShortDateString
        End Get
    End Property
    Public Property TimeString As String
        Get
            If Me.NoteTime = NullDate Then Return "" Else Return Me.NoteTime.ToShortTimeString
        End Get
        Set(ByVal value As String)
            If Not Me.IsEditable Then Exit Property
            ' Only a string that ValidateTime accepts replaces NoteTime; a rejected string leaves
            ' the time unchanged, and an exception is shown in a message box instead of reaching
            ' the caller.
            Dim d As Date = Nothing
            Try
                If ValidateTime(value, d, Nothing) Then Me.NoteTime = d
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try
        End Set
    End Property
    Public ReadOnly Property ContactString As String
        Get
            Return GetCompanyName(Me.ContactID)
        End Get
    End Property
    Public ReadOnly Property StaffString As String
        Get
            Return GetStaffInitials(Me.EmployeeID)
        End Get
    End Property
    ''' <summary>
    ''' LF, tab and CR each become one space, so a CrLf pair turns into two spaces: "a" CrLf "b"
    ''' gives "a  b".
    ''' </summary>
    Public ReadOnly Property MemoString As String
        Get
            'Sqlite crashes with CrLf in the resulting view.  
            Return Me.Notes.Replace(vbLf, " ").Replace(vbTab, " ").Replace(Chr(13), " ")
        End Get
    End Property

    Public Overloads Property ShowOnCalendar As Boolean Implements ICalendarEvent.ShowOnCalendar
        Get
            Return nz(Me.NotesTable.ShowOnCalendar, False)
        End Get
        Set(value As Boolean)
            ' The HasValue test makes the first assignment on a null column stick even if it
            ' matches the value read. The explicit stamps below are needed because HasChanged
            ' stamps only on a False to True transition, so later edits would otherwise keep an
            ' older modification time.
            If Me.NotesTable.ShowOnCalendar.HasValue AndAlso ShowOnCalendar = value Then Exit Property
            Me.NotesTable.ShowOnCalendar = value
            Me.HasChanged = True
            Me.ModifiedBy = My.MyNamespace.EmployeeID
            Me.ModifiedDate = Date.Now
            RaiseEvent DataChanged(Me)
            If Me.ChangeSeverity < SeverityLevel.Moderate Then Me.ChangeSeverity = SeverityLevel.Moderate
        End Set
    End Property
    Public Property IsAllDay As Boolean Implements ICalendarEvent.IsAllDay 'Reminder for Calendar Event

        Get
            Return nz(Me.NotesTable.IsCalendarReminder, False)
        End Get
        Set(value As Boolean)
            ' Follows the same first-write and stamping rules as ShowOnCalendar, but leaves
            ' severity at whatever HasChanged sets.
            If Me.NotesTable.IsCalendarReminder.HasValue AndAlso Me.IsAllDay = value Then Exit Property
            Me.NotesTable.IsCalendarReminder = value
            Me.HasChanged = True
            Me.ModifiedBy = My.MyNamespace.EmployeeID
            Me.ModifiedDate = Date.Now
            RaiseEvent DataChanged(Me)
        End Set
    End Property

#Region " Time-Card Data Elements "
    ''' <summary>
    ''' The time-card hours live only on this object and are not written to the row.
    ''' </summary>
    Public Property BudgetHours As Double

    Public Property ActualHours As Double

    ''' <summary>
    ''' Kept on the object in _fakeproperty1 rather than in a row column.
    ''' </summary>
    Public Property ProjectID As Integer? Implements ICalendarEvent.ProjectID
        Get
            Return _fakeproperty1
        End Get
        Set(value As Integer?)
            _fakeproperty1 = value
        End Set
    End Property

#End Region

    Private ReadOnly Property ColorID As EventType.TelerikColors
        Get
            Dim result As Integer = 0
            ' The lock makes the check-then-add on the shared dictionary a single step, so two
            ' callers that both miss on the same TypeID cannot both add it.
            SyncLock ScheduleManager.schdColorLock 'ThreadSafe
                If ScheduleManager.SchdColors.ContainsKey(Me.TypeID) Then
                    result = ScheduleManager.SchdColors(Me.TypeID)
                Else
                    ' Lookup order is the cached value, then TelerikColorID, then
                    ' fldScheduleColorNumber converted by EventType.getMatch, then Maroon when
                    ' neither column gives a nonzero value. Whatever results, fallback included,
                    ' is cached, so later reads for that TypeID skip the database.
                    result = nz(DLookup("TelerikColorID", "valtblScheduleColor", "fldScheduleColorID = " & Me.TypeID), 0)
                    If result = 0 Then
                        Dim dbResult As Object = nz(DLookup("fldScheduleColorNumber", "valtblScheduleColor", "fldScheduleColorID = " & Me.TypeID), 0)
                        'If fldScheduleColorNumber has a value, we need to convert it to get the right Telerik color
                        If dbResult = 0 Then
                            result = EventType.TelerikColors.Maroon
                        Else
                            result = EventType.getMatch(dbResult) 'Just plug it in and see what we get.
                        End If
                    End If
                    ScheduleManager.SchdColors.Add(Me.TypeID, result)
                End If
            End SyncLock
            Return CType(result, EventType.TelerikColors)
        End Get

    End Property
    Public ReadOnly Property Tag As Object Implements ICalendarEvent.Tag
        Get
            ' Returns the note itself, so code holding only the calendar item can get back to it.
            Return Me
        End Get
    End Property
    Public Property ResourceID As Integer Implements ICalendarEvent.ResourceID
        Get
            ' Kept in memory on this object, not in the row.
            Return _recid
        End Get
        Set(value As Integer)
            _recid = value
        End Set
    End Property
    Public ReadOnly Property BackColor As System.Drawing.Color Implements ICalendarEvent.BackColor, ICalendarResource.BackColor
        Get
            ' The colour comes from the type's cached ColorID, so all notes of one type share a
            ' background colour.
            Return EventType.getColorValue(Me.ColorID)
        End Get
    End Property

    Public ReadOnly Property BackImage As System.Drawing.Image Implements ICalendarEvent.BackImage, ICalendarResource.BackImage
        Get
            Return _ico
        End Get
    End Property
    Public ReadOnly Property DocImage As Image Implements ICalendarEvent.DocImage
        Get
            Return _doc
        End Get
    End Property
    Public ReadOnly Property ForeColor As Color Implements ICalendarEvent.ForeColor, ICalendarResource.ForeColor
        Get
            Dim bc = Me.BackColor
            ' Text colour is a fixed dark grey for every note.
            Return Color.FromArgb(71, 71, 71)
        End Get
    End Property
    Public Property IsPermanent As Boolean Implements ICalendarEvent.IsPermanent
        Get
            Return nz(Me._NotesTable.IsPermanent, False)
        End Get
        Set(value As Boolean)
            ' A null column is always written, so the first assignment sticks even when it equals
            ' the value read; this change sets HasChanged but raises no DataChanged.
            If Me._NotesTable.IsPermanent Is Nothing OrElse value <> Me._NotesTable.IsPermanent Then
                Me._NotesTable.IsPermanent = value
                Me.HasChanged = True
            End If
        End Set
    End Property

    ''' <summary>
    ''' When True, Display puts the employee's initials in front of the company name.
    ''' </summary>
    Friend Property ShowInitialsOnDisplay As Boolean
    ''' <summary>
    ''' Shared, so one bitmap is loaded from resources once and BackImage returns it for every note;
    ''' _doc below does the same for DocImage.
    ''' </summary>
    Shared _ico As Bitmap = My.Resources.ico_note

    Shared _doc As Bitmap = My.Resources.Icon_Folder

    Public Overrides Function ToString() As String
        ' For example, a note with ID 12 for contact 40 gives "LinqLayer.Note : NoteID=12,
        ' ContactID=40".
        Return String.Format("LinqLayer.Note : NoteID={0}, ContactID={1}", Me.AppointmentID, Me.ContactID)
    End Function

#Region "IDisposable Support"
    Protected Overrides Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
            End If
            ' The row is released on both disposal paths; afterwards ContactID is the only
            ' row-backed getter that checks for the missing table.
            Me.NotesTable = Nothing
        End If
        ' Because this is set outside the check, a second call changes nothing.
        Me.disposedValue = True
    End Sub


#End Region
End Class
