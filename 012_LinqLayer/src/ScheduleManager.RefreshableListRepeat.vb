Imports System.Data.SqlClient
Imports System.Windows.Forms
Imports LinqLayer.Extensions

Partial Public Class ScheduleManager
    Inherits LinqLayer.IRefreshableList(Of Schedule)
    Implements IDisposable

    Public Sub New()
        Load()
    End Sub


    Public Sub New(ByVal employeeID As Integer)
        Load(employeeID, ScheduleManager.ID_Type.EmployeeID)
    End Sub

    Public Sub New(ByVal Id As Integer, ByVal idType As ScheduleManager.ID_Type)
        Load(Id, idType)
    End Sub

    Public Sub New(ByVal EmployeeID As Integer, ByVal ContactID As Integer)
        Load(EmployeeID, ContactID)
    End Sub

    ''' <summary>
    ''' An Integer second argument selects the employee and contact overload instead of this one.
    ''' </summary>
    Public Sub New(ByVal ContactID As Integer, ByVal Completed As Boolean)
        Load(ContactID, Completed)
    End Sub

    Public Sub New(ByVal EmployeeID As Integer, ByVal StartDate As Date, ByVal EndDate As Date)
        Load(EmployeeID, StartDate, EndDate)
    End Sub

    Public Sub New(ByVal StartDate As Date, ByVal EndDate As Date)
        Load(StartDate, EndDate)
    End Sub

    ''' <summary>
    ''' Supported inside of calendar view
    ''' </summary>
    ''' <param name="EmployeeIDs">employees for calendar view</param>
    ''' <param name="StartDate">calendar view begin date</param>
    ''' <param name="EndDate">calendar view end date</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal EmployeeIDs As List(Of Integer), ByVal StartDate As Date, ByVal EndDate As Date, ByVal isForExternal As Boolean)
        Load(EmployeeIDs, StartDate, EndDate, isForExternal)
    End Sub

    Public Sub New(ByVal query As Func(Of PelriNorDataContext, IQueryable(Of tblSchedule)))
        Load(query)
    End Sub

    Public Property IsProcessing() As Boolean
        Get
            Return _IsProcessing
        End Get
        Set(ByVal value As Boolean)
            _IsProcessing = value
        End Set
    End Property

#Region "Properties"
    ''' <summary>
    ''' Getter/setter for filter start date
    ''' </summary>
    ''' <value>date in time</value>
    ''' <returns>date in time</returns>
    ''' <remarks></remarks>
    Private Property FilterDateStart() As Date = #1/1/1900#

    ''' <summary>
    ''' Getter/setter for filter end date
    ''' </summary>
    ''' <value>date in time</value>
    ''' <returns>date in time</returns>
    ''' <remarks></remarks>
    Private Property FilterDateEnd() As Date = #1/1/2300#

    ''' <summary>
    ''' Determines if we need to update the changed appts
    ''' </summary>
    ''' <value>true or false</value>
    ''' <returns>true or false</returns>
    ''' <remarks></remarks>
    Private Property NeedToNotifyOthers() As Boolean = False

    ''' <summary>
    ''' Getter/setter for notification list
    ''' </summary>
    ''' <value>list of schedule items</value>
    ''' <returns>list of schedule items</returns>
    ''' <remarks></remarks>
    Private Property NotifyList() As New List(Of Schedule)
#End Region

    ''' <summary>
    ''' Holds the color by Schedule Type
    ''' </summary>
    ''' <remarks>MUST BE SET UP IN THE SETTINGS SAVE</remarks>
    Friend Shared Property SchdColors() As New Dictionary(Of Integer, Integer)
    Friend Shared schdColorLock As New Object

    ''' <summary>
    ''' The handlers connect the item's group and change events to this manager. Remove and Clear
    ''' detach them again.
    ''' </summary>
    Public Overloads Sub Add(ByVal item As LinqLayer.Schedule)
        MyBase.Add(item)
        AddHandlers(item)
    End Sub
    ''' <summary>
    ''' items is enumerated twice, once here and once by the base list. Pass a materialized
    ''' collection, or the base list may hold objects that never got handlers.
    ''' </summary>
    Public Overloads Sub AddRange(ByVal items As System.Collections.Generic.IEnumerable(Of LinqLayer.Schedule))
        For Each item In items
            AddHandlers(item)
        Next

        MyBase.AddRange(items)
    End Sub

    ''' <summary>
    ''' A new appointment has no ID until it is saved. StageChanges treats it as an insert, and
    ''' Delete only drops it from the list.
    ''' </summary>
    Public Overrides Function AddNew() As Schedule
        Dim Appointment As New Schedule
        Appointment.ScheduleTable = New tblSchedule ' New schedule table
        Appointment.ScheduleTypeColor = Color.LightGreen.ToArgb
        Appointment.Maker = Utility.GetEmployeeID
        Appointment.CreatedDate = Date.Now
        ' Adding through Add attaches the handlers. The row reaches the database only on the next
        ' Save.
        Add(Appointment)
        Return Appointment
    End Function

    Public Overloads Sub Remove(ByVal item As LinqLayer.Schedule)
        RemoveHandlers(item)
        MyBase.Remove(item)
    End Sub

    Public Overrides Sub Delete(ByVal appt As Schedule)
        ' Appointments that were never saved are only removed from the list. AppointmentUpdated is
        ' raised in both cases.
        If appt.AppointmentID <> 0 Then
            RaiseDeleted(appt)
            ' The activity event and the confirmation call are removed before the schedule row
            ' itself is deleted.
            DeleteActivityListEvent(appt, False, Nothing)       ' Deletes the matching activity/reminder

            ' Deletes any associated Calls created
            Using Calls As New CallsManager(appt.AppointmentID, CallsManager.ID_Type.ConfirmationID)
                If Calls.Count > 0 Then Calls.Delete(Calls(0))
            End Using
            Utility.RunSQL("DELETE FROM tblDocumentEventRelationship WHERE fldEventTypeID = 3 AND fldEventID = " & appt.AppointmentID)
            db.tblSchedules.DeleteOnSubmit(appt.ScheduleTable)
            SubmitChanges(db)

        End If

        If Contains(appt) Then Remove(appt)
        RaiseEvent AppointmentUpdated(appt)
    End Sub

    Public Sub RemoveStaff(ByVal appt As Schedule, ByVal employeeID As Integer)
        Dim empToRemove As Integer = employeeID
        Dim newEmps As New List(Of Integer)
        newEmps.AddRange(appt.AssociatedEmployees)
        newEmps.Remove(empToRemove)
        If appt.EmployeeID = empToRemove Then
            ' If the removed employee is the primary, the next associated employee takes over. If
            ' there is none, the method exits without changes, so the appointment never loses its
            ' last employee.
            Dim empNext As Integer = appt.AssociatedEmployees.FirstOrDefault(Function(e) Not e = empToRemove)
            If empNext = 0 Then Exit Sub
            appt.EmployeeID = empNext
        End If
        ' Save runs only when StageChanges finds the appointment changed.
        appt.AssociatedEmployees = newEmps
        Save(appt)
    End Sub

    ''' <summary>
    ''' For an unchanged appointment this returns False and stages nothing, so callers commit only
    ''' what it staged.
    ''' </summary>
    Private Function StageChanges(ByVal appointment As Schedule) As Boolean
        If appointment.HasChanged Then
            If appointment.AppointmentID = 0 Then ' New appointment

                ' Only new appointments of a recurable type get Recur set, using the company's
                ' cached recur value.
                If Utility.IsRecurableEventType(appointment.TypeID) Then
                    appointment.Recur = True
                    appointment.RecurValue = MyCompany.Cache(-1).MyCompany1.ScheduleRecurValue
                End If

                ' This only queues the insert. The row and its ID exist only after CommitChanges
                ' submits.
                db.tblSchedules.InsertOnSubmit(appointment.ScheduleTable)
            End If

            ' What gets recomputed depends on what moved. If one edge moved, the duration follows
            ' the two times. If both moved, the hours and minutes follow the span. If neither
            ' moved but the duration changed, the end follows the begin.
            If appointment.EndTime > Utility.NullDate Then
                ' End time has a value for sure
                If appointment.MovedBeginTime Xor appointment.MovedEndTime Then
                    appointment.TelerikDuration = appointment.EndTime.Subtract(appointment.BeginTime)
                ElseIf appointment.MovedBeginTime And appointment.MovedEndTime Then
                    ' Set the duration based on begin to endtime
                    Dim Span As TimeSpan = appointment.EndTime.Subtract(appointment.BeginTime)
                    ' For example, 9:00 to 10:45 is 1.75 hours, which gives DurationHr 1 and
                    ' DurationMin 45.
                    appointment.DurationHr = Math.Floor(Span.TotalHours)
                    appointment.DurationMin = (Span.TotalHours - appointment.DurationHr) * 60
                ElseIf Not appointment.MovedBeginTime And Not appointment.MovedEndTime And appointment.DurationChanged Then
                    appointment.EndTime = appointment.BeginTime.Add(appointment.TelerikDuration)
                End If
            Else
                ' An EndTime at or before NullDate counts as unset, so the end is rebuilt from the
                ' stored hours and minutes. For example, 9:00 with 1 h 30 min gives 10:30.
                appointment.EndTime = appointment.BeginTime.AddHours(appointment.DurationHr).AddMinutes(appointment.DurationMin)
            End If

            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Saves appointments to the database. Raises events for changes, additions, etc.
    ''' </summary>
    ''' <param name="changed">array of changed objects</param>
    ''' <remarks></remarks>
    Private Sub CommitChanges(ByVal ParamArray changed() As Schedule)

        ' Get those that have changed and exist in the database
        Dim lister As List(Of Schedule) = changed.Where(Function(x) x.AppointmentID > 0 AndAlso x.ReminderNeedsUpdated).ToList

        ' Save all appointments
        SubmitChanges(db)
        ' lister was filtered before SubmitChanges, while new appointments still had ID 0. So only
        ' appointments that already existed in the table get their confirmation call moved here.
        ' Keep this filter ahead of the submit.
        If lister.Count > 0 Then
            Using MyCompany As New MyCompany(Utility.GetEmployeeCompanyID(Utility.GetEmployeeID))
                For Each x As Schedule In lister
                    Using Calls As New CallsManager(x.AppointmentID, CallsManager.ID_Type.ConfirmationID)
                        If Calls.Count > 0 Then
                            ' Is Confirmation turned on?

                            Dim nDate As Date = x.BeginTime

                            ' The call time is BeginTime minus the company value, where unit 1 is
                            ' minutes, 2 is hours and 3 is days. For example, a value of 2 with
                            ' unit 3 puts the call for a 10:00 appointment on the 5th at 10:00 on
                            ' the 3rd. A value of 0 or less, or any other unit, leaves the call at
                            ' BeginTime.
                            If MyCompany.MyCompany1.ScheduleConfirmationValue > 0 Then
                                Select Case MyCompany.MyCompany1.ScheduleConfirmationUnit
                                    Case 1
                                        nDate = nDate.AddMinutes(-MyCompany.MyCompany1.ScheduleConfirmationValue)
                                    Case 2
                                        nDate = nDate.AddHours(-MyCompany.MyCompany1.ScheduleConfirmationValue)
                                    Case 3
                                        nDate = nDate.AddDays(-MyCompany.MyCompany1.ScheduleConfirmationValue)
                                End Select
                            End If
                            ' Only the first confirmation call of each appointment is moved.
                            Calls(0).CallDate = nDate.Date
                            Calls(0).CallTime = Utility.StealTime(#12/30/1899#, nDate)
                            Calls(0).ReminderDateTime = nDate
                            Calls.Save(Calls(0))
                        End If
                    End Using
                Next
            End Using
        End If

        ' Raise events
        For Each item As Schedule In changed
            If item.HasChanged Then
                If item.IsNew Then
                    RaiseAdded(item)
                    item.IsNew = False
                Else
                    RaiseModified(item)
                End If
                item.HasChanged = False

                ' Calendar refresh requests are held back until the change is saved. Each queued
                ' appointment raises CalendarUpdateNotifyRequested once and is then taken off the
                ' queue.
                SyncLock NotifyList
                    If NotifyList.Contains(item) Then
                        RaiseEvent CalendarUpdateNotifyRequested(item)
                        NotifyList.Remove(item)
                    End If
                End SyncLock
            End If
        Next
    End Sub

    Public Overloads Overrides Sub Save()
        Save(False)
    End Sub

    Public Overloads Sub Save(ByVal useProgress As Boolean)
        Dim saveList As New List(Of Schedule)
        For Each item As Schedule In Me
            If StageChanges(item) Then saveList.Add(item)
        Next

        If saveList.Count > 0 Then
            CommitChanges(saveList.ToArray)
            ' CommitChanges leaves ReminderNeedsUpdated set and this pass clears it, so the commit
            ' must come first. UpdateReminders works on every flagged item in the list, not only
            ' the ones just saved.
            UpdateReminders(useProgress)
        End If
    End Sub

    ''' <summary>
    ''' Saves appointments without updating the activitylist, commonly used in calendar view
    ''' </summary>
    ''' <param name="appointment">appointment to save</param>
    ''' <remarks></remarks>
    Public Sub SaveWithoutReminderUpdate(ByVal appointment As Schedule)
        ' ReminderNeedsUpdated stays set, so the next full Save updates the reminder.
        If appointment IsNot Nothing AndAlso StageChanges(appointment) Then
            CommitChanges(appointment)
            RaiseEvent AppointmentUpdated(appointment)
        End If
    End Sub

    Public Overloads Overrides Sub Save(ByVal appointment As Schedule)
        Save(appointment, False)
    End Sub

    Public Overloads Sub Save(ByVal appointment As Schedule, ByVal delayRefresh As Boolean)
        If appointment IsNot Nothing AndAlso StageChanges(appointment) Then
            CommitChanges(appointment)
            ' With delayRefresh set, the activity list refresh is skipped. The caller refreshes it
            ' once after a batch of saves.
            UpdateReminders(appointment, delayRefresh)
            RaiseEvent AppointmentUpdated(appointment)
        End If
    End Sub

#Region "Appointments"
    ''' <summary>
    ''' This removes only the activity event; the appointment row is unchanged.
    ''' </summary>
    Public Shared Sub Cancel(ByVal Appointment As Schedule)
        DeleteActivityListEvent(Appointment, False, Nothing)
    End Sub
#End Region

    ''' <summary>
    ''' Refreshes a schedule item (appointment) for an given ID
    ''' </summary>
    ''' <param name="itemID">schedule ID</param>
    ''' <remarks></remarks>
    Public Overrides Sub RefreshItem(ByVal itemID As Integer)
        Dim item As Schedule = Me.FirstOrDefault(Function(x) x.AppointmentID = itemID)

        If item Is Nothing Then
            Dim item2 As tblSchedule = db.tblSchedules.FirstOrDefault(Function(x) x.fldScheduleID = itemID)
            If item2 IsNot Nothing Then
                Add(New Schedule(item2))
            Else
                RemoveAll(Function(x) x.AppointmentID = itemID)
            End If
        ElseIf db.tblSchedules.Any(Function(x) x.fldScheduleID = itemID) Then
            RefreshItem(item)
        Else
            RemoveAll(Function(x) x.AppointmentID = itemID)
        End If
    End Sub

    ''' <summary>
    ''' Refreshes a Schedule item (Appointment)
    ''' </summary>
    ''' <param name="itm">schedule objet</param>
    ''' <remarks></remarks>
    Public Overrides Sub RefreshItem(ByVal itm As Schedule)
        ' OverwriteCurrentValues discards unsaved edits to the item, and clearing HasChanged keeps
        ' the next Save from writing it.
        db.Refresh(Data.Linq.RefreshMode.OverwriteCurrentValues, itm.ScheduleTable)
        itm.HasChanged = False
    End Sub

    ''' <summary>
    ''' Handlers are detached before the base list drops the items, so the removed items stop
    ''' calling into this manager.
    ''' </summary>
    Public Overloads Sub Clear()
        For Each item As Schedule In Me
            RemoveHandlers(item)
        Next
        MyBase.Clear()
    End Sub

    Private Sub UpdateReminders(ByVal Appointment As Schedule, Optional ByVal DelayRefresh As Boolean = False)
        UpdateReminderInternal(Appointment)
        If Not DelayRefresh Then RefreshActivityList()
    End Sub

    Private Sub UpdateReminders(ByVal showProgress As Boolean)
        Dim cntr As Integer = 0
        Dim cnt As Integer = Me.Count
        Dim lister As New List(Of Schedule)
        ' The flagged items are copied first, so the set is fixed before UpdateReminderInternal
        ' clears their flags.
        lister.AddRange(Me.Where(Function(x) x.ReminderNeedsUpdated))
        cnt = lister.Count
        For Each item As Schedule In lister
            UpdateReminderInternal(item)
            If showProgress Then
                cntr += 1
                Utility.DisplayProgress("Updating...", cnt, cntr, True, True)
            End If
        Next

        If showProgress Then HideProgress()
        RefreshActivityList()
    End Sub
    ''' <summary>
    ''' Updates the activity list given the appointment 
    '''     this method may cause recursion - so don't call it from a virtual method that may cause an event.
    ''' </summary>
    ''' <param name="Appointment">appointment to update</param>
    ''' <remarks></remarks>
    Private Sub UpdateReminderInternal(ByVal Appointment As Schedule)
        ' Completed and cancelled appointments complete their event. Otherwise an event is created
        ' only when a popup or reminder is on.
        If Appointment.ReminderNeedsUpdated Then

            If Appointment.Completed OrElse Appointment.Cancelled Then
                Utility.CompleteActivityListEvent(Appointment)
            ElseIf Appointment.Popup OrElse Appointment.ReminderOn Then
                Utility.CreateActivityListEvent(Appointment, False, Nothing)
            End If

            ' Need to check for assoc employees and make sure there aren't any non-assoc employees assigned.
            Using dt As DataTable = ScalarConnection.DTable("select fldEventID from tblCurrentEvents where fldID = " & Appointment.AppointmentID & " and fldEventTypeID = 3 and fldEmployeeID not in (" & Appointment.AssociatedEmployees.ToDelimitedString(",") & ")")
                ' These are events for this appointment held by employees who are no longer
                ' associated with it. They are deleted.
                If dt.Rows.Count > 0 Then
                    Dim ids As List(Of Integer) = (From x In dt.Rows Select Integer.Parse(x("fldEventID"))).ToList
                    Using mgr As New ActivityManager(ids)
                        While mgr.Count > 0
                            mgr.Delete(mgr.Item(0))
                        End While
                    End Using
                End If
            End Using

            ' The flag is cleared last, so if an earlier step fails the flag is still set for the
            ' next pass.
            Appointment.ReminderNeedsUpdated = False
        End If
    End Sub

    Delegate Sub CreateRepeatingAppointmentHandler(ByRef data As RepeatingApptData, ByRef dates As List(Of Date))
    Delegate Sub ProcessMultiApptRequestHandler(ByRef appt As Schedule, ByRef data As MultipleApptData)
    Delegate Sub AppointmentRefEventHandler(ByRef appt As Schedule)
    Delegate Sub AppointmentValEventHandler(ByVal appt As Schedule)

    ''' <summary>
    ''' AddHandlers and RemoveHandlers pass these same delegate instances.
    ''' </summary>
    Dim AppointmentCompletedHandler As New Schedule.AppointmentCompletedEventHandler(AddressOf OnAppointmentCompleted)

    Dim CreateRepeatingGroupHandler As New Schedule.CreateRepeatingGroupEventHandler(AddressOf CreateRepeatingAppointment)
    Dim MultipleGroupHandler As New Schedule.MultipleGroupEventHandler(AddressOf ProcessMultiApptRequest)
    Dim UpdateRepeatingHandler As New Schedule.UpdateRepeatingGroupRequestedEventHandler(AddressOf UpdateRepeatingAppointments)

    Dim SomethingHandler As New Schedule.AppointmentItemDelegate(AddressOf Appointment_SomethingImportantChanged)

    Private WithEvents changeTimer As New System.Timers.Timer(60000)

    Public Class CreateAppointmentEventArgs
        Inherits EventArgs

        Property ContactID As Integer
        Property Employees As List(Of Integer)
        Property Days As List(Of Date)
        Property Duration As TimeSpan
        Property Priority As Integer
        Property EventTypeID As Integer
        Property IsAllDay As Boolean

        ' Reminder
        Property ReminderOn As Boolean
        Property ReminderUnit As Integer
        Property ReminderValue As Integer

        ' Popup
        Property PopupOn As Boolean
        Property PopupUnit As Integer
        Property PopupValue As Integer

        ''' <summary>
        ''' A zero duration makes the appointment all-day with event type 0.
        ''' </summary>
        Public Shared Function Create(ByVal ContactID As Integer, ByVal EmployeeID As Integer, ByVal StartDate As Date, ByVal Duration As TimeSpan)
            Return Create(ContactID, EmployeeID, StartDate, Duration, Duration.TotalSeconds = 0, 0)
        End Function

        Public Shared Function Create(ByVal ContactID As Integer, ByVal EmployeeID As Integer, ByVal StartDate As Date, ByVal Duration As TimeSpan, ByVal IsAllDay As Boolean, ByVal EventTypeID As Integer) As CreateAppointmentEventArgs
            Dim param As New CreateAppointmentEventArgs
            param.Employees = New List(Of Integer)
            param.Days = New List(Of Date)

            param.Employees.Add(EmployeeID)

            param.Days.Add(StartDate)

            param.Duration = Duration

            param.EventTypeID = EventTypeID
            param.IsAllDay = IsAllDay

            ' Popup is switched on from MyCompany1, while its unit and value come from MyCompany2.
            ' A stored 0 becomes unit 3 or value 5.
            If MyCompany.Cache(-1).MyCompany1.SchedulePopup Then
                param.PopupOn = MyCompany.Cache(-1).MyCompany1.SchedulePopup
                param.PopupUnit = MyCompany.Cache(-1).MyCompany2.SchedulePopupUnit
                param.PopupValue = MyCompany.Cache(-1).MyCompany2.SchedulePopupValue
                If param.PopupUnit = 0 Then param.PopupUnit = 3
                If param.PopupValue = 0 Then param.PopupValue = 5
            End If

            ' A reminder setting of 0 becomes unit 3 or value 5.
            If MyCompany.Cache(-1).MyCompany1.ScheduleReminderOn Then
                param.ReminderOn = MyCompany.Cache(-1).MyCompany1.ScheduleReminderOn
                param.ReminderUnit = MyCompany.Cache(-1).MyCompany1.ScheduleReminderUnit
                param.ReminderValue = MyCompany.Cache(-1).MyCompany1.ScheduleReminderValue
                If param.ReminderUnit = 0 Then param.ReminderUnit = 3
                If param.ReminderValue = 0 Then param.ReminderValue = 5
            End If

            ' Only when the duration is zero and the appointment is not all-day does it use the
            ' employee's default, in minutes. For example, 1 h 15 min gives 75. A null hour or
            ' minute counts as 0 in the SQL, and 30 is the fallback passed to nz.
            If param.Duration.TotalMinutes = 0 AndAlso Not param.IsAllDay Then param.Duration = TimeSpan.FromMinutes(CInt(nz(DLookup("(IsNull(fldScheduleDurationHr,0) * 60) + IsNull(fldScheduleDurationMin,0)", "tblEmployees", $"fldEmployeeID = {EmployeeID}"), 30)))
            ' Priority is never set above, so every result gets 3.
            If param.Priority = 0 Then param.Priority = 3

            Return param
        End Function
    End Class
#Region "Sort Helper"
    ''' <summary>
    ''' Latest BeginTime comes first, and Nothing entries come after all others.
    ''' </summary>
    Public Class SortByDateDesc

        Public Function Compare(x As Schedule, y As Schedule) As Integer
            If x Is Nothing Then
                If y Is Nothing Then
                    ' If x is null and y is null, they're
                    ' equal.
                    Return 0
                Else
                    ' If x is null and y is not null, y
                    ' is greater.
                    Return 1
                End If
            Else
                ' If x is not null...
                '
                If y Is Nothing Then
                    ' ...and y is null, x is greater.
                    Return -1
                Else
                    ' ...and y is not null, compare the 
                    ' begin times, latest first.
                    '
                    Return ((-1) * x.BeginTime.CompareTo(y.BeginTime))
                End If
            End If
        End Function

    End Class
#End Region

#Region "Filters Based on query"

    Private Class EmployeeFilter
        Public Property EmployeeIDs As List(Of Integer)

        Sub New(ByVal empIDs As List(Of Integer), ByVal schd As tblSchedule)

        End Sub

    End Class

#End Region
#Region "Load"
    ''' <summary>
    ''' Clear detaches the handlers from the old items before they are replaced.
    ''' </summary>
    Public Sub Load()
        Clear()
        Dim excludeList As List(Of Integer) = GetExcludedContactList()
        Dim execDel As Func(Of List(Of Schedule)) =
            Function()
                ' Every load after the first refreshes the data context, so rows changed elsewhere
                ' are read fresh.
                If Not InitialLoad Then RefreshDataContext()
                InitialLoad = False
                Dim retOjbet As New List(Of Schedule)
                Dim lister = (From dataItem As tblSchedule In db.tblSchedules
                    Order By dataItem.fldScheduleBegin Descending
                              Select New Schedule(dataItem))

                ' Without AsOrdered, a parallel query does not promise to keep the begin-time
                ' ordering in the list it returns.
                For Each x As Schedule In lister.AsParallel.ToList
                    x.IsInExcludedList = excludeList.Contains(x.ContactID)
                    retOjbet.Add(x)
                Next

                Return retOjbet

            End Function

        AddRange(execDel.Invoke)

    End Sub

    Public Sub Load(ByVal Id As Integer, ByVal idType As ID_Type)
        Clear()
        Dim excludeList As List(Of Integer) = GetExcludedContactList()
        Dim execDel As Func(Of List(Of Schedule)) =
            Function()
                If Not InitialLoad Then RefreshDataContext()
                InitialLoad = False
                Dim retOjbet As New List(Of Schedule)
                Dim lister As IQueryable(Of Schedule)
                ' ID_Type values other than EmployeeID and MultipleID filter by contact ID.
                Select Case idType
                    Case ID_Type.EmployeeID
                        lister = (From dataItem As tblSchedule In db.tblSchedules
                              Where dataItem.fldScheduleEmployeeID = Id
                              Order By dataItem.fldScheduleBegin Descending
                              Select New Schedule(dataItem))
                    Case ID_Type.MultipleID
                        lister = (From dataItem As tblSchedule In db.tblSchedules
                              Where dataItem.fldScheduleMultipleID = Id
                              Order By dataItem.fldScheduleBegin Descending
                              Select New Schedule(dataItem))
                    Case Else
                        lister = (From dataItem As tblSchedule In db.tblSchedules
                              Where dataItem.fldScheduleContactID = Id
                              Order By dataItem.fldScheduleBegin Descending
                              Select New Schedule(dataItem))
                End Select

                For Each x As Schedule In lister.AsParallel.ToList
                    x.IsInExcludedList = excludeList.Contains(x.ContactID)
                    retOjbet.Add(x)
                Next

                Return retOjbet

            End Function

        AddRange(execDel.Invoke)

    End Sub

    Public Sub Load(ByVal EmployeeID As Integer, ByVal ContactID As Integer)
        Clear()
        Dim excludeList As List(Of Integer) = GetExcludedContactList()
        Dim execDel As Func(Of List(Of Schedule)) =
            Function()
                If Not InitialLoad Then RefreshDataContext()
                InitialLoad = False
                Dim retOjbet As New List(Of Schedule)
                Dim lister = (From dataItem As tblSchedule In db.tblSchedules
                    Where dataItem.fldScheduleContactID = ContactID AndAlso dataItem.fldScheduleEmployeeID = EmployeeID
                    Order By dataItem.fldScheduleBegin Descending
                              Select New Schedule(dataItem))

                For Each x As Schedule In lister.AsParallel.ToList
                    x.IsInExcludedList = excludeList.Contains(x.ContactID)
                    retOjbet.Add(x)
                Next

                Return retOjbet

            End Function

        AddRange(execDel.Invoke)

    End Sub


    Public Sub Load(ByVal ContactID As Integer, ByVal Completed As Boolean)
        Clear()
        Dim excludeList As List(Of Integer) = GetExcludedContactList()
        Dim execDel As Func(Of List(Of Schedule)) =
            Function()
                If Not InitialLoad Then RefreshDataContext()
                InitialLoad = False
                Dim retOjbet As New List(Of Schedule)
                Dim lister As IQueryable(Of Schedule)
                If Not Completed Then
                    lister = (From dataItem As tblSchedule In db.tblSchedules
                          Where dataItem.fldScheduleContactID = ContactID And Not dataItem.fldScheduleCompleted = True
                          Order By dataItem.fldScheduleBegin Descending
                          Select New Schedule(dataItem))
                Else
                    ' Here a null completed flag counts as completed.
                    lister = (From dataItem As tblSchedule In db.tblSchedules
                          Where dataItem.fldScheduleContactID = ContactID And (dataItem.fldScheduleCompleted = True Or dataItem.fldScheduleCompleted Is Nothing)
                          Order By dataItem.fldScheduleBegin Descending
                          Select New Schedule(dataItem))
                End If

                For Each x As Schedule In lister.AsParallel.ToList
                    x.IsInExcludedList = excludeList.Contains(x.ContactID)
                    retOjbet.Add(x)
                Next

                Return retOjbet

            End Function

        AddRange(execDel.Invoke)

    End Sub

    Public Sub Load(ByVal EmployeeID As Integer, ByVal StartDate As Date, ByVal EndDate As Date)
        Clear()
        Dim excludeList As List(Of Integer) = GetExcludedContactList()
        Dim execDel As Func(Of List(Of Schedule)) =
            Function()
                If Not InitialLoad Then RefreshDataContext()
                InitialLoad = False
                Dim retOjbet As New List(Of Schedule)
                Dim lister = (From dataItem As tblSchedule In db.tblSchedules
                    Where dataItem.fldScheduleEmployeeID = EmployeeID And
                        dataItem.fldScheduleDate >= StartDate And
                               dataItem.fldScheduleDate <= EndDate
                    Order By dataItem.fldScheduleBegin Descending
                              Select New Schedule(dataItem))

                ' Plain ToList keeps the descending begin-time order. Both date bounds are
                ' inclusive and are tested against fldScheduleDate.
                For Each x As Schedule In lister.ToList
                    x.IsInExcludedList = excludeList.Contains(x.ContactID)
                    retOjbet.Add(x)
                Next

                Return retOjbet

            End Function

        AddRange(execDel.Invoke)

    End Sub

    Public Sub Load(ByVal StartDate As Date, ByVal EndDate As Date)
        Clear()
        Dim excludeList As List(Of Integer) = GetExcludedContactList()

        Dim execDel As Func(Of List(Of Schedule)) =
            Function()
                If Not InitialLoad Then RefreshDataContext()
                InitialLoad = False
                Dim retOjbet As New List(Of Schedule)
                Dim lister = (From dataItem As tblSchedule In db.tblSchedules
                    Where dataItem.fldScheduleDate >= StartDate And
                               dataItem.fldScheduleDate <= EndDate
                    Order By dataItem.fldScheduleBegin Descending
                              Select New Schedule(dataItem))

                For Each x As Schedule In lister.ToList
                    x.IsInExcludedList = excludeList.Contains(x.ContactID)
                    retOjbet.Add(x)
                Next

                Return retOjbet

            End Function

        AddRange(execDel.Invoke)
    End Sub

    ''' <summary>
    ''' Supported inside of calendar view
    ''' Loads Appointments based on the list of employee ids, 
    '''    if the appointment is associated it will load for all associated employees
    '''   it will load the appointment assoicated employee info if and only if
    '''   the appointment is not already part of the collection
    ''' </summary>
    ''' <param name="EmployeeIDs">employees for calendar view</param>
    ''' <param name="StartDate">calendar view begin date</param>
    ''' <param name="EndDate">calendar view end date</param>
    ''' <remarks></remarks>
    Public Sub Load(ByVal EmployeeIDs As List(Of Integer), ByVal StartDate As Date, ByVal EndDate As Date, ByVal isForExternal As Boolean)
        ' In the result, an appointment appears once for each requested employee who is its
        ' primary or is on its multiple-staff list. For example, appointment 50 with primary 7 and
        ' staff 7 and 9, loaded for {7, 9}, gives two Schedule objects, one keyed to 7 and one to
        ' 9.
        Clear()
        Dim excludeList As List(Of Integer) = GetExcludedContactList()
        Dim execDel As Func(Of List(Of Schedule)) =
            Function()
                If Not InitialLoad Then RefreshDataContext()
                InitialLoad = False
                Dim retOjbet As New List(Of Schedule)


                Dim lister = (From dataItem As tblSchedule In db.tblSchedules
                    Where (EmployeeIDs.Contains(CInt(dataItem.fldScheduleEmployeeID))) AndAlso
                        dataItem.fldScheduleDate >= StartDate And
                               dataItem.fldScheduleDate <= EndDate
                    Order By dataItem.fldScheduleBegin Descending
                              Select New Schedule(dataItem, CInt(dataItem.fldScheduleEmployeeID)))

                ' This maps each employee to the appointment IDs already added for that employee,
                ' so neither pass adds the same pair twice.
                Dim eventModeID As New Dictionary(Of Integer, List(Of Integer))
                Dim WorkingList As List(Of Integer)
                For Each x As Schedule In lister.AsParallel.ToList
                    If Not eventModeID.ContainsKey(x.EmployeeID) Then eventModeID.Add(x.EmployeeID, New List(Of Integer))
                    WorkingList = eventModeID(x.EmployeeID)
                    x.IsInExcludedList = excludeList.Contains(x.ContactID)
                    ' MonthView carries isForExternal through to each loaded item.
                    x.MonthView = isForExternal
                    retOjbet.Add(x)
                    WorkingList.Add(x.AppointmentID)
                Next

                ' Load Multiple Applications in which this employee may be involved
                Dim mults = (From schd In db.tblSchedules
                                Join memp In db.tblScheduleMultipleStaffs.DefaultIfEmpty
                                On schd.fldScheduleMultipleID Equals memp.fldScheduleMultipleID
                                Where schd.fldScheduleDate >= StartDate And schd.fldScheduleDate <= EndDate And
                                (EmployeeIDs.Contains(schd.fldScheduleEmployeeID.GetValueOrDefault(0)) Or
                                EmployeeIDs.Contains(memp.fldStaffID.GetValueOrDefault(0)))
                                Order By schd.fldScheduleBegin Descending
                                Select schd, memp)

                ' The first pass keyed rows only to their primary employee. This pass adds the
                ' shared appointments under each staff member it lists.
                For Each x In mults.AsParallel
                    If EmployeeIDs.Contains(CInt(x.schd.fldScheduleEmployeeID)) Then
                        If Not eventModeID.ContainsKey(CInt(x.schd.fldScheduleEmployeeID)) Then eventModeID.Add(CInt(x.schd.fldScheduleEmployeeID), New List(Of Integer))
                        WorkingList = eventModeID(CInt(x.schd.fldScheduleEmployeeID))
                        If Not WorkingList.Contains(x.schd.fldScheduleID) Then
                            Dim x2 As New Schedule(x.schd, CInt(x.schd.fldScheduleEmployeeID))

                            x2.IsInExcludedList = excludeList.Contains(x2.ContactID)
                            x2.MonthView = isForExternal
                            retOjbet.Add(x2)
                            WorkingList.Add(x2.AppointmentID)
                        End If
                    End If
                    If EmployeeIDs.Contains(CInt(x.memp.fldStaffID)) Then
                        If Not eventModeID.ContainsKey(CInt(x.memp.fldStaffID)) Then eventModeID.Add(CInt(x.memp.fldStaffID), New List(Of Integer))
                        WorkingList = eventModeID(CInt(x.memp.fldStaffID))
                        If Not WorkingList.Contains(x.schd.fldScheduleID) Then
                            Dim x3 As New Schedule(x.schd, CInt(x.memp.fldStaffID))
                            x3.IsInExcludedList = excludeList.Contains(x3.ContactID)
                            x3.MonthView = isForExternal
                            retOjbet.Add(x3)
                            WorkingList.Add(x3.AppointmentID)
                        End If
                    End If

                Next

                Return retOjbet

            End Function

        AddRange(execDel.Invoke)
    End Sub

    ''' <summary>
    ''' Supported inside of calendar view
    ''' Loads Appointments based on the query, 
    '''   it will load the appointment assoicated employee info if and only if
    '''   the appointment is not already part of the collection
    ''' </summary>
    ''' <param name="filter">filter of items</param>
    ''' <remarks>pass a function that returns a boolean</remarks>
    Public Sub Load(ByVal filter As Func(Of tblSchedule, Boolean))
        Clear()
        Dim excludeList As List(Of Integer) = GetExcludedContactList()
        Dim execDel As Func(Of List(Of Schedule)) =
            Function()
                If Not InitialLoad Then RefreshDataContext()
                InitialLoad = False

                ' The excluded contacts are removed in the database query, not flagged. The filter
                ' is a Func, not an expression, so it runs in memory over every remaining row. The
                ' result carries no ordering.
                Dim lister = (From dataItem As tblSchedule In db.tblSchedules.Where(Function(x) Not excludeList.Contains(CInt(x.fldScheduleContactID))).AsParallel.Where(filter)
                              Select New Schedule(dataItem)).AsParallel.ToList

                Return lister

            End Function

        AddRange(execDel.Invoke.ToList)
    End Sub

    ''' <summary>
    ''' Supported inside of calendar view
    ''' Loads Appointments based on the query, 
    '''   it will load the appointment assoicated employee info if and only if
    '''   the appointment is not already part of the collection
    ''' </summary>
    ''' <param name="query">query to run against tblSchedules</param>
    ''' <remarks></remarks>
    Public Sub Load(ByVal query As Func(Of PelriNorDataContext, IQueryable(Of tblSchedule)))
        Clear()
        Dim excludeList As List(Of Integer) = GetExcludedContactList()

        Dim execDel As Func(Of List(Of Schedule)) =
            Function()
                If Not InitialLoad Then RefreshDataContext()
                InitialLoad = False
                Dim retOjbet As New List(Of Schedule)
                ' The caller's query runs against this manager's context, and the results are then
                ' sorted latest first.
                Dim lister = (From dataItem As tblSchedule In query.Invoke(db)
                              Order By dataItem.fldScheduleBegin Descending
                              Select New Schedule(dataItem))

                For Each x As Schedule In lister.AsParallel.ToList
                    x.IsInExcludedList = excludeList.Contains(x.ContactID)
                    retOjbet.Add(x)
                Next

                Return retOjbet

            End Function

        AddRange(execDel.Invoke)

    End Sub

#End Region

    ''' <summary>
    ''' Processes multiple appt requests for ProcessMultiApptData
    ''' </summary>
    ''' <param name="appt">schedule item</param>
    ''' <param name="data">rules defined to make in appt</param>
    ''' <remarks></remarks>
    Public Sub ProcessMultiApptRequest(ByRef appt As Schedule, ByRef data As MultipleApptData)
        ' data.Employees must not be empty wherever Employees(0) is read.
        Dim MultiID As Integer = appt.ScheduleMultipleID

        ' Check if we already have a ScheduleMultiID
        If MultiID = 0 Then
            ' Create multiple record
            MultiID = CreateMultiApptRecord(data)
            appt.ScheduleMultipleID = MultiID

            ' Create the multiple entryies
            ' if there is only one employee then save the object
            ' because we won't be saving it in CreateAppt..()
            If data.Employees.Count = 1 Then appt.EmployeeID = data.Employees(0)
            ' Saving here gives a new appointment its ID.
            Save(appt)
        ElseIf MultiID > 0 And data.Employees.Count = 1 And data.StartDate = data.EndDate Then
            ' Do we need to remove it because appointment has changed
            RunSQL("DELETE FROM tblScheduleMultiple WHERE fldScheduleMultipleID = " & MultiID)
            RunSQL("DELETE FROM tblScheduleMultipleStaff WHERE fldScheduleMultipleID = @p0", New SqlParameter("@p0", MultiID))
            appt.ScheduleMultipleID = 0

            ' If there is only one employee then save the object
            ' because we won't be saving it in CreateAppt..()
            appt.EmployeeID = data.Employees(0)
            Save(appt)
            Exit Sub
        End If

        CreateAppointmentsForGroup(data, MultiID)

        ' Create associated employees
        AssociateEmployeesToGroup(MultiID, data.Employees)
    End Sub

    Public Sub ProcessMultiApptRequest(ByRef data As MultipleApptData)
        ' If the current employee is not in the list, the first listed employee becomes the
        ' template's primary.
        If Not data.Employees.Contains(Utility.GetEmployeeID) Then data.Template.EmployeeID = data.Employees(0)
        ProcessMultiApptRequest(data.Template, data)
    End Sub
    ''' <summary>
    ''' Insert a new Multiple record into the database
    ''' </summary>
    ''' <param name="Data">data to insert</param>
    ''' <returns>returns the fldScheduleMultipleID</returns>
    ''' <remarks></remarks>
    Private Function CreateMultiApptRecord(ByRef data As MultipleApptData) As Integer
        Dim multi As New tblScheduleMultiple
        With data
            multi.fldContactID = .ContactID
            multi.fldContactName = .ContactName
            multi.fldDisplayAs = .DisplayAs
            multi.fldDurationHr = .DurationHr
            multi.fldDurationMin = .DurationMin
            multi.fldEndDate = .EndDate
            multi.fldNotes = .Notes
            multi.fldPersonal = .Personal
            multi.fldPopup = .PopupOn
            multi.fldPrintClientReminder = .PrintClientReminder
            multi.fldProjectID = .ProjectID
            multi.fldReminderOn = .ReminderOn
            multi.fldReminderUnit = .ReminderUnit
            multi.fldReminderValue = .ReminderValue
            multi.fldRemindEveryDay = .RemindEveryDay
            multi.fldScheduleTypeID = .ScheduleTypeID
            multi.fldStartDate = .StartDate
            multi.fldTime = .ApptTime
            multi.IsAllDay = .IsAllDay
        End With

        db.tblScheduleMultiples.InsertOnSubmit(multi)
        ' This calls db.SubmitChanges directly so the new fldScheduleMultipleID is filled in. It
        ' also writes every other change pending in the context.
        db.SubmitChanges()

        Return multi.fldScheduleMultipleID
    End Function

    Private Sub CreateAppointmentsForGroup(ByRef data As LinqLayer.ScheduleManager.MultipleApptData, ByVal mID As Integer)
        Dim dates As New List(Of Date)
        Dim appts As IQueryable(Of tblSchedule)

        ' If start and end dates are the same just add the start date
        ' else create the range of values between end and start
        If data.StartDate.Date = data.EndDate.Date Then
            dates.Add(data.StartDate.Date)
        Else
            ' Every day from start to end is taken, both inclusive. For example, the 3rd to the
            ' 5th gives the 3rd, 4th and 5th. If EndDate falls before StartDate, no dates are
            ' added, and every existing appointment of the group is deleted below.
            Dim dt As Date = data.StartDate.Date
            Do Until dt > data.EndDate.Date
                If dt <= data.EndDate.Date Then
                    dates.Add(dt)
                End If
                dt = dt.AddDays(1)
            Loop
        End If

        ' This is a lazy query, so it goes back to the database each time it is used.
        appts = (From dataItem As tblSchedule In db.tblSchedules Where dataItem.fldScheduleMultipleID = mID Or False).AsQueryable

        ' For each of the dates we haven't processed yet create an appt
        For Each dt As Date In dates
            ' This runs one query per date. A date that already has an appointment in the group
            ' keeps it exactly as it is; none of its fields are updated from data.
            If (From s In appts Where s.fldScheduleDate.Value.Date = dt).Count = 0 Then
                Dim a As Schedule = AddNew()

                ' Schedule properties
                a.ContactID = data.ContactID
                a.ContactName = data.ContactName
                a.ScheduleDate = dt
                a.ScheduleTime = data.ApptTime
                ' Seconds of ApptTime are dropped. For example, ApptTime 14:30 with 1 h 15 min
                ' gives 14:30 to 15:45.
                a.BeginTime = dt.AddHours(data.ApptTime.Hour).AddMinutes(data.ApptTime.Minute)
                a.EndTime = a.BeginTime.AddHours(data.DurationHr).AddMinutes(data.DurationMin)
                a.DurationHr = data.DurationHr
                a.DurationMin = data.DurationMin
                a.Notes = data.Notes
                ' The first listed employee becomes the primary. The others are linked only
                ' through tblScheduleMultipleStaff.
                a.EmployeeID = data.Employees(0)

                ' Reminder properties
                a.ReminderOn = data.ReminderOn
                a.ReminderTime = data.reminderTime
                a.ReminderUnit = data.ReminderUnit
                a.ReminderValue = data.ReminderValue

                a.EditString = data.DisplayAs
                a.Personal = data.Personal
                a.PrintClientReminder = data.PrintClientReminder
                a.ProjectID = data.ProjectID
                a.TypeID = data.ScheduleTypeID
                a.ScheduleMultipleID = mID
                If data.IsAllDay Then a.IsAllDay = True
            End If
        Next

        ' Load the not matching appts
        Dim lister As New List(Of Schedule)
        ' The appointments added above are not saved yet, so this pass sees only rows that already
        ' existed.
        For Each a As LinqLayer.tblSchedule In appts
            Dim s As New Schedule(a)
            If Not dates.Contains(a.fldScheduleDate.Value.Date) Then
                lister.Add(s)
            End If
        Next

        ' Remove any existing appointments from the DB
        For Each s As LinqLayer.Schedule In lister
            ' Delete also removes each appointment's activity event, its confirmation call and its
            ' document links.
            Delete(s)
        Next

        'Finally Save
        Save()
    End Sub

    ''' <summary>
    ''' Associates employees to the multiple group
    ''' </summary>
    ''' <param name="mID">ID for the ScheduleMultipleID</param>
    ''' <param name="employees">List of employees to associated</param>
    ''' <remarks></remarks>
    Private Sub AssociateEmployeesToGroup(ByVal mID As Integer, ByVal employees As List(Of Integer))
        ' Check if they are in here, if not remove that attachment
        If employees.Count < 1 Then Exit Sub
        ' An empty list leaves the existing staff rows in place. Otherwise the staff rows are
        ' replaced as a whole.
        RunSQL("DELETE FROM tblScheduleMultipleStaff WHERE fldScheduleMultipleID = " & mID)
        For Each empID As Integer In employees
            RunSQL($"INSERT INTO tblScheduleMultipleStaff (fldScheduleMultipleID, fldStaffID) VALUES ({mID}, {empID})")
        Next

        ' Set the primary employee to the first employee in the list if the primary employee 
        ' is no longer in the list
        Using man As New ScheduleManager(mID, ScheduleManager.ID_Type.MultipleID)
            ' An appointment whose primary was dropped from the list moves to the first listed
            ' employee.
            For Each s As Schedule In man
                If Not employees.Contains(s.EmployeeID) Then
                    s.EmployeeID = employees(0)
                End If
            Next
            man.Save()
        End Using

    End Sub

    ''' <summary>
    ''' Deletes a whole multiple appt group 
    '''     and it's multiple staff record and makes sure activity list is cleaned up
    ''' </summary>
    ''' <param name="MultiID">ID for multiple schedules</param>
    ''' <remarks></remarks>
    Public Sub DeleteMultipleApptGroup(ByVal MultiID As Integer)
        Dim multiRecords As IQueryable(Of tblScheduleMultiple) = (From x In db.tblScheduleMultiples Where x.fldScheduleMultipleID = MultiID).AsQueryable
        Dim multiStaffs As IQueryable(Of tblScheduleMultipleStaff) = (From x In db.tblScheduleMultipleStaffs Where x.fldScheduleMultipleID = MultiID).AsQueryable
        Dim schedRecords As IQueryable(Of tblSchedule) = (From x In db.tblSchedules Where x.fldScheduleMultipleID = MultiID).AsQueryable
        Dim schdIDs = (From x In schedRecords Select x.fldScheduleID)
        ' schdIDs is a query, so each Contains call goes to the database.
        Me.RemoveAll(Function(schd) schdIDs.Contains(schd.AppointmentID))

        ' Remove any existing appointments from the DB
        For Each sch As tblSchedule In schedRecords
            Dim s As New Schedule(sch)
            DeleteActivityListEvent(s, False, Nothing)
            ' Deleted is raised with new Schedule objects built from the rows, not with the
            ' instances that were in this list.
            RaiseDeleted(s)
        Next

        ' The staff rows, the multiple record and the schedule rows are all deleted in a single
        ' submit.
        If multiStaffs.Count > 0 Then db.tblScheduleMultipleStaffs.DeleteAllOnSubmit(multiStaffs)
        If multiRecords.Count > 0 Then db.tblScheduleMultiples.DeleteAllOnSubmit(multiRecords)
        If schedRecords.Count > 0 Then db.tblSchedules.DeleteAllOnSubmit(schedRecords)
        SubmitChanges(db)
    End Sub

    Private Sub CreateMultipleStaffRecords(ByRef data As MultipleApptData, ByVal multiID As Integer)
        Dim sta As New List(Of tblScheduleMultipleStaff)
        Dim staff As tblScheduleMultipleStaff
        For Each empID As Integer In data.Employees
            staff = New tblScheduleMultipleStaff
            With staff
                .fldScheduleMultipleID = multiID
                .fldStaffID = empID
            End With
            sta.Add(staff)
        Next
        db.tblScheduleMultipleStaffs.InsertAllOnSubmit(sta)
        db.SubmitChanges()
    End Sub

    ''' <summary>
    ''' Given the schedule ID and employee ID this method will attache a multi number to this appt if one does not exist
    '''   if one exists then it will simply modify the staff assigned
    ''' </summary>
    ''' <param name="s">schedule object</param>
    ''' <param name="empID">employee id</param>
    ''' <remarks></remarks>
    Public Sub AddStaffToAppointment(ByVal s As Schedule, ByVal empID As Integer)
        Dim multiID As Integer = s.ScheduleMultipleID
        If multiID = 0 Then
            Dim da As New tblScheduleMultiple
            da.fldContactID = s.ContactID
            da.fldContactName = s.ContactName
            da.fldCreatedBy = Utility.GetEmployeeID
            da.fldCreationDate = Date.Now
            da.fldDisplayAs = s.EditString
            da.fldDurationHr = s.DurationHr
            da.fldDurationMin = s.DurationMin
            da.fldEndDate = s.ScheduleDate
            da.fldNotes = s.Notes
            da.fldPersonal = s.Personal
            da.fldPopup = s.Popup
            da.fldPrintClientReminder = s.PrintClientReminder
            da.fldProjectID = s.ProjectID
            da.fldReminderOn = s.ReminderOn
            da.fldReminderTime = s.ReminderTime
            da.fldReminderUnit = s.ReminderUnit
            da.fldReminderValue = s.ReminderValue
            da.fldRemindEveryDay = True
            da.fldScheduleTypeID = s.TypeID
            da.fldStartDate = s.ScheduleDate
            da.fldTime = s.ScheduleBeginTime

            db.tblScheduleMultiples.InsertOnSubmit(da)
            ' The new group starts and ends on the appointment's own date. It has to be submitted
            ' now so its generated ID can be linked.
            db.SubmitChanges()

            multiID = da.fldScheduleMultipleID
            s.ScheduleMultipleID = multiID
        End If

        ' Check first if the record already exists
        Dim data As DataTable = ScalarConnection.DTable("SELECT * FROM tblScheduleMultipleStaff WHERE fldScheduleMultipleID = " & multiID)

        ' If empID is already on the group, the method stops, so no duplicate staff row is added.
        For Each row As DataRow In data.Rows
            If row("fldStaffID") = empID Then
                Exit Sub
            End If
        Next
        ' Only empID is inserted here. The appointment's own EmployeeID gets no staff row from
        ' this method.
        Dim staff As New tblScheduleMultipleStaff
        staff.fldScheduleMultipleID = multiID
        staff.fldStaffID = empID
        db.tblScheduleMultipleStaffs.InsertOnSubmit(staff)
        db.SubmitChanges()
    End Sub

    ''' <summary>
    ''' public shared subthat creates new appts for a NEW series of repeated events
    ''' </summary>
    ''' <param name="data">data to create</param>
    ''' <remarks></remarks>
    Sub CreateRepeatingAppointment(ByRef data As RepeatingApptData, ByRef dates As List(Of Date))
        Dim repeatID As Integer = CreateRepeatingRecord(data)

        ' For each date in the list of dates create a repeating event
        SyncLock dates
            ' This makes one appointment per date, each at the root's times. With an empty list,
            ' only the repeat record is created and the root is linked to it.
            For Each dte As Date In dates
                ' Begin with initial creation
                Dim x As Schedule = AddNew()

                x.EmployeeID = data.EmployeeID
                x.ContactID = data.ContactID
                x.ContactName = data.ContactName
                x.Location = data.LocationID
                x.TypeID = data.ScheduleTypeID
                x.StatusCodeID = data.StatusID
                x.ProjectID = data.ProjectID

                ' Passing False to SetBeginEndTime keeps the root's duration values for the copied
                ' times.
                x.SetBeginEndTime(StealTime(dte, data.Root.BeginTime), StealTime(dte, data.Root.EndTime), False)
                If Not x.DurationHr = data.Root.DurationHr Then x.DurationHr = data.Root.DurationHr
                If Not x.DurationMin = data.Root.DurationMin Then x.DurationMin = data.Root.DurationMin
                x.WorkCodeID = data.WorkCodeID
                x.EditString = data.DisplayAs
                x.Notes = data.Notes
                x.ScheduleRepeatID = repeatID

                x.CreatedDate = Date.Now
                x.Priority = data.Priority
                x.ReminderOn = data.ReminderOn
                x.ReminderUnit = data.ReminderUnit
                x.ReminderValue = data.ReminderValue

                x.Popup = data.PopupOn
                x.PopupUnit = data.PopupUnit
                x.PopupValue = data.PopupValue

                If data.IsAllDay Then x.IsAllDay = data.IsAllDay
                ' Associated employees are copied only when a list was given.
                If data.MultiEmployees IsNot Nothing Then x.AssociatedEmployees = data.MultiEmployees

            Next
        End SyncLock

        ' Ensure root has an ID so when save occurs it is not counted as a repeatingappt 
        ' ( to avoid potential recursion for the future )
        data.Root.ScheduleRepeatID = repeatID
        ' Save writes every changed item in this list, the new series included.
        Save()
    End Sub

    ''' <summary>
    ''' Inserts a repeating record into the DB
    ''' </summary>
    ''' <param name="data">event params to insert for repeat</param>
    ''' <returns>fldScheduleRepeatID that is returned</returns>
    ''' <remarks></remarks>
    Private Function CreateRepeatingRecord(ByRef data As RepeatingApptData) As Integer
        Dim repeat As New tblScheduleRepeat

        ' Insert each record into the database - schedule event for every day
        With repeat
            .fldCreatedDate = Date.Now
            .fldCreatedStaffID = GetEmployeeID()
            .fldDisplayAs = data.DisplayAs
            .fldLocationID = data.LocationID
            .fldScheduleContactID = data.ContactID
            .fldScheduleEmployeeID = data.EmployeeID
            .fldScheduleProjectID = data.ProjectID
            .fldScheduleTypeID = data.ScheduleTypeID
            .fldStatusID = data.StatusID
            .fldWorkCodeID = data.WorkCodeID
            .IsAllDay = data.IsAllDay
        End With

        db.tblScheduleRepeats.InsertOnSubmit(repeat)
        ' The record is submitted at once so its generated ID can go on each appointment. Any
        ' other pending change in the context is written along with it.
        db.SubmitChanges()

        Return repeat.fldScheduleRepeatID
    End Function

    Sub UpdateRepeatingAppointments(ByRef appt As Schedule)
        Dim repeatID As Integer = appt.ScheduleRepeatID
        Dim sel = (From schd In db.tblSchedules Where schd.fldScheduleRepeatID = repeatID Or False).AsQueryable
        Dim repeat = (From rec In db.tblScheduleRepeats Where rec.fldScheduleRepeatID = repeatID Or False).AsQueryable()

        ' With no repeat record, no appointment in the series is changed.
        If repeat.Count = 0 Then
            Exit Sub
        End If

        For Each r As tblScheduleRepeat In repeat
            ' Update it with fields the user requested to be changed for the group
            With r
                .fldDisplayAs = appt.EditString
                .fldLocationID = appt.Location
                .fldScheduleContactID = appt.ContactID
                .fldScheduleEmployeeID = appt.EmployeeID
                .fldScheduleProjectID = appt.ProjectID
                .fldScheduleTypeID = appt.TypeID
                .fldStatusID = appt.StatusCodeID
                .fldWorkCodeID = appt.WorkCodeID
                .IsAllDay = appt.IsAllDay
            End With
        Next

        ' Now apply it to each appt existing (that hasn't been completed)
        For Each s As tblSchedule In sel
            Dim ss As New Schedule(s)
            ' Completed appointments and the edited appointment itself keep their own values.
            If Not ss.Completed And Not appt.AppointmentID = ss.AppointmentID Then
                ' The sibling is not in this list. The handlers are attached only for the save and
                ' removed right after it.
                AddHandlers(ss)

                ' Each sibling keeps its own date and takes the edited appointment's time of day.
                ' ScheduleDate then follows the new begin time.
                ss.SetBeginEndTime(StealTime(ss.BeginTime, appt.BeginTime),
                                   StealTime(ss.EndTime, appt.EndTime), False)
                ss.ScheduleDate = ss.BeginTime
                ss.EditString = appt.EditString
                ss.DurationHr = appt.DurationHr
                ss.DurationMin = appt.DurationMin
                ss.ContactID = appt.ContactID
                ss.EmployeeID = appt.EmployeeID
                ss.EditString = appt.EditString
                ss.Location = appt.Location
                ss.ProjectID = appt.ProjectID
                ss.TypeID = appt.TypeID
                ss.StatusCodeID = appt.StatusCodeID
                ss.WorkCodeID = appt.WorkCodeID
                ss.Priority = appt.Priority
                ss.Popup = appt.Popup
                ss.PopupUnit = appt.PopupUnit
                ss.PopupValue = appt.PopupValue
                ss.ReminderOn = appt.ReminderOn
                ss.ReminderUnit = appt.ReminderUnit
                ss.ReminderValue = appt.ReminderValue
                ss.IsAllDay = appt.IsAllDay

                Save(ss)

                RemoveHandlers(ss)

            End If
        Next

        ' This writes the edits to the repeat record even when no sibling needed a save.
        SubmitChanges(db)
    End Sub

    ''' <summary>
    ''' Will delete the repeating group and the current events associated with that group
    ''' </summary>
    ''' <param name="repeatID">ID for group to delete</param>
    ''' <remarks></remarks>
    Sub DeleteRepeatingGroup(ByVal repeatID As Integer)
        ' Delete the sub records
        Dim repeats = (From rec In db.tblScheduleRepeats Where rec.fldScheduleRepeatID = repeatID Or False).AsQueryable
        ' Completed appointments in the series are kept. Their fldScheduleRepeatID is not cleared
        ' here.
        Dim schds = (From sched In db.tblSchedules Where sched.fldScheduleRepeatID = repeatID And (sched.fldScheduleCompleted <> True Or sched.fldScheduleCompleted Is Nothing) Or False).AsQueryable

        ' Remove corresponding activity events based on Appointments associated
        Dim list = (From schd In schds Select schd.fldScheduleID)
        ' No Deleted event is raised for the appointments removed from the list.
        Me.RemoveAll(Function(schd) list.Contains(schd.AppointmentID))
        Dim sqlCommand As String = ""

        ' Link the delete in the list back to the current event
        For Each x In schds
            If sqlCommand <> "" Then sqlCommand &= vbNewLine
            ' All the activity event deletes are sent as one batch, one statement per appointment.
            sqlCommand &= $"DELETE FROM tblCurrentEvents WHERE fldEventTypeID = 3 AND fldID = {x.fldScheduleID};"
        Next

        ' Do the delete.
        If Not sqlCommand = "" Then RunSQL(sqlCommand)

        If repeats.Count > 0 Then db.tblScheduleRepeats.DeleteAllOnSubmit(repeats)
        If schds.Count > 0 Then db.tblSchedules.DeleteAllOnSubmit(schds)
        SubmitChanges(db)

        RefreshActivityList()
    End Sub

    Private Sub AddHandlers()
        For Each itm As Schedule In Me
            AddHandlers(itm)
        Next
    End Sub

    Private Sub RemoveHandlers()
        For Each itm As Schedule In Me
            RemoveHandlers(itm)
        Next
    End Sub

    Private Sub AddHandlers(ByVal itm As Schedule)
        AddHandler itm.AppointmentCompleted, AppointmentCompletedHandler
        AddHandler itm.CreateRepeatingGroupRequested, CreateRepeatingGroupHandler
        AddHandler itm.CreateMultipleGroupRequested, MultipleGroupHandler
        AddHandler itm.UpdateMultipleGroupRequested, MultipleGroupHandler
        AddHandler itm.UpdateRepeatingGroupRequested, UpdateRepeatingHandler
        AddHandler itm.SomethingImportantChanged, SomethingHandler
    End Sub

    Private Sub RemoveHandlers(ByVal itm As Schedule)
        RemoveHandler itm.AppointmentCompleted, AppointmentCompletedHandler
        RemoveHandler itm.CreateRepeatingGroupRequested, CreateRepeatingGroupHandler
        RemoveHandler itm.CreateMultipleGroupRequested, MultipleGroupHandler
        RemoveHandler itm.UpdateMultipleGroupRequested, MultipleGroupHandler
        RemoveHandler itm.UpdateRepeatingGroupRequested, UpdateRepeatingHandler
        RemoveHandler itm.SomethingImportantChanged, SomethingHandler
        cEventHelper.RemoveAllEventHandlers(itm)
    End Sub

    ''' <summary>
    ''' The completion is forwarded to this manager's subscribers with the same reference.
    ''' </summary>
    Friend Sub OnAppointmentCompleted(ByRef appt As LinqLayer.Schedule)
        NeedToNotifyOthers = True
        RaiseEvent AppointmentCompleted(appt)
    End Sub

    Friend Sub Appointment_SomethingImportantChanged(ByVal appt As LinqLayer.Schedule)
        NeedToNotifyOthers = True
        SyncLock NotifyList
            ' Each appointment is queued only once. CommitChanges empties the queue after saving.
            If Not NotifyList.Contains(appt) Then NotifyList.Add(appt)
        End SyncLock
    End Sub

#Region "Get Appointment Functions"
    Private Function AlreadyInList(ByVal scheduleID As Integer, ByVal employeeID As Integer) As Boolean
        ' An item matches on ResourceID, or on EmployeeID when ResourceID is 0.
        Return Me.LongCount(Function(x) x.AppointmentID = scheduleID AndAlso (x.ResourceID = employeeID OrElse (x.ResourceID = 0 AndAlso x.EmployeeID = employeeID))) > 0
    End Function

    ''' <summary>
    ''' Get a specified appointment by schedule ID, will add the schedule object to the collection if it does not exist
    ''' </summary>
    ''' <param name="scheduleID">schedule ID</param>
    ''' <returns>returns the schedule object if added or found</returns>
    ''' <remarks>when the schedule is created outside of the collection it does not sync with the internal collection</remarks>
    Public Function [Get](ByVal scheduleID As Integer) As Schedule
        ' The list is checked first and then the table. A row found in the table is added with its
        ' handlers. The result is Nothing if the ID exists in neither.
        Dim item As Schedule = Me.FirstOrDefault(Function(x) x.AppointmentID = scheduleID)
        If item Is Nothing Then
            Dim scheduleRow As tblSchedule
            scheduleRow = db.tblSchedules.FirstOrDefault(Function(x) x.fldScheduleID = scheduleID)
            If scheduleRow IsNot Nothing Then
                item = New Schedule(scheduleRow)
                Me.Add(item)
            End If
        End If

        Return item
    End Function

    ''' <summary>
    ''' Checks if the given time is available for the given employee id
    '''   Additional entries that need to be accounted for include the all day setting
    '''   duration of the appoinment, the calendar of the employee (if they don't have availablity set it is assumed they are available all day)
    ''' </summary>
    ''' <param name="employeeID">employee who is curious about the available time</param>
    ''' <param name="dtDateTime">Date and time to check</param>
    ''' <returns>True or False</returns>
    ''' <remarks></remarks>
    Public Overloads Shared Function IsTimeAvailable(ByVal employeeID As Integer, ByVal dtDateTime As Date) As Boolean
        Dim ret As Boolean = True
        Using avail As New AvailabilityManager(employeeID, dtDateTime.Date)
            ' An employee with no availability rows for the day counts as available. Otherwise the
            ' time must fall inside some window, where the start is inclusive and the end
            ' exclusive. For example, with 9:00 to 12:00, 9:00 is available and 12:00 is not.
            If avail.Count > 0 Then
                ' Cycle through looking for a time that matches this date criteria
                ret = False
                For Each a As Availability In avail
                    If a.AvailablilityBegin <= dtDateTime AndAlso a.AvailabilityEnd > dtDateTime Then ret = True
                Next
            End If
        End Using

        Return ret
    End Function


    ''' <summary>
    ''' Checks if the given time is available for the given employee id
    '''   Additional entries that need to be accounted for include the all day setting
    '''   duration of the appoinment, the calendar of the employee (if they don't have availablity set it is assumed they are available all day)
    ''' </summary>
    ''' <param name="employeeID">employee who is curious about the available time</param>
    ''' <param name="dtDuration">Date and time's duration to check</param>
    ''' <returns>True or False</returns>
    ''' <remarks></remarks>
    Public Overloads Shared Function IsTimeAvailable(ByVal employeeID As Integer, ByVal dtDuration As DateTimeDuration) As Boolean
        Dim ret As Boolean = True
        Using avail As New AvailabilityManager(employeeID, dtDuration.Date)
            If avail.Count > 0 Then
                ' Cycle through looking for a time that matches this date criteria
                ret = False
                For Each a As Availability In avail
                    ' A window only has to cover one end of the appointment. For example, with a
                    ' 9:00 to 12:00 window, both 8:00 to 10:00 and 11:00 to 13:00 count as
                    ' available.
                    If (a.AvailablilityBegin < dtDuration.EndDateTime) AndAlso Not a.AvailabilityEnd < dtDuration.EndDateTime Then ret = True
                    If (a.AvailablilityBegin <= dtDuration.DateTime) AndAlso a.AvailabilityEnd > dtDuration.DateTime Then ret = True
                Next
            End If
        End Using

        Return ret
    End Function


    ''' <summary>
    ''' Checks if availability was set on a given employee and date combination
    ''' </summary>
    ''' <param name="employeeID">employee id to look up</param>
    ''' <param name="dt">date to check</param>
    ''' <returns>true if availability is set for that given day</returns>
    Public Shared Function IsAvailabilitySet(ByVal employeeID As Integer, ByVal dt As DateTime) As Boolean
        Dim ret As Boolean = True
        Using avail As New AvailabilityManager(employeeID, dt)
            ret = avail.Count > 0
        End Using

        Return ret
    End Function

    ''' <summary>
    ''' This searches only the in-memory list and never the database, unlike Get.
    ''' </summary>
    Public Function GetScheduleByID(ByVal ScheduleID As Integer) As Schedule
        Dim lst As IEnumerable(Of Schedule) = Me.Where(Function(s) s.AppointmentID = ScheduleID)
        If lst.Count > 0 Then
            Return lst.ElementAtOrDefault(0)
        Else
            Return Nothing
        End If
    End Function

    Public Sub GetApptsInRange(ByVal dtBegin As Date, ByVal dtEnd As Date)
        Dim lst = (From schd In db.tblSchedules
                   Where schd.fldScheduleDate >= dtBegin And schd.fldScheduleDate <= dtEnd
                   ).ToList

        ' Rows already present are skipped, and existing items are kept. Items added here do not
        ' get IsInExcludedList set.
        Dim ids As List(Of Integer) = (From x In Me Select x.AppointmentID).ToList
        For Each schd As tblSchedule In lst
            If Not ids.Contains(schd.fldScheduleID) Then
                Add(New Schedule(schd))
            End If
        Next
    End Sub

#End Region

    ''' <summary>
    ''' Gets a list of the Contact IDs that exclude completing/canceling appointments
    ''' </summary>
    ''' <returns></returns>
    Private Function GetExcludedContactList() As List(Of Integer)
        ' Contacts in this list are flagged with IsInExcludedList on load, or left out entirely by
        ' the filter overload of Load.
        Dim ret As New List(Of Integer)
        ret = CachedSettings.ScheduleExcludedContactIDs
        Return ret
    End Function

    ''' <summary>
    ''' Validates and recalculates incorrect activityListDates
    ''' </summary>
    ''' <remarks>This should only be executed when necessary</remarks>
    Public Sub ValidateActivityListSettings()
        For Each d As Schedule In From c As Schedule In Me Where Not c.Completed
            If d.ReminderOn Then
                ' If the time is not set plug in the defaults
                ' Reminder should be on the end day by default 3-15 minutes before end
                If d.ReminderUnit <= 1 AndAlso (d.ReminderValue <= 1) Then
                    d.ReminderUnit = 3
                    d.ReminderValue = 15
                End If
                ' Plug in the reminder date as calculated from the begin date of the appt
                ' But it will use the same reminder time, unit and value
                d.ReminderTime = GetReminderDate(d.ReminderTime, d.ReminderUnit, d.ReminderValue)
            End If
        Next
        Save()
    End Sub
    ''' <summary>
    ''' Item handlers are removed first, then this manager's own subscribers, and then the base list
    ''' is disposed.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        RemoveHandlers()
        cEventHelper.RemoveAllEventHandlers(Me)
        MyBase.Dispose()
    End Sub

End Class
