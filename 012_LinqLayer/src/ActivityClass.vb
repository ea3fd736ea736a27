' Wraps one tblCurrentEvent row as an activity object. Most properties read a row column through
' Utility.nz with a fallback value and write straight back to that column. Deletion, popup value
' and unit, the activity-list on/value/unit triple, the received date and the identity live only
' in fields of the wrapper. Assigning ActivityTable, whether directly, through DataSource or in
' either constructor, re-derives the activity-list fields from the row's list date. Several
' setters depend on other state, so order matters: PopupUnit and PopupValue before EventDate,
' PopupOn before ReminderDate, and ActivityListOn = -1 before ActivityListDate.
Imports BusinessLayer
Imports System.ComponentModel

Partial Public Class Activity
    Inherits ManagedDTO

    ''' <summary>
    ''' The wrapped row. Every row-backed property dereferences it, so it must be non-null from
    ''' construction until Dispose.
    ''' </summary>
    Private _ActivityTable As tblCurrentEvent
    ''' <summary>
    ''' Kept only in memory; nothing in this class writes it to the row.
    ''' </summary>
    Private _Deleted As Boolean
    ''' <summary>
    ''' Mirror of DisplayBallonInAimi, overwritten on every PopupOn read, so the row column rather
    ''' than this field decides PopupOn.
    ''' </summary>
    Private _PopupOn As Boolean
    ''' <summary>
    ''' Popup value and unit are held only in memory and both start at 0. EventDate's setter reads
    ''' them when it recomputes the reminder date.
    ''' </summary>
    Private _PopupValue As Integer
    Private _PopupUnit As Integer
    ''' <summary>
    ''' -1 means the activity-list date is active and 0 means off. This field and the value and unit
    ''' below are re-derived from the row whenever ActivityTable is assigned.
    ''' </summary>
    Private _ActivityListOn As Integer
    Private _ActivityListValue As Integer
    Private _ActivityListUnit As Integer
    ''' <summary>
    ''' Cache for ReceivedDate; Utility.NullDate marks it as not yet looked up.
    ''' </summary>
    Private _receivedDate As Date
    ''' <summary>
    ''' Cache for Identity; 0 means not yet captured.
    ''' </summary>
    Private _identity As Integer

    ''' <summary>
    ''' Hands the row to the base class as Object. The setter casts with CType, so anything other
    ''' than a tblCurrentEvent throws, and it goes through ActivityTable's setter so the
    ''' activity-list fields are re-derived.
    ''' </summary>
    Public Overrides Property DataSource As Object
        Get
            Return ActivityTable
        End Get
        Set(value As Object)
            ActivityTable = CType(value, tblCurrentEvent)
        End Set
    End Property

    Public Property ActivityTable As tblCurrentEvent
        Get
            Return _ActivityTable
        End Get
        Set(value As tblCurrentEvent)
            ' The field is stored first because the derivation below reads EventDate and
            ' ActivityListDate, which go back through ActivityTable.
            _ActivityTable = value
            ' Assigning Nothing leaves the activity-list fields as they were.
            If value IsNot Nothing Then
                If _ActivityTable.fldActivityListDate.HasValue Then
                    ' Only a list date later than Utility.NullDate counts as set. A null or
                    ' NullDate value falls through to the zeroed state below.
                    If Date.Compare(_ActivityTable.fldActivityListDate.Value, Utility.NullDate) > 0 Then
                        _ActivityListOn = -1
                        _ActivityListUnit = 2
                        ' Unit 2 pairs with a gap in whole days: an event on the 10th with a list
                        ' date on the 7th gives 3. The Return skips the reset below.
                        _ActivityListValue = GetActivityValueFromDate(EventDate, ActivityListDate)
                        Return
                    End If
                End If
                _ActivityListOn = 0
                _ActivityListUnit = 0
                _ActivityListValue = 0
            End If
        End Set
    End Property

    Public Overrides ReadOnly Property Identity As Integer
        Get
            ' Captures EventID on first read and keeps it, so later EventID changes don't alter
            ' Identity; while EventID is 0 it is re-read on each call.
            If _identity = 0 Then
                _identity = EventID
            End If
            Return _identity
        End Get
    End Property

    Public Property EventID As Integer
        Get
            ' Null columns read as 0 here and in the other integer getters unless another fallback
            ' is given.
            Return CInt(Utility.nz(ActivityTable.fldEventID, 0))
        End Get
        Set(value As Integer)
            ActivityTable.fldEventID = value
        End Set
    End Property

    Public Property EventDate As Date
        Get
            Return Utility.nz(ActivityTable.fldDate, Utility.NullDate)
        End Get
        Set(value As Date)
            ActivityTable.fldDate = value
            ' The reminder is rebuilt from the new date and the in-memory PopupUnit and
            ' PopupValue, so those must be set first. This write happens even when PopupOn is
            ' false, unlike the ReminderDate setter.
            ActivityTable.fldReminderDate = Utility.GetReminderDate(EventDate, PopupUnit, PopupValue)
        End Set
    End Property

    Public Property EventTime As Date
        Get
            Return Utility.nz(ActivityTable.fldTime, Utility.NullDate)
        End Get
        Set(value As Date)
            ActivityTable.fldTime = value
        End Set
    End Property

    Public Property Description As String
        Get
            Return CStr(Utility.nz(ActivityTable.fldDesc, ""))
        End Get
        Set(value As String)
            ActivityTable.fldDesc = value
        End Set
    End Property

    Public Property Notes As String
        Get
            Return CStr(Utility.nz(ActivityTable.fldEventNotes, ""))
        End Get
        Set(value As String)
            ActivityTable.fldEventNotes = value
        End Set
    End Property

    Public Property ID As Integer
        Get
            Return CInt(Utility.nz(ActivityTable.fldID, 0))
        End Get
        Set(value As Integer)
            ActivityTable.fldID = value
        End Set
    End Property

    Public Property ContactID As Integer
        Get
            Return CInt(Utility.nz(ActivityTable.fldContactID, 0))
        End Get
        Set(value As Integer)
            ActivityTable.fldContactID = value
        End Set
    End Property

    Public Property EventTypeID As Integer
        Get
            Return CInt(Utility.nz(ActivityTable.fldEventTypeID, 0))
        End Get
        Set(value As Integer)
            ActivityTable.fldEventTypeID = value
        End Set
    End Property

    Public Property EventFrom As String
        Get
            Return CStr(Utility.nz(ActivityTable.fldEventFrom, ""))
        End Get
        Set(value As String)
            ' Keeps at most the first 50 characters of the value.
            ActivityTable.fldEventFrom = Left(value, 50)
        End Set
    End Property

    Public Property Done As Boolean
        Get
            Return CBool(Utility.nz(ActivityTable.fldDone, False))
        End Get
        Set(value As Boolean)
            ActivityTable.fldDone = value
        End Set
    End Property

    Public Property Priority As Integer
        Get
            ' A null priority reads as 3, not 0.
            Return CInt(Utility.nz(ActivityTable.fldPriority, 3))
        End Get
        Set(value As Integer)
            ActivityTable.fldPriority = value
        End Set
    End Property

    Public Property CompanyName As String
        Get
            Return CStr(Utility.nz(ActivityTable.fldCompanyName, ""))
        End Get
        Set(value As String)
            ActivityTable.fldCompanyName = value
        End Set
    End Property

    Public Property ReminderDate As Date
        Get
            ' A null reminder reads as 1/1/2100, a far-future date rather than Utility.NullDate;
            ' ActivityListDate uses the same fallback.
            Return Utility.nz(ActivityTable.fldReminderDate, #1/1/2100#)
        End Get
        Set(value As Date)
            ' Ignored unless popups are on, so PopupOn must be set before this.
            ' OverrideReminderDate writes without this check.
            If PopupOn Then
                ActivityTable.fldReminderDate = value
            End If
        End Set
    End Property

    Public Property ActivityListDate As Date
        Get
            Return Utility.nz(ActivityTable.fldActivityListDate, #1/1/2100#)
        End Get
        Set(value As Date)
            ' Ignored unless ActivityListOn is exactly -1, so set that first.
            If ActivityListOn = -1 Then
                ActivityTable.fldActivityListDate = value
            End If
        End Set
    End Property

    Public Property EmployeeID As Integer
        Get
            Return CInt(Utility.nz(ActivityTable.fldEmployeeID, 0))
        End Get
        Set(value As Integer)
            ActivityTable.fldEmployeeID = value
        End Set
    End Property

    Public Property EstimateQuarter As Integer
        Get
            Return CInt(Utility.nz(ActivityTable.fldEstimateQuarter, 0))
        End Get
        Set(value As Integer)
            ActivityTable.fldEstimateQuarter = value
        End Set
    End Property

    Public Property PopupOption As Integer
        Get
            Return CInt(Utility.nz(ActivityTable.fldPopupOption, 0))
        End Get
        Set(value As Integer)
            ActivityTable.fldPopupOption = value
        End Set
    End Property

    Public Property PopupSnoozeInterval As Integer
        Get
            Return CInt(Utility.nz(ActivityTable.fldPopupSnoozeInterval, 0))
        End Get
        Set(value As Integer)
            ActivityTable.fldPopupSnoozeInterval = value
        End Set
    End Property

    Public Property PopupSnoozeUnits As Integer
        Get
            Return CInt(Utility.nz(ActivityTable.fldPopupSnoozeUnits, 0))
        End Get
        Set(value As Integer)
            ActivityTable.fldPopupSnoozeUnits = value
        End Set
    End Property

    Public Property CompletedFromActivityList As Boolean
        Get
            Return CBool(Utility.nz(ActivityTable.fldCompletedFromActivityList, False))
        End Get
        Set(value As Boolean)
            ActivityTable.fldCompletedFromActivityList = value
        End Set
    End Property

    ''' <summary>
    ''' Backs PopupOn: both names read and write the same row column.
    ''' </summary>
    Public Property DisplayBallonInAimi As Boolean
        Get
            Return CBool(Utility.nz(ActivityTable.fldDisplayBalloonInEventManager, False))
        End Get
        Set(value As Boolean)
            ActivityTable.fldDisplayBalloonInEventManager = value
        End Set
    End Property

    Public Property Dismissed As Boolean
        Get
            Return CBool(Utility.nz(ActivityTable.fldDismissed, False))
        End Get
        Set(value As Boolean)
            ActivityTable.fldDismissed = value
        End Set
    End Property

    Public Property BudgetHours As Double
        Get
            Return CDbl(Utility.nz(ActivityTable.fldBudgetHours, 0.0))
        End Get
        Set(value As Double)
            ActivityTable.fldBudgetHours = value
        End Set
    End Property

    Public Property Unread As Boolean
        Get
            ' A null column reads as unread.
            Return CBool(Utility.nz(ActivityTable.fldUnread, True))
        End Get
        Set(value As Boolean)
            ActivityTable.fldUnread = value
        End Set
    End Property

    Public Property EntryID As String
        Get
            Return CStr(Utility.nz(ActivityTable.fldEntryID, ""))
        End Get
        Set(value As String)
            ActivityTable.fldEntryID = value
        End Set
    End Property

    Public Property Deleted As Boolean
        Get
            Return _Deleted
        End Get
        Set(value As Boolean)
            _Deleted = value
        End Set
    End Property

    Public Property PopupOn As Boolean
        Get
            ' Re-read from the row each time, so a change made through DisplayBallonInAimi shows
            ' up here immediately.
            _PopupOn = DisplayBallonInAimi
            Return _PopupOn
        End Get
        Set(value As Boolean)
            _PopupOn = value
            DisplayBallonInAimi = value
        End Set
    End Property

    Public Property PopupValue As Integer
        Get
            Return _PopupValue
        End Get
        Set(value As Integer)
            _PopupValue = value
        End Set
    End Property

    Public Property PopupUnit As Integer
        Get
            Return _PopupUnit
        End Get
        Set(value As Integer)
            _PopupUnit = value
        End Set
    End Property

    Public Property ActivityListOn As Integer
        Get
            Return _ActivityListOn
        End Get
        Set(value As Integer)
            _ActivityListOn = value
            ' Bitwise Not: Not -1 is 0, so only -1 keeps the list date. Setting 0 gives Not 0 =
            ' -1, and any other value also gives a non-zero result, so the row's list date is
            ' reset to Utility.NullDate. This writes the field directly, bypassing the
            ' ActivityListDate setter's guard.
            If (Not _ActivityListOn) <> 0 Then
                _ActivityTable.fldActivityListDate = Utility.NullDate
            End If
        End Set
    End Property

    Public Property ActivityListValue As Integer
        Get
            Return _ActivityListValue
        End Get
        Set(value As Integer)
            _ActivityListValue = value
        End Set
    End Property

    Public Property ActivityListUnit As Integer
        Get
            Return _ActivityListUnit
        End Get
        Set(value As Integer)
            _ActivityListUnit = value
        End Set
    End Property

    Public ReadOnly Property DisplayName As String
        Get
            Dim result As String
            ' With EventFrom empty the name is just CompanyName; otherwise company X and sender Y
            ' give "X - Y".
            If EventFrom = "" Then
                result = CompanyName
            Else
                result = CompanyName & " - " & EventFrom
            End If
            Return result
        End Get
    End Property

    Public Property ReceivedDate As Date
        Get
            ' Looked up lazily and cached. If the lookup itself returns Utility.NullDate, it is
            ' repeated on the next read.
            If Date.Compare(_receivedDate, Utility.NullDate) = 0 Then
                _receivedDate = Utility.GetEventProjectReceivedDate(Me)
            End If
            Return _receivedDate
        End Get
        Set(value As Date)
            _receivedDate = value
        End Set
    End Property

    ''' <summary>
    ''' Writes the reminder regardless of PopupOn, unlike the ReminderDate setter.
    ''' </summary>
    Public Sub OverrideReminderDate(dt As Date)
        ActivityTable.fldReminderDate = dt
    End Sub

    ''' <summary>
    ''' Chooses the date this activity sorts by in a given view. The received-date view calls the
    ''' utility directly rather than the cached ReceivedDate, and any view not listed sorts by
    ''' EventDate.
    ''' </summary>
    Public Function GetOrderByForView(View As WPFActivityList.Views) As Date
        Dim result As Date
        Select Case View
            Case WPFActivityList.Views.DeliveryDate
                result = Utility.GetEventDeliveryDate(Me)
            Case WPFActivityList.Views.ProjDueDate
                result = Utility.GetEventProjectDueDate(Me)
            Case WPFActivityList.Views.ReceivedDate
                result = Utility.GetEventProjectReceivedDate(Me)
            Case Else
                result = EventDate
        End Select
        Return result
    End Function

    ''' <summary>
    ''' Value equality: two Nothing operands are equal, and one Nothing operand is unequal.
    ''' Otherwise the properties below are compared in order, stopping at the first difference.
    ''' EstimateQuarter, EntryID, ReceivedDate and the row's created date take no part.
    ''' </summary>
    Public Shared Operator =(o1 As Activity, o2 As Activity) As Boolean
        Dim result As Boolean
        If o1 Is Nothing And o2 Is Nothing Then
            result = True
        ElseIf o1 Is Nothing And o2 IsNot Nothing Then
            result = False
        ElseIf o1 IsNot Nothing And o2 Is Nothing Then
            result = False
        ElseIf o1.EventID <> o2.EventID Then
            result = False
        ElseIf Date.Compare(o1.EventDate, o2.EventDate) <> 0 Then
            result = False
        ElseIf o1.EventFrom <> o2.EventFrom Then
            result = False
        ElseIf Date.Compare(o1.ActivityListDate, o2.ActivityListDate) <> 0 Then
            result = False
        ElseIf o1.ActivityListOn <> o2.ActivityListOn Then
            result = False
        ElseIf o1.ActivityListUnit <> o2.ActivityListUnit Then
            result = False
        ElseIf o1.ActivityListValue <> o2.ActivityListValue Then
            result = False
        ElseIf o1.BudgetHours <> o2.BudgetHours Then
            result = False
        ElseIf o1.CompanyName <> o2.CompanyName Then
            result = False
        ElseIf o1.CompletedFromActivityList <> o2.CompletedFromActivityList Then
            result = False
        ElseIf o1.ContactID <> o2.ContactID Then
            result = False
        ElseIf o1.Deleted <> o2.Deleted Then
            result = False
        ElseIf o1.Description <> o2.Description Then
            result = False
        ElseIf o1.Dismissed <> o2.Dismissed Then
            result = False
        ElseIf o1.DisplayBallonInAimi <> o2.DisplayBallonInAimi Then
            result = False
        ElseIf o1.DisplayName <> o2.DisplayName Then
            result = False
        ElseIf o1.Done <> o2.Done Then
            result = False
        ElseIf o1.EmployeeID <> o2.EmployeeID Then
            result = False
        ElseIf Date.Compare(o1.EventTime, o2.EventTime) <> 0 Then
            result = False
        ElseIf o1.EventTypeID <> o2.EventTypeID Then
            result = False
        ElseIf o1.ID <> o2.ID Then
            result = False
        ElseIf o1.Notes <> o2.Notes Then
            result = False
        ElseIf o1.PopupOn <> o2.PopupOn Then
            result = False
        ElseIf o1.PopupOption <> o2.PopupOption Then
            result = False
        ElseIf o1.PopupSnoozeInterval <> o2.PopupSnoozeInterval Then
            result = False
        ElseIf o1.PopupSnoozeUnits <> o2.PopupSnoozeUnits Then
            result = False
        ElseIf o1.PopupUnit <> o2.PopupUnit Then
            result = False
        ElseIf o1.PopupValue <> o2.PopupValue Then
            result = False
        ElseIf o1.Priority <> o2.Priority Then
            result = False
        ElseIf Date.Compare(o1.ReminderDate, o2.ReminderDate) <> 0 Then
            result = False
        ElseIf o1.Unread <> o2.Unread Then
            result = False
        Else
            result = True
        End If
        Return result
    End Operator

    ''' <summary>
    ''' Mirrors = with each result inverted. A property added to one operator's chain must be added
    ''' to the other's, or a = b and a &lt;&gt; b could disagree with each other.
    ''' </summary>
    Public Shared Operator <>(o1 As Activity, o2 As Activity) As Boolean
        Dim result As Boolean
        If o1 Is Nothing And o2 Is Nothing Then
            result = False
        ElseIf o1 Is Nothing And o2 IsNot Nothing Then
            result = True
        ElseIf o1 IsNot Nothing And o2 Is Nothing Then
            result = True
        ElseIf o1.EventID <> o2.EventID Then
            result = True
        ElseIf Date.Compare(o1.EventDate, o2.EventDate) <> 0 Then
            result = True
        ElseIf o1.EventFrom <> o2.EventFrom Then
            result = True
        ElseIf Date.Compare(o1.ActivityListDate, o2.ActivityListDate) <> 0 Then
            result = True
        ElseIf o1.ActivityListOn <> o2.ActivityListOn Then
            result = True
        ElseIf o1.ActivityListUnit <> o2.ActivityListUnit Then
            result = True
        ElseIf o1.ActivityListValue <> o2.ActivityListValue Then
            result = True
        ElseIf o1.BudgetHours <> o2.BudgetHours Then
            result = True
        ElseIf o1.CompanyName <> o2.CompanyName Then
            result = True
        ElseIf o1.CompletedFromActivityList <> o2.CompletedFromActivityList Then
            result = True
        ElseIf o1.ContactID <> o2.ContactID Then
            result = True
        ElseIf o1.Deleted <> o2.Deleted Then
            result = True
        ElseIf o1.Description <> o2.Description Then
            result = True
        ElseIf o1.Dismissed <> o2.Dismissed Then
            result = True
        ElseIf o1.DisplayBallonInAimi <> o2.DisplayBallonInAimi Then
            result = True
        ElseIf o1.DisplayName <> o2.DisplayName Then
            result = True
        ElseIf o1.Done <> o2.Done Then
            result = True
        ElseIf o1.EmployeeID <> o2.EmployeeID Then
            result = True
        ElseIf Date.Compare(o1.EventTime, o2.EventTime) <> 0 Then
            result = True
        ElseIf o1.EventTypeID <> o2.EventTypeID Then
            result = True
        ElseIf o1.ID <> o2.ID Then
            result = True
        ElseIf o1.Notes <> o2.Notes Then
            result = True
        ElseIf o1.PopupOn <> o2.PopupOn Then
            result = True
        ElseIf o1.PopupOption <> o2.PopupOption Then
            result = True
        ElseIf o1.PopupSnoozeInterval <> o2.PopupSnoozeInterval Then
            result = True
        ElseIf o1.PopupSnoozeUnits <> o2.PopupSnoozeUnits Then
            result = True
        ElseIf o1.PopupUnit <> o2.PopupUnit Then
            result = True
        ElseIf o1.PopupValue <> o2.PopupValue Then
            result = True
        ElseIf o1.Priority <> o2.Priority Then
            result = True
        ElseIf Date.Compare(o1.ReminderDate, o2.ReminderDate) <> 0 Then
            result = True
        ElseIf o1.Unread <> o2.Unread Then
            result = True
        Else
            result = False
        End If
        Return result
    End Operator

    ''' <summary>
    ''' Builds a fresh row with defaults matching the getters' fallbacks. Identity is left at 0 here
    ''' and captured on its first read.
    ''' </summary>
    Public Sub New()
        _Deleted = False
        ' Utility.NullDate here is what makes the first ReceivedDate read do its lookup.
        _receivedDate = Utility.NullDate
        ActivityTable = New tblCurrentEvent()
        ' The creation time is stamped only in this constructor, not when wrapping an existing
        ' row.
        ActivityTable.fldCreatedDate = Date.Now
        ActivityTable.fldDismissed = False
        ActivityTable.fldBudgetHours = 0.0
        ActivityTable.fldUnread = True
        ActivityTable.fldPopupOption = 0
        ActivityTable.fldPopupSnoozeInterval = 0
        ActivityTable.fldPopupSnoozeUnits = 0
        ActivityTable.fldEstimateQuarter = 0
    End Sub

    ''' <summary>
    ''' Wraps an existing row and fills each of these seven columns that is null with the same
    ''' default its getter would return, so the row holds explicit values from then on.
    ''' </summary>
    Public Sub New(CurrentEventsTable As tblCurrentEvent)
        _Deleted = False
        _receivedDate = Utility.NullDate
        ' The row must not be Nothing, since the checks below dereference it.
        ActivityTable = CurrentEventsTable
        If Not ActivityTable.fldDismissed.HasValue Then
            ActivityTable.fldDismissed = False
        End If
        If Not ActivityTable.fldBudgetHours.HasValue Then
            ActivityTable.fldBudgetHours = 0.0
        End If
        If Not ActivityTable.fldUnread.HasValue Then
            ActivityTable.fldUnread = True
        End If
        If Not ActivityTable.fldPopupOption.HasValue Then
            ActivityTable.fldPopupOption = 0
        End If
        If Not ActivityTable.fldPopupSnoozeInterval.HasValue Then
            ActivityTable.fldPopupSnoozeInterval = 0
        End If
        If Not ActivityTable.fldPopupSnoozeUnits.HasValue Then
            ActivityTable.fldPopupSnoozeUnits = 0
        End If
        If Not ActivityTable.fldEstimateQuarter.HasValue Then
            ActivityTable.fldEstimateQuarter = 0
        End If
        ' Identity is fixed to the row's EventID now. A later EventID change leaves it unchanged
        ' unless this value is 0.
        _identity = EventID
    End Sub

    ''' <summary>
    ''' Returns the absolute gap in days, rounded by CInt with banker's rounding, so 2.5 days gives
    ''' 2. A missing date on either side gives 0.
    ''' </summary>
    Private Function GetActivityValueFromDate(dt1 As Date?, dt2 As Date?) As Integer
        Dim result As Integer
        If Not dt1.HasValue Or Not dt2.HasValue Then
            result = 0
        Else
            result = CInt(Math.Abs(dt1.Value.Subtract(dt2.Value).TotalDays))
        End If
        Return result
    End Function

    ''' <summary>
    ''' Uses only its arguments: it neither reads this activity's popup fields nor writes the row.
    ''' </summary>
    Public Function CalculateReminderDate(EventDate As Date, ReminderUnit As Integer, ReminderValue As Integer) As Date
        Return Utility.GetReminderDate(EventDate, ReminderUnit, ReminderValue)
    End Function

    ''' <summary>
    ''' Drops the row reference on managed disposal; afterwards the row-backed properties can't be
    ''' used because they dereference ActivityTable. disposedValue is set even when disposing is
    ''' False.
    ''' </summary>
    Protected Overrides Sub Dispose(disposing As Boolean)
        If Not disposedValue Then
            If disposing Then
                ActivityTable = Nothing
            End If
        End If
        disposedValue = True
    End Sub
End Class
