' A WPF user control that shows a list of activities a page at a time, and on a dashboard tab
' shows pie charts of the same activities. On load it restores the view, sort field and sort
' direction from registry settings. It then fills the employee combo, sets the default priority
' filter and calls Filter, and arms a refresh timer. __DisplayItems either builds the dashboard or
' clears and rebuilds the list rows for the current page. Each row's events are wired to shared
' delegate fields through __SetDisplayHandlers, and __RemoveDisplayHandlers detaches them. Search
' debounces typing through a timer before calling Filter. The dashboard counts AM's activities
' into data points whose labels come from three series dictionaries.
Imports System.Collections.ObjectModel
Imports System.Data.SqlClient
Imports System.Diagnostics.Eventing
Imports System.Timers
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media.Imaging
Imports System.Windows.Threading
Imports DEControls.Classes
Imports DEControls.Controls
Imports DEControls.Helpers
Imports DEControls.ViewModels
Imports DEControls.Views
Imports LinqLayer.Database
Imports LinqLayer.ObjectList
Imports LinqLayer.OTAudit
Imports LinqLayer.OTMy
Imports Otp.RegistryLayer
Imports PortalService.ServiceModel


Partial Public Class WPFActivityList
    Inherits System.Windows.Controls.UserControl

    ''' <summary>
    ''' Rows per page. With 250 activities, __DisplayItems sets PageCount to RoundUp(2.5) and shows
    ''' rows 0-99, 100-199 or 200-249 for PageIndex 0, 1 or 2.
    ''' </summary>
    Const LIST_PAGE_COUNT As Integer = 100


#Region "Events Delegates"
    ''' <summary>
    ''' These delegate fields are attached to every row by __SetDisplayHandlers and detached by
    ''' __RemoveDisplayHandlers. RemoveHandler only detaches what AddHandler attached if both get
    ''' the same delegate instance, so reassigning a field while rows are shown would leave older
    ''' rows wired to the old delegate.
    ''' </summary>
    Private CompletedChangedHandler As WPFActivityListItem.CompletedChangedDelegate
    Private CreateTimeCardRequestedHandler As WPFActivityListItem.CreateTimeCardRequestedDelegate
    Private Current As Activity
    Private DueDate As Boolean
    Private HoursChangedHandler As WPFActivityListItem.HoursChangedDelegate
    ''' <summary>
    ''' LayoutUpdated does nothing while this is true. RefreshEmployeeCombo sets it False just
    ''' before selecting the current user's entry.
    ''' </summary>
    Private IsLoading
    Private ItemDoubleClickedHandler As WPFActivityListItem.ItemDoubleClickedDelegate
    ''' <summary>
    ''' Rows currently placed in StackPanel1, kept so that SizeChanged can resize each one to the
    ''' panel's width.
    ''' </summary>
    Private DisplayedItems As List(Of WPFActivityListItem)
    ''' <summary>
    ''' Reset to priorities 1 to 5 in the Loaded handler, before the first Filter call.
    ''' </summary>
    Private Priorities As List(Of Integer)
    Private PriorityChangedHandler As WPFActivityListItem.PriorityChangedDelegate
    Private ReAssignRequestedHandler As WPFActivityListItem.ReAssignRequestedDelegate
    ''' <summary>
    ''' A System.Timers.Timer, so Elapsed is raised on a thread-pool thread, not the UI thread.
    ''' </summary>
    Private refreshTimer As Timers.Timer
    Private SelectItemHandler As WPFActivityListItem.SelectItemDelegate
    Private ShowDocumentsRequestedHandler As WPFActivityListItem.ShowDocumentsRequestedDelegate
    Private StartTimerRequestedHandler As WPFActivityListItem.StartTimerRequestedDelegate
    Private UnreadChangedHandler As WPFActivityListItem.UnreadChangedDelegate
    Private ViewChecklistRequestedHandler As WPFActivityListItem.ViewCheckListRequestedDelegate
    Private ViewWorklistRequestedHandler As WPFActivityListItem.ViewWorkListRequestedDelegate
    ''' <summary>
    ''' Restored from the "ActivityListOrder" registry value on load.
    ''' </summary>
    Private _OrderBy As ActivityManager.OrderBy
    Private _view As Views
    ''' <summary>
    ''' Shown in place of AM when IsSingleActivity is set. This list is never paged.
    ''' </summary>
    Public singleActivityList As List(Of Activity)
    ''' <summary>
    ''' Each dictionary maps a chart label to the IDs that belong to it: event type IDs, status
    ''' description IDs and priorities in turn. Key order fixes each label's position in the data
    ''' point lists built by PrepareActivityData.
    ''' </summary>
    Private activityChartSeries As Dictionary(Of String, Integer())
    Private priorityChartSeries As Dictionary(Of String, Integer())
    Private assignmentChartSeries As Dictionary(Of String, Integer())

    ''' <summary>
    ''' The search handler is created once, on the first Search call, so repeated calls never stack
    ''' extra Elapsed handlers on the timer.
    ''' </summary>
    Private searchTimer As Timers.Timer
    Private searchHandler As ElapsedEventHandler
#End Region

#Region "Controls"
    ' cmdPriority1..6, StackPanel1 and DashControl are named in WPFActivityList.xaml: the XAML build
    ' declares them with the other named elements.
#End Region

#Region "Transferred"
    Private Sub WPFActivityList_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        Dim EmployeeID As Integer = Utility.GetEmployeeID
        ' Each of the six priority buttons takes its image from the ImageList entry with key -11
        ' to -16.
        cmdPriority1.Source = ImageList(-11)
        cmdPriority2.Source = ImageList(-12)
        cmdPriority3.Source = ImageList(-13)
        cmdPriority4.Source = ImageList(-14)
        cmdPriority5.Source = ImageList(-15)
        cmdPriority6.Source = ImageList(-16)
        cboFocus.SelectedIndex = 0

        Dim v As Views = Views.DueDate
        ' The stored view name is parsed into the Views enum. When the registry value is null,
        ' IfNull supplies the DueDate name as the text to parse.
        [Enum].TryParse(Of Views)(RegistrySettings.GetRegistryValue(Of String)("ActivityListView", "").IfNull(Views.DueDate.ToString), v)
        _view = v

        Dim o As ActivityManager.OrderBy = ActivityManager.OrderBy.EventDate
        [Enum].TryParse(Of ActivityManager.OrderBy)(RegistrySettings.GetRegistryValue(Of String)("ActivityListOrder", "").IfNull(ActivityManager.OrderBy.EventDate.ToString), o)
        _OrderBy = o
        ' Sort direction is stored as a Boolean and defaults to ascending (False) when absent.
        Descending = RegistrySettings.GetRegistryValue(Of Boolean)("ActivityListSortOrder", False)
        ' Called only after _OrderBy and Descending are restored, so the sort images match the
        ' saved sort.
        SetSortImages()

        Utility.ActivityForm = Me
        RefreshEmployeeCombo()
        ' Without ActivityListManager rights, the combo stays on the current user's entry and the
        ' all-staff button is disabled.
        If Not MyNamespace.ActivityListManager Then
            cboEmployee.IsEnabled = False
            cmdAllStaff.IsEnabled = False
        End If

        ToggleEmployeeVisibility(True)

        ToggleFocusVisibility(False)
        TogglePriorityVisibility(True)
        ToggleTypeVisibility(True)
        ' The priority filter must be set before Filter runs, so the first load already excludes
        ' priorities outside 1 to 5.
        Priorities.Clear()
        Priorities.AddRange(New Integer() {1, 2, 3, 4, 5})

        Filter()

        ' The timer is wired after the first Filter call. Its Elapsed event fires off the UI
        ' thread.
        AddHandler refreshTimer.Elapsed, AddressOf refreshTimer_Elapsed
        refreshTimer.Enabled = RegistrySettings.RefreshActivityListOnTimer
        refreshTimer.Interval = RegistrySettings.RefreshActivityListOnTimerIntervalMs
    End Sub
    ''' <summary>
    ''' Rebuilds the employee combo with two fixed entries, "(All)" (named E0) and "(Group)", then
    ''' one entry per merged employee or department. Each of those entries is named "E" plus its ID
    ''' (ID 42 gives "E42") and tagged with its TypeID. Only an Employee entry whose ID equals the
    ''' current user's ID becomes selected, so a department sharing that ID is never chosen.
    ''' </summary>
    Public Sub RefreshEmployeeCombo()
        Dim eID = Utility.GetEmployeeID
        Dim ADM As EmployeeAndDepartmentMergeManager = New EmployeeAndDepartmentMergeManager
        Dim eComboBoxItem As ComboBoxItem
        cboEmployee.Items.Clear()

        eComboBoxItem = New ComboBoxItem
        eComboBoxItem.Content = "(All)"
        eComboBoxItem.Name = "E0"
        cboEmployee.Items.Add(eComboBoxItem)

        eComboBoxItem = New ComboBoxItem
        eComboBoxItem.Content = "(Group)"
        eComboBoxItem.Name = "eGroup"
        cboEmployee.Items.Add(eComboBoxItem)

        For Each e In ADM
            eComboBoxItem = New ComboBoxItem
            eComboBoxItem.Content = e.Display
            eComboBoxItem.Name = "E" & e.ID
            eComboBoxItem.Tag = e.TypeID
            cboEmployee.Items.Add(eComboBoxItem)
            If e.ID = eID AndAlso e.TypeID = EmployeeAndDepartmentMerge.IDType.Employee Then
                IsLoading = False
                cboEmployee.SelectedItem = eComboBoxItem
            End If
        Next
    End Sub


    Private Sub WPFActivityList_SizeChanged(sender As Object, e As SizeChangedEventArgs) Handles Me.SizeChanged
        ' Keeps every row's width equal to StackPanel1's width, the same value __DisplayItem
        ' assigns when it creates a row.
        For Each V In DisplayedItems
            V.Width = StackPanel1.Width
        Next
    End Sub
    ''' <summary>
    ''' Splits the scroll viewer's width evenly between the two tabs, then sizes the dashboard
    ''' tiles. Example: with ActualWidth 1000 and a 17 px scrollbar shown, each tab gets (1000 - 17
    ''' - 5) / 2 = 489.
    ''' </summary>
    Private Sub WPFActivityList_LayoutUpdated() Handles Me.LayoutUpdated

        If IsLoading OrElse IsSingleActivity Then
            Exit Sub
        End If
        If ScrollViewer2.ComputedVerticalScrollBarVisibility = Visibility.Visible Then
            tabDashboard.Width = (ScrollViewer2.ActualWidth - SystemParameters.VerticalScrollBarWidth - 5) / 2
            tabActivityList.Width = (ScrollViewer2.ActualWidth - SystemParameters.VerticalScrollBarWidth - 5) / 2
        Else
            tabDashboard.Width = (ScrollViewer2.ActualWidth - 5) / 2
            tabActivityList.Width = (ScrollViewer2.ActualWidth - 5) / 2
        End If

        Dim tileWidth As Double = 0
        Dim tileWidthThresholdMinimum As Double = 220
        Dim tileWidthDefault As Double = 370
        Dim tileHeightMaximum As Double = 300

        ' Example with a padding of 10: two columns need 2*370 + 3*10 = 770 and three need 3*370 +
        ' 4*10 = 1150. An ActualWidth of 700 gives one tile of 680. A width of 900 gives two tiles
        ' of (900 - 30) / 2 = 435. A width of 1300 gives three tiles of (1300 - 40) / 3 = 420.
        Dim widthForTwoColumns As Double = ((2 * tileWidthDefault) + ((3 * DashControl.Padding.Left)))
        Dim widthForThreeColumns As Double = ((3 * tileWidthDefault) + ((4 * DashControl.Padding.Left)))
        ' Before the dashboard has been measured, ActualWidth is 0 and both tile resources keep
        ' their previous values.
        If DashControl.ActualWidth > 0 Then
            If DashControl.ActualWidth < widthForTwoColumns Then
                'if there is not enough room for 2 columns then use desiredWidthLg reduced by the Left padding of the dashcontrol
                tileWidth = CInt(DashControl.ActualWidth - (2 * DashControl.Padding.Left))
            ElseIf DashControl.ActualWidth >= widthForTwoColumns AndAlso DashControl.ActualWidth <= widthForThreeColumns Then
                'else if there is enough room for 2 columns but it is less than what 3 columns would occupy then make 2 columns and take the Left padding 3 times
                tileWidth = CInt(DashControl.ActualWidth - (3 * DashControl.Padding.Left)) / 2
            ElseIf DashControl.ActualWidth > widthForThreeColumns Then
                'else there is enough room for 3 columns so calculate the width for three columns, taking into account that there are 4 paddings
                tileWidth = CInt(DashControl.ActualWidth - (4 * DashControl.Padding.Left)) / 3
            End If

            ' Stored in this control's resource dictionary under the key "tileWidth". CInt rounds
            ' before the division, so the value can still be fractional.
            Resources("tileWidth") = tileWidth

            'Set tiles to maintain aspec ratio
            Dim tileRatio As Double = (tileWidthThresholdMinimum / tileWidthDefault)
            ' Height keeps the 220:370 ratio, capped at 300. A 435 wide tile gives about 258.6,
            ' while a 680 wide tile gives about 404.3 and so is capped to 300.
            Dim desiredHeight As Double = (tileRatio * tileWidth)
            Resources("tileHeight") = If(desiredHeight > tileHeightMaximum, tileHeightMaximum, desiredHeight)
        End If

    End Sub
    ''' <summary>
    ''' When the dashboard tab is selected, this refreshes the charts only and leaves the list rows
    ''' untouched. Otherwise it clears the rows and adds one per activity on the current page, or
    ''' one per activity in singleActivityList.
    ''' </summary>
    Private Sub __DisplayItems()
        If tabDashboard.IsSelected Then
            PrepareDashboardData()
            Exit Sub
        End If
        ClearDisplayedItems()

        Dim list As List(Of Activity)
        If IsSingleActivity Then
            list = singleActivityList
        Else
            If ShowAllEvents Then
                list = AM
            Else
                ' PageIndex is zero-based. Below 100 activities, PageIndex is set to 1 and then
                ' clamped to 0 a few steps later. With exactly 100 activities, the else branch
                ' gives RoundUp(1.0).
                If AM.Count < LIST_PAGE_COUNT Then
                    PageCount = 1
                    PageIndex = 1
                Else
                    Dim pageCountDec As Double = AM.Count
                    PageCount = RoundUp(pageCountDec / Convert.ToDouble(LIST_PAGE_COUNT))
                End If
                ' Clamps a stale index after the list shrinks. For example, index 5 with 3 pages
                ' becomes 2. An empty AM gives PageCount 1 and index 0, so Skip and Take return
                ' nothing.
                If PageIndex > (PageCount - 1) Then PageIndex = PageCount - 1
                If PageIndex = -1 Then PageIndex = 0
                list = AM.Skip(LIST_PAGE_COUNT * PageIndex).Take(LIST_PAGE_COUNT).ToList
            End If
        End If
        For Each activity In list
            __DisplayItem(activity)
        Next

        ' The scheduled-time total sums BudgetHours over all of AM, not just the rows shown on
        ' this page or in single-activity mode.
        Dim budgetHours As Double = 0
        For Each a In AM
            budgetHours += a.BudgetHours
        Next
        ' Dispatcher.Invoke runs each assignment on the control's UI thread and blocks until it
        ' completes. The pager text shows the index one-based.
        Me.Dispatcher.Invoke(Sub() tbNext.Text = String.Format("{0}  of  {1}", PageIndex + 1, PageCount))
        Me.Dispatcher.Invoke(Sub() lblTimeScheduled.Text = String.Format("{0}", budgetHours))
    End Sub
    ''' <summary>
    ''' Builds one row for an activity. It picks the image for the activity's EventTypeID, using the
    ''' -1 entry when that type has no image. It then composes the company text, adjusts the
    ''' description for type 3 activities, sizes the columns, wires the events and appends the row
    ''' to StackPanel1.
    ''' </summary>
    Private Sub __DisplayItem(ByVal a As Activity)
        Dim imageItem As BitmapImage
        If ImageList.ContainsKey(a.EventTypeID) Then
            imageItem = ImageList(a.EventTypeID)
        Else
            imageItem = ImageList(-1)
        End If


        Dim companyName As String = a.CompanyName
        ' With no CompanyName on the activity, the name is looked up from the contact. EventFrom
        ' is appended after " - " when it holds any non-blank text.
        If companyName = "" Then companyName = Utility.GetCompanyName(a.ContactID)
        If Trim(a.EventFrom) <> "" Then companyName += " - " & a.EventFrom
        If a.EventTypeID = 3 Then
            ' For type 3, two parameterised lookups against tblSchedule run for every row, with nz
            ' turning a missing value into 0 (False).
            Dim ARRIVED As Boolean = nz(DLookup("fldArrival", "tblSchedule", "fldScheduleID = @p0", New SqlParameter("@p0", a.ID)), 0)
            Dim IsConfirmed As Boolean = nz(DLookup("fldScheduleConfirmed", "tblSchedule", "fldScheduleID = @p0", New SqlParameter("@p0", a.ID)), 0)
            If ARRIVED Then
                Dim oldArrival As String = "(Arrived)"
                Dim oldConfirm As String = "(Confirmed)"
                Dim oldCancelled As String = "(Cancelled)"
                ' For an arrived entry, every "(Arrived)", "(Confirmed)" and "(Cancelled)" tag is
                ' removed and a single "(Arrived)" prefix is added. For example, "(Confirmed)
                ' Checkup (Arrived)" becomes "(Arrived) Checkup". The change is written back to
                ' a.Description, so showing the row again does not repeat the prefix.
                If a.Description.Contains("(Arrived)") Then
                    Do While a.Description.Contains("(Arrived)")
                        a.Description = a.Description.Replace(oldArrival, "")
                        a.Description = a.Description.Trim
                    Loop
                End If
                If a.Description.Contains("(Confirmed)") Then
                    Do While a.Description.Contains("(Confirmed)")
                        a.Description = a.Description.Replace(oldConfirm, "")
                        a.Description = a.Description.Trim
                    Loop
                End If
                If a.Description.Contains("(Cancelled)") Then
                    Do While a.Description.Contains("(Cancelled)")
                        a.Description = a.Description.Replace(oldCancelled, "")
                        a.Description = a.Description.Trim
                    Loop
                End If
                a.Description = "(Arrived)" & " " & a.Description
            End If
        End If

        Dim item As WPFActivityListItem = New WPFActivityListItem(a.EventID, a.ContactID, GetDate(a), a.EventTime, a.Description, companyName, a.Done, a.BudgetHours, a.Priority, a.EventTypeID, imageItem, a.Unread, CurrentView, a.EmployeeID)

        ' The 40 px staff column appears when more than one employee is selected, focus index 8 is
        ' chosen, or any department is selected. The task and company star widths then drop by 20
        ' each, keeping the freed space balanced.
        If EmployeeIDs.Length > 1 Or cboFocus.SelectedIndex = 8 Or SelectedEmployeesAndDepartments.Any(Function(x) x.TypeID = EmployeeAndDepartmentMerge.IDType.Department) Then
            itmStaffSort.IsEnabled = True
            Dim converter = New GridLengthConverter()
            item.colEmployee.IsEnabled = True
            item.colEmployee.Width = converter.ConvertFromString("40")
            item.colTask.Width = converter.ConvertFromString("258*")
            item.colCompany.Width = converter.ConvertFromString("304*")
        Else
            itmStaffSort.IsEnabled = False
            Dim converter = New GridLengthConverter()
            item.colEmployee.IsEnabled = False
            item.colEmployee.Width = converter.ConvertFromString("0")
            item.colTask.Width = converter.ConvertFromString("278*")
            item.colCompany.Width = converter.ConvertFromString("324*")
        End If

        ' Pairs with __RemoveDisplayHandlers, which detaches these same twelve events using the
        ' same delegate fields.
        __SetDisplayHandlers(item)

        item.Width = StackPanel1.Width

        DisplayedItems.Add(item)
        Me.StackPanel1.Children.Add(item)
    End Sub
    Private Sub __SetDisplayHandlers(ByVal item As WPFActivityListItem)
        AddHandler item.UnreadChanged, UnreadChangedHandler
        AddHandler item.PriorityChanged, PriorityChangedHandler
        AddHandler item.HoursChanged, HoursChangedHandler
        AddHandler item.CompletedChanged, CompletedChangedHandler
        AddHandler item.SelectItem, SelectItemHandler
        AddHandler item.ItemDoubleClicked, ItemDoubleClickedHandler
        AddHandler item.CreateTimeCardRequested, CreateTimeCardRequestedHandler
        AddHandler item.ReAssignRequested, ReAssignRequestedHandler
        AddHandler item.StartTimerRequested, StartTimerRequestedHandler
        AddHandler item.ShowDocumentsRequested, ShowDocumentsRequestedHandler
        AddHandler item.ViewCheckListRequested, ViewChecklistRequestedHandler
        AddHandler item.ViewWorkListRequested, ViewWorklistRequestedHandler
    End Sub
    Private Sub __RemoveDisplayHandlers(ByVal item As WPFActivityListItem)
        RemoveHandler item.UnreadChanged, UnreadChangedHandler
        RemoveHandler item.PriorityChanged, PriorityChangedHandler
        RemoveHandler item.HoursChanged, HoursChangedHandler
        RemoveHandler item.CompletedChanged, CompletedChangedHandler
        RemoveHandler item.SelectItem, SelectItemHandler
        RemoveHandler item.ItemDoubleClicked, ItemDoubleClickedHandler
        RemoveHandler item.CreateTimeCardRequested, CreateTimeCardRequestedHandler
        RemoveHandler item.ReAssignRequested, ReAssignRequestedHandler
        RemoveHandler item.StartTimerRequested, StartTimerRequestedHandler
        RemoveHandler item.ShowDocumentsRequested, ShowDocumentsRequestedHandler
        RemoveHandler item.ViewCheckListRequested, ViewChecklistRequestedHandler
        RemoveHandler item.ViewWorkListRequested, ViewWorklistRequestedHandler
    End Sub
    ''' <summary>
    ''' Debounces the search. Each call stops and restarts the timer, so Filter runs once, only
    ''' after a full interval passes with no further call. The handler stops the timer first because
    ''' a System.Timers.Timer repeats by default. Filter then runs on a thread-pool thread.
    ''' </summary>
    Private Sub Search()
        'This timer will allow the actual search to be performed after a short delay,
        'so that if the user is quickly typing into a search box, extra searches
        'aren't performed.
        If searchHandler Is Nothing Then
            searchHandler = New System.Timers.ElapsedEventHandler(Sub(s As Object, e As ElapsedEventArgs)
                                                                      searchTimer.Stop()
                                                                      Filter()
                                                                  End Sub)
            AddHandler searchTimer.Elapsed, searchHandler
        End If

        If searchTimer.Enabled = True Then
            searchTimer.Enabled = False
        End If

        searchTimer.Start()
    End Sub

#End Region


#Region "Dashboard Pivot"

    ''' <summary>
    ''' Refreshes every dashboard panel in turn: the activity charts, time tracking, billable time,
    ''' completed activities, today's schedule and the note field.
    ''' </summary>
    Private Sub PrepareDashboardData()

        PrepareActivityData()
        PrepareTimeTrackingData()
        PrepareBillableTimeData()
        PrepareCompletedActivityData()
        PrepareScheduleData(Date.Today)
        LoadNoteField()

    End Sub
    ''' <summary>
    ''' Each list starts with one zero-valued point per series key, in key order, so a key's
    ''' position in Keys gives its point's index. Each activity counts toward the first activity
    ''' series whose IDs include its EventTypeID. It also counts as overdue when its EventDate is
    ''' before now, whether or not it is done. Only unfinished activities count toward priority, and
    ''' only type 5 activities count toward assignments.
    ''' </summary>
    Private Sub PrepareActivityData()
        Dim activitySummaryList = New ObservableCollection(Of DataPoint)
        Dim priorityList = New ObservableCollection(Of DataPoint)
        Dim overdueActivityList = New ObservableCollection(Of DataPoint)
        Dim assignmentList = New ObservableCollection(Of DataPoint)
        For Each activitySet In activityChartSeries
            activitySummaryList.Add(New DataPoint(activitySet.Key, 0))
            overdueActivityList.Add(New DataPoint(activitySet.Key, 0))
        Next
        For Each prioritySet In priorityChartSeries
            priorityList.Add(New DataPoint(prioritySet.Key, 0))
        Next
        For Each assignmentSet In assignmentChartSeries
            assignmentList.Add(New DataPoint(assignmentSet.Key, 0))
        Next

        For Each activity In AM
            For Each activitySet In activityChartSeries
                If activitySet.Value.Contains(activity.EventTypeID) Then
                    'The activity is represented in our activitySummary Series
                    Dim activitySummaryItem = activitySummaryList(activityChartSeries.Keys.ToList().IndexOf(activitySet.Key))
                    activitySummaryItem.Value += 1
                    If activity.EventDate < DateTime.Now Then
                        'The activity date has passed and it is represented in our overdueActivities Series
                        Dim overdueActivityItem = overdueActivityList(activityChartSeries.Keys.ToList().IndexOf(activitySet.Key))
                        overdueActivityItem.Value += 1
                    End If
                    Exit For
                End If
            Next
            If activity.EventTypeID = 5 Then
                For Each assignSet In assignmentChartSeries
                    ' The status description ID is fetched again for each series tested, until the
                    ' first match ends the loop.
                    If assignSet.Value.Contains(Utility.GetStatusDescriptionID(activity.ID)) Then
                        Dim assignmentItem = assignmentList(assignmentChartSeries.Keys.ToList().IndexOf(assignSet.Key))
                        assignmentItem.Value += 1
                        Exit For
                    End If
                Next
            End If
            If Not activity.Done Then
                For Each prioritySet In priorityChartSeries
                    If prioritySet.Value.Contains(activity.Priority) Then
                        Dim priorityItem = priorityList(priorityChartSeries.Keys.ToList().IndexOf(prioritySet.Key))
                        priorityItem.Value += 1
                        Exit For
                    End If
                Next
            End If
        Next
        ' Labels with a count of 0 are dropped, so a chart shows only series that have data. A
        ' list left empty makes its panel report IsEmpty.
        PurgeEmptySeries(activitySummaryList)
        PurgeEmptySeries(overdueActivityList)
        PurgeEmptySeries(priorityList)
        PurgeEmptySeries(assignmentList)
        ' Keeps the ten largest assignment counts. For example, 14 non-empty labels are cut to the
        ' 10 highest, in descending order.
        FilterTopN(assignmentList, 10)
        If activitySummaryList.Any Then
            ActivitySummary.IsEmpty = False
        Else
            ActivitySummary.IsEmpty = True
        End If

        If overdueActivityList.Any Then
            OverdueActivities.IsEmpty = False
        Else
            OverdueActivities.IsEmpty = True
        End If

        If priorityList.Any Then
            UncompleteActivities.IsEmpty = False
        Else
            UncompleteActivities.IsEmpty = True
        End If

        If assignmentList.Any Then
            Assignments.IsEmpty = False
        Else
            Assignments.IsEmpty = True
        End If

        ' A new PieGraphControl is created on every refresh, and the click handlers below are
        ' attached to that new instance.
        ActivitySummary.Control = New PieGraphControl(New PieGraphViewModel(activitySummaryList, DEControls.Helpers.Utility.ScaleType.Bit, DEControls.Helpers.Utility.ScaleType.Linear))

        UncompleteActivities.Control = New PieGraphControl(New PieGraphViewModel(priorityList, DEControls.Helpers.Utility.ScaleType.Bit, DEControls.Helpers.Utility.ScaleType.Linear))
        OverdueActivities.Control = New PieGraphControl(New PieGraphViewModel(overdueActivityList, DEControls.Helpers.Utility.ScaleType.Bit, DEControls.Helpers.Utility.ScaleType.Linear))
        Assignments.Control = New PieGraphControl(New PieGraphViewModel(assignmentList, DEControls.Helpers.Utility.ScaleType.Bit, DEControls.Helpers.Utility.ScaleType.Linear))

        AddHandler CType(ActivitySummary.Control, PieGraphControl).SeriesPointClicked, AddressOf OnActivitySummarySeriesPointClicked
        AddHandler CType(UncompleteActivities.Control, PieGraphControl).SeriesPointClicked, AddressOf OnUncompleteActivitiesSeriesPointClicked
        AddHandler CType(OverdueActivities.Control, PieGraphControl).SeriesPointClicked, AddressOf OnOverdueActivitiesSeriesPointClicked
        AddHandler CType(Assignments.Control, PieGraphControl).SeriesPointClicked, AddressOf OnAssignmentsSeriesPointClicked

    End Sub

    ''' <summary>
    ''' Iterates over a snapshot from ToList, so removing points does not break the enumeration of
    ''' the live collection.
    ''' </summary>
    Private Sub PurgeEmptySeries(ByRef chartData As ObservableCollection(Of DataPoint))
        For Each item In chartData.ToList
            If item.Value = 0 Then chartData.Remove(item)
        Next
    End Sub

    ''' <summary>
    ''' ByRef is needed because a new collection replaces the caller's list. At n or fewer points,
    ''' the list keeps its original order.
    ''' </summary>
    Private Sub FilterTopN(ByRef chartData As ObservableCollection(Of DataPoint), n As Integer)
        If chartData.Count > n Then
            chartData = New ObservableCollection(Of DataPoint)(chartData.OrderByDescending(Function(x) x.Value).Take(n))
        End If
    End Sub

#End Region

End Class
