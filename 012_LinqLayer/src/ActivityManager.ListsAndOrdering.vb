' Groups ActivityManager's activity-list helpers: event arguments that name which categories to
' rebuild for one employee, four comparers that sort activities by EventDate or ReceivedDate,
' shared routines that reopen an activity or add an email activity, and disposal of the manager's
' items. The shared routines write through their own PelriNorDataContext and call
' RefreshActivityList only after their changes are submitted. UncompleteActivityListItem saves the
' activity through a temporary ActivityManager before it reopens the record the activity points
' to.
Imports System.Threading

Partial Public Class ActivityManager
    Inherits IRefreshableList(Of Activity)
    Implements IDisposable


    ''' <summary>
    ''' The constructor sets only EmployeeID, so every category flag reads False until a caller sets
    ''' it.
    ''' </summary>
    Public Class RebuildEventArgs
        Public Property Projects As Boolean
        Public Property Assignments As Boolean
        Public Property Documents As Boolean
        Public Property Schedule As Boolean
        Public Property Alerts As Boolean
        Public Property Calls As Boolean
        Public Property ToDos As Boolean
        Public Property Notes As Boolean
        Public Property EmployeeID As Integer

        Public Sub New(ByVal empID As Integer)
            Me.EmployeeID = empID
        End Sub
    End Class

    Public Class OrderByDueDateDesc
        Implements IComparer(Of Activity)

        ''' <summary>
        ''' Nothing sorts ahead of any activity. Two non-null activities are ordered by
        ''' EventDate.CompareTo, so an earlier EventDate gives a negative result.
        ''' </summary>
        Public Function Compare(x As Activity, y As Activity) As Integer Implements IComparer(Of Activity).Compare
            If x Is Nothing And y Is Nothing Then Return 0
            If x Is Nothing Then Return -1
            If y Is Nothing Then Return 1
            Return x.EventDate.CompareTo(y.EventDate)
        End Function
    End Class

    Public Class OrderByReceivedDateDesc
        Implements IComparer(Of Activity)

        ''' <summary>
        ''' Treats Nothing the same way as the EventDate comparer above, but orders by ReceivedDate.
        ''' </summary>
        Public Function Compare(x As Activity, y As Activity) As Integer Implements IComparer(Of Activity).Compare
            If x Is Nothing And y Is Nothing Then Return 0
            If x Is Nothing Then Return -1
            If y Is Nothing Then Return 1
            Return x.ReceivedDate.CompareTo(y.ReceivedDate)
        End Function
    End Class

    Public Class OrderByDueDate
        Implements IComparer(Of Activity)

        ''' <summary>
        ''' Nothing sorts after every activity here, so with this comparer empty entries end up at
        ''' the end of the list.
        ''' </summary>
        Public Function Compare(x As Activity, y As Activity) As Integer Implements IComparer(Of Activity).Compare
            If x Is Nothing And y Is Nothing Then Return 0
            If x Is Nothing Then Return 1
            If y Is Nothing Then Return -1
            Return x.EventDate.CompareTo(y.EventDate)
        End Function
    End Class

    Public Class OrderByReceivedDate
        Implements IComparer(Of Activity)

        Public Function Compare(x As Activity, y As Activity) As Integer Implements IComparer(Of Activity).Compare
            If x Is Nothing And y Is Nothing Then Return 0
            If x Is Nothing Then Return 1
            If y Is Nothing Then Return -1
            Return x.ReceivedDate.CompareTo(y.ReceivedDate)
        End Function
    End Class


    ''' <summary>
    ''' Reopens one activity in two stages. First it reopens and saves the activity. Then it reopens
    ''' the source record that the activity's ID points to, chosen by the activity's EventTypeID. It
    ''' returns without refreshing if the ID matches no activity.
    ''' </summary>
    Public Shared Sub UncompleteActivityListItem(ActivityID As Integer)
        Using m = New ActivityManager(True)

            Dim a = m.GetActivity(ActivityID)
            If a Is Nothing Then Exit Sub
            ' Saves through m before the second data context opens, so the activity's own change
            ' is stored even if the source-record step fails.
            UncompleteActivityListItem(a)
            m.Save(a)

            ' Opens a separate context just for the source tables. Each branch submits its changes
            ' before this Using block ends.
            Using dc As New PelriNorDataContext(Utility.GetSQLConnectionString(120))
                With a
                    ' Event types without a case here, such as Email, change only the activity
                    ' itself.
                    Select Case .EventTypeID
                        Case Activity.EventTypes.CalledToldMessage

                            ' The query is deferred, so Count and First each run it against the
                            ' database.
                            Dim CRs = From x In dc.tblCalls Where x.fldCallID = a.ID
                            If CRs.Count > 0 Then
                                Dim c As New Calls(CRs.First)
                                Utility.UncompleteActivityListRelatedEvent(c)
                            End If
                            ' Runs even when no matching call was found. In that case the context
                            ' has nothing pending from this branch.
                            Utility.SubmitChanges(dc)

                        Case Activity.EventTypes.ToDo

                            Dim CRs = From x In dc.tblToDos Where x.fldToDoID = a.ID
                            If CRs.Count > 0 Then
                                Dim t As New ToDo(CRs.First)
                                Utility.UncompleteActivityListRelatedEvent(t)
                            End If
                            Utility.SubmitChanges(dc)

                        Case Activity.EventTypes.ScheduledEvent

                            Dim CRs = From x In dc.tblSchedules Where x.fldScheduleID = a.ID
                            If CRs.Count > 0 Then
                                Dim s As New Schedule(CRs.First)
                                Utility.UncompleteActivityListRelatedEvent(s)
                            End If
                            Utility.SubmitChanges(dc)

                        Case Activity.EventTypes.ActivityDocumentReview

                            ' Matches on fldDocumentID, while the ActivityDocumentReviewImportant
                            ' case below matches on fldDocumentReviewID.
                            Dim CRs = From x In dc.tblDocumentReviews Where x.fldDocumentID = a.ID
                            If CRs.Count > 0 Then
                                Dim d As New DocumentReview(CRs.First)
                                Utility.UncompleteActivityListRelatedEvent(d)
                            End If
                            Utility.SubmitChanges(dc)

                        Case Activity.EventTypes.ActivityDocumentReviewImportant

                            Dim CRs = From x In dc.tblDocumentReviews Where x.fldDocumentReviewID = a.ID
                            If CRs.Count > 0 Then
                                Dim d As New DocumentReview(CRs.First)
                                Utility.UncompleteActivityListRelatedEvent(d)
                            End If
                            Utility.SubmitChanges(dc)

                        ' All seven project event types point at a tblProjects row, so they share
                        ' one lookup.
                        Case Activity.EventTypes.ActivityProjectAssigned,
                             Activity.EventTypes.ActivityProjectComplete,
                             Activity.EventTypes.ActivityProjectImportant,
                             Activity.EventTypes.ActivityProjectNotComplete,
                             Activity.EventTypes.ActivityProjectRead,
                             Activity.EventTypes.ActivityProjectSetDelivery,
                             Activity.EventTypes.ActivityProjectUnread

                            Dim CRs = From x In dc.tblProjects Where x.fldProjectID = a.ID
                            If CRs.Count > 0 Then
                                Dim p As New Project(CRs.First)
                                Utility.UncompleteActivityListRelatedEvent(p)
                            End If
                            Utility.SubmitChanges(dc)

                        ' Assignment activities point at a row in tblProjectStatus keyed by
                        ' fldStatusID.
                        Case Activity.EventTypes.ActivityAssignmentEdited, Activity.EventTypes.ActivityAssignmentProof

                            Dim CRs = From x In dc.tblProjectStatus Where x.fldStatusID = a.ID
                            If CRs.Count > 0 Then
                                Dim pa As New ProjectAssignment(CRs.First)
                                Utility.UncompleteActivityListRelatedEvent(pa)
                            End If
                            Utility.SubmitChanges(dc)

                        Case Activity.EventTypes.ActivityProjectNote

                            Dim CRs = From x In dc.tblProjectNotes Where x.fldProjectNoteID = a.ID
                            If CRs.Count > 0 Then
                                Dim n As New ProjectNotes(CRs.First)
                                Utility.UncompleteActivityListRelatedEvent(n)
                            End If
                            Utility.SubmitChanges(dc)

                        Case Activity.EventTypes.RunningNote

                            Dim CRs = From x In dc.tblNotes Where x.fldNoteID = a.ID
                            If CRs.Count > 0 Then
                                Dim n As New Note(CRs.First)
                                Utility.UncompleteActivityListRelatedEvent(n)
                            End If
                            Utility.SubmitChanges(dc)
                    End Select
                End With
            End Using
        End Using


        ' Runs after both Using blocks have closed, so the reload sees the submitted data. It is
        ' skipped when the activity was not found.
        RefreshActivityList()
    End Sub

    Public Shared Sub RefreshActivityList()
        Utility.RefreshActivityList()
    End Sub

    ''' <summary>
    ''' Forwards to Utility.CreateActivityListEvent, which does the work of creating the event for
    ''' the call.
    ''' </summary>
    Public Shared Sub CreateCallActivityListEvent(c As Calls)
        Utility.CreateActivityListEvent(c, True, Nothing)
    End Sub


    ''' <summary>
    ''' Inserts one new unread, not-done email activity, dated today, for the current employee.
    ''' Callers adding many emails can pass PostponeRefresh and refresh once at the end.
    ''' </summary>
    Public Shared Sub CreateEmailActivityListEvent(entryID As String, subject As String, contactID As Integer, Optional PostponeRefresh As Boolean = False)
        Using dc As New PelriNorDataContext(Utility.GetSQLConnectionString(120))
            Dim a As New Activity(New tblCurrentEvent)
            a.EventTypeID = Activity.EventTypes.Email
            a.EventDate = Date.Now.Date
            a.EventTime = Date.Now
            a.CompanyName = Utility.GetCompanyName(contactID)
            a.ContactID = contactID
            a.CompletedFromActivityList = False
            a.Deleted = False
            ' EventFrom stores the contact ID as text, not a name.
            a.EventFrom = CStr(contactID)
            ' Zero here means the activity is not linked to any source record.
            a.ID = 0
            a.Notes = subject
            a.Priority = 3
            a.BudgetHours = 0
            a.Unread = True
            a.Dismissed = False
            a.Done = False
            ' The owner is always the current employee from OTMy.MyNamespace, whatever contact the
            ' email is for.
            a.EmployeeID = OTMy.MyNamespace.EmployeeID
            a.ActivityListOn = -1
            a.ActivityListUnit = 1
            a.ActivityListValue = 0
            a.ActivityListDate = Date.Now
            a.PopupOn = False
            a.ReminderDate = Utility.NullDate
            ' Only the wrapped tblCurrentEvent row is inserted. The Activity object is disposed
            ' once the submit has run.
            dc.tblCurrentEvents.InsertOnSubmit(a.ActivityTable)
            Utility.SubmitChanges(dc)
            a.Dispose()
            ' The refresh runs after the submit and inside the Using block.
            If Not PostponeRefresh Then RefreshActivityList()
        End Using
    End Sub



    Public Sub Dispose() Implements IDisposable.Dispose

        ' Blocks on resetWh before touching the items, so disposal waits for that handle to be
        ' signalled.
        resetWh.WaitOne()
        ' The flag makes a second Dispose call skip disposing the items again, though
        ' MyBase.Dispose still runs each time.
        If Not _IsDisposed Then
            _IsDisposed = True
            ' ToList iterates over a copied list, so the loop does not walk the live collection
            ' while each item is disposed.
            For Each a In Me.ToList()
                a.Dispose()
            Next
        End If
        MyBase.Dispose()
    End Sub

End Class
