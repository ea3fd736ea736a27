Imports System.Timers
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media
Imports System.Windows.Media.Imaging
Imports DEControls.ViewModels

''' <summary>
''' The rest of the activity list: construction, the filter that loads the list, the handlers of
''' the filter panel, tool bar and list items, and the events the hosting window handles.
''' </summary>
Partial Public Class WPFActivityList
    Inherits UserControl

#Region "Events"
    Public Event CompletingEvent As CompletingEventEventHandler
    Public Event CreateTimeCardRequested As CreateTimeCardRequestedEventHandler
    Public Event ItemDoubleClicked As ItemDoubleClickedEventHandler
    Public Event OnCompletedActivityClicked As OnCompletedActivityClickedEventHandler
    Public Event OnHoursChanged As OnHoursChangedEventHandler
    Public Event OnMissedCallClicked As OnMissedCallClickedEventHandler
    Public Event OnSelectItem As OnSelectItemEventHandler
    Public Event OnSeriesPointClicked As OnSeriesPointClickedEventHandler
    Public Event OnViewCheckList As OnViewCheckListEventHandler
    Public Event OnViewWorkList As OnViewWorkListEventHandler
    Public Event PrintRequested As PrintRequestedEventHandler
    Public Event ReAssignRequested As ReAssignRequestedEventHandler
    ''' <summary>Raised by the "(Group)" staff entry: the host sets SelectedEmployeesAndDepartments and calls Filter.</summary>
    Public Event SelectEmployeesRequested As SelectEmployeesRequestedEventHandler
    Public Event ShowDocumentsRequested As ShowDocumentsRequestedEventHandler
    Public Event StartTimerRequested As StartTimerRequestedEventHandler
    Public Event UnDockClicked As UnDockClickedEventHandler
#End Region

#Region "State"
    Private AM As ActivityManager
    Private ImageList As Dictionary(Of Integer, BitmapImage)
    Private Descending As Boolean
    Private PageCount As Integer = 1
    Private PageIndex As Integer
    Private EmployeeIDs As Integer() = {}
    Private _selectedEmployeesAndDepartments As New List(Of EmployeeAndDepartmentMerge)
    Private _lastCompletedEventID As Integer
    Private DaysTimeTracking As Integer = 7
    Private DaysBillableTime As Integer = 7
    Private _daysCompletedActivities As Integer = 7

    ' The dashboard tiles' view models (each is the DataContext of its control).
    Private ActivitySummary As New ActivityDetailControlViewModel
    Private UncompleteActivities As New ActivityDetailControlViewModel
    Private OverdueActivities As New ActivityDetailControlViewModel
    Private TotalTimeTracking As New ActivityDetailControlViewModel
    Private BillableTime As New ActivityDetailControlViewModel
    Private Assignments As New ActivityDetailControlViewModel
    Private CompletedActivities As New ActivityDetailControlViewModel
    Private Appointments As New AppointmentControlViewModel
    Private Note As New NoteControlViewModel

    ' Event type IDs of each task type check box (as ActivityManager.PurgeList groups them).
    Private Shared ReadOnly ProjectTypes As Integer() = {8, 18, 4, 11, 6, 15, 14}
    Private Shared ReadOnly AssignmentTypes As Integer() = {5, 12}
    Private Shared ReadOnly DocumentTypes As Integer() = {13, 17}
    Private Shared ReadOnly ScheduleTypes As Integer() = {3}
    Private Shared ReadOnly AlertTypes As Integer() = {16, 23, 25, 24, 26, 19, 21, 20, 22}
    Private Shared ReadOnly CallTypes As Integer() = {1}
    Private Shared ReadOnly ToDoTypes As Integer() = {2}
    Private Shared ReadOnly NoteTypes As Integer() = {7, 10}
    Private Shared ReadOnly EmailTypes As Integer() = {Activity.EventTypes.Email}

    Private TaskTypeBoxes As List(Of Tuple(Of CheckBox, CheckBox, Integer()))
    Private FocusBorders As Border()
#End Region

    Public Sub New()
        IsLoading = True
        InitializeComponent()

        DisplayedItems = New List(Of WPFActivityListItem)
        Priorities = New List(Of Integer)
        refreshTimer = New Timers.Timer
        searchTimer = New Timers.Timer(500)
        ImageList = LoadImages()

        activityChartSeries = New Dictionary(Of String, Integer()) From {
            {"Calls", CallTypes}, {"To-Dos", ToDoTypes}, {"Appointments", ScheduleTypes}, {"Assignments", AssignmentTypes},
            {"Documents", DocumentTypes}, {"Notes", NoteTypes}, {"Projects", ProjectTypes}, {"Alerts", AlertTypes}, {"Email", EmailTypes}}
        priorityChartSeries = New Dictionary(Of String, Integer()) From {
            {"Urgent", {1}}, {"Important", {2}}, {"Normal", {3}}, {"Below normal", {4}}, {"FYI", {5}}}
        assignmentChartSeries = New Dictionary(Of String, Integer())
        LoadAssignmentChartSeries()

        CompletedChangedHandler = AddressOf Item_CompletedChanged
        CreateTimeCardRequestedHandler = AddressOf Item_CreateTimeCardRequested
        HoursChangedHandler = AddressOf Item_HoursChanged
        ItemDoubleClickedHandler = AddressOf Item_ItemDoubleClicked
        PriorityChangedHandler = AddressOf Item_PriorityChanged
        ReAssignRequestedHandler = AddressOf Item_ReAssignRequested
        SelectItemHandler = AddressOf Item_SelectItem
        ShowDocumentsRequestedHandler = AddressOf Item_ShowDocumentsRequested
        StartTimerRequestedHandler = AddressOf Item_StartTimerRequested
        UnreadChangedHandler = AddressOf Item_UnreadChanged
        ViewChecklistRequestedHandler = AddressOf Item_ViewCheckListRequested
        ViewWorklistRequestedHandler = AddressOf Item_ViewWorkListRequested

        ActivitySummaryControl.DataContext = ActivitySummary
        UncompleteActivitiesControl.DataContext = UncompleteActivities
        OverdueActivitiesControl.DataContext = OverdueActivities
        TimeTrackingControl.DataContext = TotalTimeTracking
        BillableTimeControl.DataContext = BillableTime
        AssignmentsControl.DataContext = Assignments
        CompletedActivityControl.DataContext = CompletedActivities
        AppointmentControl.DataContext = Appointments
        NoteControl.DataContext = Note

        SetImage(imgToolBar, My.Resources.gray_dock)
        SetImage(imgSearchLeft, My.Resources.search_button1)
        SetImage(imgSearchBack, My.Resources.search_boxbackground1)
        SetImage(imgSearchClear, My.Resources.btn_clear)
        SetImage(imgSearchRight, My.Resources.search_boxright1)
        SetImage(btnPrint, My.Resources.gray_print)
        SetImage(btnRefresh, My.Resources.gray_refresh)
        SetImage(btnUndo, My.Resources.gray_undo)
        SetImage(btnMissedCalls, My.Resources.ico_call2)
        SetImage(imgView, My.Resources.view_arial)
        SetImage(imgSort, My.Resources.sort_arial)
        SetImage(imgPrev, My.Resources.AL_Prev_Normal)
        SetImage(imgNext, My.Resources.AL_Next_Normal)
        SetImage(imgUnDock, My.Resources.gray_undock)
        SetImage(imgFocusAllTasks, My.Resources.focus_alltasks)
        SetImage(imgFocusInbox, My.Resources.focus_inbox)
        SetImage(imgFocusInProgress, My.Resources.focus_inprogress)
        SetImage(imgFocusDueToday, My.Resources.focus_duetoday)
        SetImage(imgFocusDueTomorrow, My.Resources.focus_duetomorrow)
        SetImage(imgFocusDueThisWeek, My.Resources.focus_thisweek)
        SetImage(imgFocusOverdue, My.Resources.focus_overdue)
        SetImage(imgFocusDateRange, My.Resources.focus_daterange)
        SetImage(imgFocusAssignedBy, My.Resources.ico_assign)
        FocusBorders = {bFocusAllTasks, bFocusInbox, bFocusInProgress, bFocusDueToday, bFocusDueTomorrow,
                        bFocusDueThisWeek, bFocusOverdue, bFocusDateRange, bFocusAssignedBy}

        ' Each task type has a long and a short check box; both show the same stored setting.
        TaskTypeBoxes = New List(Of Tuple(Of CheckBox, CheckBox, Integer())) From {
            Tuple.Create(chkSchedule, chkSchedule2, ScheduleTypes), Tuple.Create(chkProjects, chkProjects2, ProjectTypes),
            Tuple.Create(chkAssignments, chkAssignments2, AssignmentTypes), Tuple.Create(chkDocuments, chkDocuments2, DocumentTypes),
            Tuple.Create(chkCalls, chkCalls2, CallTypes), Tuple.Create(chkToDos, chkToDos2, ToDoTypes),
            Tuple.Create(chkEmail, chkEmail2, EmailTypes), Tuple.Create(chkAlerts, chkAlerts2, AlertTypes)}
        chkSchedule.IsChecked = RegistrySettings.ALShowSchedule
        chkProjects.IsChecked = RegistrySettings.ALShowProjects
        chkAssignments.IsChecked = RegistrySettings.ALShowAssignments
        chkDocuments.IsChecked = RegistrySettings.ALShowDocuments
        chkCalls.IsChecked = RegistrySettings.ALShowCalls
        chkToDos.IsChecked = RegistrySettings.ALShowToDos
        chkEmail.IsChecked = RegistrySettings.ALShowEmail
        chkAlerts.IsChecked = RegistrySettings.ALShowAlerts
        For Each t In TaskTypeBoxes
            t.Item2.IsChecked = t.Item1.IsChecked
        Next
    End Sub

#Region "Images"
    Private Shared Function ToImage(ByVal bmp As System.Drawing.Bitmap) As BitmapImage
        Return Utility.GetBitmapImageFromBitmap(bmp)
    End Function

    Private Shared Sub SetImage(ByVal target As System.Windows.Controls.Image, ByVal bmp As System.Drawing.Bitmap)
        target.Source = ToImage(bmp)
    End Sub

    ''' <summary>
    ''' Event type icons by event type ID (-1: any other type); -11 to -15 the active priority
    ''' buttons 1 to 5 and -16 "all", -21 to -26 the same inactive.
    ''' </summary>
    Private Shared Function LoadImages() As Dictionary(Of Integer, BitmapImage)
        Dim list As New Dictionary(Of Integer, BitmapImage)
        Dim typeImages As New List(Of Tuple(Of Integer(), System.Drawing.Bitmap)) From {
            Tuple.Create(CallTypes, My.Resources.ico_call), Tuple.Create(ToDoTypes, My.Resources.ico_todo),
            Tuple.Create(ScheduleTypes, My.Resources.ico_schd), Tuple.Create(AssignmentTypes, My.Resources.ico_assign),
            Tuple.Create(DocumentTypes, My.Resources.ico_doc), Tuple.Create(NoteTypes, My.Resources.ico_note),
            Tuple.Create(ProjectTypes, My.Resources.ico_proj), Tuple.Create(AlertTypes, My.Resources.ico_alert),
            Tuple.Create(EmailTypes, My.Resources.ico_email)}
        For Each t In typeImages
            Dim img = ToImage(t.Item2)
            For Each id In t.Item1
                list(id) = img
            Next
        Next
        list(-1) = ToImage(My.Resources.ico_contact)
        Dim active = {My.Resources._1_active, My.Resources._2_active, My.Resources._3_active, My.Resources._4_active, My.Resources._5_active, My.Resources.all_active}
        Dim inactive = {My.Resources._1_inactive, My.Resources._2_inactive, My.Resources._3_inactive, My.Resources._4_inactive, My.Resources._5_inactive, My.Resources.all_inactive}
        For i = 0 To 5
            list(-11 - i) = ToImage(active(i))
            list(-21 - i) = ToImage(inactive(i))
        Next
        Return list
    End Function
#End Region

#Region "Filter"
    ''' <summary>
    ''' Reloads the open activities of the selected staff, keeps those the filter panel lets
    ''' through, sorts them and shows them. Runs on the control's thread (timers call it from
    ''' others).
    ''' </summary>
    Public Sub Filter()
        If Not Dispatcher.CheckAccess() Then
            Dispatcher.Invoke(New RefreshHandler(AddressOf Filter))
            Return
        End If

        UpdateEmployeeIDs()
        Dim mgr As ActivityManager
        If IsSingleActivity Then
            mgr = New ActivityManager(singleActivityList.Select(Function(a) a.EventID).ToList)
        Else
            mgr = New ActivityManager(EmployeeIDs.ToList, False)
            mgr.RemoveAll(Function(a) Not IsShown(a))
            mgr.Sort(AddressOf CompareActivities)
        End If
        Dim old = AM
        AM = mgr
        __DisplayItems()
        If old IsNot Nothing Then old.Dispose()
        IsLoading = False
    End Sub

    Private ReadOnly Property IsSingleActivity As Boolean
        Get
            Return singleActivityList IsNot Nothing
        End Get
    End Property

    ''' <summary>Shows every activity on one page instead of pages of LIST_PAGE_COUNT.</summary>
    Public Property ShowAllEvents As Boolean

    Private ReadOnly Property CurrentView As Views
        Get
            Return _view
        End Get
    End Property

    Private Function GetDate(ByVal a As Activity) As Date
        Return a.GetOrderByForView(CurrentView)
    End Function

    ''' <summary>
    ''' The staff whose activities are listed; empty means all staff. The host sets it after
    ''' SelectEmployeesRequested and then calls Filter.
    ''' </summary>
    Public Property SelectedEmployeesAndDepartments As List(Of EmployeeAndDepartmentMerge)
        Get
            Return _selectedEmployeesAndDepartments
        End Get
        Set(value As List(Of EmployeeAndDepartmentMerge))
            _selectedEmployeesAndDepartments = If(value, New List(Of EmployeeAndDepartmentMerge))
            tbStaffItems.Text = If(_selectedEmployeesAndDepartments.Any, String.Join(", ", _selectedEmployeesAndDepartments.Select(Function(x) x.Display)), "All staff")
        End Set
    End Property

    ''' <summary>
    ''' Employees of the selected staff and departments; all current staff when nothing is selected
    ''' or the dashboard shows the whole firm.
    ''' </summary>
    Private Sub UpdateEmployeeIDs()
        Dim ids As New List(Of Integer)
        Dim wholeFirm = tabDashboard.IsSelected AndAlso rbFirmDashboard.IsChecked.GetValueOrDefault
        If wholeFirm OrElse Not SelectedEmployeesAndDepartments.Any Then
            Using mgr As New EmployeeManager(Load_Type.LoadAll)
                ids.AddRange(From e In mgr Where e.Current Select e.EmployeeID)
            End Using
        Else
            For Each s In SelectedEmployeesAndDepartments
                If s.TypeID = EmployeeAndDepartmentMerge.IDType.Department Then
                    Using rel As New EmployeeDeptRelationshipsManager(s.ID, EmployeeDeptRelationshipsManager.IDType.DepartmentID)
                        ids.AddRange(From r In rel Select r.EmployeeID)
                    End Using
                Else
                    ids.Add(s.ID)
                End If
            Next
        End If
        EmployeeIDs = ids.Distinct.ToArray
    End Sub

    ''' <summary>With no task type checked, every type is shown.</summary>
    Private Function IsTypeShown(ByVal types As Integer()) As Boolean
        If Not TaskTypeBoxes.Any(Function(t) t.Item1.IsChecked.GetValueOrDefault) Then Return True
        Return TaskTypeBoxes.Any(Function(t) t.Item1.IsChecked.GetValueOrDefault AndAlso t.Item3.Intersect(types).Any)
    End Function

    Private ReadOnly Property ShowAssignments As Boolean
        Get
            Return IsTypeShown(AssignmentTypes)
        End Get
    End Property
    Private ReadOnly Property ShowCalls As Boolean
        Get
            Return IsTypeShown(CallTypes)
        End Get
    End Property
    ''' <summary>Notes have no check box of their own: they are always shown.</summary>
    Private ReadOnly Property ShowNotes As Boolean
        Get
            Return True
        End Get
    End Property
    Private ReadOnly Property ShowSchedule As Boolean
        Get
            Return IsTypeShown(ScheduleTypes)
        End Get
    End Property
    Private ReadOnly Property ShowToDos As Boolean
        Get
            Return IsTypeShown(ToDoTypes)
        End Get
    End Property
    Private ReadOnly Property ShowProjects As Boolean
        Get
            Return IsTypeShown(ProjectTypes)
        End Get
    End Property

    Private Function IsShown(ByVal a As Activity) As Boolean
        Dim box = TaskTypeBoxes.FirstOrDefault(Function(t) t.Item3.Contains(a.EventTypeID))
        If box IsNot Nothing AndAlso Not IsTypeShown(box.Item3) Then Return False
        If a.Priority >= 1 AndAlso a.Priority <= 5 AndAlso Not Priorities.Contains(a.Priority) Then Return False

        Dim d = GetDate(a).Date
        Dim weekStart = Date.Today.AddDays(-CInt(Date.Today.DayOfWeek))
        Select Case CType(Math.Max(cboFocus.SelectedIndex, 0), FocusEnum)
            Case FocusEnum.Inbox
                If Not a.Unread Then Return False
            Case FocusEnum.InProgress
                If a.Unread Then Return False
            Case FocusEnum.DueToday
                If d <> Date.Today Then Return False
            Case FocusEnum.DueTomorrow
                If d <> Date.Today.AddDays(1) Then Return False
            Case FocusEnum.DueThisWeek
                If d < weekStart OrElse d > weekStart.AddDays(6) Then Return False
            Case FocusEnum.Overdue
                If d >= Date.Today Then Return False
            Case FocusEnum.DateRange
                If dpFrom.SelectedDate.HasValue AndAlso d < dpFrom.SelectedDate.Value.Date Then Return False
                If dpTo.SelectedDate.HasValue AndAlso d > dpTo.SelectedDate.Value.Date Then Return False
            Case FocusEnum.AssignedBy
                If Not AssignmentTypes.Contains(a.EventTypeID) Then Return False
        End Select

        Dim text = txtSearch.Text.Trim
        If text = "" Then Return True
        Return (itmDesc.IsChecked AndAlso Contains(a.Description, text)) OrElse
               (itmContact.IsChecked AndAlso (Contains(a.CompanyName, text) OrElse Contains(a.EventFrom, text))) OrElse
               (itmStaff.IsChecked AndAlso Contains(Utility.GetStaffInitials(a.EmployeeID), text))
    End Function

    Private Shared Function Contains(ByVal value As String, ByVal text As String) As Boolean
        Return value IsNot Nothing AndAlso value.IndexOf(text, StringComparison.CurrentCultureIgnoreCase) >= 0
    End Function

    Private Function CompareActivities(ByVal x As Activity, ByVal y As Activity) As Integer
        Dim r As Integer
        Select Case _OrderBy
            Case ActivityManager.OrderBy.EventType
                r = x.EventTypeID.CompareTo(y.EventTypeID)
            Case ActivityManager.OrderBy.Company
                r = String.Compare(x.CompanyName, y.CompanyName, StringComparison.CurrentCultureIgnoreCase)
            Case ActivityManager.OrderBy.Contact
                r = String.Compare(x.EventFrom, y.EventFrom, StringComparison.CurrentCultureIgnoreCase)
            Case ActivityManager.OrderBy.Description
                r = String.Compare(x.Description, y.Description, StringComparison.CurrentCultureIgnoreCase)
            Case ActivityManager.OrderBy.Hours
                r = x.BudgetHours.CompareTo(y.BudgetHours)
            Case ActivityManager.OrderBy.Priority
                r = x.Priority.CompareTo(y.Priority)
            Case ActivityManager.OrderBy.Unread
                r = x.Unread.CompareTo(y.Unread)
            Case ActivityManager.OrderBy.Staff
                r = String.Compare(Utility.GetStaffInitials(x.EmployeeID), Utility.GetStaffInitials(y.EmployeeID), StringComparison.CurrentCultureIgnoreCase)
            Case Else
                r = GetDate(x).CompareTo(GetDate(y))
                If r = 0 Then r = x.EventTime.CompareTo(y.EventTime)
        End Select
        Return If(Descending, -r, r)
    End Function

    Private Sub ClearDisplayedItems()
        For Each item In DisplayedItems
            __RemoveDisplayHandlers(item)
            item.Dispose()
        Next
        DisplayedItems.Clear()
        StackPanel1.Children.Clear()
    End Sub

    ''' <summary>A tile's popup stays where it opened: scrolling the tiles closes it.</summary>
    Private Sub ScrollViewer1_ScrollChanged(sender As Object, e As ScrollChangedEventArgs) Handles ScrollViewer1.ScrollChanged
        CloseDashboardPopup()
    End Sub

    Private Sub refreshTimer_Elapsed(ByVal sender As Object, ByVal e As ElapsedEventArgs)
        Filter()
    End Sub
#End Region

#Region "Filter panel"
    Private Shared Function Shown(ByVal visible As Boolean) As Visibility
        Return If(visible, Visibility.Visible, Visibility.Collapsed)
    End Function

    Private Sub ToggleEmployeeVisibility(ByVal visible As Boolean)
        EmployeeStack.Visibility = Shown(visible)
    End Sub

    ''' <summary>Expanded shows the focus list with icons, collapsed the focus combo box.</summary>
    Private Sub ToggleFocusVisibility(ByVal expanded As Boolean)
        FocusTree.Visibility = Shown(expanded)
        cboFocus.Visibility = Shown(Not expanded)
    End Sub

    Private Sub TogglePriorityVisibility(ByVal visible As Boolean)
        PriorityGrid.Visibility = Shown(visible)
    End Sub

    ''' <summary>Expanded shows the named task type boxes, collapsed the short row of boxes.</summary>
    Private Sub ToggleTypeVisibility(ByVal expanded As Boolean)
        spTaskLong.Visibility = Shown(expanded)
        spTaskShort.Visibility = Shown(Not expanded)
    End Sub

    Private Sub tbEmployeeFilter_MouseLeftButtonUp(sender As Object, e As MouseButtonEventArgs) Handles tbEmployeeFilter.MouseLeftButtonUp
        ToggleEmployeeVisibility(EmployeeStack.Visibility <> Visibility.Visible)
    End Sub

    Private Sub tbFocusFilter_MouseLeftButtonUp(sender As Object, e As MouseButtonEventArgs) Handles tbFocusFilter.MouseLeftButtonUp
        ToggleFocusVisibility(FocusTree.Visibility <> Visibility.Visible)
    End Sub

    Private Sub tbPriorityFilter_MouseLeftButtonUp(sender As Object, e As MouseButtonEventArgs) Handles tbPriorityFilter.MouseLeftButtonUp
        TogglePriorityVisibility(PriorityGrid.Visibility <> Visibility.Visible)
    End Sub

    Private Sub tbTaskFilter_MouseLeftButtonUp(sender As Object, e As MouseButtonEventArgs) Handles tbTaskFilter.MouseLeftButtonUp
        ToggleTypeVisibility(spTaskLong.Visibility <> Visibility.Visible)
    End Sub

    Private Sub tbTypeDashboardFilter_MouseLeftButtonUp(sender As Object, e As MouseButtonEventArgs) Handles tbTypeDashboardFilter.MouseLeftButtonUp
        typeStackDashboard.Visibility = Shown(typeStackDashboard.Visibility <> Visibility.Visible)
    End Sub

    Private Sub rbFirmDashboard_CheckedChanged(sender As Object, e As RoutedEventArgs) Handles rbFirmDashboard.Checked, rbFirmDashboard.Unchecked
        If Not IsLoading Then Filter()
    End Sub

    ''' <summary>
    ''' "(All)" lists all staff, "(Group)" asks the host for a selection, any other entry is one
    ''' employee or department.
    ''' </summary>
    Private Sub cboEmployee_SelectionChanged(sender As Object, e As SelectionChangedEventArgs) Handles cboEmployee.SelectionChanged
        If IsLoading Then Exit Sub
        Dim itm = TryCast(cboEmployee.SelectedItem, ComboBoxItem)
        If itm Is Nothing Then Exit Sub
        Select Case itm.Name
            Case "E0"
                SelectedEmployeesAndDepartments = Nothing
            Case "eGroup"
                RaiseEvent SelectEmployeesRequested()
                Exit Sub
            Case Else
                SelectedEmployeesAndDepartments = New List(Of EmployeeAndDepartmentMerge) From {
                    New EmployeeAndDepartmentMerge With {.ID = CInt(itm.Name.Substring(1)), .TypeID = CType(itm.Tag, EmployeeAndDepartmentMerge.IDType), .Display = CStr(itm.Content)}}
        End Select
        PageIndex = 0
        Filter()
    End Sub

    Private Sub cmdAllStaff_Click(sender As Object, e As RoutedEventArgs) Handles cmdAllStaff.Click
        cboEmployee.SelectedIndex = 0
    End Sub

    Private Sub cboFocus_SelectionChanged(sender As Object, e As SelectionChangedEventArgs) Handles cboFocus.SelectionChanged
        DateRangeGrid.Visibility = Shown(cboFocus.SelectedIndex = FocusEnum.DateRange)
        If IsLoading Then Exit Sub
        PageIndex = 0
        Filter()
    End Sub

    ''' <summary>The focus chosen in the combo box is marked in the focus list too.</summary>
    Private Sub cboitmFocus_Selected(sender As Object, e As RoutedEventArgs) Handles cboitmAllTasks.Selected, cboitmInbox.Selected,
        cboitmInProgress.Selected, cboitmDueToday.Selected, cboitmDueTomorrow.Selected, cboitmDueThisWeek.Selected,
        cboitmOverdue.Selected, cboitmDateRange.Selected, cboitmAssignedBy.Selected
        Dim index = cboFocus.Items.IndexOf(sender)
        For i = 0 To FocusBorders.Length - 1
            FocusBorders(i).Background = If(i = index, Brushes.LightSteelBlue, Brushes.Transparent)
        Next
    End Sub

    Private Sub bFocus_MouseLeftButtonUp(sender As Object, e As MouseButtonEventArgs) Handles bFocusAllTasks.MouseLeftButtonUp,
        bFocusInbox.MouseLeftButtonUp, bFocusInProgress.MouseLeftButtonUp, bFocusDueToday.MouseLeftButtonUp,
        bFocusDueTomorrow.MouseLeftButtonUp, bFocusDueThisWeek.MouseLeftButtonUp, bFocusOverdue.MouseLeftButtonUp,
        bFocusDateRange.MouseLeftButtonUp, bFocusAssignedBy.MouseLeftButtonUp
        cboFocus.SelectedIndex = Array.IndexOf(FocusBorders, sender)
    End Sub

    Private Sub dpRange_SelectedDateChanged(sender As Object, e As SelectionChangedEventArgs) Handles dpFrom.SelectedDateChanged, dpTo.SelectedDateChanged
        If Not IsLoading AndAlso cboFocus.SelectedIndex = FocusEnum.DateRange Then Filter()
    End Sub

    ''' <summary>Buttons 1 to 5 switch one priority on or off; button 6 switches all of them.</summary>
    Private Sub cmdPriority_MouseLeftButtonUp(sender As Object, e As MouseButtonEventArgs) Handles cmdPriority1.MouseLeftButtonUp,
        cmdPriority2.MouseLeftButtonUp, cmdPriority3.MouseLeftButtonUp, cmdPriority4.MouseLeftButtonUp,
        cmdPriority5.MouseLeftButtonUp, cmdPriority6.MouseLeftButtonUp
        Dim buttons = {cmdPriority1, cmdPriority2, cmdPriority3, cmdPriority4, cmdPriority5}
        If sender Is cmdPriority6 Then
            Dim all = Priorities.Count = 5
            Priorities.Clear()
            If Not all Then Priorities.AddRange({1, 2, 3, 4, 5})
        Else
            Dim p = Array.IndexOf(buttons, sender) + 1
            If Not Priorities.Remove(p) Then Priorities.Add(p)
        End If
        For i = 0 To 4
            buttons(i).Source = ImageList(If(Priorities.Contains(i + 1), -11 - i, -21 - i))
        Next
        cmdPriority6.Source = ImageList(If(Priorities.Count = 5, -16, -26))
        Filter()
    End Sub

    ''' <summary>
    ''' A task type's long and short boxes follow each other; the setting is stored and the list
    ''' filtered once the pair agrees.
    ''' </summary>
    Private Sub chkTaskType_CheckedChanged(sender As Object, e As RoutedEventArgs) Handles chkAlerts.Checked, chkAlerts.Unchecked,
        chkAlerts2.Checked, chkAlerts2.Unchecked, chkAssignments.Checked, chkAssignments.Unchecked, chkAssignments2.Checked,
        chkAssignments2.Unchecked, chkCalls.Checked, chkCalls.Unchecked, chkCalls2.Checked, chkCalls2.Unchecked,
        chkDocuments.Checked, chkDocuments.Unchecked, chkDocuments2.Checked, chkDocuments2.Unchecked, chkEmail.Checked,
        chkEmail.Unchecked, chkEmail2.Checked, chkEmail2.Unchecked, chkProjects.Checked, chkProjects.Unchecked,
        chkProjects2.Checked, chkProjects2.Unchecked, chkSchedule.Checked, chkSchedule.Unchecked, chkSchedule2.Checked,
        chkSchedule2.Unchecked, chkToDos.Checked, chkToDos.Unchecked, chkToDos2.Checked, chkToDos2.Unchecked
        If IsLoading Then Exit Sub
        Dim box = CType(sender, CheckBox)
        Dim pair = TaskTypeBoxes.First(Function(t) t.Item1 Is box OrElse t.Item2 Is box)
        Dim other = If(pair.Item1 Is box, pair.Item2, pair.Item1)
        If other.IsChecked <> box.IsChecked Then
            other.IsChecked = box.IsChecked
            Exit Sub
        End If
        SaveTaskTypes()
        Filter()
    End Sub

    Private Sub SaveTaskTypes()
        RegistrySettings.ALShowSchedule = chkSchedule.IsChecked.GetValueOrDefault
        RegistrySettings.ALShowProjects = chkProjects.IsChecked.GetValueOrDefault
        RegistrySettings.ALShowAssignments = chkAssignments.IsChecked.GetValueOrDefault
        RegistrySettings.ALShowDocuments = chkDocuments.IsChecked.GetValueOrDefault
        RegistrySettings.ALShowCalls = chkCalls.IsChecked.GetValueOrDefault
        RegistrySettings.ALShowToDos = chkToDos.IsChecked.GetValueOrDefault
        RegistrySettings.ALShowEmail = chkEmail.IsChecked.GetValueOrDefault
        RegistrySettings.ALShowAlerts = chkAlerts.IsChecked.GetValueOrDefault
    End Sub

    Private Sub SetAllTaskTypes(ByVal check As Boolean)
        IsLoading = True
        For Each t In TaskTypeBoxes
            t.Item1.IsChecked = check
            t.Item2.IsChecked = check
        Next
        IsLoading = False
        SaveTaskTypes()
        Filter()
    End Sub

    Private Sub itmCheckAll_Click(sender As Object, e As RoutedEventArgs) Handles itmCheckAll.Click
        SetAllTaskTypes(True)
    End Sub

    Private Sub itmUncheckAll_Click(sender As Object, e As RoutedEventArgs) Handles itmUncheckAll.Click
        SetAllTaskTypes(False)
    End Sub
#End Region

#Region "Tool bar"
    Private Sub txtSearch_TextChanged(sender As Object, e As TextChangedEventArgs) Handles txtSearch.TextChanged
        If Not IsLoading Then Search()
    End Sub

    ''' <summary>Leaving the search box runs a pending search at once.</summary>
    Private Sub txtSearch_LostFocus(sender As Object, e As RoutedEventArgs) Handles txtSearch.LostFocus
        If searchTimer.Enabled Then
            searchTimer.Stop()
            Filter()
        End If
    End Sub

    Private Sub txtSearch_MouseLeftButtonUp(sender As Object, e As MouseButtonEventArgs) Handles txtSearch.MouseLeftButtonUp
        txtSearch.SelectAll()
    End Sub

    Private Sub imgSearchClear_MouseLeftButtonUp(sender As Object, e As MouseButtonEventArgs) Handles imgSearchClear.MouseLeftButtonUp
        txtSearch.Clear()
    End Sub

    Private Sub OpenMenu_MouseLeftButtonUp(sender As Object, e As MouseButtonEventArgs) Handles imgSearchLeft.MouseLeftButtonUp, imgView.MouseLeftButtonUp, imgSort.MouseLeftButtonUp
        Dim menu = CType(sender, FrameworkElement).ContextMenu
        menu.PlacementTarget = CType(sender, UIElement)
        menu.IsOpen = True
    End Sub

    ''' <summary>The tool bar button shows or hides the filter panel.</summary>
    Private Sub imgToolBar_MouseLeftButtonUp(sender As Object, e As MouseButtonEventArgs) Handles imgToolBar.MouseLeftButtonUp
        Dim show = FilterPanel.Visibility <> Visibility.Visible
        FilterPanel.Visibility = Shown(show)
        GridPanel.ColumnDefinitions(0).Width = If(show, New GridLength(210), New GridLength(0))
    End Sub

    Private Sub imgToolBar_IsMouseDirectlyOverChanged(sender As Object, e As DependencyPropertyChangedEventArgs) Handles imgToolBar.IsMouseDirectlyOverChanged
        SetImage(imgToolBar, If(imgToolBar.IsMouseDirectlyOver, My.Resources.blue_dock, My.Resources.gray_dock))
    End Sub

    Private Sub imgUnDock_MouseLeftButtonUp(sender As Object, e As MouseButtonEventArgs) Handles imgUnDock.MouseLeftButtonUp
        RaiseEvent UnDockClicked()
    End Sub

    Private Sub btnPrint_MouseLeftButtonUp(sender As Object, e As MouseButtonEventArgs) Handles btnPrint.MouseLeftButtonUp
        If AM Is Nothing Then Exit Sub
        RaiseEvent PrintRequested(New PrintRequestedEventArgs(AM) With {.EmployeeID = EmployeeIDs.FirstOrDefault, .MultiStaff = EmployeeIDs.Length > 1})
    End Sub

    Private Sub btnRefresh_MouseLeftButtonUp(sender As Object, e As MouseButtonEventArgs) Handles btnRefresh.MouseLeftButtonUp
        Filter()
    End Sub

    ''' <summary>Reopens the activity last completed in this list.</summary>
    Private Sub btnUndo_MouseLeftButtonUp(sender As Object, e As MouseButtonEventArgs) Handles btnUndo.MouseLeftButtonUp
        If _lastCompletedEventID = 0 Then Exit Sub
        ActivityManager.UncompleteActivityListItem(_lastCompletedEventID)
        _lastCompletedEventID = 0
        Filter()
    End Sub

    Private Sub btnMissedCalls_MouseLeftButtonUp(sender As Object, e As MouseButtonEventArgs) Handles btnMissedCalls.MouseLeftButtonUp
        RaiseEvent OnMissedCallClicked()
    End Sub

    Private Sub imgPrev_MouseLeftButtonUp(sender As Object, e As MouseButtonEventArgs) Handles imgPrev.MouseLeftButtonUp
        If PageIndex > 0 Then
            PageIndex -= 1
            __DisplayItems()
        End If
    End Sub

    Private Sub imgNext_MouseLeftButtonUp(sender As Object, e As MouseButtonEventArgs) Handles imgNext.MouseLeftButtonUp
        If PageIndex < PageCount - 1 Then
            PageIndex += 1
            __DisplayItems()
        End If
    End Sub

    ''' <summary>The view decides which date each activity is listed and sorted by.</summary>
    Private Sub itmView_Click(sender As Object, e As RoutedEventArgs) Handles itmDueDate.Click, itmAssignedDate.Click,
        itmProjDueDate.Click, itmReceivedDate.Click, itmDeliveryDate.Click
        Dim viewOrder = {Views.DueDate, Views.AssignedDate, Views.ProjDueDate, Views.ReceivedDate, Views.DeliveryDate}
        Dim items = {itmDueDate, itmAssignedDate, itmProjDueDate, itmReceivedDate, itmDeliveryDate}
        _view = viewOrder(Array.IndexOf(items, sender))
        For Each itm In items
            itm.IsChecked = itm Is sender
        Next
        RegistrySettings.SetRegistryValue("ActivityListView", _view.ToString)
        Filter()
    End Sub

    ''' <summary>Choosing the current sort again reverses it.</summary>
    Private Sub itmSort_Click(sender As Object, e As RoutedEventArgs) Handles itmDateSort.Click, itmTaskSort.Click,
        itmDescSort.Click, itmContactSort.Click, itmPrioritySort.Click, itmStaffSort.Click
        Dim order = SortItems().First(Function(s) s.Item1 Is sender).Item2
        If order = _OrderBy Then
            Descending = Not Descending
        Else
            _OrderBy = order
            Descending = False
        End If
        RegistrySettings.SetRegistryValue("ActivityListOrder", _OrderBy.ToString)
        RegistrySettings.SetRegistryValue("ActivityListSortOrder", Descending)
        SetSortImages()
        Filter()
    End Sub

    Private Function SortItems() As List(Of Tuple(Of MenuItem, ActivityManager.OrderBy, System.Drawing.Bitmap, System.Drawing.Bitmap))
        Return New List(Of Tuple(Of MenuItem, ActivityManager.OrderBy, System.Drawing.Bitmap, System.Drawing.Bitmap)) From {
            Tuple.Create(itmDateSort, ActivityManager.OrderBy.EventDate, My.Resources.date_active, My.Resources.date_inactive),
            Tuple.Create(itmTaskSort, ActivityManager.OrderBy.EventType, My.Resources.task_active, My.Resources.task_inactive),
            Tuple.Create(itmDescSort, ActivityManager.OrderBy.Description, My.Resources.description_active, My.Resources.description_inactive),
            Tuple.Create(itmContactSort, ActivityManager.OrderBy.Company, My.Resources.contact_active, My.Resources.contact_inactive),
            Tuple.Create(itmPrioritySort, ActivityManager.OrderBy.Priority, My.Resources.priority_active, My.Resources.priority_inactive),
            Tuple.Create(itmStaffSort, ActivityManager.OrderBy.Staff, My.Resources.contact_active, My.Resources.contact_inactive)}
    End Function

    ''' <summary>Marks the current sort in the sort menu, and the current view in the view menu.</summary>
    Private Sub SetSortImages()
        For Each s In SortItems()
            Dim active = s.Item2 = _OrderBy OrElse (s.Item2 = ActivityManager.OrderBy.EventDate AndAlso _OrderBy = ActivityManager.OrderBy.EventTime)
            s.Item1.Icon = New System.Windows.Controls.Image With {.Source = ToImage(If(active, s.Item3, s.Item4)), .Width = 16, .Height = 16}
            s.Item1.IsChecked = active
        Next
        itmDueDate.IsChecked = _view = Views.DueDate
        itmAssignedDate.IsChecked = _view = Views.AssignedDate
        itmProjDueDate.IsChecked = _view = Views.ProjDueDate
        itmReceivedDate.IsChecked = _view = Views.ReceivedDate
        itmDeliveryDate.IsChecked = _view = Views.DeliveryDate
    End Sub
#End Region

#Region "List items"
    Private Function FindActivity(ByVal EventID As Integer) As Activity
        If AM Is Nothing Then Return Nothing
        Return AM.FirstOrDefault(Function(a) a.EventID = EventID)
    End Function

    ''' <summary>
    ''' Completing marks the activity done and asks the host to complete its source (a call, to-do
    ''' ...); unchecking reopens it.
    ''' </summary>
    Private Sub Item_CompletedChanged(ByVal EventID As Integer, ByVal Completed As Boolean, ByVal WithoutTime As Boolean)
        Dim a = FindActivity(EventID)
        If a Is Nothing Then Exit Sub
        If Completed Then
            a.Done = True
            a.CompletedFromActivityList = True
            AM.Save(a)
            _lastCompletedEventID = EventID
            RaiseEvent CompletingEvent(a.EventTypeID, a.ID, WithoutTime)
        Else
            ActivityManager.UncompleteActivityListItem(EventID)
        End If
    End Sub

    Private Sub Item_CreateTimeCardRequested(ByVal EventID As Integer, ByVal [GoTo] As Boolean)
        Dim a = FindActivity(EventID)
        If a IsNot Nothing Then RaiseEvent CreateTimeCardRequested(a.EventTypeID, a.ID, [GoTo])
    End Sub

    Private Sub Item_HoursChanged(ByVal EventID As Integer, ByVal Hours As Double)
        Dim a = FindActivity(EventID)
        If a Is Nothing Then Exit Sub
        a.BudgetHours = Hours
        AM.Save(a)
        lblTimeScheduled.Text = String.Format("{0}", AM.Sum(Function(x) x.BudgetHours))
        RaiseEvent OnHoursChanged(a.EventTypeID, a.ID)
    End Sub

    Private Sub Item_ItemDoubleClicked(ByVal EventID As Integer)
        RaiseEvent ItemDoubleClicked(EventID)
    End Sub

    Private Sub Item_PriorityChanged(ByVal EventID As Integer, ByVal value As Integer)
        Dim a = FindActivity(EventID)
        If a Is Nothing Then Exit Sub
        a.Priority = value
        AM.Save(a)
    End Sub

    Private Sub Item_ReAssignRequested(ByVal EventID As Integer)
        Dim a = FindActivity(EventID)
        If a IsNot Nothing Then RaiseEvent ReAssignRequested(a.EventTypeID, a.ID)
    End Sub

    ''' <summary>One item is selected at a time.</summary>
    Private Sub Item_SelectItem(ByVal EventID As Integer)
        For Each item In DisplayedItems
            If item.EventID <> EventID Then item.Deselect()
        Next
        Current = FindActivity(EventID)
        RaiseEvent OnSelectItem(EventID)
    End Sub

    Private Sub Item_ShowDocumentsRequested(ByVal EventID As Integer)
        Dim a = FindActivity(EventID)
        If a IsNot Nothing Then RaiseEvent ShowDocumentsRequested(a.EventTypeID, a.ID)
    End Sub

    Private Sub Item_StartTimerRequested(ByVal EventID As Integer)
        Dim a = FindActivity(EventID)
        If a IsNot Nothing Then RaiseEvent StartTimerRequested(a.EventTypeID, a.ID)
    End Sub

    Private Sub Item_UnreadChanged(ByVal EventID As Integer, ByVal unread As Boolean)
        Dim a = FindActivity(EventID)
        If a Is Nothing OrElse a.Unread = unread Then Exit Sub
        a.Unread = unread
        AM.Save(a)
    End Sub

    Private Sub Item_ViewCheckListRequested(ByVal EventID As Integer, ByVal EventTypeID As Integer)
        RaiseEvent OnViewCheckList(EventID, EventTypeID)
    End Sub

    Private Sub Item_ViewWorkListRequested(ByVal EventID As Integer, ByVal EventTypeID As Integer)
        RaiseEvent OnViewWorkList(EventID, EventTypeID)
    End Sub
#End Region

End Class
