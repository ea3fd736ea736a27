Imports System
Imports System.Drawing
Imports System.Data

Imports otSchedCommon

Partial Public Class ToDo
    Inherits ManagedDTO
    Implements ICalendarEvent
    Public Delegate Sub ToDoEventHandler(ByRef sender As ToDo)
    ''' <summary>
    ''' Backing row for every data property. It must be set before any data property is read,
    ''' because AppointmentID is the only getter that checks it for Nothing.
    ''' </summary>
    Private _ToDoTable As tblToDo
    Private _CheckListItems As CheckListManager
    ''' <summary>
    ''' Cached identity, where zero means not yet known. Identity keeps retrying AppointmentID until
    ''' the row has a nonzero ID, then keeps that value even if the row is replaced later.
    ''' </summary>
    Private _identity As Integer
    ''' <summary>
    ''' Raised only by the Completed setter, after the completion stamps are written and before the
    ''' checklist items are marked complete.
    ''' </summary>
    Public Event ToDoCompleted As ToDoEventHandler
    Public Event ToDoUnCompleted As ToDoEventHandler

    ''' <summary>
    ''' Raised by the setters for subject, begin and end, hours, type, completion and the calendar
    ''' flags. EditString and TypeID raise it on every assignment, even when nothing changed.
    ''' </summary>
    Public Event DataChanged(ByVal obj As ICalendarEvent) Implements ICalendarEvent.DataChanged

    ''' <summary>
    ''' Set True only by the parameterless constructor; the row constructor leaves it False.
    ''' </summary>
    Public Property IsNew As Boolean

#Region "XML API Properties"
    Public Property IsOTApiRequest As Boolean = False
    Public _otApiCreatedDate As Date = NullDate
    Public _otApiModifedDate As Date = NullDate
#End Region
    ''' <summary>
    ''' Builds a fresh row and fills defaults through the normal setters. Their change checks run,
    ''' so the new object may already have HasChanged set before the caller touches it. The current
    ''' employee from Utility.GetEmployeeID fills the creator and owner fields. The reminder
    ''' defaults to value 15 with unit 1, which ReminderUnitString shows as Minutes.
    ''' </summary>
    Public Sub New()
        IsNew = True
        ToDoTable = New tblToDo
        CreatedBy = Utility.GetEmployeeID()
        CreatedByID = Utility.GetEmployeeID()
        EmployeeID = Utility.GetEmployeeID()
        CreatedDate = Now
        ReminderOn = True
        ReminderDateTime = (Me.ToDoDate.Date)
        Popup = True
        Me.ReminderUnit = 1
        Me.ReminderValue = 15
    End Sub
    ''' <summary>
    ''' Wraps an existing row without assigning any field, so no setter runs. The identity is
    ''' captured right away from the row's ID.
    ''' </summary>
    Public Sub New(ByVal tdTable As tblToDo)
        MyBase.New()
        ToDoTable = tdTable
        _identity = AppointmentID
    End Sub
    Public Overrides ReadOnly Property Identity As Integer Implements ICalendarEvent.Identity
        Get
            ' The row reads 0 until it carries a nonzero ID, so the cache is only filled on the
            ' first nonzero read.
            If _identity = 0 Then
                _identity = AppointmentID
            End If

            Return _identity
        End Get
    End Property

    ''' <summary>
    ''' Loaded once per type from resources and returned to every instance by BackImage and
    ''' DocImage.
    ''' </summary>
    Private Shared _ico As Image = My.Resources.ico_todo
    Private Shared _doc As Image = My.Resources.Icon_Folder
    ''' <summary>
    ''' Gives generic access to the row. Assigning anything other than a tblToDo or Nothing makes
    ''' CType throw an InvalidCastException.
    ''' </summary>
    Public Overrides Property DataSource() As Object
        Get
            Return ToDoTable
        End Get
        Set(ByVal Value As Object)
            ToDoTable = CType(Value, tblToDo)
        End Set
    End Property
    Public Property ToDoTable As tblToDo
        Get
            Return _ToDoTable
        End Get
        Set(ByVal value As tblToDo)
            _ToDoTable = value
        End Set
    End Property
    ''' <summary>
    ''' Comes from fldToDoID, and is 0 when the row or the column is empty. The setter discards
    ''' assignments, so the ID can only change through the row itself.
    ''' </summary>
    Public Property AppointmentID As Integer
        Get
            If ToDoTable IsNot Nothing Then
                Return Utility.nz(ToDoTable.fldToDoID, 0)
            End If
            Return Nothing
        End Get
        Set(ByVal value As Integer)

        End Set
    End Property
    Public Property ContactID As Integer Implements ICalendarEvent.ContactID
        Get
            Return Utility.nz(ToDoTable.fldToDoContactID, 0)
        End Get
        Set(value As Integer)
            If Me.ContactID <> value Then Me.HasChanged = True
            ToDoTable.fldToDoContactID = value
            ' Set to Major on every assignment, even an unchanged one, replacing whatever level
            ' was recorded before.
            ChangeSeverity = SeverityLevel.Major
        End Set
    End Property
    Public Property Notes As String
        Get
            Return Utility.nz(ToDoTable.fldToDoNotes, "")
        End Get
        Set(value As String)
            If Notes <> value Then Me.HasChanged = True
            ToDoTable.fldToDoNotes = value
            ChangeSeverity = SeverityLevel.Major
        End Set
    End Property

    Public Property EditString As String
        Get
            Return Utility.nz(ToDoTable.fldToDoSubject, "")
        End Get
        Set(value As String)
            ' Subjects longer than 100 characters are cut to the first 100; a 130-character text
            ' keeps characters 1 to 100. The check reads value.Length, so Nothing cannot be
            ' assigned here.
            If value.Length > 100 Then
                value = value.Substring(0, 100)
            End If
            If EditString <> value Then Me.HasChanged = True
            ToDoTable.fldToDoSubject = value
            RaiseEvent DataChanged(Me)
            ChangeSeverity = SeverityLevel.Major

        End Set
    End Property
    ''' <summary>
    ''' Builds the calendar caption: optional initials and a space, company name, type description
    ''' when a type is set, then the subject, joined with " - ". With initials "AB" and type 4 it
    ''' gives "AB Company - Description - Subject"; with no type it gives "AB Company - Subject".
    ''' When initials are off, sVal stays Nothing, which VB string concatenation treats as empty.
    ''' </summary>
    Public ReadOnly Property Display As String
        Get
            Dim sVal As String
            If ShowInitialsOnDisplay Then
                sVal = String.Format("{0} ", DataStoreRepository.GetEmployeeInitials(EmployeeID))
            End If
            If TypeID IsNot Nothing AndAlso TypeID > 0 Then
                Return sVal + String.Format("{0} - {1} - {2}", Utility.GetCompanyName(ContactID), DataStoreRepository.GetScheduleTypeDescription(TypeID), EditString)
            Else
                sVal = sVal + String.Format("{0} - {1}", Utility.GetCompanyName(ContactID), EditString)
            End If

            Return sVal
        End Get
    End Property
    Public Property ToDoDate As Date
        Get
            Return Utility.nz(ToDoTable.fldToDoDate, Utility.NullDate)
        End Get
        Set(ByVal Value As Date)
            If Me.ToDoDate <> Value.Date Then Me.HasChanged = True
            ToDoTable.fldToDoDate = Value.Date
            ChangeSeverity = SeverityLevel.Major

        End Set
    End Property

    Public Property ToDoTime As Date
        Get
            Return Utility.nz(ToDoTable.fldToDoTime, Utility.NullDate)
        End Get
        Set(ByVal Value As Date)
            ' Stores only hours and minutes on a fixed base date, dropping the value's own date
            ' and its seconds. Any value at 14:37:52 is stored as base date plus 14 h 37 min, so
            ' two values that differ only in seconds compare equal here.
            Dim newTime As New DateTime(1899, 12, 30)
            newTime = newTime.AddHours(Value.Hour).AddMinutes(Value.Minute)
            If Me.ToDoTime <> newTime Then Me.HasChanged = True
            ToDoTable.fldToDoTime = newTime
            ChangeSeverity = SeverityLevel.Major
        End Set
    End Property

    Public Property BeginTime As Date
        Get
            ' Rejoins the separate date and time columns through Utility.StealTime.
            Return Utility.StealTime(Me.ToDoDate, Me.ToDoTime)

        End Get
        Set(ByVal Value As Date)
            ToDoDate = Value
            ToDoTime = Value
            RaiseEvent DataChanged(Me)

        End Set
    End Property
    Public Property EndTime As Date
        Get
            ' Derived, not stored: begin plus BudgetHours. A begin of 09:00 with 2.5 budget hours
            ' gives 11:30.
            Return Me.BeginTime.AddHours(BudgetHours)

        End Get
        Set(ByVal Value As Date)
            ' Turns an end into a duration measured from the current BeginTime. An end of 11:30
            ' against a begin of 09:00 stores 2.5 BudgetHours, and an end before the begin stores
            ' negative hours. Set BeginTime first, or the end is measured from the old begin.
            Dim td As TimeSpan = Value.Subtract(Me.BeginTime)
            Me.BudgetHours = td.TotalHours
            RaiseEvent DataChanged(Me)

        End Set
    End Property
    Public Property EmployeeID As Integer Implements ICalendarEvent.EmployeeID
        Get
            Return Utility.nz(ToDoTable.fldToDoEmployeeID, 0)
        End Get
        Set(value As Integer)
            If EmployeeID <> value Then Me.HasChanged = True
            ToDoTable.fldToDoEmployeeID = value
            ChangeSeverity = SeverityLevel.Major
        End Set
    End Property
    Public ReadOnly Property EmployeeString As String

        Get
            Return Utility.GetStaffFullName(Me.EmployeeID)
        End Get

    End Property

    Public Property Priority As Integer
        Get
            Return Utility.nz(ToDoTable.fldToDoPriority, 0)
        End Get
        Set(value As Integer)
            ' Like most later setters, Priority only marks HasChanged and leaves ChangeSeverity
            ' alone.
            If Priority <> value Then Me.HasChanged = True
            ToDoTable.fldToDoPriority = value
        End Set
    End Property

    Public Property Completed As Boolean Implements ICalendarEvent.Completed
        Get
            Return Utility.nz(ToDoTable.fldToDoCompleted, False)
        End Get
        Set(value As Boolean)
            ' Acts only when the flag actually changes. Reassigning the same value writes no
            ' stamps, raises no events and touches no checklist items.
            If Me.Completed <> value Then
                ' The flag is written before the checklist rule is tested, which is why the
                ' blocking branch below must reset it.
                ToDoTable.fldToDoCompleted = value
                HasChanged = True
                ChangeSeverity = SeverityLevel.Major

                ' This check runs only when completing. When it blocks, the flag
                ' is left False and the completion stamps are cleared. Neither event is
                ' raised, but HasChanged stays set.
                If value AndAlso MyCompany.Cache.MyCompany2.CompleteCheckListBeforeTask Then

                    ' An open item is any checklist entry whose Completed is False. Reading
                    ' CheckListItems here may create the manager for the first time.
                    If Me.CheckListItems.Where(Function(c) c.Completed = False).Count <> 0 Then

                        'Completing To-Do - Checklist Items exist and not all complete
                        ToDoTable.fldToDoCompleted = False
                        Me.CompletedStaffID = 0
                        Me.CompletedDate = Utility.NullDate
                        Me.CompletedTime = Utility.NullDate
                        If DisableUI = False Then
                            MsgBox("You must complete all Checklist items for this To-Do before completing the To-Do", MsgBoxStyle.Information, "PelriNor™")
                        End If
                        Exit Property
                    End If
                End If

                If value Then
                    'Task Completed
                    Me.CompletedStaffID = Utility.GetEmployeeID()
                    ' CompletedDate and CompletedTime both receive Now unchanged, so CompletedDate
                    ' also carries the time of day.
                    Me.CompletedDate = Now
                    Me.CompletedTime = Now
                    RaiseEvent ToDoCompleted(Me)
                    RaiseEvent DataChanged(Me)

                    'Complete all checklist items
                    For Each c As CheckList In Me.CheckListItems
                        If Me.CheckListItems.Count = 0 Then Exit For
                        ' Completing the to-do forces each checklist item complete, whatever its
                        ' state.
                        c.Completed = True
                    Next

                    ' The checklist is saved right away through its manager, separately from
                    ' whatever later persists the to-do row.
                    Me.CheckListItems.Save()
                Else
                    ' Uncompleting resets the stamps to 0 and NullDate; Nothing becomes 0 for an
                    ' Integer. The checklist items stay as they are.
                    Me.CompletedStaffID = Nothing
                    Me.CompletedDate = Utility.NullDate
                    Me.CompletedTime = Utility.NullDate
                    RaiseEvent ToDoUnCompleted(Me)
                    RaiseEvent DataChanged(Me)
                End If

            End If
        End Set
    End Property

    Public Property ToDoFor As String
        Get
            Return Utility.nz(ToDoTable.fldToDoFor, "")
        End Get
        Set(ByVal Value As String)
            If Me.ToDoFor <> Value Then Me.HasChanged = True
            ToDoTable.fldToDoFor = Value
        End Set
    End Property

    Public Property CompletedDate As Date
        Get
            Return Utility.nz(ToDoTable.fldToDoDateCompleted, Utility.NullDate)
        End Get
        Set(ByVal Value As Date)
            If Me.CompletedDate <> Value Then Me.HasChanged = True
            ToDoTable.fldToDoDateCompleted = Value
        End Set
    End Property

    Public Property ReminderOn As Boolean
        Get
            Return Utility.nz(ToDoTable.fldToDoReminderOn, False)
        End Get
        Set(ByVal Value As Boolean)
            If ReminderOn <> Value Then Me.HasChanged = True
            ToDoTable.fldToDoReminderOn = Value
        End Set
    End Property

    Public Property ReminderUnit As Integer
        Get
            Return Utility.nz(ToDoTable.fldToDoReminderUnit, 0)
        End Get
        Set(ByVal Value As Integer)
            If Me.ReminderUnit <> Value Then Me.HasChanged = True
            ToDoTable.fldToDoReminderUnit = Value

        End Set
    End Property
    Public ReadOnly Property ReminderUnitString As String

        Get
            ' 1 gives Minutes, 2 Hours and 3 Days. Any other code, including 0 from a null column,
            ' also reads as Days.
            Select Case Me.ReminderUnit
                Case 1 : Return "Minutes"
                Case 2 : Return "Hours"
                Case 3 : Return "Days"
                Case Else : Return "Days"
            End Select

        End Get

    End Property
    Public Property ReminderValue As Integer
        Get
            Return Utility.nz(ToDoTable.fldToDoReminderValue, 0)
        End Get
        Set(ByVal Value As Integer)
            If ReminderValue <> Value Then Me.HasChanged = True
            ToDoTable.fldToDoReminderValue = Value

        End Set
    End Property

    Public Property Results As String
        Get
            Return Utility.nz(ToDoTable.fldToDoResults, "")
        End Get
        Set(ByVal Value As String)
            If Me.Results <> Value Then Me.HasChanged = True
            ToDoTable.fldToDoResults = Value
            ' Raises the severity to at least Moderate but never lowers a higher level already
            ' recorded, unlike the core setters that assign Major outright.
            If Me.ChangeSeverity < SeverityLevel.Moderate Then
                Me.ChangeSeverity = SeverityLevel.Moderate
            End If

        End Set
    End Property
    Public Property ProjectID As Integer? Implements ICalendarEvent.ProjectID
        Get
            ' A null column reads as 0, not Nothing, so callers never see a null project here.
            Return Utility.nz(ToDoTable.fldToDoProjectID, 0)
        End Get
        Set(ByVal Value As Integer?)
            ' A Nothing value writes null to the column and counts as a change when the current
            ' project reads nonzero.
            If Value IsNot Nothing Then
                If ProjectID <> Value Then Me.HasChanged = True
                ToDoTable.fldToDoProjectID = Value
            Else
                If ProjectID Then Me.HasChanged = True
                ToDoTable.fldToDoProjectID = Value
            End If
        End Set
    End Property

    Public ReadOnly Property ProjectString As String
        Get
            ' ProjectID reads 0 for no project, so CInt always receives a number here.
            Return DataStoreRepository.GetProjectDescription(CInt(ProjectID))
        End Get

    End Property

    Public Property ToDoNew As Boolean
        Get
            Return Utility.nz(ToDoTable.fldToDoNew, False)
        End Get
        Set(ByVal Value As Boolean)
            If ToDoNew <> Value Then Me.HasChanged = True
            ToDoTable.fldToDoNew = Value

        End Set
    End Property

    Public Property ReminderDateTime As Date
        Get
            Return Utility.nz(ToDoTable.fldToDoReminderDateTime, Utility.NullDate)
        End Get
        Set(ByVal Value As Date)
            If Me.ReminderDateTime <> Value Then Me.HasChanged = True
            ToDoTable.fldToDoReminderDateTime = Value

        End Set
    End Property

    Public Property CreatedByID As Integer
        Get
            Return Utility.nz(ToDoTable.fldToDoCreatedByID, 0)
        End Get
        Set(value As Integer)
            If CreatedByID <> value Then Me.HasChanged = True
            ToDoTable.fldToDoCreatedByID = value

        End Set
    End Property

    Public Property Popup As Boolean
        Get
            Return Utility.nz(ToDoTable.fldToDoPopup, False)
        End Get
        Set(ByVal Value As Boolean)
            If Popup <> Value Then Me.HasChanged = True
            ToDoTable.fldToDoPopup = Value

        End Set
    End Property

    Public Property Recurring As Boolean
        Get
            Return Utility.nz(ToDoTable.fldToDoRecuring, False)
        End Get
        Set(ByVal Value As Boolean)
            If Recurring <> Value Then Me.HasChanged = True
            ToDoTable.fldToDoRecuring = Value

        End Set
    End Property
    Public Property Maker As Integer
        Get
            Return Utility.nz(ToDoTable.fldToDoMaker, 0)
        End Get
        Set(ByVal Value As Integer)
            If Maker <> Value Then Me.HasChanged = True
            ToDoTable.fldToDoMaker = Value

        End Set
    End Property

    Public Property HistoryID As Integer
        Get
            Return Utility.nz(ToDoTable.fldHistoryID, 0)
        End Get
        Set(ByVal Value As Integer)
            If HistoryID <> Value Then Me.HasChanged = True
            ToDoTable.fldHistoryID = Value

        End Set
    End Property
    Public Property SentToTimeCard As Boolean
        Get
            Return Utility.nz(ToDoTable.fldSentToTimeCard, False)
        End Get
        Set(ByVal Value As Boolean)
            If SentToTimeCard <> Value Then Me.HasChanged = True
            ToDoTable.fldSentToTimeCard = Value

        End Set
    End Property
#Region "Common"


    Public Property CreatedDate As Date
        Get
            Return Utility.nz(ToDoTable.fldCreatedDate, Utility.NullDate)

        End Get
        Set(ByVal Value As Date)
            If Me.CreatedDate <> Value Then Me.HasChanged = True
            ToDoTable.fldCreatedDate = Value

        End Set
    End Property
    Public Property IsArchived As Boolean
        Get
            Return Utility.nz(ToDoTable.IsArchived, False)

        End Get
        Set(ByVal Value As Boolean)
            If Me.IsArchived <> Value Then Me.HasChanged = True
            ToDoTable.IsArchived = Value

        End Set
    End Property
    Public Property IsDeleted As Boolean
        Get
            Return Utility.nz(ToDoTable.IsDeleted, False)

        End Get
        Set(ByVal Value As Boolean)
            If Me.IsDeleted <> Value Then Me.HasChanged = True
            ToDoTable.IsDeleted = Value

        End Set
    End Property
    Public Property IsDirty As Boolean
        Get
            Return Utility.nz(ToDoTable.IsDirty, False)

        End Get
        Set(ByVal Value As Boolean)
            If Me.IsDirty <> Value Then Me.HasChanged = True
            ToDoTable.IsDirty = Value

        End Set
    End Property

    Public Property IsPrivate As Boolean
        Get
            Return Utility.nz(ToDoTable.IsPrivate, False)

        End Get
        Set(ByVal Value As Boolean)
            If Me.IsPrivate <> Value Then Me.HasChanged = True
            ToDoTable.IsPrivate = Value

        End Set
    End Property
    Public Property UniqueID As Integer
        Get
            Return Utility.nz(ToDoTable.UniqueID, 0)

        End Get
        Set(ByVal Value As Integer)
            If Me.UniqueID <> Value Then Me.HasChanged = True
            ToDoTable.UniqueID = Value

        End Set
    End Property
    ''' <summary>
    ''' Duration used by the calendar; EndTime is computed from it.
    ''' </summary>
    Public Property BudgetHours As Double Implements ICalendarEvent.BudgetHours
        Get
            Return Utility.nz(ToDoTable.fldBudgetHours, 0.0)
        End Get
        Set(Value As Double)
            ' Nothing is written, raised or escalated when the value is unchanged.
            If BudgetHours <> Value Then
                Me.HasChanged = True
                ToDoTable.fldBudgetHours = Value
                RaiseEvent DataChanged(Me)
                If Me.ChangeSeverity < SeverityLevel.Moderate Then
                    Me.ChangeSeverity = SeverityLevel.Moderate
                End If
            End If
        End Set
    End Property
    Public Property ActualHours As Double Implements ICalendarEvent.ActualHours
        Get
            Return Utility.nz(ToDoTable.fldActualHours, 0.0)
        End Get
        Set(Value As Double)
            If ActualHours <> Value Then
                Me.HasChanged = True
                ToDoTable.fldActualHours = Value
                RaiseEvent DataChanged(Me)
            End If
        End Set
    End Property
    Public Property CreatedTime As Date

        Get
            Return Utility.nz(ToDoTable.fldCreatedTime, Utility.NullDate)
        End Get

        Set(ByVal Value As Date)
            If Me.CreatedTime <> Value Then Me.HasChanged = True
            ToDoTable.fldCreatedTime = Value
        End Set

    End Property
    Public Property CompletedTime As Date
        Get
            Return Utility.nz(ToDoTable.fldCompletedTime, Utility.NullDate)

        End Get
        Set(ByVal Value As Date)
            If Me.CompletedTime <> Value Then Me.HasChanged = True
            ToDoTable.fldCompletedTime = Value

        End Set
    End Property
    Public Property StartTime As Date
        Get
            Return Utility.nz(ToDoTable.fldStartTime, Utility.NullDate)

        End Get
        Set(ByVal Value As Date)
            If Me.StartTime <> Value Then Me.HasChanged = True
            ToDoTable.fldStartTime = Value

        End Set
    End Property
    Public Property StopTime As Date
        Get
            Return Utility.nz(ToDoTable.fldStopTime, Utility.NullDate)

        End Get
        Set(ByVal Value As Date)
            If Me.StopTime <> Value Then Me.HasChanged = True
            ToDoTable.fldStopTime = Value

        End Set
    End Property
    Public Property CreatedStaffID As Integer
        Get
            Return Utility.nz(ToDoTable.fldToDoCreatedStaffID, 0)

        End Get
        Set(ByVal Value As Integer)
            If Me.CreatedStaffID <> Value Then Me.HasChanged = True
            ToDoTable.fldToDoCreatedStaffID = Value
        End Set
    End Property
    Public Property EditedStaffID As Integer
        Get
            Return Utility.nz(ToDoTable.fldToDoEditedStaffID, 0)

        End Get
        Set(ByVal Value As Integer)
            If Me.EditedStaffID <> Value Then Me.HasChanged = True
            ToDoTable.fldToDoEditedStaffID = Value

        End Set
    End Property

    Public Property CompletedStaffID As Integer
        Get
            Return Utility.nz(ToDoTable.fldToDoCompletedStaffID, 0)

        End Get
        Set(ByVal Value As Integer)
            If Me.CompletedStaffID <> Value Then Me.HasChanged = True
            ToDoTable.fldToDoCompletedStaffID = Value

        End Set
    End Property

    Public Property EditedDateTime As Date
        Get
            Return Utility.nz(ToDoTable.fldToDoEditedDateTime, Utility.NullDate)

        End Get
        Set(ByVal Value As Date)
            ' EditedDateTime, ModifiedDate and ModifiedBy are written only when HasChanged is
            ' already True. Assign them after the data setters: on an unchanged object they are
            ' dropped without notice.
            If HasChanged Then
                ToDoTable.fldToDoEditedDateTime = Value

            End If
        End Set
    End Property
    Public Property ModifiedDate As Date
        Get
            Return Utility.nz(ToDoTable.fldModifiedDate, Utility.NullDate)

        End Get
        Set(ByVal Value As Date)
            If HasChanged Then
                ToDoTable.fldModifiedDate = Value

            End If
        End Set
    End Property

    Public Property ModifiedBy As Integer
        Get
            Return Utility.nz(ToDoTable.fldModifiedBy, 0)

        End Get
        Set(ByVal Value As Integer)
            If HasChanged Then
                ToDoTable.fldModifiedBy = Value
            End If
        End Set
    End Property
    Public Property CreatedBy As Integer
        Get
            Return Utility.nz(ToDoTable.fldCreatedBy, 0)
        End Get
        Set(ByVal value As Integer)
            If CreatedBy <> value Then Me.HasChanged = True
            ToDoTable.fldCreatedBy = value
        End Set
    End Property
    Public Property PhoneNumber As String
        Get
            Return Utility.nz(ToDoTable.fldPhoneNumber, "")
        End Get
        Set(ByVal Value As String)
            ' An empty value is ignored, so the number cannot be cleared through this property.
            If Value.IsNullOrEmpty() = False Then
                ' Both sides pass through StripNumber, so inputs that reduce to the same text do
                ' not count as a change. The column is still rewritten in formatted form either
                ' way.
                If Utility.StripNumber(Me.PhoneNumber) <> Utility.StripNumber(Value) Then Me.HasChanged = True
                ToDoTable.fldPhoneNumber = Utility.FormatPhoneNumber(Utility.StripNumber(Value))
            End If
        End Set
    End Property
    Public Property Audit As String
        Get
            Return Utility.nz(ToDoTable.fldAudit, "")
        End Get
        Set(ByVal Value As String)
            If Me.Audit <> Value Then Me.HasChanged = True
            ToDoTable.fldAudit = Value

        End Set
    End Property
    Public Property TypeID As Integer? Implements ICalendarEvent.TypeID
        Get
            ' If maps a null column to 0, so TypeID never returns Nothing to callers.
            Return If(ToDoTable.fldEventTypeID, 0)

        End Get
        Set(value As Integer?)
            ' A Nothing value is stored as 0 rather than null, so it then reads the same as no
            ' type. DataChanged fires on each assignment in both branches.
            If value IsNot Nothing Then
                If TypeID <> value Then Me.HasChanged = True
                ToDoTable.fldEventTypeID = value
                RaiseEvent DataChanged(Me)
            Else
                If TypeID Then Me.HasChanged = True
                ToDoTable.fldEventTypeID = 0
                RaiseEvent DataChanged(Me)


            End If


        End Set
    End Property
    Public ReadOnly Property EventTypeDescription As String
        Get
            ' Reads the description from the schedule color lookup table by TypeID, and returns an
            ' empty string when no row matches.
            Return Utility.nz(Utility.DLookup("fldScheduleColorDescription", "valTblScheduleColor", "fldScheduleColorID = " & TypeID), "")

        End Get
    End Property
    Public Property OutlookEntryID As String
        Get
            Return Utility.nz(ToDoTable.fldOutlookEntryID, "")
        End Get
        Set(ByVal Value As String)
            If Me.OutlookEntryID <> Value Then Me.HasChanged = True
            ToDoTable.fldOutlookEntryID = Value

        End Set
    End Property
    Public Property OutlookDirty As Boolean
        Get
            Return Utility.nz(ToDoTable.fldOutlookDirty, False)
        End Get
        Set(ByVal Value As Boolean)
            If OutlookDirty <> Value Then Me.HasChanged = True
            ToDoTable.fldOutlookDirty = Value
        End Set
    End Property
    Public Property OutlookLastModified As Date
        Get
            Return Utility.nz(ToDoTable.fldOutlookLastModified, Utility.NullDate)
        End Get
        Set(ByVal Value As Date)
            If Me.OutlookLastModified <> Value Then Me.HasChanged = True
            ToDoTable.fldOutlookLastModified = Value
        End Set
    End Property

    Public Property RecurOn As Boolean
        Get
            Return Utility.nz(ToDoTable.RecurOn, False)

        End Get
        Set(ByVal Value As Boolean)
            If RecurOn <> Value Then Me.HasChanged = True
            ToDoTable.RecurOn = Value

        End Set
    End Property
    ''' <summary>
    ''' A null column reads as 3; RecurValue likewise reads as 1 when null.
    ''' </summary>
    Public Property RecurUnit As Integer
        Get
            Return Utility.nz(ToDoTable.RecurUnit, 3)

        End Get
        Set(ByVal Value As Integer)
            If RecurUnit <> Value Then Me.HasChanged = True
            ToDoTable.RecurUnit = Value

        End Set
    End Property
    Public Property RecurValue As Integer
        Get
            Return Utility.nz(ToDoTable.RecurValue, 1)

        End Get
        Set(ByVal Value As Integer)
            If RecurValue <> Value Then Me.HasChanged = True
            ToDoTable.RecurValue = Value

        End Set
    End Property

    Public Property RecurToDoID As Integer
        Get
            Return Utility.nz(_ToDoTable.RecurToDoID, 0)

        End Get
        Set(ByVal Value As Integer)
            If RecurToDoID <> Value Then Me.HasChanged = True
            _ToDoTable.RecurToDoID = Value

        End Set
    End Property
    Public Property ToDoDueDate As Date
        Get
            Return Utility.nz(_ToDoTable.fldToDoDueDate, Utility.NullDate)

        End Get
        Set(ByVal Value As Date)
            If ToDoDueDate <> Value Then Me.HasChanged = True
            _ToDoTable.fldToDoDueDate = Value

        End Set
    End Property
    Public Property ActivityUnit As Integer
        Get
            ' A null column reads as 3, which AcitvityUnitString shows as Days; ActivityValue
            ' reads as 1 when null.
            Return Utility.nz(ToDoTable.fldActivityUnit, 3)
        End Get
        Set(ByVal Value As Integer)
            If ActivityUnit <> Value Then Me.HasChanged = True
            ToDoTable.fldActivityUnit = Value
        End Set
    End Property

    Public ReadOnly Property AcitvityUnitString As String
        Get
            ' Uses the same mapping as ReminderUnitString, with every unknown code shown as Days.
            Select Case ActivityUnit
                Case 1 : Return "Minutes"
                Case 2 : Return "Hours"
                Case 3 : Return "Days"
                Case Else : Return "Days"
            End Select

        End Get

    End Property
    Public Property ActivityValue As Integer
        Get
            Return Utility.nz(ToDoTable.fldActivityValue, 1)
        End Get
        Set(ByVal Value As Integer)
            If ActivityValue <> Value Then Me.HasChanged = True
            ToDoTable.fldActivityValue = Value

        End Set
    End Property
    Public ReadOnly Property CreatedByString As String
        Get
            ' Looks up the creator's initials in the employee table by CreatedBy, and returns an
            ' empty string when no row matches.
            Return Utility.nz(Utility.DLookup("fldInitials", "tblEmployees", "fldEmployeeID = " & CreatedBy), "")

        End Get
    End Property
    Public ReadOnly Property CreatedDateString As String
        Get
            ' NullDate marks an unset date, and the string properties turn it into an empty string
            ' instead of formatting it.
            If CreatedDate <> Utility.NullDate Then
                Return CreatedDate.ToShortDateString()
            Else
                Return ""
            End If
        End Get
    End Property
    Public ReadOnly Property ModifiedByString As String
        Get
            Return Utility.nz(Utility.DLookup("fldInitials", "tblEmployees", "fldEmployeeID = " & Me.ModifiedBy), "")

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
            Return Utility.nz(Utility.DLookup("fldInitials", "tblEmployees", "fldEmployeeID = " & Me.CompletedStaffID), "")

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
            ' Text that Utility.ValidateTime rejects is ignored, leaving the time unchanged; on
            ' success dt holds the parsed time. Any exception shows a message box only when
            ' DisableUI is False, is always passed to HandleExceptionXML, and never reaches the
            ' caller.
            Try
                Dim dt As Date = Utility.NewDate
                If Utility.ValidateTime(value, dt, Nothing) Then
                    If CDate(TodoTimeString) <> dt Then Me.HasChanged = True
                    ToDoTime = dt
                End If
            Catch ex As Exception
                If DisableUI = False Then
                    MsgBox(ex.Message)
                End If
                HandleExceptionXML(ex)
            End Try
        End Set
    End Property
    Public ReadOnly Property StartTimeString As String
        Get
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
#End Region

    Public Property CheckListItems As CheckListManager

        Get
            ' Created on first access with the AppointmentID of that moment and kept afterwards. A
            ' manager built while the ID is still 0 stays tied to 0 unless it is replaced through
            ' the setter.
            If _CheckListItems Is Nothing Then
                _CheckListItems = New CheckListManager(AppointmentID, CheckListOwner.ToDo)
            End If
            Return _CheckListItems
        End Get

        Set(value As CheckListManager)
            _CheckListItems = value
        End Set

    End Property
#Region "ICalendarEvent"

    Public Property ShowOnCalendar As Boolean
        Get
            Return Utility.nz(ToDoTable.ShowOnCalendar, False)
        End Get
        Set(ByVal Value As Boolean)
            ' Also writes when the column is still null. The first assignment therefore always
            ' stamps and raises, even if the value matches the False that a null reads as.
            If ToDoTable.ShowOnCalendar Is Nothing OrElse ShowOnCalendar <> Value Then
                ToDoTable.ShowOnCalendar = Value
                Me.HasChanged = True
                ' HasChanged was set just above, so the ModifiedBy and ModifiedDate setters accept
                ' these stamps.
                ModifiedBy = OTMy.MyNamespace.EmployeeID
                ModifiedDate = Now
                RaiseEvent DataChanged(Me)
                If Me.ChangeSeverity < SeverityLevel.Moderate Then
                    Me.ChangeSeverity = SeverityLevel.Moderate
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Backed by the IsCalendarReminder column, with the same null-first and stamping rules as
    ''' ShowOnCalendar.
    ''' </summary>
    Public Property IsAllDay As Boolean
        Get
            Return Utility.nz(ToDoTable.IsCalendarReminder, False)
        End Get
        Set(ByVal Value As Boolean)
            If ToDoTable.IsCalendarReminder Is Nothing OrElse IsAllDay <> Value Then
                ToDoTable.IsCalendarReminder = Value
                Me.HasChanged = True
                ModifiedBy = OTMy.MyNamespace.EmployeeID
                ModifiedDate = Now
                RaiseEvent DataChanged(Me)
                If Me.ChangeSeverity < SeverityLevel.Moderate Then
                    Me.ChangeSeverity = SeverityLevel.Moderate
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Resolves the display color for the event type, cached per TypeID in
    ''' ScheduleManager.SchdColors.
    ''' </summary>
    Private ReadOnly Property ColorID As EventType.TelerikColors
        Get
            Dim iColor As Integer = 0
            ' The lookup and the insert run under the shared lock, so another thread cannot add
            ' the same TypeID between ContainsKey and Add.
            SyncLock ScheduleManager.schdColorLock
                If ScheduleManager.SchdColors.ContainsKey(TypeID) Then
                    iColor = ScheduleManager.SchdColors(TypeID)
                Else
                    ' On a cache miss the fallback order is: the direct color ID column, then the
                    ' color number mapped through EventType.getMatch, then 8 when both read 0.
                    iColor = Utility.nz(Utility.DLookup("TelerikColorID", "valtblScheduleColor", "fldScheduleColorID = " & TypeID), 0)

                    If iColor = 0 Then
                        Dim iCol = Utility.nz(Utility.DLookup("fldScheduleColorNumber", "valtblScheduleColor", "fldScheduleColorID = " & TypeID), 0)
                        If iCol = 0 Then
                            iColor = 8
                        Else
                            iColor = EventType.getMatch(iCol)
                        End If
                    End If

                    ' The result is cached even when it came from the fallback, so later reads for
                    ' the same type skip the database.
                    ScheduleManager.SchdColors.Add(TypeID, iColor)

                End If

            End SyncLock
            Return iColor

        End Get

    End Property

    Public ReadOnly Property Tag As Object
        Get
            Return Me

        End Get
    End Property
    Private _recid As Integer

    ''' <summary>
    ''' Kept only in memory; it is not a row column and is not persisted with the to-do.
    ''' </summary>
    Public Property ResourceID As Integer
        Get
            Return _recid
        End Get
        Set(Value As Integer)
            _recid = Value
        End Set
    End Property

    ''' <summary>
    ''' Each read goes through ColorID and so takes the shared lock.
    ''' </summary>
    Public ReadOnly Property BackColor As Color
        Get
            Return EventType.getColorValue(Me.ColorID)
        End Get
    End Property
    Public ReadOnly Property BackImage As Image
        Get
            Return _ico
        End Get
    End Property

    Public ReadOnly Property DocImage As Image
        Get
            Return _doc
        End Get
    End Property
    ''' <summary>
    ''' Returns the same dark gray for every event type, whatever BackColor is.
    ''' </summary>
    Public ReadOnly Property ForeColor As Color
        Get
            Dim back As Color = Me.BackColor
            Return Color.FromArgb(71, 71, 71)

        End Get
    End Property

    ''' <summary>
    ''' When True, Display prefixes the owner's initials.
    ''' </summary>
    Public Property ShowInitialsOnDisplay As Boolean


#End Region

    Public ReadOnly Property ContactNameString As String
        Get
            ' Returns an empty string when there is no contact, which skips the company lookup for
            ' ID 0.
            If Utility.nz(ToDoTable.fldToDoContactID, 0) <> 0 Then
                Return Utility.GetCompanyName(ToDoTable.fldToDoContactID)
            Else
                Return ""
            End If

        End Get
    End Property

    Private disposedValue As Boolean

    Protected Overrides Sub Dispose(disposing As Boolean)
        If Not disposedValue Then

            ToDoTable = Nothing

        End If
        disposedValue = True
    End Sub

End Class
