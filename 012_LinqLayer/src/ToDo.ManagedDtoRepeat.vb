Imports System.Drawing
Imports System.ComponentModel

Public Class ToDo
    Inherits ManagedDTO
    Implements ICalendarEvent

#Region "Global Matchings Vars"

    Private Shared _ico As Image = My.Resources.ico_todo  'Our custom icon for schedule items.
    Private Shared _doc As Image = My.Resources.Icon_Folder
    ''' <summary>
    ''' Set at the end of Dispose so a repeated Dispose call skips its body.
    ''' </summary>
    Private disposedValue As Boolean        ' To detect redundant calls IDisposable
    ''' <summary>
    ''' The row most properties read and write through; it must be assigned before those properties
    ''' are used, and Dispose clears it.
    ''' </summary>
    Private _ToDoTable As tblToDo
    ''' <summary>
    ''' Filled lazily by the CheckListItems getter, or replaced through its setter.
    ''' </summary>
    Private _CheckListItems As CheckListManager
    Private _recid As Integer
#End Region

#Region "New"
    ''' <summary>
    ''' _HasChanged is cleared first, but the defaults below go through the normal setters, which
    ''' may set HasChanged again when a default differs from what the new row holds.
    ''' </summary>
    Public Sub New()
        _HasChanged = False
        IsNew = True                                ' turn on the new flag which will tell the ToDoManager to put this object in the collection.
        ' Must come before any property assignment, because every setter below writes into this
        ' row.
        ToDoTable = New tblToDo
        CreatedBy = Utility.GetEmployeeID
        ' CreatedBy and CreatedByID write two different columns, fldCreatedBy and
        ' fldToDoCreatedByID, and both get the current employee.
        CreatedByID = Utility.GetEmployeeID()
        EmployeeID = Utility.GetEmployeeID()
        CreatedDate = Date.Now
        ReminderOn = True
        ReminderDateTime = ToDoDate.Date
        Popup = True
        ' Unit 1 reads as "Minutes" in ReminderUnitString, so the default reminder is 15 minutes.
        ReminderUnit = 1
        ReminderValue = 15
    End Sub
    ''' <summary>
    ''' Adopts an existing row. The identity is read at once, so a row whose fldToDoID is still 0
    ''' gives identity 0, which the Identity getter retries later.
    ''' </summary>
    Public Sub New(tdTable As tblToDo)
        _HasChanged = False
        ToDoTable = tdTable
        _identity = AppointmentID()
    End Sub

#End Region

#Region "Events"
    ''' <summary>
    ''' sender is passed ByRef, so a handler could replace the caller's reference.
    ''' </summary>
    Public Delegate Sub ToDoEventHandler(ByRef sender As ToDo)
    Public Event ToDoCompleted As ToDoEventHandler
    Public Event ToDoUnCompleted As ToDoEventHandler
    ''' <summary>
    ''' Raised by the setters that change calendar display: EditString, BeginTime, EndTime,
    ''' BudgetHours, ActualHours, TypeID, ShowOnCalendar, IsAllDay and Completed.
    ''' </summary>
    Public Event DataChanged As ICalendarEventEventHandler Implements ICalendarEvent.DataChanged
#End Region

#Region "Binding Properties"

    ''' <summary>
    ''' Indicates that this object is a new object.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>
    ''' Only to be used by the objects Manager Class See Contact class vs ContactManager class
    ''' </remarks>
    Public Property IsNew As Boolean

    ''' <summary>
    ''' Retries AppointmentID while the cached identity is 0, for example for a new row before its
    ''' ID is set. Once a nonzero value is cached it is never read again.
    ''' </summary>
    Public Overrides ReadOnly Property Identity As Integer
        Get
            If _identity = 0 Then
                _identity = Me.AppointmentID
            End If
            Return _identity
        End Get
    End Property


#Region "Properties"
#Region "Data Access Objects"

    ''' <summary>
    ''' Exposes the row as Object for ICalendarEvent. The setter casts with CType, so assigning
    ''' anything that is not a tblToDo throws InvalidCastException.
    ''' </summary>
    Public Overrides Property DataSource() As Object Implements ICalendarEvent.DataSource
        Get
            Return ToDoTable
        End Get
        Set(ByVal value As Object)
            ToDoTable = CType(value, tblToDo)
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
#End Region

#Region "Upon Initial Load"

    Public Property AppointmentID As Integer Implements ICalendarEvent.Identity
        Get
            ' The only getter here that checks for a missing row; with none attached it returns 0.
            If ToDoTable IsNot Nothing Then
                Return CType(nz(ToDoTable.fldToDoID, 0), Integer)
            Else
                Return 0
            End If
        End Get
        Set(ByVal value As Integer)

        End Set
    End Property

    ''' <summary>
    ''' This is the setter pattern most properties follow: compare with the current value before
    ''' writing, so HasChanged only flips on a real change. The ChangeSeverity line, though, runs
    ''' even when the value is the same.
    ''' </summary>
    Public Property ContactID As Integer Implements ICalendarEvent.ContactID
        Get
            Return nz(ToDoTable.fldToDoContactID, 0)
        End Get
        Set(ByVal value As Integer)
            If ContactID <> value Then
                HasChanged = True
            End If
            ToDoTable.fldToDoContactID = value
            ChangeSeverity = SeverityLevel.Major
        End Set
    End Property

    Public Property Notes As String Implements ICalendarEvent.Notes
        Get
            Return nz(ToDoTable.fldToDoNotes, "")
        End Get
        Set(ByVal value As String)
            ' VB string comparison treats Nothing and "" as equal, so replacing an empty note with
            ' Nothing does not flag a change.
            If Notes <> value Then
                HasChanged = True
            End If
            ToDoTable.fldToDoNotes = value
            ChangeSeverity = SeverityLevel.Major
        End Set
    End Property

    Public Property EditString As String Implements ICalendarEvent.EditString
        Get
            Return nz(ToDoTable.fldToDoSubject, "")
        End Get
        Set(ByVal value As String)
            ' Length is read directly, so the setter expects a non-Nothing string. A 120-character
            ' subject is cut to its first 100 characters before the comparison and the write.
            If value.Length > 100 Then
                value = value.Substring(0, 100)
            End If
            If EditString <> value Then
                HasChanged = True
            End If
            ToDoTable.fldToDoSubject = value
            ' DataChanged is raised even when the subject did not change.
            RaiseEvent DataChanged(Me)
            ChangeSeverity = SeverityLevel.Major
        End Set
    End Property
    Public Property ShowInitialsOnDisplay As Boolean
    ''' <summary>
    ''' Builds the calendar caption from optional initials, company, optional schedule type and
    ''' subject. With initials on and TypeID 4, the result is "Initials Company - TypeDescription -
    ''' Subject". With TypeID 0 and initials off, it is "Company - Subject".
    ''' </summary>
    Public ReadOnly Property Display As String Implements ICalendarEvent.Display
        Get
            ' Stays Nothing when initials are off; VB's & operator treats Nothing as an empty
            ' string, so the concatenation below still works.
            Dim sdisplay As String
            If ShowInitialsOnDisplay Then
                sdisplay = String.Format("{0} ", DataStoreRepository.GetEmployeeInitials(EmployeeID))
            End If
            ' The TypeID getter substitutes 0 for a null column, so in practice the > 0 test
            ' decides which format is used.
            If TypeID IsNot Nothing AndAlso TypeID > 0 Then
                sdisplay = sdisplay & String.Format("{0} - {1} - {2}", GetCompanyName(ContactID), DataStoreRepository.GetScheduleTypeDescription(TypeID), EditString)
            Else
                sdisplay = sdisplay & String.Format("{0} - {1}", GetCompanyName(ContactID), EditString)
            End If
            Return sdisplay
        End Get
    End Property
    Public Property ToDoDate As Date
        Get
            Return nz(ToDoTable.fldToDoDate, NullDate)
        End Get
        Set(ByVal value As Date)
            ' Only the date part is stored and compared, so assigning the same day at 14:30 does
            ' not flag a change and stores midnight.
            If ToDoDate <> value.Date Then
                HasChanged = True
            End If
            ToDoTable.fldToDoDate = value.Date
            ChangeSeverity = SeverityLevel.Major
        End Set
    End Property
    Public Property ToDoTime As Date
        Get
            Return nz(ToDoTable.fldToDoTime, NullDate)
        End Get
        Set(ByVal value As Date)
            ' The time is rebased onto a fixed base day, keeping hours and minutes only. A value
            ' of 14:35:50 on any day is stored as the base day at 14:35, and the seconds are
            ' dropped.
            Dim d As New Date(1899, 12, 30)
            d = d.AddHours(value.Hour).AddMinutes(value.Minute)
            If ToDoTime <> d Then
                HasChanged = True
            End If
            ToDoTable.fldToDoTime = d
            ChangeSeverity = SeverityLevel.Major

        End Set
    End Property
    Public Property BeginTime As Date Implements ICalendarEvent.BeginTime
        Get
            ' Merges the separate date and time columns back into one instant through StealTime.
            Return StealTime(ToDoDate, ToDoTime)
        End Get
        Set(ByVal value As Date)
            ToDoDate = value
            ToDoTime = value
            RaiseEvent DataChanged(Me)
        End Set
    End Property

    Public Property EndTime As Date Implements ICalendarEvent.EndTime
        Get
            ' EndTime is not stored; it is derived from BudgetHours. For example, a begin of 09:00
            ' plus 2.5 budget hours gives 11:30.
            Return BeginTime.AddHours(BudgetHours)
        End Get
        Set(ByVal value As Date)
            ' Stored as the hour difference from the current BeginTime. Setting the end to 11:30
            ' against a 09:00 begin stores 2.5, and an end before the begin stores a negative
            ' number. When moving both, set BeginTime first, because this reads the existing
            ' begin.
            BudgetHours = value.Subtract(BeginTime).TotalHours
            RaiseEvent DataChanged(Me)
        End Set
    End Property
    Public Property EmployeeID As Integer Implements ICalendarEvent.EmployeeID
        Get
            Return nz(ToDoTable.fldToDoEmployeeID, 0)
        End Get
        Set(ByVal value As Integer)
            If EmployeeID <> value Then
                HasChanged = True
            End If
            ToDoTable.fldToDoEmployeeID = value
            ChangeSeverity = SeverityLevel.Major
        End Set
    End Property
    Public ReadOnly Property EmployeeString As String
        Get
            Return GetStaffFullName(EmployeeID)
        End Get
    End Property
    ''' <summary>
    ''' Like many setters below, this one only flags HasChanged and leaves ChangeSeverity alone.
    ''' </summary>
    Public Property Priority As Integer
        Get
            Return nz(ToDoTable.fldToDoPriority, 0)
        End Get
        Set(ByVal value As Integer)
            If Priority <> value Then
                HasChanged = True
            End If
            ToDoTable.fldToDoPriority = value
        End Set
    End Property
    Public Property Completed As Boolean
        Get
            Return nz(ToDoTable.fldToDoCompleted, False)
        End Get
        Set(ByVal value As Boolean)
            ' Nothing runs unless the flag actually changes. The column is written first, and the
            ' refusal branch below may turn it back off.
            If Completed <> value Then
                ToDoTable.fldToDoCompleted = value
                HasChanged = True
                ChangeSeverity = SeverityLevel.Major
                Dim Complete As Boolean
                ' The checklist gate applies only when completing and only when the company
                ' setting asks for it. Reading CheckListItems may build the manager on first use.
                ' Complete is True when no item has Completed = False, which includes an empty
                ' list.
                If value AndAlso MyCompany.Cache(-1).MyCompany2.CompleteCheckListBeforeTask Then
                    Complete = (Me.CheckListItems.Where(Function(c) c.Completed = False).Count = 0)
                Else
                    Complete = True
                End If
                If Complete Then


                    If value Then
                        CompletedStaffID = Utility.GetEmployeeID
                        CompletedDate = Date.Now
                        CompletedTime = Date.Now
                        RaiseEvent ToDoCompleted(Me)
                        RaiseEvent DataChanged(Me)
                        ' Marks every checklist item done, then saves the manager once after the
                        ' loop.
                        For Each chk In Me.CheckListItems
                            If Me.CheckListItems.Count = 0 Then
                                Exit For
                            End If
                            chk.Completed = True
                        Next
                        Me.CheckListItems.Save()
                    Else
                        CompletedStaffID = 0
                        CompletedDate = NullDate
                        CompletedTime = NullDate
                        RaiseEvent ToDoUnCompleted(Me)
                        RaiseEvent DataChanged(Me)
                    End If
                Else
                    ' The completion is refused: the column goes back to False and the completion
                    ' fields are cleared. No events are raised, but HasChanged stays True from the
                    ' write above.
                    ToDoTable.fldToDoCompleted = False
                    CompletedStaffID = 0
                    CompletedDate = NullDate
                    CompletedTime = NullDate
                    MsgBox("You must complete all Checklist items for this To-Do before completing the To-Do", MsgBoxStyle.Information, "PelriNor WorkSpace™")
                End If
            End If
        End Set
    End Property

    Public Property ToDoFor As String
        Get
            Return nz(ToDoTable.fldToDoFor, "")
        End Get
        Set(ByVal value As String)
            If ToDoFor <> value Then
                HasChanged = True
            End If
            ToDoTable.fldToDoFor = value
        End Set
    End Property

    Public Property CompletedDate As Date
        Get
            Return nz(ToDoTable.fldToDoDateCompleted, NullDate)
        End Get
        Set(ByVal value As Date)
            ' Like most setters in this class, the column is written even when the value is equal;
            ' only the HasChanged flag depends on the comparison.
            If CompletedDate <> value Then
                HasChanged = True
            End If
            ToDoTable.fldToDoDateCompleted = value
        End Set
    End Property
    Public Property ReminderOn As Boolean
        Get
            Return nz(ToDoTable.fldToDoReminderOn, False)
        End Get
        Set(ByVal value As Boolean)
            If ReminderOn <> value Then
                HasChanged = True
            End If
            ToDoTable.fldToDoReminderOn = value
        End Set
    End Property
    Public Property ReminderUnit As Integer
        Get
            Return nz(ToDoTable.fldToDoReminderUnit, 0)
        End Get
        Set(ByVal value As Integer)
            If ReminderUnit <> value Then
                HasChanged = True
            End If
            ToDoTable.fldToDoReminderUnit = value
        End Set
    End Property
    Public ReadOnly Property ReminderUnitString As String
        Get
            ' Code 1 maps to Minutes, 2 to Hours, and 3 or any other value, including 0, to Days.
            Select Case ReminderUnit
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
    Public Property ReminderValue As Integer
        Get
            Return nz(ToDoTable.fldToDoReminderValue, 0)
        End Get
        Set(ByVal value As Integer)
            If ReminderValue <> value Then
                HasChanged = True
            End If
            ToDoTable.fldToDoReminderValue = value
        End Set
    End Property
    Public Property Results As String
        Get
            Return nz(ToDoTable.fldToDoResults, "")
        End Get
        Set(ByVal value As String)
            If Results <> value Then
                HasChanged = True
            End If
            ToDoTable.fldToDoResults = value
            ' Severity is raised to Moderate only when the current level is below the number 2, so
            ' a higher level set earlier is kept.
            If ChangeSeverity < 2 Then
                ChangeSeverity = SeverityLevel.Moderate
            End If
        End Set
    End Property
    Public Property ProjectID As Integer? Implements ICalendarEvent.ProjectID
        Get
            ' The getter substitutes 0, so callers see 0 rather than Nothing for a to-do with no
            ' project.
            Return CType(nz(ToDoTable.fldToDoProjectID, 0), Integer)
        End Get
        Set(ByVal value As Integer?)
            If value IsNot Nothing Then

                If ProjectID <> value Then
                    HasChanged = True
                End If
                ToDoTable.fldToDoProjectID = value
            Else
                ' A nonzero Integer converts to True here, so clearing the project flags a change
                ' only when an ID was set; the column then receives Nothing.
                If ProjectID Then
                    HasChanged = True
                End If
                ToDoTable.fldToDoProjectID = value
            End If
        End Set
    End Property
    Public ReadOnly Property ProjectString As String
        Get
            ' Looked up in the repository on every read; nothing is cached.
            Return (DataStoreRepository.GetProjectDescription(ProjectID))
        End Get

    End Property
    Public Property ToDoNew As Boolean
        Get
            Return nz(ToDoTable.fldToDoNew, False)
        End Get
        Set(ByVal value As Boolean)
            If ToDoNew <> value Then
                HasChanged = True
            End If
            ToDoTable.fldToDoNew = value
        End Set
    End Property
    Public Property ReminderDateTime As Date Implements ICalendarEvent.ReminderDateTime
        Get
            Return nz(ToDoTable.fldToDoReminderDateTime, NullDate)
        End Get
        Set(ByVal value As Date)
            If ReminderDateTime <> value Then
                HasChanged = True
            End If
            ToDoTable.fldToDoReminderDateTime = value
        End Set
    End Property
    Public Property CreatedByID As Integer
        Get
            Return nz(ToDoTable.fldToDoCreatedByID, 0)
        End Get
        Set(ByVal value As Integer)
            If CreatedByID <> value Then
                HasChanged = True
            End If
            ToDoTable.fldToDoCreatedByID = value
        End Set
    End Property
    Public Property Popup As Boolean
        Get
            Return nz(ToDoTable.fldToDoPopup, False)
        End Get
        Set(ByVal value As Boolean)
            If Popup <> value Then
                HasChanged = True
            End If
            ToDoTable.fldToDoPopup = value
        End Set
    End Property
    Public Property Recurring As Boolean Implements ICalendarEvent.Recurring
        Get
            Return nz(ToDoTable.fldToDoRecuring, False)
        End Get
        Set(ByVal value As Boolean)
            If Recurring <> value Then
                HasChanged = True
            End If
            ToDoTable.fldToDoRecuring = value
        End Set
    End Property
    Public Property Maker As Integer
        Get
            Return nz(ToDoTable.fldToDoMaker, 0)
        End Get
        Set(ByVal value As Integer)
            If Maker <> value Then
                HasChanged = True
            End If
            ToDoTable.fldToDoMaker = value
        End Set
    End Property
    Public Property HistoryID As Integer
        Get
            Return nz(ToDoTable.fldHistoryID, 0)
        End Get
        Set(ByVal value As Integer)
            If HistoryID <> value Then
                HasChanged = True
            End If
            ToDoTable.fldHistoryID = value
        End Set
    End Property
    Public Property SentToTimeCard As Boolean
        Get
            Return nz(ToDoTable.fldSentToTimeCard, False)
        End Get
        Set(ByVal value As Boolean)
            If SentToTimeCard <> value Then
                HasChanged = True
            End If
            ToDoTable.fldSentToTimeCard = value
        End Set
    End Property

    Public Property CreatedDate As Date
        Get
            Return nz(ToDoTable.fldCreatedDate, NullDate)
        End Get
        Set(ByVal value As Date)
            If CreatedDate <> value Then
                HasChanged = True
            End If
            ToDoTable.fldCreatedDate = value
        End Set
    End Property

    Public Property IsArchived As Boolean
        Get
            Return nz(ToDoTable.IsArchived, False)
        End Get
        Set(ByVal value As Boolean)
            If IsArchived <> value Then
                HasChanged = True
            End If
            ToDoTable.IsArchived = value
        End Set
    End Property

    Public Property IsDeleted As Boolean
        Get
            Return nz(ToDoTable.IsDeleted, False)
        End Get
        Set(ByVal value As Boolean)
            If IsDeleted <> value Then
                HasChanged = True
            End If
            ToDoTable.IsDeleted = value
        End Set
    End Property

    Public Property IsDirty As Boolean
        Get
            Return nz(ToDoTable.IsDirty, False)
        End Get
        Set(ByVal value As Boolean)
            If IsDirty <> value Then
                HasChanged = True
            End If
            ToDoTable.IsDirty = value
        End Set
    End Property

    Public Property IsPrivate As Boolean
        Get
            Return nz(ToDoTable.IsPrivate, False)
        End Get
        Set(ByVal value As Boolean)
            If IsPrivate <> value Then
                HasChanged = True
            End If
            ToDoTable.IsPrivate = value
        End Set
    End Property

    Public Property UniqueID As Integer
        Get
            Return nz(ToDoTable.UniqueID, 0)
        End Get
        Set(ByVal value As Integer)
            If UniqueID <> value Then
                HasChanged = True
            End If
            ToDoTable.UniqueID = value
        End Set
    End Property

#Region "Preschedule Properties"
    Public Property BudgetHours As Double Implements ICalendarEvent.BudgetHours
        Get
            Return nz(ToDoTable.fldBudgetHours, 0.0)
        End Get
        Set(value As Double)
            If BudgetHours <> value Then
                HasChanged = True
                ToDoTable.fldBudgetHours = value
                RaiseEvent DataChanged(Me)
                If ChangeSeverity < 2 Then
                    ChangeSeverity = SeverityLevel.Moderate
                End If
            End If

        End Set
    End Property
#End Region
#Region "Postschedule Properties"
    Public Property ActualHours As Double Implements ICalendarEvent.ActualHours
        Get
            Return nz(ToDoTable.fldActualHours, 0.0)
        End Get
        Set(value As Double)
            ' ActualHours also writes and raises DataChanged only on a real change, but it does
            ' not touch ChangeSeverity.
            If ActualHours <> value Then
                HasChanged = True
                ToDoTable.fldActualHours = value
                RaiseEvent DataChanged(Me)
            End If
        End Set
    End Property

    Public Property CreatedTime As Date
        Get
            Return nz(ToDoTable.fldCreatedTime, NullDate)
        End Get
        Set(ByVal value As Date)
            If CreatedTime <> value Then
                HasChanged = True
            End If
            ToDoTable.fldCreatedTime = value
        End Set
    End Property

    Public Property CompletedTime As Date
        Get
            Return nz(ToDoTable.fldCompletedTime, NullDate)
        End Get
        Set(ByVal value As Date)
            If CompletedTime <> value Then
                HasChanged = True
            End If
            ToDoTable.fldCompletedTime = value
        End Set
    End Property

    Public Property StartTime As Date
        Get
            Return nz(ToDoTable.fldStartTime, NullDate)
        End Get
        Set(ByVal value As Date)
            If StartTime <> value Then
                HasChanged = True
            End If
            ToDoTable.fldStartTime = value
        End Set
    End Property

    Public Property StopTime As Date
        Get
            Return nz(ToDoTable.fldStopTime, NullDate)
        End Get
        Set(ByVal value As Date)
            If StopTime <> value Then
                HasChanged = True
            End If
            ToDoTable.fldStopTime = value
        End Set
    End Property

    Public Property CreatedStaffID As Integer
        Get
            Return nz(ToDoTable.fldToDoCreatedStaffID, 0)
        End Get
        Set(ByVal value As Integer)
            If CreatedStaffID <> value Then
                HasChanged = True
            End If
            ToDoTable.fldToDoCreatedStaffID = value
        End Set
    End Property

    Public Property EditedStaffID As Integer
        Get
            Return nz(ToDoTable.fldToDoEditedStaffID, 0)
        End Get
        Set(ByVal value As Integer)
            If EditedStaffID <> value Then
                HasChanged = True
            End If
            ToDoTable.fldToDoEditedStaffID = value
        End Set
    End Property

    Public Property CompletedStaffID As Integer
        Get
            Return nz(ToDoTable.fldToDoCompletedStaffID, 0)
        End Get
        Set(ByVal value As Integer)
            If CompletedStaffID <> value Then
                HasChanged = True
            End If
            ToDoTable.fldToDoCompletedStaffID = value
        End Set
    End Property

    Public Property EditedDateTime As Date
        Get
            Return nz(ToDoTable.fldToDoEditedDateTime, NullDate)
        End Get
        Set(ByVal value As Date)
            ' These audit setters write only when HasChanged is already True. Callers must change
            ' the data first and then stamp EditedDateTime, ModifiedDate or ModifiedBy, or the
            ' stamp is silently dropped.
            If HasChanged Then
                ToDoTable.fldToDoEditedDateTime = value
            End If
        End Set
    End Property
    Public Property ModifiedDate As Date Implements ICalendarEvent.ModifiedDate
        Get
            Return nz(ToDoTable.fldModifiedDate, NullDate)
        End Get
        Set(ByVal value As Date)
            If HasChanged Then
                ToDoTable.fldModifiedDate = value
            End If
        End Set
    End Property

    Public Property ModifiedBy As Integer Implements ICalendarEvent.ModifiedBy
        Get
            Return nz(ToDoTable.fldModifiedBy, 0)
        End Get
        Set(ByVal value As Integer)
            If HasChanged Then
                ToDoTable.fldModifiedBy = value
            End If
        End Set
    End Property

    Public Property CreatedBy As Integer Implements ICalendarEvent.CreatedBy
        Get
            Return nz(ToDoTable.fldCreatedBy, 0)
        End Get
        Set(ByVal value As Integer)
            If CreatedBy <> value Then
                HasChanged = True
            End If
            ToDoTable.fldCreatedBy = value
        End Set
    End Property
    Public Property PhoneNumber As String
        Get
            Return nz(ToDoTable.fldPhoneNumber, "")
        End Get
        Set(ByVal value As String)
            ' Both sides are compared with formatting stripped, so "(555) 123-4567" against
            ' "5551234567" does not flag a change. The stored value is always reformatted from the
            ' digits.
            If StripNumber(PhoneNumber) <> StripNumber(value) Then
                HasChanged = True
            End If
            'We need to strip the phone to not include any formatiing. then we will replace it with formatting.
            ToDoTable.fldPhoneNumber = FormatPhoneNumber(StripNumber(value))
        End Set
    End Property
    Public Property Audit As String
        Get
            Return nz(ToDoTable.fldAudit, "")
        End Get
        Set(ByVal value As String)
            If Audit <> value Then
                HasChanged = True
            End If
            ToDoTable.fldAudit = value
        End Set
    End Property

    Public Property TypeID As Integer? Implements ICalendarEvent.TypeID
        Get
            ' Assigning to the property name sets the getter's return value. A null column becomes
            ' 0, so callers never get Nothing from this getter.
            TypeID = If(ToDoTable.fldEventTypeID, 0)
        End Get
        Set(ByVal value As Integer?)
            If value IsNot Nothing Then
                If TypeID <> value Then
                    HasChanged = True
                End If
                ToDoTable.fldEventTypeID = value
                RaiseEvent DataChanged(Me)
            Else
                ' Unlike ProjectID, clearing stores 0 instead of Nothing, and it flags a change
                ' only when the current type is nonzero. DataChanged is raised in both branches
                ' whether or not anything changed.
                If TypeID Then
                    HasChanged = True
                End If
                ToDoTable.fldEventTypeID = 0
                RaiseEvent DataChanged(Me)
            End If


        End Set
    End Property
    Public ReadOnly Property EventTypeDescription As String Implements ICalendarEvent.EventTypeDescription
        Get
            ' The criteria string is built by concatenating TypeID, which is always a number here,
            ' and every read runs a fresh DLookup.
            Return nz(DLookup("fldScheduleColorDescription", "valTblScheduleColor", "fldScheduleColorID = " & TypeID), "")
        End Get

    End Property

    Public Property OutlookEntryID As String
        Get
            Return nz(ToDoTable.fldOutlookEntryID, "")
        End Get
        Set(ByVal value As String)
            If OutlookEntryID <> value Then
                HasChanged = True
            End If
            ToDoTable.fldOutlookEntryID = value
        End Set
    End Property

    Public Property OutlookDirty As Boolean
        Get
            Return nz(ToDoTable.fldOutlookDirty, False)
        End Get
        Set(ByVal value As Boolean)
            If OutlookDirty <> value Then
                HasChanged = True
            End If
            ToDoTable.fldOutlookDirty = value
        End Set
    End Property

    Public Property OutlookLastModified As DateTime
        Get
            Return nz(ToDoTable.fldOutlookLastModified, NullDate)
        End Get
        Set(ByVal value As DateTime)
            If OutlookLastModified <> value Then
                HasChanged = True
            End If
            ToDoTable.fldOutlookLastModified = value
        End Set
    End Property

    Public Property RecurOn As Boolean
        Get
            Return nz(ToDoTable.RecurOn, False)
        End Get
        Set(ByVal value As Boolean)
            If RecurOn <> value Then
                HasChanged = True
            End If
            ToDoTable.RecurOn = value
        End Set
    End Property

    Public Property RecurUnit As Integer
        Get
            ' An unset recurrence reads as unit 3 with value 1, the same code that the unit
            ' strings render as Days.
            Return nz(ToDoTable.RecurUnit, 3)
        End Get
        Set(ByVal value As Integer)
            If RecurUnit <> value Then
                HasChanged = True
            End If
            ToDoTable.RecurUnit = value
        End Set
    End Property

    Public Property RecurValue As Integer
        Get
            Return nz(ToDoTable.RecurValue, 1)
        End Get
        Set(ByVal value As Integer)
            If RecurValue <> value Then
                HasChanged = True
            End If
            ToDoTable.RecurValue = value
        End Set
    End Property

    Public Property RecurToDoID As Integer
        Get
            Return nz(_ToDoTable.RecurToDoID, 0)
        End Get
        Set(ByVal value As Integer)
            If RecurToDoID <> value Then
                HasChanged = True
            End If
            _ToDoTable.RecurToDoID = value
        End Set
    End Property

    Public Property ToDoDueDate As Date
        Get
            Return nz(_ToDoTable.fldToDoDueDate, NullDate)
        End Get
        Set(ByVal value As Date)
            If ToDoDueDate <> value Then
                HasChanged = True
            End If
            _ToDoTable.fldToDoDueDate = value
        End Set
    End Property
    Public Property ActivityUnit As Integer
        Get
            ' An unset activity reads as unit 3 and value 1, mirroring the recurrence defaults.
            Return nz(ToDoTable.fldActivityUnit, 3)
        End Get
        Set(ByVal value As Integer)
            If ActivityUnit <> value Then
                HasChanged = True
            End If
            ToDoTable.fldActivityUnit = value
        End Set
    End Property
    Public ReadOnly Property AcitvityUnitString As String
        Get
            ' Uses the same code-to-label mapping as ReminderUnitString.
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
            Return nz(ToDoTable.fldActivityValue, 1)
        End Get
        Set(ByVal value As Integer)
            If ActivityValue <> value Then
                HasChanged = True
            End If
            ToDoTable.fldActivityValue = value
        End Set
    End Property

#End Region
#End Region

#End Region


    ''' <summary>
    ''' Employee Initials of person Who Created record
    ''' </summary>
    ''' <value></value>
    ''' <returns>Employee Initials</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property CreatedByString() As String
        Get
            ' Looks up initials by CreatedBy (fldCreatedBy), not by CreatedByID. The constructor
            ' sets both to the current employee, but imported rows may differ.
            Return nz(DLookup("fldInitials", "tblEmployees", "fldEmployeeID = " & CreatedBy), "")
        End Get
    End Property

    Public ReadOnly Property CreatedDateString() As String
        Get
            ' NullDate is turned into an empty string, so grids show a blank cell instead of the
            ' fallback date.
            If CreatedDate <> NullDate Then
                Return CreatedDate.ToShortDateString
            Else
                Return ""
            End If
        End Get
    End Property

    ''' <summary>
    ''' Employee Initials of Person who Last Modified record
    ''' </summary>
    ''' <value></value>
    ''' <returns>Employee Initials</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property ModifiedByString() As String
        Get
            Return nz(DLookup("fldInitials", "tblEmployees", "fldEmployeeID = " & ModifiedBy), "")
        End Get
    End Property

    Public ReadOnly Property ModifiedDateString() As String
        Get
            If ModifiedDate <> NullDate Then
                Return ModifiedDate.ToShortDateString
            Else
                Return ""
            End If
        End Get
    End Property

    ''' <summary>
    ''' Employee Initials of Person who Marked the Task Complete
    ''' </summary>
    ''' <value></value>
    ''' <returns>Employee Initials</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property CompletedByString() As String
        Get
            Return nz(DLookup("fldInitials", "tblEmployees", "fldEmployeeID = " & CompletedStaffID), "")
        End Get
    End Property

    Public ReadOnly Property CompletedDateString() As String
        Get
            If CompletedDate <> NullDate Then
                Return CompletedDate.ToShortDateString
            Else
                Return ""
            End If
        End Get
    End Property

    ''' <summary>
    ''' Resolves the color for TypeID once and caches it in ScheduleManager.SchdColors. Lookup order
    ''' is the stored color ID column, then fldScheduleColorNumber mapped through
    ''' EventType.getMatch, and 8 when both are 0. Later reads for the same type skip the database.
    ''' </summary>
    Private ReadOnly Property ColorID As EventType.TelerikColors Implements ICalendarEvent.ColorID
        Get
            Dim id As Integer = 0
            ' Holding the lock across the ContainsKey test and the Add keeps two callers of this
            ' getter from adding the same key, which would make Dictionary.Add throw.
            SyncLock ScheduleManager.schdColorLock
                If ScheduleManager.SchdColors.ContainsKey(TypeID) Then
                    id = ScheduleManager.SchdColors(TypeID)
                Else
                    id = nz(DLookup("TelerikColorID", "valtblScheduleColor", "fldScheduleColorID = " & TypeID), 0)
                    If id = 0 Then
                        Dim val = nz(DLookup("fldScheduleColorNumber", "valtblScheduleColor", "fldScheduleColorID = " & TypeID), 0)
                        If val = 0 Then

                            ' Used only when neither color column holds a nonzero value.
                            id = 8
                        Else
                            id = EventType.getMatch(val)
                        End If
                    End If
                    ScheduleManager.SchdColors.Add(TypeID, id)
                End If
            End SyncLock

            Return id
        End Get
    End Property
    Public Property TodoTimeString As String
        Get
            Return ToDoTime.ToShortTimeString
        End Get
        Set(ByVal value As String)
            Try
                Dim d As Date = NewDate
                If ValidateTime(value, d, Nothing) Then
                    If TodoTimeString <> d Then
                        HasChanged = True
                    End If
                    ToDoTime = d
                End If
            Catch ex As Exception
                ' Any exception is shown in a message box and swallowed, so the caller never sees
                ' a parse failure.
                MsgBox(ex.Message)
            End Try

        End Set
    End Property

    Public ReadOnly Property StartTimeString() As String
        Get
            ' StartTime and StopTime render as blank when unset, matching the date-string
            ' properties.
            If StartTime <> NullDate Then
                Return StartTime.ToShortTimeString
            Else
                Return ""
            End If
        End Get
    End Property

    Public ReadOnly Property StopTimeString() As String
        Get
            If StopTime <> NullDate Then
                Return StopTime.ToShortTimeString
            Else
                Return ""
            End If
        End Get
    End Property
    Public Property CheckListItems As CheckListManager
        Get
            ' Built on first read from the AppointmentID at that moment and reused afterward; a
            ' later change of ID does not rebuild it.
            If _CheckListItems Is Nothing Then
                _CheckListItems = New CheckListManager(AppointmentID, 2)
            End If
            Return _CheckListItems
        End Get
        Set(ByVal value As CheckListManager)
            _CheckListItems = value
        End Set
    End Property
#End Region
    Public Property ShowOnCalendar As Boolean
        Get
            Return nz(ToDoTable.ShowOnCalendar, False)
        End Get
        Set(ByVal value As Boolean)
            ' A null column counts as a change, so the first assignment always writes. HasChanged
            ' is set before ModifiedBy and ModifiedDate because those setters only write while
            ' HasChanged is True.
            If ToDoTable.ShowOnCalendar Is Nothing OrElse ShowOnCalendar <> value Then
                ToDoTable.ShowOnCalendar = value
                HasChanged = True
                ModifiedBy = My.EmployeeID
                ModifiedDate = Date.Now
                RaiseEvent DataChanged(Me)
                If ChangeSeverity < 2 Then
                    ChangeSeverity = SeverityLevel.Moderate
                End If
            End If
        End Set
    End Property
    Public Property IsAllDay As Boolean Implements ICalendarEvent.IsAllDay
        Get
            ' IsAllDay is stored in the IsCalendarReminder column and follows the same stamping
            ' pattern as ShowOnCalendar.
            Return nz(ToDoTable.IsCalendarReminder, False)
        End Get
        Set(ByVal value As Boolean)
            If ToDoTable.IsCalendarReminder Is Nothing OrElse IsAllDay <> value Then
                ToDoTable.IsCalendarReminder = value
                HasChanged = True
                ModifiedBy = My.EmployeeID
                ModifiedDate = Date.Now
                RaiseEvent DataChanged(Me)
                If ChangeSeverity < 2 Then
                    ChangeSeverity = SeverityLevel.Moderate
                End If
            End If
        End Set
    End Property

#Region "ICalendarEvent Properties"

    Public ReadOnly Property Tag As Object Implements ICalendarEvent.Tag
        Get
            Return Me
        End Get
    End Property

    Public Property ResourceID As Integer Implements ICalendarEvent.ResourceID
        Get
            Return _recid
        End Get
        Set(ByVal value As Integer)
            _recid = value
        End Set
    End Property
    Public ReadOnly Property BackColor As Color Implements ICalendarEvent.BackColor
        Get

            ' Each read goes through ColorID, which means taking the shared lock and, on a cache
            ' miss, running the lookups.
            Return EventType.getColorValue(ColorID)
        End Get
    End Property

    Public ReadOnly Property BackImage As Image Implements ICalendarEvent.BackImage
        Get
            Return _ico
        End Get
    End Property
    Public ReadOnly Property DocImage As Image Implements ICalendarEvent.DocImage
        Get
            Return _doc
        End Get
    End Property

    Public ReadOnly Property ForeColor As Color Implements ICalendarEvent.ForeColor
        Get
            Dim b As Color = BackColor
            ' The same fixed RGB value is returned for every item, whatever BackColor is.
            Return Color.FromArgb(71, 71, 71)

        End Get

    End Property

#End Region

    Public ReadOnly Property ContactNameString As String
        Get
            ' Skips the company lookup for contact 0 and returns "", whereas Display always calls
            ' GetCompanyName.
            If nz(ToDoTable.fldToDoContactID, 0) <> 0 Then
                Return GetCompanyName(ToDoTable.fldToDoContactID)
            Else
                Return ""
            End If
        End Get
    End Property

#Region " IDisposable Support "
    ' IDisposable
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If Not disposedValue Then
            If disposing Then
            End If

            ToDoTable = Nothing
        End If
        disposedValue = True
    End Sub
#End Region

End Class
