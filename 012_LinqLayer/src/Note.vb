' Wraps one tblNote row as a calendar event. Most setters check IsEditable and whether the value
' really differs before writing the column, and most getters substitute a fallback through nz when
' the column is empty. A real change sets HasChanged, which stamps the modifier and modified date
' once per dirty cycle and starts ChangeSeverity at Minor; each setter then raises the severity to
' a level that fits the field, and some raise DataChanged or the completion events. Editability
' comes from editableBinding, which is installed when a lock manager is assigned through
' ILockableObject. Display text, initials and colours are looked up on every read, and colours are
' cached by type in a shared dictionary.
Imports System.ComponentModel
Imports PortalServiceModel

Partial Public Class Note
    Inherits ManagedDTO
    Implements ICalendarEvent
    Implements ILockableObject(Of Note)

#Region "Shared Data"

    ''' <summary>
    ''' Runs once for the class, so every note hands out the same two image objects through
    ''' BackImage and DocImage.
    ''' </summary>
    Shared Sub New()
        _ico = My.Resources.ico_note
        _doc = My.Resources.Icon_Folder
    End Sub
#End Region

    ''' <summary>
    ''' Signature shared by NoteCompleted and NoteUnCompleted, which pass the note itself.
    ''' </summary>
    Public Delegate Sub NoteEventHandler(ByRef notes As LinqLayer.Note)

    Public Event NoteCompleted As NoteEventHandler
    Public Event NoteUnCompleted As NoteEventHandler


    ''' <summary>
    ''' Caches the note id. A new note reads 0 and keeps re-reading AppointmentID until the row gets
    ''' a real id. For example, once fldNoteID becomes 57, the next read stores and returns 57.
    ''' </summary>
    Private _identity As Integer
    Public Overrides ReadOnly Property Identity As Integer Implements ICalendarEvent.Identity
        Get
            If _identity = 0 Then
                _identity = Me.AppointmentID
            End If
            Return _identity
        End Get
    End Property

    ''' <summary>
    ''' The row that backs almost every property here. Dispose sets it to Nothing, and after that
    ''' most getters cannot read it.
    ''' </summary>
    Public WithEvents NotesTable As tblNote

    Public Event DataChanged(sender As ICalendarEvent) Implements ICalendarEvent.DataChanged

    Private _IsNew As Boolean
    Public Property IsNew As Boolean
        Get
            Return _IsNew
        End Get
        Set(ByVal value As Boolean)
            _IsNew = value
        End Set
    End Property

    'This flag tells that the edited property is for OT API update
    Private _IsOTApiRequest As Boolean = False
    ''' <summary>
    ''' Drives the stamping logic in HasChanged. The setter acts only when this value flips.
    ''' </summary>
    Private _HasChanged As Boolean = False
    ''' <summary>
    ''' Filled by the caller before HasChanged is set during an API request. The modified date is
    ''' copied into ModifiedDate only when it is not NullDate.
    ''' </summary>
    Public _otApiCreatedDate As Date = NullDate
    Public _otApiModifedDate As Date = NullDate
    Public Property IsOTApiRequest As Boolean
        Get
            Return _IsOTApiRequest
        End Get
        Set(ByVal value As Boolean)
            _IsOTApiRequest = value
        End Set
    End Property

    ''' <summary>
    ''' With no binding installed the note is always editable, so a note without a manager accepts
    ''' every edit.
    ''' </summary>
    Public ReadOnly Property IsEditable As Boolean
        Get
            If _editableBinding IsNot Nothing Then
                Return _editableBinding.Invoke()
            End If
            Return True
        End Get
    End Property

    Public Property editableBinding As Func(Of Boolean)

    ''' <summary>
    ''' Assigned only through the ILockableObject property below, which also wires IsEditable to
    ''' this manager.
    ''' </summary>
    Private WithEvents manager As NoteManager
    Private Property managerLockable As ILockableManager(Of Note) Implements ILockableObject(Of Note).manager
        Get
            Return manager
        End Get
        Set(value As ILockableManager(Of Note))
            Me.manager = value
            If (Me.manager IsNot Nothing) Then
                ' The lambda reads the manager field each time it runs. If the manager is later
                ' cleared, the binding stays in place but IsEditable turns True again.
                Me.editableBinding = Function() manager Is Nothing OrElse manager.IsEditable
            End If
        End Set
    End Property

    ''' <summary>
    ''' A brand-new row marked IsNew. _identity stays 0 until the row receives an id.
    ''' </summary>
    Public Sub New()
        Dim newMatter As New tblNote
        NotesTable = newMatter
        IsNew = True
    End Sub

    ''' <summary>
    ''' Wraps an existing row and captures its id at once. IsNew keeps its default of False.
    ''' </summary>
    Public Sub New(NoteTable As tblNote)
        Me.NotesTable = NoteTable
        Me._identity = Me.AppointmentID
    End Sub

    ''' <summary>
    ''' The setter casts to tblNote, so any other object type throws, while Nothing is accepted.
    ''' </summary>
    Public Overrides Property DataSource As Object
        Get
            Return NotesTable
        End Get
        Set(ByVal value As Object)
            NotesTable = CType(value, tblNote)
        End Set
    End Property

    Public Property HasChanged As Boolean
        Get
            Return _HasChanged
        End Get
        Set(ByVal Value As Boolean)
            ' Stamps and severity change only when the flag flips, and the stamps only when it
            ' is set. A second edit while it is already True leaves ModifiedBy and ModifiedDate
            ' as they were. Both stamps go through setters that skip the write when the note is
            ' not editable.
            If _HasChanged <> Value Then
                ' The flag is written before the stamps below. The ModifiedBy and ModifiedDate
                ' setters never touch HasChanged, so stamping starts no further change tracking.
                _HasChanged = Value
                If Value Then
                    ModifiedBy = OTMy.EmployeeID
                    ' During an API request the stored date comes from _otApiModifedDate. If that
                    ' field is still NullDate, ModifiedDate is left as it was rather than set to
                    ' Now.
                    If IsOTApiRequest Then
                        If Not _otApiModifedDate.Equals(Utility.NullDate) Then
                            ModifiedDate = _otApiModifedDate
                        End If
                    Else
                        ModifiedDate = Date.Now
                    End If
                End If
                If Value Then
                    ' Only lifts a zero severity to Minor. Setters that follow with Major or
                    ' Moderate override it, and a higher existing level is kept.
                    If ChangeSeverity = 0 Then
                        ChangeSeverity = SeverityLevel.Minor
                    End If
                Else
                    ' Clearing the flag resets the severity, so the next change starts counting
                    ' again from None.
                    ChangeSeverity = SeverityLevel.None
                End If
            End If
        End Set
    End Property

#Region "Calendar"

    Private _recid As Integer

    Public Overloads Property ResourceID As Integer
        Get
            Return _recid
        End Get
        Set(ByVal value As Integer)
            _recid = value
        End Set
    End Property


    Public Property AppointmentID As Integer
        Get
            ' Unlike ContactID, this getter does not guard against a missing row.
            Return nz(NotesTable.fldNoteID, 0)
        End Get
        Set(ByVal value As Integer)
            NotesTable.fldNoteID = value
        End Set
    End Property

    Public Property ContactID As Integer Implements ICalendarEvent.ContactID
        Get
            If NotesTable IsNot Nothing Then
                Return nz(NotesTable.fldContactID, 0)
            Else
                ' Nothing converts to 0 for an Integer, so a note without a row reports ContactID
                ' 0.
                Return Nothing
            End If

        End Get
        Set(ByVal value As Integer)
            ' ContactID, subject, memo, date and employee changes always leave the note at Major,
            ' whatever level it had before.
            If IsEditable AndAlso ContactID <> value Then
                NotesTable.fldContactID = value
                HasChanged = True
                ChangeSeverity = LinqLayer.SeverityLevel.Major
            End If
        End Set
    End Property

    Public Property EditString As String
        Get
            Return nz(NotesTable.fldNoteSubject, "")
        End Get
        Set(ByVal value As String)
            If IsEditable AndAlso EditString <> value Then
                NotesTable.fldNoteSubject = value
                HasChanged = True
                ' DataChanged fires before the severity is raised to Major, so a handler that
                ' reads ChangeSeverity at this point sees the earlier level.
                RaiseEvent DataChanged(Me)
                ChangeSeverity = LinqLayer.SeverityLevel.Major
            End If
        End Set
    End Property

    Public ReadOnly Property Display As String
        Get
            Dim s As String = ""
            ' The result is optional initials, then the company and subject, with the type
            ' description between them when a type is set. For example, with initials and type 4
            ' it reads initials, company, the description of type 4 and the subject, joined by " -
            ' ".
            If ShowInitialsOnDisplay Then
                s = String.Format("{0} ", DataStoreRepository.GetEmployeeInitials(EmployeeID))
            End If
            If TypeID IsNot Nothing AndAlso TypeID > 0 Then
                s += String.Format("{0} - {1} - {2}", GetCompanyName(ContactID), DataStoreRepository.GetScheduleTypeDescription(TypeID), Me.EditString)
            Else
                s += String.Format("{0} - {1}", GetCompanyName(ContactID), Me.EditString)
            End If
            Return s
        End Get
    End Property

    Public Property Notes As String
        Get
            Return nz(NotesTable.fldNoteMemo, "")
        End Get
        Set(ByVal value As String)
            If IsEditable AndAlso Notes <> value Then
                NotesTable.fldNoteMemo = value
                HasChanged = True
                ChangeSeverity = LinqLayer.SeverityLevel.Major
            End If
        End Set
    End Property

    Public Property NoteDate As Date
        Get
            Return nz(NotesTable.fldNoteDate, NullDate)
        End Get
        Set(ByVal value As Date)
            If IsEditable AndAlso NoteDate <> value Then
                NotesTable.fldNoteDate = value
                HasChanged = True
                ChangeSeverity = LinqLayer.SeverityLevel.Major
            End If
        End Set
    End Property

    Public Property NoteTime As Date
        Get
            Return nz(NotesTable.fldNoteTime, NullDate)
        End Get
        Set(ByVal value As Date)
            If IsEditable AndAlso NoteTime <> value Then
                NotesTable.fldNoteTime = value
                HasChanged = True
                ' A time-only change lifts the severity to Moderate but never lowers an earlier
                ' Major.
                If ChangeSeverity < SeverityLevel.Moderate Then
                    ChangeSeverity = LinqLayer.SeverityLevel.Moderate
                End If
            End If
        End Set
    End Property

    Public Property NoteBegin As Date
        Get
            ' Rebuilt on every read from the two columns through StealTime.
            Return StealTime(NoteDate, NoteTime)
        End Get
        Set(ByVal value As Date)
            ' Writes the full value into both the date and the time column. Each of those setters
            ' does its own editable and change check, and DataChanged is raised even when neither
            ' column changed or the note is locked.
            NoteDate = value
            NoteTime = value
            RaiseEvent DataChanged(Me)
        End Set
    End Property

    Public Property EmployeeID As Integer Implements ICalendarEvent.EmployeeID
        Get
            Return nz(NotesTable.fldEmployeeID, 0)
        End Get
        Set(ByVal value As Integer)
            If IsEditable AndAlso EmployeeID <> value Then
                NotesTable.fldEmployeeID = value
                HasChanged = True
                ChangeSeverity = LinqLayer.SeverityLevel.Major
            End If
        End Set
    End Property

    Public Property SentToTimeCard As Boolean
        Get
            Return nz(NotesTable.fldSentToTimeCard, False)
        End Get
        Set(ByVal value As Boolean)
            ' The flag, the created fields, the audit text and the Outlook fields below are
            ' written whenever the note is editable. Their setters skip the change check and leave
            ' HasChanged alone, so none of them marks the note dirty.
            If IsEditable Then
                NotesTable.fldSentToTimeCard = value
            End If
        End Set
    End Property

    Public Property ModifiedDate As Date
        Get
            Return nz(NotesTable.fldModifiedDate, NullDate)
        End Get
        Set(ByVal value As Date)
            ' Both stamp setters skip writes of an unchanged value and leave HasChanged alone,
            ' which keeps them safe to call from inside the HasChanged setter.
            If IsEditable AndAlso ModifiedDate <> value Then
                NotesTable.fldModifiedDate = value
            End If
        End Set
    End Property

    Public Property ModifiedBy As Integer
        Get
            Return nz(NotesTable.fldModifiedBy, 0)
        End Get
        Set(ByVal value As Integer)
            If IsEditable AndAlso ModifiedBy <> value Then
                NotesTable.fldModifiedBy = value
            End If
        End Set
    End Property

    Public Property CreatedDate As Date
        Get
            Return nz(NotesTable.fldCreatedDate, NullDate)
        End Get
        Set(ByVal value As Date)
            If IsEditable Then
                NotesTable.fldCreatedDate = value
            End If
        End Set
    End Property

    Public Property CreatedBy As Integer
        Get
            Return nz(NotesTable.fldCreatedBy, 0)
        End Get
        Set(ByVal value As Integer)
            If IsEditable Then
                NotesTable.fldCreatedBy = value
            End If
        End Set
    End Property

    Public Property Audit As String
        Get
            Return nz(NotesTable.fldAudit, "")
        End Get
        Set(ByVal value As String)
            If IsEditable Then
                NotesTable.fldAudit = value
            End If
        End Set
    End Property

    Public Property OutlookDirty As Boolean
        Get
            Return nz(NotesTable.fldOutlookDirty, False)
        End Get
        Set(ByVal value As Boolean)
            If IsEditable Then
                NotesTable.fldOutlookDirty = value
            End If
        End Set
    End Property

    Public Property OutlookEntryID As String
        Get
            Return nz(NotesTable.fldOutlookEntryID, "")
        End Get
        Set(ByVal value As String)
            If IsEditable Then
                NotesTable.fldOutlookEntryID = value
            End If
        End Set
    End Property

    Public Property OutlookLastModified As Date
        Get
            Return nz(NotesTable.fldOutlookLastModified, NullDate)
        End Get
        Set(ByVal value As Date)
            If IsEditable Then
                NotesTable.fldOutlookLastModified = value
            End If
        End Set
    End Property

    Public Property TypeID As Integer? Implements ICalendarEvent.TypeID
        Get
            ' An empty type reads back as 0 rather than Nothing, so callers test for a type with
            ' TypeID > 0.
            Return nz(_NotesTable.EventTypeID, 0)
        End Get
        Set(ByVal value As Integer?)

            ' A Nullable comparison with Nothing yields Nothing, so clearing a stored type is
            ' checked on its own.
            If Me.IsEditable AndAlso (TypeID <> value OrElse (value Is Nothing AndAlso _NotesTable.EventTypeID IsNot Nothing)) Then

                Me._NotesTable.EventTypeID = value
                Me.HasChanged = True
                RaiseEvent DataChanged(Me)
                ' A type change lifts the severity only to Minor and never lowers a Moderate or
                ' Major already recorded.
                If ChangeSeverity < SeverityLevel.Minor Then
                    ChangeSeverity = SeverityLevel.Minor
                End If

            End If


        End Set
    End Property


    Public ReadOnly Property EventTypeDescription As String
        Get
            ' The criteria string is built from TypeID, so a note without a type looks up id 0. A
            ' missing row yields "".
            Return nz(DLookup("fldScheduleColorDescription", "valTblScheduleColor", "fldScheduleColorID = " & TypeID), "")
        End Get
    End Property


    Public Property ReminderOn As Boolean
        Get
            Return nz(_NotesTable.ReminderOn, False)
        End Get
        Set(ByVal value As Boolean)
            If IsEditable AndAlso ReminderOn <> value Then
                _NotesTable.ReminderOn = value
                HasChanged = True
            End If
        End Set
    End Property

    Public Property ActivityListEmployeeID As Integer?
        Get
            ' Like TypeID, this reads 0 when the column is empty, never Nothing.
            Return nz(_NotesTable.ActivityListEmployeeID, 0)
        End Get
        Set(ByVal value As Integer?)
            ' Same Nullable rule as TypeID.
            If Me.IsEditable AndAlso (ActivityListEmployeeID <> value OrElse (value Is Nothing AndAlso _NotesTable.ActivityListEmployeeID IsNot Nothing)) Then
                _NotesTable.ActivityListEmployeeID = value
                HasChanged = True
            End If
        End Set
    End Property

    Public Property ActivityValue As Integer
        Get
            ' An unset value reads as 1, and with ActivityUnit defaulting to 3 an untouched note
            ' reads as 1 Days.
            Return nz(_NotesTable.ActivityValue, 1)
        End Get
        Set(ByVal value As Integer)
            If IsEditable AndAlso ActivityValue <> value Then
                _NotesTable.ActivityValue = value
                HasChanged = True
            End If
        End Set
    End Property

    Public Property ActivityUnit As Integer
        Get
            Return nz(_NotesTable.ActivityUnit, 3)
        End Get
        Set(ByVal value As Integer)
            If IsEditable AndAlso ActivityUnit <> value Then
                _NotesTable.ActivityUnit = value
                HasChanged = True
            End If
        End Set
    End Property

    Public ReadOnly Property ActivityUnitString As String
        Get
            ' Units 1 and 2 map to Minutes and Hours. Both 3 and any unknown code read as Days.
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

    Public Property Completed As Boolean Implements ICalendarEvent.Completed
        Get
            Return nz(_NotesTable.Completed, False)
        End Get
        Set(ByVal value As Boolean)
            ' This setter has no IsEditable check. The completion fields are always written, but
            ' the ModifiedBy and ModifiedDate stamps still obey the lock.
            If value <> Completed Then
                _NotesTable.Completed = value
                If value Then
                    ' Completing records the current employee and Now in both the time and the
                    ' date column. Uncompleting clears them back to 0 and NullDate.
                    CompletedStaffID = GetEmployeeID()
                    CompletedTime = DateTime.Now
                    CompletedDate = DateTime.Now
                Else
                    CompletedStaffID = 0
                    CompletedTime = NullDate
                    CompletedDate = NullDate
                End If

                ' Handlers run after the completion columns are written but before the severity
                ' becomes Major and before HasChanged is set here. The CompletedStaffID setter
                ' above has usually set HasChanged already.
                If value Then
                    RaiseEvent NoteCompleted(Me)
                    RaiseEvent DataChanged(Me)
                Else
                    RaiseEvent NoteUnCompleted(Me)
                    RaiseEvent DataChanged(Me)
                End If

                ChangeSeverity = SeverityLevel.Major
                HasChanged = True
            End If
        End Set
    End Property

    Public Property CompletedStaffID As Integer
        Get
            Return nz(_NotesTable.CompletedStaffID, 0)
        End Get
        Set(ByVal value As Integer)
            ' These three setters also ignore IsEditable and mark the note changed whenever the
            ' value differs.
            If value <> CompletedStaffID Then
                _NotesTable.CompletedStaffID = value
                HasChanged = True
            End If
        End Set
    End Property

    Public Property CompletedDate As Date
        Get
            Return nz(_NotesTable.CompletedDate, NullDate)
        End Get
        Set(ByVal value As Date)
            If value <> CompletedDate Then
                _NotesTable.CompletedDate = value
                HasChanged = True
            End If
        End Set
    End Property

    Public Property CompletedTime As Date
        Get
            Return nz(_NotesTable.CompletedTime, NullDate)
        End Get
        Set(ByVal value As Date)
            If value <> CompletedTime Then
                _NotesTable.CompletedTime = value
                HasChanged = True
            End If
        End Set
    End Property

    Public ReadOnly Property CreatedByString As String
        Get
            ' Each read of these initials strings runs a fresh lookup with no caching. An id of 0
            ' or an unknown id yields "".
            Return nz(DLookup("fldInitials", "tblEmployees", "fldEmployeeID = " & CreatedBy), "")
        End Get
    End Property

    Public ReadOnly Property CreatedDateString As String
        Get
            If CreatedDate <> NullDate Then
                Return CreatedDate.ToShortDateString()
            Else
                Return ""
            End If
        End Get
    End Property

    Public ReadOnly Property ModifiedByString As String
        Get
            Return nz(DLookup("fldInitials", "tblEmployees", "fldEmployeeID = " & ModifiedBy), "")
        End Get
    End Property


    Public ReadOnly Property ModifiedDateString As String
        Get
            If ModifiedDate <> NullDate Then
                Return ModifiedDate.ToShortDateString()
            Else
                Return ""
            End If
        End Get
    End Property

    Public ReadOnly Property CompletedByString As String
        Get
            Return nz(DLookup("fldInitials", "tblEmployees", "fldEmployeeID = " & CompletedStaffID), "")
        End Get
    End Property

    Public ReadOnly Property CompletedDateString As String
        Get
            If CompletedDate <> NullDate Then
                Return CompletedDate.ToShortDateString()
            Else
                Return ""
            End If
        End Get
    End Property

    Public Property TimeString As String
        Get
            If NoteTime <> NullDate Then
                Return NoteTime.ToShortTimeString()
            Else
                Return ""
            End If
        End Get
        Set(ByVal value As String)
            If IsEditable Then
                Dim t As Date = New Date
                Try
                    ' NoteTime is set only when ValidateTime accepts the text and fills t.
                    ' Rejected text leaves the time as it was.
                    If ValidateTime(value, t, Nothing) Then
                        NoteTime = t
                    End If
                Catch ex As Exception
                    ' The error is shown, unless the UI is disabled, and then logged. It is not
                    ' rethrown, so the caller sees the note unchanged with no exception.
                    If Not DisableUI Then MsgBox(ex.Message)
                    HandleExceptionXML(ex)
                End Try
            End If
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

    Public ReadOnly Property MemoString As String
        Get
            ' Each of LF, tab and CR becomes its own space, so a CRLF turns into two spaces. For
            ' example, "a" CR LF "b" becomes "a  b".
            Return Notes.Replace(vbLf, " ").Replace(vbTab, " ").Replace(vbCr, " ")
        End Get
    End Property

    Public Property ShowOnCalendar As Boolean
        Get
            Return nz(NotesTable.ShowOnCalendar, False)
        End Get
        Set(ByVal value As Boolean)
            ' An empty column is always written, even when the value equals the False it reads as,
            ' so the first assignment stores an explicit value.
            If NotesTable.ShowOnCalendar Is Nothing OrElse
        ShowOnCalendar <> value Then
                NotesTable.ShowOnCalendar = value
                HasChanged = True
                ' These stamps are applied on every change, not just when HasChanged flips, and
                ' they always use Date.Now, even for API requests. The stamp setters still honour
                ' IsEditable.
                ModifiedBy = OTMy.EmployeeID
                ModifiedDate = Date.Now
                RaiseEvent DataChanged(Me)
                If ChangeSeverity < SeverityLevel.Moderate Then
                    ChangeSeverity = SeverityLevel.Moderate
                End If
            End If
        End Set
    End Property

    Public Property IsAllDay As Boolean
        Get
            Return nz(NotesTable.IsCalendarReminder, False)
        End Get
        Set(ByVal value As Boolean)
            ' Stored in the IsCalendarReminder column, with the same first-write rule as
            ' ShowOnCalendar. It raises no severity beyond the Minor that HasChanged may set.
            If NotesTable.IsCalendarReminder Is Nothing OrElse
        IsAllDay <> value Then
                NotesTable.IsCalendarReminder = value
                HasChanged = True
                ModifiedBy = OTMy.EmployeeID
                ModifiedDate = Date.Now
                RaiseEvent DataChanged(Me)
            End If
        End Set
    End Property

    ''' <summary>
    ''' BudgetHours, ActualHours and ProjectID live only on this object and are never written to the
    ''' row.
    ''' </summary>
    Public Property BudgetHours As Double Implements ICalendarEvent.BudgetHours

    Public Property ActualHours As Double Implements ICalendarEvent.ActualHours

    Private _fakeproperty1 As Integer?
    Public Property ProjectID As Integer? Implements ICalendarEvent.ProjectID
        Get
            Return _fakeproperty1
        End Get
        Set(ByVal value As Integer?)
            _fakeproperty1 = value
        End Set
    End Property

    Private ReadOnly Property ColorID As EventType.TelerikColors
        Get
            Dim retval As Integer = 0

            ' The lock makes the ContainsKey check and the Add a single step, so two threads
            ' cannot both add the same type. Dictionary.Add throws on a duplicate key. The
            ' database lookups run while the lock is held.
            SyncLock ScheduleManager.schdColorLock
                If ScheduleManager.SchdColors.ContainsKey(Me.TypeID) Then
                    retval = ScheduleManager.SchdColors(Me.TypeID)
                Else
                    ' If TelerikColorID is 0, the older color number is mapped through
                    ' EventType.getMatch. When that number is also 0, the result is Unspecified.
                    retval = nz(DLookup("TelerikColorID", "valtblScheduleColor", "fldScheduleColorID = " & Me.TypeID), 0)
                    If retval = 0 Then
                        Dim temp = nz(DLookup("fldScheduleColorNumber", "valtblScheduleColor", "fldScheduleColorID = " & Me.TypeID), 0)
                        If temp = 0 Then retval = EventType.TelerikColors.Unspecified Else retval = EventType.getMatch(temp)
                    End If
                    ' The result is cached even when it is Unspecified, so later notes of the same
                    ' type skip both lookups.
                    ScheduleManager.SchdColors.Add(Me.TypeID, retval)
                End If
            End SyncLock


            Return retval
        End Get
    End Property

    Public ReadOnly Property Tag As Object
        Get
            Return Me
        End Get
    End Property

    Public ReadOnly Property BackColor As System.Drawing.Color
        Get
            Return EventType.getColorValue(Me.ColorID)
        End Get
    End Property

    Private Shared _ico As System.Drawing.Image
    Public ReadOnly Property BackImage As System.Drawing.Image
        Get
            Return _ico
        End Get
    End Property

    Private Shared _doc As System.Drawing.Image
    Public ReadOnly Property DocImage As System.Drawing.Image
        Get
            Return _doc
        End Get
    End Property

    Public ReadOnly Property ForeColor As System.Drawing.Color
        Get
            Dim backColorValue As System.Drawing.Color = BackColor
            ' Every note gets the same dark grey text colour whatever its background. Reading
            ' BackColor here still runs the ColorID lookup.
            Return System.Drawing.Color.FromArgb(71, 71, 71)
        End Get
    End Property

    Public Property IsPermanent As Boolean
        Get
            Return nz(_NotesTable.IsPermanent, False)
        End Get
        Set(ByVal value As Boolean)
            ' No IsEditable check applies here. An empty column is always written, just as in
            ' ShowOnCalendar.
            If _NotesTable.IsPermanent Is Nothing OrElse value <> _NotesTable.IsPermanent Then
                _NotesTable.IsPermanent = value
                HasChanged = True
            End If
        End Set
    End Property

    ''' <summary>
    ''' Read by Display to decide whether the employee's initials lead the text.
    ''' </summary>
    Friend Property ShowInitialsOnDisplay As Boolean

#End Region

    Public Overrides Function ToString() As String
        ' For example, a note with id 12 for contact 5 gives "LinqLayer.Note : NoteID=12,
        ' ContactID=5".
        Return String.Format("LinqLayer.Note : NoteID={0}, ContactID={1}", Me.AppointmentID, Me.ContactID)
    End Function


    Protected Overrides Sub Dispose(disposing As Boolean)

        If Not disposedValue Then

            ' Releasing the row means later reads through NotesTable fail, except for ContactID,
            ' which returns 0.
            Me.NotesTable = Nothing

        End If
        disposedValue = True
    End Sub

End Class
