' Declares the delegate signatures and enumerations of the WPFActivityList user control; it holds
' no state and no executable code. The public delegates describe the callbacks the control exposes
' to its host, and most are keyed by an event type ID and an event ID. The private delegates
' describe parameterless getters for single control values, plus setters and actions, so each can
' be wrapped as a method reference. The enums give fixed integer codes for the task focus, the
' search field and the list view.
Imports System.Windows.Controls
Imports System.Windows.Media.Imaging
Imports DEControls.Classes
Imports OTAudit
Imports PortalService.ServiceModel


Partial Public Class WPFActivityList
    Inherits UserControl

    Public Delegate Sub CompletingEventEventHandler(ByVal EventTypeID As Integer, ByVal EventID As Integer, ByVal WithoutTime As Boolean)
    ''' <summary>
    ''' Takes thirteen positional arguments, so a caller must match this exact order; the Booleans
    ''' mdone, munread and UseReceivedDate share a type, so swapping them compiles without error.
    ''' </summary>
    Private Delegate Sub CreateActivityListItemAsync(ByVal mid As Integer, ByVal mcontactid As Integer, ByVal mdue As Date, ByVal mcreated As Date, ByVal mdescription As String, ByVal mcontact As String, ByVal mdone As Boolean, ByVal mhours As Double, ByVal mpriority As Integer, ByVal mEventType As Integer, ByVal mImage As BitmapImage, ByVal munread As Boolean, ByVal UseReceivedDate As Boolean)
    Public Delegate Sub CreateTimeCardRequestedEventHandler(ByVal EventTypeID As Integer, ByVal EventID As Integer, ByVal [Goto] As Boolean)
    Public Delegate Sub DeferDueDateRequestedEventHandler(EventTypeID As Integer, EventID As Integer)
    ''' <summary>
    ''' Because itm is ByRef, a target may replace the caller's variable, not only change the item
    ''' it points to.
    ''' </summary>
    Private Delegate Sub DisplayItemAsync(ByRef itm As WPFActivityListItem)
    Private Delegate Sub DisposeActivityManagerAsync()
    Private Delegate Sub FilterChangedEventHandler()

    ''' <summary>
    ''' Values run from 0 to 8 without gaps, so an Integer casts straight to a member; for example,
    ''' 3 maps to DueToday.
    ''' </summary>
    Private Enum FocusEnum
        AllTasks = 0
        Inbox = 1
        InProgress = 2
        DueToday = 3
        DueTomorrow = 4
        DueThisWeek = 5
        Overdue = 6
        DateRange = 7
        AssignedBy = 8
    End Enum

    Private Delegate Function GetActivityManagerAsync() As ActivityManager
    Private Delegate Function GetCboDueDateTextAsync() As String
    Private Delegate Function GetCboPriorityTextAsync() As String
    Private Delegate Function GetChkAlertsAsync() As Boolean
    Private Delegate Function GetChkAssignmentsAsync() As Boolean
    Private Delegate Function GetChkCallsAsync() As Boolean
    Private Delegate Function GetChkDocumentsAsync() As Boolean
    Private Delegate Function GetChkEmailAsync() As Boolean
    Private Delegate Function GetChkProjectsAsync() As Boolean
    Private Delegate Function GetChkScheduleAsync() As Boolean
    Private Delegate Function GetChkToDosAsync() As Boolean
    ''' <summary>
    ''' Returns a single Integer, so the employee filter travels as one numeric value rather than as
    ''' a list.
    ''' </summary>
    Private Delegate Function GetEmployeeFilterAsync() As Integer
    Private Delegate Function GetIsLoadingAsync() As Boolean
    Private Delegate Function GetItmContactIsCheckedAsync() As Boolean
    Private Delegate Function GetItmDescIsCheckedAsync() As Boolean
    Private Delegate Function GetTxtFromAsync() As String
    Private Delegate Function GetTxtSearchAsync() As String
    Private Delegate Function GetTxtToAsync() As String
    Private Delegate Function IsOptDueDateCheckedAsync() As Boolean
    Public Delegate Sub ItemDoubleClickedEventHandler(ByVal EventID As Integer)
    Public Delegate Sub MoveSplitterEventHandler(distance As Integer)
    Public Delegate Sub OnCompletedActivityClickedEventHandler(EventTypeID As Integer, EventID As Integer, EmployeeID As Integer)
    Public Delegate Sub OnHoursChangedEventHandler(EventTypeID As Integer, EventID As Integer)
    Public Delegate Sub OnMissedCallClickedEventHandler()
    Public Delegate Sub OnSelectItemEventHandler(EventID As Integer)
    Public Delegate Sub OnSeriesPointClickedEventHandler(activityListName As String, selectedActivityList As List(Of Activity))
    ''' <summary>
    ''' Unlike most handlers here, this one and OnViewWorkList take EventID before EventTypeID, and
    ''' since both are Integer, a reversed call still compiles.
    ''' </summary>
    Public Delegate Sub OnViewCheckListEventHandler(EventID As Integer, EventTypeID As Integer)
    Public Delegate Sub OnViewWorkListEventHandler(EventID As Integer, EventTypeID As Integer)
    Public Delegate Sub PrintRequestedEventHandler(ByVal args As PrintRequestedEventArgs)
    Public Delegate Sub ReAssignRequestedEventHandler(EventTypeID As Integer, EventID As Integer)
    Private Delegate Sub RefreshHandler()

    ''' <summary>
    ''' Has only two members, 0 and 1, so any other Integer cast to this type names no field.
    ''' </summary>
    Private Enum SearchFields
        enDescription = 0
        enContact = 1
    End Enum

    Public Delegate Sub SelectEmployeesRequestedEventHandler()
    ''' <summary>
    ''' Because mgr is ByRef, the target can reassign the caller's ActivityManager variable.
    ''' </summary>
    Private Delegate Sub SetActivityManagerAsync(ByRef mgr As ActivityManager)
    Private Delegate Sub SetTbStaffItemsAsync(ByVal s As String)
    Public Delegate Sub ShowDocumentsRequestedEventHandler(EventTypeID As Integer, EventID As Integer)
    Public Delegate Sub StartTimerRequestedEventHandler(ByVal EventTypeID As Integer, ByVal EventID As Integer)
    Public Delegate Sub UnDockClickedEventHandler()

    ''' <summary>
    ''' Unlike FocusEnum and SearchFields, this enum is public, so code outside the control can use
    ''' these values; they run from 0 to 7 without gaps.
    ''' </summary>
    Public Enum Views
        DueDate = 0
        AssignedDate = 1
        ReceivedDate = 2
        DeliveryDate = 3
        ProjDueDate = 4
        AllView = 5
        ApprovedView = 6
        PendingView = 7
    End Enum

End Class
