' Builds the activity list's dashboard by turning time cards, completed items and appointments for
' the selected EmployeeIDs into chart series and collections for the TotalTimeTracking,
' BillableTime, CompletedActivities and Appointments tiles. The Days* counts and Show* flags
' decide the date windows and which sources are read. Chart-click handlers copy AM, narrow it
' using the lookup tables activityChartSeries, priorityChartSeries and assignmentChartSeries, and
' raise OnSeriesPointClicked with a title and the narrowed list. LoadAssignmentChartSeries fills
' assignmentChartSeries, which the assignment click handler reads. Switching tabs runs Filter,
' toggles the dashboard's visibility and records the active tab in RegistrySettings.
Imports DEControls.Ambiance
Imports DEControls.Classes
Imports DEControls.Controls
Imports DEControls.ViewModels
Imports DEControls.Interfaces
Imports DEControls.Helpers
Imports otp.schd
Imports System.Collections.ObjectModel

Partial Public Class WPFActivityList
    Inherits System.Windows.Controls.UserControl

    ' GridPanel, GridToolBar, imgToolBar, imgSearchLeft, searchContext, itmDesc, itmContact, itmStaff and
    ' imgSearchRight are named in WPFActivityList.xaml: the XAML build declares them.

    Private Sub PrepareTimeTrackingData()
        ' The window ends today and spans DaysTimeTracking days: with 7, the start is
        ' Today.AddDays(-6), so six earlier days plus today.
        Dim tDate = Date.Today
        Dim pDescriptions As New ObservableCollection(Of DataPoint)
        Dim tcnm As TimeCardManager
        If EmployeeIDs.Length = 1 Then
            ' With one employee the manager is built for that ID. Otherwise cards are loaded
            ' without an employee argument and then cut down to EmployeeIDs with RemoveAll.
            tcnm = New TimeCardManager(EmployeeIDs.FirstOrDefault, tDate.AddDays(1 - DaysTimeTracking), tDate)
        Else
            tcnm = New TimeCardManager(tDate.AddDays(1 - DaysTimeTracking), tDate, False)
            tcnm.RemoveAll(Function(tc) Not EmployeeIDs.Contains(tc.EmployeeID))
        End If
        ' Cleared before summing so that a repeat call does not add onto the previous total.
        TotalTimeTracking.Hours = Nothing

        'attempt to get a total time against every day in the time tracking period
        For i = DaysTimeTracking To 1 Step -1
            ' Seeds one zero point per day, oldest first (i = 7 gives today-6, i = 1 gives today),
            ' so days with no cards still plot as zero.
            pDescriptions.Add(New DataPoint(tDate.AddDays(1 - i), 0))
        Next

        For Each tc In tcnm
            ' Every card counts toward the total, including one whose date matches none of the
            ' points below.
            TotalTimeTracking.Hours += tc.TotalTime

            For Each pDescription In pDescriptions
                ' A card's time goes to the first point whose Argument equals its TimeCardDate.
                ' Cards on the same day accumulate, for example 3 + 4.5 gives 7.5.
                If pDescription.Argument = tc.TimeCardDate Then
                    pDescription.Value += tc.TotalTime
                    Exit For
                End If
            Next
        Next

        ' Emptiness depends only on whether any cards were found, not on whether their times add
        ' up to more than zero.
        If tcnm.Any Then
            TotalTimeTracking.IsEmpty = False
        Else
            TotalTimeTracking.IsEmpty = True
        End If

        Dim TotalTimeCard As New ObservableCollection(Of DEControls.Classes.DataSeries) From {
            New DataSeries(String.Empty, pDescriptions, DEControls.Helpers.Utility.ScaleType.Number, DEControls.Helpers.Utility.ScaleType.Time)
        }
        ' The tile's control is rebuilt on each call, so the graph shows only the newest series.
        TotalTimeTracking.Control = New DEControls.Controls.LineGraphControl(New LineGraphViewModel(TotalTimeCard, DEControls.Helpers.Utility.DateTimeAlignment.Day, 1, DEControls.Helpers.Utility.ScaleOptions.Standard, 2))

    End Sub
    ''' <summary>
    ''' Works like PrepareTimeTrackingData over DaysBillableTime days, but fills two parallel day
    ''' lists, one from BillableTime and one from NonBillableTime, and shows them as two bars per
    ''' day.
    ''' </summary>
    Private Sub PrepareBillableTimeData()
        Dim tDate = Date.Today
        Dim pDescriptions As New ObservableCollection(Of DataPoint)
        Dim pNonBillableDescriptions As New ObservableCollection(Of DataPoint)
        Dim tcnm As TimeCardManager
        If EmployeeIDs.Length = 1 Then
            tcnm = New TimeCardManager(EmployeeIDs.FirstOrDefault, tDate.AddDays(1 - DaysBillableTime), tDate)
        Else
            tcnm = New TimeCardManager(tDate.AddDays(1 - DaysBillableTime), tDate, False)
            tcnm.RemoveAll(Function(tc) Not EmployeeIDs.Contains(tc.EmployeeID))
        End If


        'attempt to get a billable time and nonbillable time against every day in the time tracking period
        For i = DaysBillableTime To 1 Step -1
            pDescriptions.Add(New DataPoint(tDate.AddDays(1 - i), 0))
            ' Both lists are seeded with the same dates in the same order, so each bar pair lines
            ' up on its day.
            pNonBillableDescriptions.Add(New DataPoint(tDate.AddDays(1 - i), 0))
        Next

        For Each tc In tcnm
            For Each pDescription In pDescriptions
                If pDescription.Argument = tc.TimeCardDate Then
                    pDescription.Value += tc.BillableTime
                    Exit For
                End If
            Next
            ' The non-billable list is searched separately, so a card adds to both series for its
            ' day.
            For Each pNonBillableDescription In pNonBillableDescriptions
                If pNonBillableDescription.Argument = tc.TimeCardDate Then
                    pNonBillableDescription.Value += tc.NonBillableTime
                    Exit For
                End If
            Next
        Next

        If tcnm.Any Then
            BillableTime.IsEmpty = False
        Else
            BillableTime.IsEmpty = True
        End If

        Dim BillableTimeCard As New ObservableCollection(Of DEControls.Classes.DataSeries) From {
          New DataSeries("BILLABLE HRS", pDescriptions, DEControls.Helpers.Utility.ScaleType.Number, DEControls.Helpers.Utility.ScaleType.Time, "h"), New DataSeries("NON-BILLABLE HRS", pNonBillableDescriptions, DEControls.Helpers.Utility.ScaleType.Number, DEControls.Helpers.Utility.ScaleType.Time, "h")
        }

        ' Series order in BillableTimeCard sets bar order: billable first, then non-billable.
        BillableTime.Control = New DEControls.Controls.BarGraphControl(New BarGraphViewModel(BillableTimeCard, DEControls.Helpers.Utility.DateTimeAlignment.Day, 1, DEControls.Helpers.Utility.ScaleOptions.Standard, 2))
    End Sub

    ''' <summary>
    ''' The series point label is used as a key into activityChartSeries, which gives the event type
    ''' IDs behind that slice. Activities not of those types are dropped.
    ''' </summary>
    Private Sub OnActivitySummarySeriesPointClicked(sender As Object, e As SeriesPointClickedEventArgs)
        Dim Activities = AM.ToList
        ' VB names ignore case, so activities and Activities are one list. The loop walks a second
        ' copy so that removing items does not change the collection being enumerated.
        For Each a In activities.ToList
            If Not activityChartSeries(e.SeriesPoint).Contains(a.EventTypeID) Then
                activities.Remove(a)
            End If
        Next
        RaiseEvent OnSeriesPointClicked(e.SeriesPoint, Activities)
    End Sub


    Private Sub OnUncompleteActivitiesSeriesPointClicked(sender As Object, e As SeriesPointClickedEventArgs)
        Dim Activities = AM.ToList
        For Each a In activities.ToList
            ' Narrows by priority values instead of event type. The raised title gets " Priority"
            ' appended, so a point "High" becomes "High Priority".
            If Not priorityChartSeries(e.SeriesPoint).Contains(a.Priority) Then
                activities.Remove(a)
            End If
        Next
        RaiseEvent OnSeriesPointClicked(String.Concat(e.SeriesPoint, " Priority"), Activities)
    End Sub

    Private Sub OnOverdueActivitiesSeriesPointClicked(sender As Object, e As SeriesPointClickedEventArgs)
        Dim Activities = AM.ToList
        For Each a In activities.ToList
            ' Keeps an activity only if its type belongs to the clicked series and its EventDate
            ' is earlier than the current moment.
            If Not activityChartSeries(e.SeriesPoint).Contains(a.EventTypeID) OrElse a.EventDate >= Date.Now Then
                activities.Remove(a)
            End If
        Next
        RaiseEvent OnSeriesPointClicked(String.Concat("Overdue ", e.SeriesPoint), Activities)
    End Sub

    Private Sub OnAssignmentsSeriesPointClicked(sender As Object, e As SeriesPointClickedEventArgs)
        Dim Activities = AM.ToList
        For Each a In activities.ToList
            ' Keeps only assignments whose status description ID is listed for the clicked point.
            ' Or evaluates both sides, so GetStatusDescriptionID runs for every activity,
            ' including those that are not assignments.
            If a.EventTypeID <> Activity.EventTypes.Assignment Or Not assignmentChartSeries(e.SeriesPoint).Contains(Utility.GetStatusDescriptionID(a.ID)) Then
                activities.Remove(a)
            End If
        Next

        RaiseEvent OnSeriesPointClicked(String.Concat(e.SeriesPoint, " Assignments"), Activities)
    End Sub

    Private Sub OnDateChanged(sender As Object, e As Date) Handles AppointmentControl.DateChanged
        ' Reloads the appointment tile for the day the user picked in AppointmentControl.
        PrepareScheduleData(e)
    End Sub

    Private Sub OnDashboardEventClicked(ByVal sender As Object, ByVal e As Integer) Handles AppointmentControl.EventClicked
        ' Passes the clicked appointment's ID straight on to listeners of OnSelectItem.
        RaiseEvent OnSelectItem(e)
    End Sub

    Private Sub OnNoteContentChanged(sender As Object, e As NoteEventArgs) Handles NoteControl.NoteContentChanged
        'save the content to the database
        Using mgr As New EmployeeManager(Utility.GetEmployeeID)
            Dim emp = mgr.FirstOrDefault
            ' Empty document data is not written, so the stored note keeps its previous content in
            ' that case.
            If e.DocumentData.Length > 0 Then
                emp.DashboardNote = e.DocumentData
            End If
        End Using
    End Sub

    Private Sub CompletedActivityClicked(sender As Object, e As CompletedActivityEventArgs)
        ' Repackages the completed-activity click as three separate values for
        ' OnCompletedActivityClicked.
        RaiseEvent OnCompletedActivityClicked(e.EventTypeID, e.EventID, e.EmployeeID)
    End Sub


    Private Sub OnHelpTileClicked(sender As Object, e As EventArgs)
        ' Passing an address to Process.Start hands it to the shell, which opens it with the
        ' default handler.
        System.Diagnostics.Process.Start("https://feedback.example/suggestions/274590/activity-list-dashboard-what-would-you-like-to-see-next")
    End Sub

    ''' <summary>
    ''' Not repeatable: each call removes another first row and column definition. Remaining
    ''' children keep their Grid.Row and Grid.Column numbers, which then point at the definitions
    ''' that moved up.
    ''' </summary>
    Sub HideFilterAndToolbar()
        GridPanel.Children.Remove(FilterPanel)
        GridPanel.Children.Remove(GridToolBar)
        GridPanel.RowDefinitions.RemoveAt(0)
        GridPanel.ColumnDefinitions.RemoveAt(0)
    End Sub

    Private Sub CloseDashboardPopup()
        If tabDashboard.IsSelected Then
            ' The null-conditional calls skip controls that have not been created yet.
            TimeTrackingControl?.closePopup()
            BillableTimeControl?.closePopup()
        End If
    End Sub

    ''' <summary>
    ''' Collects finished items of each enabled kind into one list for the CompletedActivities tile.
    ''' Each kind gets a readable type label from GetEventTypeDesc and hours formatted as
    ''' "&lt;value&gt; h", for example 2.5 becomes "2.5 h".
    ''' </summary>
    Private Sub PrepareCompletedActivityData()
        Dim completedData As New ObservableCollection(Of DashboardCompletedActivity)

        ' The window runs from midnight _daysCompletedActivities days ago to the next midnight.
        ' With 7 this covers eight calendar days, today included.
        Dim dStartTime = Date.Today.AddDays(0 - _daysCompletedActivities)
        Dim dEndTime = Date.Today.AddDays(1)

        'get assignments, calls, notes, scheduled appointments, 
        'todos (independent and project oriented), projects with completion dates
        If ShowAssignments Then
            Using pam = New ProjectAssignmentManager(EmployeeIDs.ToList, dStartTime, dEndTime, True)
                For Each pa In pam.ToList
                    'assignment
                    Dim ca As New DashboardCompletedActivity
                    ca.Description = pa.Description
                    ca.ContactName = Utility.GetCompanyName(pa.ContactID)
                    ca.Hours = String.Format("{0} h", pa.TimeEstimate)
                    ca.Type = GetEventTypeDesc(Activity.EventTypes.Assignment)
                    ' For assignments, EventID holds the status ID rather than an appointment ID.
                    ' This is the value that click listeners receive.
                    ca.EventID = pa.StatusID
                    ca.EventTypeID = Activity.EventTypes.Assignment

                    completedData.Add(ca)
                Next
            End Using
        End If

        If ShowCalls Then
            Using cm = New CallsManager(EmployeeIDs.ToList, dStartTime, dEndTime, True)
                For Each call1 In cm.ToList
                    Dim ca As New DashboardCompletedActivity
                    ca.Description = call1.EditString
                    ca.ContactName = Utility.GetCompanyName(call1.ContactID)
                    ca.Hours = String.Format("{0} h", call1.BudgetHours)
                    ca.Type = GetEventTypeDesc(Activity.EventTypes.Call)
                    ca.EventID = call1.AppointmentID
                    ca.EventTypeID = Activity.EventTypes.Call

                    completedData.Add(ca)
                Next
            End Using
        End If

        If ShowNotes Then
            Using nm = New NoteManager(EmployeeIDs.ToList, dStartTime, dEndTime, True)
                For Each noteItem In nm.ToList
                    Dim ca As New DashboardCompletedActivity
                    ca.Description = noteItem.EditString
                    ca.ContactName = Utility.GetCompanyName(noteItem.ContactID)
                    ca.Hours = String.Format("{0} h", noteItem.BudgetHours)
                    ca.Type = GetEventTypeDesc(Activity.EventTypes.Note)
                    ca.EventID = noteItem.AppointmentID
                    ca.EventTypeID = Activity.EventTypes.Note

                    completedData.Add(ca)
                Next
            End Using
        End If

        If ShowSchedule Then
            Using sm = New ScheduleManager(EmployeeIDs.ToList,
                                           True,
                                           dStartTime,
                                           dEndTime)
                For Each appointment In sm.ToList
                    Dim ca As New DashboardCompletedActivity
                    ca.Description = appointment.EditString
                    ca.ContactName = Utility.GetCompanyName(appointment.ContactID)
                    ca.Hours = String.Format("{0} h", appointment.BudgetHours)
                    ca.Type = GetEventTypeDesc(Activity.EventTypes.Appointment)
                    ca.EventID = appointment.AppointmentID
                    ca.EventTypeID = Activity.EventTypes.Appointment
                    ' Only schedule entries set EmployeeID. Other kinds leave it at its default
                    ' when passed on through CompletedActivityClicked.
                    ca.EmployeeID = appointment.EmployeeID

                    completedData.Add(ca)
                Next
            End Using
        End If

        If ShowToDos Then
            Using tdm = New ToDoManager(EmployeeIDs.ToList, dStartTime, dEndTime, True)
                For Each td In tdm.ToList
                    Dim ca As New DashboardCompletedActivity
                    ca.Description = td.EditString
                    ca.ContactName = Utility.GetCompanyName(td.ContactID)
                    ca.Hours = String.Format("{0} h", td.BudgetHours)
                    ca.Type = GetEventTypeDesc(Activity.EventTypes.ToDo)
                    ca.EventID = td.AppointmentID
                    ca.EventTypeID = Activity.EventTypes.ToDo

                    completedData.Add(ca)
                Next
            End Using
        End If

        If ShowProjects Then
            ' Unlike the other sources, projects are read by date range alone and are not limited
            ' to EmployeeIDs.
            Using pm = New ProjectManager(dStartTime, dEndTime, True)
                For Each proj In pm.ToList
                    Dim ca As New DashboardCompletedActivity
                    ca.Description = proj.Description
                    ca.ContactName = Utility.GetCompanyName(proj.ContactID)
                    ca.Hours = String.Format("{0} h", proj.BudgetHours)
                    ca.Type = GetEventTypeDesc(Activity.EventTypes.Project)
                    ca.EventID = proj.ProjectID
                    ca.EventTypeID = Activity.EventTypes.Project

                    completedData.Add(ca)
                Next
            End Using
        End If

        If completedData.Any Then
            CompletedActivities.IsEmpty = False
        Else
            CompletedActivities.IsEmpty = True
        End If

        ' The HoursDisplay field shows the number of completed items, not a sum of hours.
        CompletedActivities.HoursDisplay = completedData.Count.ToString
        CompletedActivities.Control = New CompletedActivityControl(New CompletedActivityControlViewModel(completedData))
        ' The handler is wired to each new control, because the previous control is replaced along
        ' with its subscriptions.
        AddHandler DirectCast(CompletedActivities.Control, CompletedActivityControl).CompletedActivityClicked, AddressOf CompletedActivityClicked
    End Sub

    Private Sub PrepareScheduleData(ByVal selectedDate As Date)
        ' The week-day strip is built only once. It is based on today, not on selectedDate.
        If Appointments.DaysOfWeek Is Nothing Then GetDaysOfWeek()
        Using am = New ActivityManager(Activity.EventTypes.Appointment, EmployeeIDs.ToList)
            Dim DashboardAppointments As New ObservableCollection(Of DashboardAppointment)
            ' Keeps appointments taking place on the selected day, from its midnight up to but not
            ' including the next midnight.
            For Each act In am.Where(Function(x) x.EventDate >= selectedDate.Date AndAlso x.EventDate < selectedDate.Date.AddDays(1)).ToList
                Dim d As DashboardAppointment
                With act
                    ' The end time is the start plus BudgetHours. For example, 9:00 AM with 1.5
                    ' gives "10:30 AM".
                    d = New DashboardAppointment(.EventTime.ToString("h:mm tt"), .EventTime.AddHours(.BudgetHours).ToString("h:mm tt"), .Description, .CompanyName, .ActivityListDate, .EventID)
                End With
                DashboardAppointments.Add(d)
            Next

            Appointments.Appointments = DashboardAppointments
            Appointments.AppointmentsCount = Appointments.Appointments.Count.ToString
            Appointments.DisplayDate = selectedDate.ToString("MMMM d, yyyy")
            ' Set after the collection is assigned, so the flag matches what the tile displays.
            Appointments.IsEmpty = Not Appointments.Appointments.Any
        End Using
    End Sub

    Private Sub GetDaysOfWeek()
        Dim d As New ObservableCollection(Of Integer)
        ' DayOfWeek counts from Sunday as 0, so subtracting it gives the Sunday starting this
        ' week. A Wednesday minus 3 days is that Sunday.
        Dim sday As Date = Date.Today.AddDays(-1 * CType(Date.Today.DayOfWeek, Integer))
        For i = 0 To 6
            ' Stores day-of-month numbers, so a week spanning two months reads like 30, 31, 1, 2
            ' and so on.
            d.Add(sday.AddDays(i).Day)
        Next
        Appointments.DaysOfWeek = d
    End Sub

    ''' <summary>
    ''' Maps an event type ID to the label shown in the completed list. Several project and alert
    ''' types share one label, AlertReview counts as "Note", and any unlisted type gives "".
    ''' </summary>
    Private Function GetEventTypeDesc(EventTypeID As Integer) As String
        Select Case EventTypeID

            Case Activity.EventTypes.Call
                Return "Call"

            Case Activity.EventTypes.ToDo
                Return "To-Do"

            Case Activity.EventTypes.Appointment
                Return "Appointment"

            Case Activity.EventTypes.Document
                Return "Document"

            Case Activity.EventTypes.Review
                Return "Review"

            Case Activity.EventTypes.Assignment
                Return "Assignment"

            Case Activity.EventTypes.Note, Activity.EventTypes.AlertReview
                Return "Note"

            Case Activity.EventTypes.Project,
                 Activity.EventTypes.ProjectCreated,
                 Activity.EventTypes.Budget,
                 Activity.EventTypes.BudgetExpense,
                 Activity.EventTypes.ExpenseWatch,
                 Activity.EventTypes.Deadline,
                 Activity.EventTypes.ProjectMGMT
                Return "Project"

            Case Activity.EventTypes.AlertAppointment,
                 Activity.EventTypes.AlertBilling,
                 Activity.EventTypes.AlertDeadline,
                 Activity.EventTypes.AlertToDo,
                 Activity.EventTypes.AlertContactInfo,
                 Activity.EventTypes.AlertContactChange,
                 Activity.EventTypes.AlertJournal,
                 Activity.EventTypes.AlertCredits,
                 Activity.EventTypes.AlertComplete
                Return "Alert"
            Case Else
                Return ""
        End Select
    End Function

    Private Sub LoadAssignmentChartSeries()

        Dim adm As New AssignmentDescManager
        For Each ad In adm
            ' Only current status descriptions become chart keys. For a repeated
            ' ProjectStatusDesc, the first one read keeps its ID and later ones are skipped, which
            ' avoids a duplicate-key Add.
            If ad.Current Then
                If Not assignmentChartSeries.ContainsKey(ad.ProjectStatusDesc) Then
                    ' Each key maps to a one-element array, so the Contains check in
                    ' OnAssignmentsSeriesPointClicked compares against a single status ID.
                    assignmentChartSeries.Add(ad.ProjectStatusDesc, {ad.ProjectStatusDescID})
                End If
            End If
        Next
    End Sub

    Private Sub LoadNoteField()

        'populate dashboard notepad
        Using mgr As New EmployeeManager(Utility.GetEmployeeID)
            Dim emp = mgr.FirstOrDefault
            ' An empty stored note leaves the notepad's current content in place.
            If Not String.IsNullOrEmpty(emp.DashboardNote) Then
                Note.RTFDocumentString = emp.DashboardNote
            End If
        End Using
    End Sub

    Public Sub ActivateDashboard()
        ' Selecting the tab raises tcActivityList.SelectionChanged, which performs the actual
        ' layout switch.
        If Not tabDashboard.IsSelected Then tabDashboard.IsSelected = True
    End Sub

    Private Sub TabControl_SelectionChanged(sender As Object, e As System.Windows.Controls.SelectionChangedEventArgs) Handles tcActivityList.SelectionChanged
        ' Skipped while IsLoading is set, so setting up the tabs does not run Filter or overwrite
        ' the saved tab.
        If IsLoading Then Exit Sub

        ' Filter runs on every switch, whichever tab becomes active.
        Filter()

        If tabActivityList.IsSelected Then
            DashControl.Visibility = Visibility.Collapsed
            DashboardStack.Visibility = Visibility.Collapsed
            RegistrySettings.ALActiveTab = "Activity List"
        Else
            ' DashControl is moved into StackPanel1 after clearing it, so it is hosted there
            ' exactly once.
            StackPanel1.Children.Clear()
            StackPanel1.Children.Add(DashControl)
            DashControl.Visibility = Visibility.Visible
            DashboardStack.Visibility = Visibility.Visible
            ' The stored tab name is one of two fixed strings, "Activity List" or "Dashboard".
            RegistrySettings.ALActiveTab = "Dashboard"
        End If
    End Sub

End Class
