' Shows one activity as a WPF list row and turns user actions on it into events that carry the
' activity's EventID. A host fills the row through the data constructor or later SetData calls.
' SetData keeps each value in a private field and touches the matching control only on the first
' call or when that value changed. Clicks, menu items, the Done check box, the priority combo and
' the hours box raise events, and most of their handler lists live in private delegate fields.
' IsPastDue, the selection handler and the hover handler all paint BackgroundRect and
' rectHighlight and share the IsSelected and mouseInside flags; Deselect returns the row to its
' unselected look.
Imports LinqLayer.Utility
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media
Imports System.Windows.Media.Imaging

Partial Public Class WPFActivityListItem
Implements IDisposable

    Private disposedValue As Boolean

    ''' <summary>
    ''' Builds a row whose labels hold fixed captions rather than activity data. SetData is not
    ''' called, so every backing field keeps its default value.
    ''' </summary>
    Public Sub New()
        
        InitializeComponent()
        lContact.Text = "Contact"
        lDue.Text = "Due"
        lHours.Text = "Hrs"
        lTask.Text = "Description"
        lEmployee.Text = "Employee"
    End Sub

    Public Class PriorityItem
        Public Property ID As Integer
        Public Property Image As String
        Public Property Description As String
    End Class
    ''' <summary>
    ''' Builds a filled row. InitializeComponent must run before SetData because SetData writes to
    ''' the named controls. firstTime is still True at this point, so SetData applies every value.
    ''' </summary>
    Public Sub New(ByVal mid As Integer, ByVal mcontactid As Integer, ByVal mdue As DateTime, ByVal mTime As DateTime, ByVal mdescription As String,
         ByVal mcontact As String, ByVal mdone As Boolean, ByVal mhours As Double, ByVal mpriority As Integer,
                   ByVal mEventType As Integer, ByVal mImage As BitmapImage, ByVal munread As Boolean, view As WPFActivityList.Views, ByVal memployeeid As Integer)


        Me.Background = Brushes.Transparent
        InitializeComponent()
        SetData(mid, mcontactid, mdue, mTime, mdescription, mcontact, mdone, mhours, mpriority, mEventType, mImage, munread, view, memployeeid)
    End Sub
    ''' <summary>
    ''' Vertical gradient (angle 90) painted on BackgroundRect while the pointer is directly over
    ''' the selection rectangle.
    ''' </summary>
    Private Hover As New LinearGradientBrush(System.Windows.Media.Color.FromArgb(255, 232, 237, 250), System.Windows.Media.Color.FromArgb(255, 186, 204, 249), 90)

    ''' <summary>
    ''' Signatures for the events below. Each one passes the activity's EventID first, so a host
    ''' handling many rows can tell them apart.
    ''' </summary>
    Public Delegate Sub CompletedChangedDelegate(EventID As Integer, Completed As Boolean, WithoutTime As Boolean)
    Public Delegate Sub CreateTimeCardRequestedDelegate(EventID As Integer, [GoTo] As Boolean)
    Public Delegate Sub HoursChangedDelegate(EventID As Integer, Hours As Double)
    Public Delegate Sub ItemDoubleClickedDelegate(EventID As Integer)
    Public Delegate Sub PriorityChangedDelegate(EventID As Integer, value As Integer)
    Public Delegate Sub ReAssignRequestedDelegate(EventID As Integer)
    Public Delegate Sub SelectItemDelegate(EventID As Integer)
    Public Delegate Sub ShowDocumentsRequestedDelegate(EventID As Integer)
    Public Delegate Sub StartTimerRequestedDelegate(EventID As Integer)
    Public Delegate Sub UnreadChangedDelegate(EventID As Integer, unread As Boolean)
    Public Delegate Sub ViewCheckListRequestedDelegate(EventID As Integer, EventTypeID As Integer)
    Public Delegate Sub ViewWorkListRequestedDelegate(EventID As Integer, EventTypeID As Integer)

    ''' <summary>
    ''' Invocation lists for the custom events. Each stays Nothing until a handler is added, and the
    ''' RaiseEvent blocks check for that before invoking.
    ''' </summary>
    Private _completedchanged As CompletedChangedDelegate
    Private _createtimecardrequested As CreateTimeCardRequestedDelegate
    Private _hoursChanged As HoursChangedDelegate
    Private _ItemDoubleClicked As ItemDoubleClickedDelegate
    Private _priorityChanged As PriorityChangedDelegate
    Private _reassignrequested As ReAssignRequestedDelegate
    Private _selectItem As SelectItemDelegate
    Private _showdocumentsrequested As ShowDocumentsRequestedDelegate
    Private _starttimerrequested As StartTimerRequestedDelegate
    Private _viewchecklist As ViewCheckListRequestedDelegate
    Private _viewworklist As ViewWorkListRequestedDelegate

    ''' <summary>
    ''' AddHandler appends with Delegate.Combine. RemoveHandler uses Delegate.RemoveAll, so removing
    ''' a handler drops every copy of it, even one added several times. The other custom events
    ''' below follow the same pattern.
    ''' </summary>
    Public Custom Event CompletedChanged As CompletedChangedDelegate
        AddHandler(value As CompletedChangedDelegate)
            _completedchanged = CType([Delegate].Combine(_completedchanged, value), CompletedChangedDelegate)
        End AddHandler
        RemoveHandler(value As CompletedChangedDelegate)
            _completedchanged = CType([Delegate].RemoveAll(_completedchanged, value), CompletedChangedDelegate)
        End RemoveHandler
        RaiseEvent(EventID As Integer, Completed As Boolean, WithoutTime As Boolean)
            If _completedchanged IsNot Nothing Then
                _completedchanged.Invoke(EventID, Completed, WithoutTime)
            End If
        End RaiseEvent
    End Event

    Public Custom Event CreateTimeCardRequested As CreateTimeCardRequestedDelegate
        AddHandler(value As CreateTimeCardRequestedDelegate)
            _createtimecardrequested = CType([Delegate].Combine(_createtimecardrequested, value), CreateTimeCardRequestedDelegate)
        End AddHandler
        RemoveHandler(value As CreateTimeCardRequestedDelegate)
            _createtimecardrequested = CType([Delegate].RemoveAll(_createtimecardrequested, value), CreateTimeCardRequestedDelegate)
        End RemoveHandler
        RaiseEvent(EventID As Integer, [GoTo] As Boolean)
            If _createtimecardrequested IsNot Nothing Then
                _createtimecardrequested.Invoke(EventID, [GoTo])
            End If
        End RaiseEvent
    End Event

    Public Custom Event HoursChanged As HoursChangedDelegate
        AddHandler(value As HoursChangedDelegate)
            _hoursChanged = CType([Delegate].Combine(_hoursChanged, value), HoursChangedDelegate)
        End AddHandler
        RemoveHandler(value As HoursChangedDelegate)
            _hoursChanged = CType([Delegate].RemoveAll(_hoursChanged, value), HoursChangedDelegate)
        End RemoveHandler
        RaiseEvent(EventID As Integer, Hours As Double)
            If _hoursChanged IsNot Nothing Then
                _hoursChanged.Invoke(EventID, Hours)
            End If
        End RaiseEvent
    End Event

    Public Custom Event ItemDoubleClicked As ItemDoubleClickedDelegate
        AddHandler(value As ItemDoubleClickedDelegate)
            _ItemDoubleClicked = CType([Delegate].Combine(_ItemDoubleClicked, value), ItemDoubleClickedDelegate)
        End AddHandler
        RemoveHandler(value As ItemDoubleClickedDelegate)
            _ItemDoubleClicked = CType([Delegate].RemoveAll(_ItemDoubleClicked, value), ItemDoubleClickedDelegate)
        End RemoveHandler
        RaiseEvent(EventID As Integer)
            If _ItemDoubleClicked IsNot Nothing Then
                _ItemDoubleClicked.Invoke(EventID)
            End If
        End RaiseEvent
    End Event

    Public Custom Event PriorityChanged As PriorityChangedDelegate
        AddHandler(value As PriorityChangedDelegate)
            _priorityChanged = CType([Delegate].Combine(_priorityChanged, value), PriorityChangedDelegate)
        End AddHandler
        RemoveHandler(value As PriorityChangedDelegate)
            _priorityChanged = CType([Delegate].RemoveAll(_priorityChanged, value), PriorityChangedDelegate)
        End RemoveHandler
        RaiseEvent(EventID As Integer, value As Integer)
            If _priorityChanged IsNot Nothing Then
                _priorityChanged.Invoke(EventID, value)
            End If
        End RaiseEvent
    End Event

    Public Custom Event ReAssignRequested As ReAssignRequestedDelegate
        AddHandler(value As ReAssignRequestedDelegate)
            _reassignrequested = CType([Delegate].Combine(_reassignrequested, value), ReAssignRequestedDelegate)
        End AddHandler
        RemoveHandler(value As ReAssignRequestedDelegate)
            _reassignrequested = CType([Delegate].RemoveAll(_reassignrequested, value), ReAssignRequestedDelegate)
        End RemoveHandler
        RaiseEvent(EventID As Integer)
            If _reassignrequested IsNot Nothing Then
                _reassignrequested.Invoke(EventID)
            End If
        End RaiseEvent
    End Event

    Public Custom Event SelectItem As SelectItemDelegate
        AddHandler(value As SelectItemDelegate)
            _selectItem = CType([Delegate].Combine(_selectItem, value), SelectItemDelegate)
        End AddHandler
        RemoveHandler(value As SelectItemDelegate)
            _selectItem = CType([Delegate].RemoveAll(_selectItem, value), SelectItemDelegate)
        End RemoveHandler
        RaiseEvent(EventID As Integer)
            If _selectItem IsNot Nothing Then
                _selectItem.Invoke(EventID)
            End If
        End RaiseEvent
    End Event

    ''' <summary>
    ''' Plain event with no backing field. This class also listens to it through OnUnreadChanged, so
    ''' every Unread assignment re-weights the row's text.
    ''' </summary>
    Public Event UnreadChanged As UnreadChangedDelegate

    Public Custom Event ShowDocumentsRequested As ShowDocumentsRequestedDelegate
        AddHandler(value As ShowDocumentsRequestedDelegate)
            _showdocumentsrequested = CType([Delegate].Combine(_showdocumentsrequested, value), ShowDocumentsRequestedDelegate)
        End AddHandler
        RemoveHandler(value As ShowDocumentsRequestedDelegate)
            _showdocumentsrequested = CType([Delegate].RemoveAll(_showdocumentsrequested, value), ShowDocumentsRequestedDelegate)
        End RemoveHandler
        RaiseEvent(EventID As Integer)
            If _showdocumentsrequested IsNot Nothing Then
                _showdocumentsrequested.Invoke(EventID)
            End If
        End RaiseEvent
    End Event

    Public Custom Event StartTimerRequested As StartTimerRequestedDelegate
        AddHandler(value As StartTimerRequestedDelegate)
            _starttimerrequested = CType([Delegate].Combine(_starttimerrequested, value), StartTimerRequestedDelegate)
        End AddHandler
        RemoveHandler(value As StartTimerRequestedDelegate)
            _starttimerrequested = CType([Delegate].RemoveAll(_starttimerrequested, value), StartTimerRequestedDelegate)
        End RemoveHandler
        RaiseEvent(EventID As Integer)
            If _starttimerrequested IsNot Nothing Then
                _starttimerrequested.Invoke(EventID)
            End If
        End RaiseEvent
    End Event

    Public Custom Event ViewCheckListRequested As ViewCheckListRequestedDelegate
        AddHandler(value As ViewCheckListRequestedDelegate)
            _viewchecklist = CType([Delegate].Combine(_viewchecklist, value), ViewCheckListRequestedDelegate)
        End AddHandler
        RemoveHandler(value As ViewCheckListRequestedDelegate)
            _viewchecklist = CType([Delegate].RemoveAll(_viewchecklist, value), ViewCheckListRequestedDelegate)
        End RemoveHandler
        RaiseEvent(EventID As Integer, EventTypeID As Integer)
            If _viewchecklist IsNot Nothing Then
                _viewchecklist.Invoke(EventID, EventTypeID)
            End If
        End RaiseEvent
    End Event

    Public Custom Event ViewWorkListRequested As ViewWorkListRequestedDelegate
        AddHandler(value As ViewWorkListRequestedDelegate)
            _viewworklist = CType([Delegate].Combine(_viewworklist, value), ViewWorkListRequestedDelegate)
        End AddHandler
        RemoveHandler(value As ViewWorkListRequestedDelegate)
            _viewworklist = CType([Delegate].RemoveAll(_viewworklist, value), ViewWorkListRequestedDelegate)
        End RemoveHandler
        RaiseEvent(EventID As Integer, EventTypeID As Integer)
            If _viewworklist IsNot Nothing Then
                _viewworklist.Invoke(EventID, EventTypeID)
            End If
        End RaiseEvent
    End Event

    ''' <summary>
    ''' Last values passed to SetData. SetData compares incoming values with these to decide which
    ''' controls need updating.
    ''' </summary>
    Private _currentView As WPFActivityList.Views
    Private _Description As String
    Private _Contact As String
    Private _Employee As String
    Private _DueDate As DateTime
    Private _EventID As Integer
    Private _ContactID As Integer
    Private _Hours As Double
    Private _EventType As Integer
    Private _Priority As Integer
    Private _EmployeeID As Integer
    Private _Unread As Boolean
    Private _Done As Boolean
    ''' <summary>
    ''' IsSelected is set by the first left click on an unselected row and cleared by Deselect.
    ''' mouseInside tracks the pointer over the selection rectangle.
    ''' </summary>
    Private IsSelected = False
    ''' <summary>
    ''' Colour stops for the LightBlueGradient and RedGradient brushes built further down.
    ''' </summary>
    Private LightBlueGradient1 As Color = Color.FromArgb(255, 182, 201, 249)
    Private LightBlueGradient2 As Color = Color.FromArgb(255, 235, 239, 250)
    Private mouseInside = False
    Private RedGradient1 As Color = Color.FromArgb(255, 144, 14, 25)
    Private RedGradient2 As Color = Color.FromArgb(255, 226, 43, 56)
    Private RedGradient3 As Color = Color.FromArgb(255, 229, 44, 56)
    Private Selected As New LinearGradientBrush(Colors.White, Colors.LightSteelBlue, 90)
    ''' <summary>
    ''' The two completion buttons set WithoutTime just before assigning Done, so the
    ''' CompletedChanged raised by the Done setter carries it.
    ''' </summary>
    Private WithoutTime As Boolean = False
    ''' <summary>
    ''' firstTime forces SetData to apply every value on its first call. loadingDone mutes the check
    ''' box handlers while SetData sets chkDone.
    ''' </summary>
    Private firstTime As Boolean = True
    Private loadingDone As Boolean = False
    ReadOnly Property Contact() As String
        Get
            Return _Contact
        End Get
    End Property

    ReadOnly Property ContactID() As Integer
        Get
            Return _ContactID
        End Get
    End Property

    ReadOnly Property Description() As String
        Get
            Return _Description
        End Get
    End Property
    ''' <summary>
    ''' The setter raises CompletedChanged on every assignment, even when the value is unchanged.
    ''' SetData writes _Done directly to avoid that.
    ''' </summary>
    Property Done() As Boolean
        Get
            Return _Done
        End Get
        Set(ByVal value As Boolean)
            _Done = value
            RaiseEvent CompletedChanged(EventID, value, WithoutTime)
        End Set
    End Property

    ReadOnly Property DueDate() As DateTime
        Get
            Return _DueDate
        End Get
    End Property

    ReadOnly Property Employee() As String
        Get
            Return _Employee
        End Get
    End Property

    ReadOnly Property EmployeeID() As Integer
        Get
            Return _EmployeeID
        End Get
    End Property
    ReadOnly Property EventID() As Integer
        Get
            Return _EventID
        End Get
    End Property

    ReadOnly Property EventType As Integer
        Get
            Return _EventType
        End Get
    End Property

    ReadOnly Property Hours() As Double
        Get
            Return _Hours
        End Get
    End Property
    ''' <summary>
    ''' True while the pointer is directly over the selection rectangle, as tracked by
    ''' SelectRect_IsMouseDirectlyOverChanged.
    ''' </summary>
    ReadOnly Property IsMouseInsideMe() As Boolean
        Get
            Return mouseInside
        End Get
    End Property
    ''' <summary>
    ''' Like Done, the setter raises its event on every assignment. SetData and
    ''' CboPriority_SelectionChanged write _Priority directly instead.
    ''' </summary>
    Property Priority() As Integer
        Get
            Return _Priority
        End Get
        Set(ByVal value As Integer)
            _Priority = value
            RaiseEvent PriorityChanged(EventID, value)
        End Set
    End Property

    ''' <summary>
    ''' Assigning raises UnreadChanged, which OnUnreadChanged handles by bolding or unbolding the
    ''' labels. Grid_MouseLeftButtonUp uses this to clear the unread look.
    ''' </summary>
    Property Unread() As Boolean
        Get
            Return _Unread
        End Get
        Set(ByVal value As Boolean)
            _Unread = value
            RaiseEvent UnreadChanged(EventID, value)
        End Set
    End Property

    ''' <summary>
    ''' Builds a fresh brush on each read. LightBlueGradient1 sits at offset 0, which with
    ''' StartPoint (0,1) is the bottom edge; LightBlueGradient2 is at the top.
    ''' </summary>
    Private ReadOnly Property LightBlueGradient As LinearGradientBrush
        Get
            Dim g As New GradientStopCollection
            g.Add(New GradientStop(LightBlueGradient1, 0))
            g.Add(New GradientStop(LightBlueGradient2, 1))
            Return New LinearGradientBrush(g) With {.StartPoint = New Point(0, 1), .EndPoint = New Point(0, 0)}
        End Get
    End Property

    ''' <summary>
    ''' Three-stop brush running from bottom to top: RedGradient1 at 0, RedGradient2 at 0.75 and
    ''' RedGradient3 at 1. Most of the colour change therefore happens in the lower three quarters.
    ''' </summary>
    Private ReadOnly Property RedGradient As LinearGradientBrush
        Get
            Dim g As New GradientStopCollection
            g.Add(New GradientStop(RedGradient1, 0))
            g.Add(New GradientStop(RedGradient2, 0.75))
            g.Add(New GradientStop(RedGradient3, 1))
            Return New LinearGradientBrush(g) With {.StartPoint = New Point(0, 1), .EndPoint = New Point(0, 0)}
        End Get
    End Property
    ''' <summary>
    ''' Copies one activity into the row. After the first call, each block runs only when its value
    ''' differs from the stored one, so a host can call again with refreshed data and only the
    ''' changed controls are redrawn. _EventID is always overwritten.
    ''' </summary>
    Sub SetData(ByVal mid As Integer, ByVal mcontactid As Integer, ByVal mdue As DateTime, ByVal mTime As DateTime, ByVal mdescription As String,
     ByVal mcontact As String, ByVal mdone As Boolean, ByVal mhours As Double, ByVal mpriority As Integer, ByVal mEventType As Integer, ByVal mImage As BitmapImage, ByVal munread As Boolean, view As WPFActivityList.Views, ByVal memployeeid As Integer)
        _EventID = mid
        ' The contact text is refreshed only when ContactID changes, so a new name passed with the
        ' same ID keeps the old text.
        If firstTime OrElse _ContactID <> mcontactid Then
            _ContactID = mcontactid
            _Contact = mcontact
            lContact.Text = mcontact
        End If

        ' Runs when the date, the view or the shown due text changes. Event type 5 shows the date
        ' without the time, and it is the only type that offers Check List in the menu.
        Dim dueText As String = GetDateString(mdue, mTime, mEventType = 5)
        ' Comparing lDue.Text with freshly built text catches a day rollover: the same due date
        ' reads Today on one day and Yesterday on the next, so the label and its colouring are
        ' redone. A view change also reruns IsPastDue, because red highlighting depends on the
        ' view.
        If firstTime OrElse _DueDate <> mdue OrElse _currentView <> view OrElse lDue.Text <> dueText Then
            _DueDate = mdue
            _currentView = view
            lDue.Text = dueText
            IsPastDue()

        End If

        If firstTime OrElse _Description <> mdescription Then
            _Description = mdescription
            lTask.Text = mdescription
        End If

        ' Setting IsChecked to a new value fires chkDone_Checked or chkDone_UnChecked; loadingDone
        ' keeps them from raising CompletedChanged while data is loaded.
        If firstTime OrElse _Done <> mdone Then
            _Done = mdone
            loadingDone = True
            chkDone.IsChecked = mdone
            loadingDone = False

        End If

        ' lHours.Text takes the Double through implicit conversion. The box is editable only when
        ' OTMy.BudgetUpdate is true.
        If firstTime OrElse _Hours <> mhours Then
            _Hours = mhours
            lHours.Text = mhours
            lHours.IsReadOnly = Not OTMy.BudgetUpdate
        End If

        ' Priorities 1 to 4 map to combo indexes 0 to 3, so priority 2 selects index 1; zero or a
        ' negative value selects index 3. Changing SelectedIndex raises the combo's
        ' SelectionChanged. Where CboPriority_SelectionChanged handles it, _Priority is rewritten
        ' as index + 1, so a priority of 0 ends up stored as 4.
        If firstTime OrElse _Priority <> mpriority Then
            _Priority = mpriority
            If mpriority < 1 Then 'We are forcing this to low as the default priority is none
                cboPriority.SelectedIndex = 3
            Else
                cboPriority.SelectedIndex = mpriority - 1
            End If

        End If

        ' The worklist button is enabled only for the listed event types; every other type gets it
        ' disabled.
        If firstTime OrElse _EventType <> mEventType Then
            _EventType = mEventType

            Select Case EventType
                Case 4, 5, 8, 11, 12, 16 'Checklist, worklist
                    btnWorkList.IsEnabled = True
                Case Else
                    btnWorkList.IsEnabled = False

            End Select
        End If

        ' Bold text marks an unread row. This block also sets the weight of the priority combo.
        If firstTime OrElse _Unread <> munread Then
            _Unread = munread
            If _Unread Then
                lDue.FontWeight = FontWeights.Bold
                lHours.FontWeight = FontWeights.Bold
                lTask.FontWeight = FontWeights.Bold
                cboPriority.FontWeight = FontWeights.Bold
                lContact.FontWeight = FontWeights.Bold
                lEmployee.FontWeight = FontWeights.Bold
            Else
                lDue.FontWeight = FontWeights.Regular
                lHours.FontWeight = FontWeights.Regular
                lTask.FontWeight = FontWeights.Regular
                cboPriority.FontWeight = FontWeights.Regular
                lContact.FontWeight = FontWeights.Regular
                lEmployee.FontWeight = FontWeights.Regular
            End If
        End If
        ' The employee column shows initials from GetStaffInitials, which is looked up only when
        ' the employee ID changes.
        If firstTime OrElse _EmployeeID <> memployeeid Then
            _EmployeeID = memployeeid
            _Employee = GetStaffInitials(memployeeid)
            lEmployee.Text = Employee
        End If

        ' Any exception from assigning the image is swallowed, so SetData still reaches the line
        ' that clears firstTime.
        Try
            imgType.Source = mImage
        Catch ex As Exception

        End Try
        ' Cleared last, so every block above runs in full on the first call.
        firstTime = False
    End Sub
    ''' <summary>
    ''' Returns the row to its unselected look: IsPastDue repaints the due strip and resets
    ''' BackgroundRect to white. Clearing IsSelected lets the next click select the row again.
    ''' </summary>
    Sub Deselect()
        IsPastDue()
        IsSelected = False
    End Sub
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean).
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
    ''' <summary>
    ''' disposedValue makes the cleanup run only once. The type image is released only on an
    ''' explicit Dispose.
    ''' </summary>
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not disposedValue Then
            If disposing Then
                imgType.Source = Nothing
            End If

        End If
        disposedValue = True
    End Sub
    Private Sub btnCheckList_Click(sender As Object, e As RoutedEventArgs)
        ' Passes the fldID found in tblCurrentEvents for this EventID, not EventID itself, with nz
        ' given 0 as the fallback value. EventType goes along as the second argument.
        RaiseEvent ViewCheckListRequested(nz(DLookup("fldID", "tblCurrentEvents", "fldEventID = " & EventID), 0), EventType)
    End Sub

    ''' <summary>
    ''' WithoutTime must be set before Done, because the Done setter raises CompletedChanged with
    ''' the flag's current value.
    ''' </summary>
    Private Sub btnComplete_Click(sender As Object, e As RoutedEventArgs)
        WithoutTime = False
        Done = True
    End Sub

    ''' <summary>
    ''' Same as btnComplete_Click, but reports completion with WithoutTime = True.
    ''' </summary>
    Private Sub btnCompWithoutTime_Click(sender As Object, e As RoutedEventArgs)
        WithoutTime = True
        Done = True
    End Sub
    Private Sub btnDocuments_Click(sender As Object, e As RoutedEventArgs)
        RaiseEvent ShowDocumentsRequested(EventID)
    End Sub
    Private Sub btnReAssign_Click(sender As Object, e As RoutedEventArgs)
        RaiseEvent ReAssignRequested(EventID)
    End Sub
    Private Sub btnStartTimer_Click(sender As Object, e As RoutedEventArgs)
        RaiseEvent StartTimerRequested(EventID)
    End Sub

    ''' <summary>
    ''' Both time-card items raise CreateTimeCardRequested. This one passes GoTo = True and
    ''' btnTimeCard_Click passes False.
    ''' </summary>
    Private Sub btnTimeCardGoTo_Click(sender As Object, e As RoutedEventArgs)
        RaiseEvent CreateTimeCardRequested(EventID, True)
    End Sub

    Private Sub btnTimeCard_Click(sender As Object, e As RoutedEventArgs)
        RaiseEvent CreateTimeCardRequested(EventID, False)
    End Sub

    Private Sub btnWorkList_Click(sender As Object, e As RoutedEventArgs)
        RaiseEvent ViewWorkListRequested(EventID, EventType)
    End Sub
    ''' <summary>
    ''' Maps combo indexes 0 to 3 onto priorities 1 to 4; for example, index 2 gives priority 3. The
    ''' item-count check skips calls made before the combo has any items.
    ''' </summary>
    Private Sub CboPriority_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If cboPriority.Items.Count = 0 Then Exit Sub
        If cboPriority.SelectedIndex = -1 Then cboPriority.SelectedIndex = 2 'Set to normal
        ' The field is set directly, so a change is reported once, and only once loaded.
        _Priority = cboPriority.SelectedIndex + 1
        If Me.IsLoaded Then RaiseEvent PriorityChanged(EventID, Priority)
    End Sub
    Private Sub chkDone_MouseLeftButtonUp(sender As Object, e As System.Windows.Input.MouseButtonEventArgs) Handles chkDone.MouseLeftButtonUp
        DebugPrint("chkDone_MouseLeftButtonUp")
    End Sub
    ''' <summary>
    ''' Checking or unchecking the box reports completion with WithoutTime always False. loadingDone
    ''' is True only while SetData sets IsChecked.
    ''' </summary>
    Private Sub chkDone_Checked(sender As Object, e As RoutedEventArgs) Handles chkDone.Checked
        DebugPrint("chkDone_Checked")
        If Not loadingDone Then RaiseEvent CompletedChanged(EventID, True, False)


    End Sub
    Private Sub chkDone_UnChecked(sender As Object, e As RoutedEventArgs) Handles chkDone.Unchecked
        If Not loadingDone Then RaiseEvent CompletedChanged(EventID, False, False)
    End Sub
    ''' <summary>
    ''' diff is today minus the due date in calendar days: 0 gives Today, 1 gives Yesterday, -1
    ''' gives Tomorrow, -2 to -6 give "In n Days", -7 gives "In 1 week", and anything else gives the
    ''' short date. The time comes from tme, not dte, and is left out when hideTime is set. Example:
    ''' a due date three days ahead gives diff -3 and "In 3 Days ".
    ''' </summary>
    Private Function GetDateString(dte As DateTime, tme As DateTime, Optional hideTime As Boolean = False) As String
        Dim today As Date = DateTime.Now
        ' Both values are cut to their dates, so 23:59 yesterday and 00:01 today still differ by
        ' one day.
        Dim diff = DateDiff(DateInterval.Day, dte.Date, today.Date)
        If diff = 0 Then
            Return "Today " & If(hideTime, "", tme.ToShortTimeString)
        ElseIf diff = 1 Then
            Return "Yesterday " & If(hideTime, "", tme.ToShortTimeString)
        ElseIf diff = -1 Then
            Return "Tomorrow " & If(hideTime, "", tme.ToShortTimeString)
        ElseIf diff < -1 And diff > -7 Then
            Return String.Format("In {0} Days ", -diff)
        ElseIf diff = -7 Then
            Return "In 1 week"
        End If
        Return dte.ToShortDateString
    End Function
    ''' <summary>
    ''' Every left-button release raises ItemDoubleClicked. Only when the row is not yet selected
    ''' does the release first paint the Selected brush, raise SelectItem and mark the row read, in
    ''' that order.
    ''' </summary>
    Private Sub Grid_MouseLeftButtonUp(sender As Object, e As MouseButtonEventArgs)
        If Not IsSelected Then
            BackgroundRect.Fill = Selected

            IsSelected = True
            RaiseEvent SelectItem(EventID)
            ' Clears _Unread through the setter, which raises UnreadChanged(False) and unbolds the text.
            Unread = False
            RaiseEvent ItemDoubleClicked(EventID)
        Else

            RaiseEvent ItemDoubleClicked(EventID)
        End If

    End Sub
    ''' <summary>
    ''' In the All, Approved and Pending views, a due date before today turns the strip red with
    ''' white text. A date of today or later, or any other view, gets the light blue strip with
    ''' black text. It always resets BackgroundRect to white, which drops any selection or hover
    ''' fill.
    ''' </summary>
    Private Sub IsPastDue()
        Dim highlight As Boolean = False
        Select Case _currentView
            Case WPFActivityList.Views.AllView, WPFActivityList.Views.ApprovedView, WPFActivityList.Views.PendingView
                If DueDate.Date >= DateTime.Now.Date Then

                    rectHighlight.Fill = LightBlueGradient
                    lDue.Foreground = Brushes.Black
                Else
                    'Red
                    rectHighlight.Fill = RedGradient
                    lDue.Foreground = Brushes.White
                    highlight = True
                End If
            Case Else

                rectHighlight.Fill = LightBlueGradient
                lDue.Foreground = Brushes.Black
        End Select

        BackgroundRect.Fill = Brushes.White
    End Sub

    ''' <summary>
    ''' Parses the typed hours. If parsing fails, the text is restored to the stored _Hours and no
    ''' event is raised. _Hours itself is not updated here, so only a later SetData changes it.
    ''' Example: with 2.5 stored, typing 3 raises HoursChanged(EventID, 3), while typing "abc" shows
    ''' 2.5 again.
    ''' </summary>
    Private Sub lHours_LostFocus(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        With Me.lHours
            Dim newHours As Double = _Hours
            Try
                newHours = Double.Parse(lHours.Text)
            Catch ex As Exception
                .Text = newHours
            End Try
            If newHours <> _Hours Then
                RaiseEvent HoursChanged(EventID, newHours)
            End If
        End With

    End Sub
    ''' <summary>
    ''' Runs each time the menu opens: Check List is visible only for event type 5 and collapsed for
    ''' every other type.
    ''' </summary>
    Private Sub mnuRtClick_ContextMenuOpening(sender As Object, e As ContextMenuEventArgs)
        If EventType = 5 Then
            btnCheckList.Visibility = Visibility.Visible
        Else
            btnCheckList.Visibility = Visibility.Collapsed
        End If

    End Sub

    ''' <summary>
    ''' Runs on every Unread assignment and bolds or unbolds the row's labels to match _Unread.
    ''' </summary>
    Private Sub OnUnreadChanged() Handles Me.UnreadChanged
        If _Unread Then
            lDue.FontWeight = FontWeights.Bold
            lHours.FontWeight = FontWeights.Bold
            lTask.FontWeight = FontWeights.Bold
            lContact.FontWeight = FontWeights.Bold
            lEmployee.FontWeight = FontWeights.Bold
        Else
            lDue.FontWeight = FontWeights.Regular
            lHours.FontWeight = FontWeights.Regular
            lTask.FontWeight = FontWeights.Regular
            lContact.FontWeight = FontWeights.Regular
            lEmployee.FontWeight = FontWeights.Regular
        End If
    End Sub

    ''' <summary>
    ''' When the pointer enters, the Hover brush is painted. When it leaves, the fill goes back to
    ''' Selected or white, depending on IsSelected.
    ''' </summary>
    Private Sub SelectRect_IsMouseDirectlyOverChanged(sender As Object, e As DependencyPropertyChangedEventArgs)
        If e.NewValue Then
            BackgroundRect.Fill = Hover
            mouseInside = True
        Else
            mouseInside = False
            If IsSelected Then
                BackgroundRect.Fill = Selected

            Else
                BackgroundRect.Fill = Brushes.White
            End If
        End If

    End Sub
    Private Sub SelectRect_MouseRightButtonUp(sender As Object, e As System.Windows.Input.MouseButtonEventArgs)

    End Sub
    ''' <summary>
    ''' Enables Documents only when a DocEventRelationshipManager built for this event's object ID
    ''' and _EventType reports at least one item. The Using block disposes it right after the check.
    ''' </summary>
    Private Sub mnuRtClick_Loaded(sender As Object, e As RoutedEventArgs)
        Dim eventObjectID As Integer = Utility.GetEventObjectID(EventID)
        Using mager As New DocEventRelationshipManager(eventObjectID, _EventType)
            If mager.Count = 0 Then
                btnDocuments.IsEnabled = False
            Else
                btnDocuments.IsEnabled = True
            End If
        End Using
    End Sub
End Class
