' Builds the activity list from the current-events table, filtered by whether done rows are
' included and sorted by a chosen field. List refreshes the shared data context on its first call
' only, then picks one of many near-identical LINQ queries from the sort field, the direction flag
' and the done flag. It runs that query and wraps every row in an Activity. For date and time
' sorts it then re-sorts those objects in memory by a view-dependent key, so the final order there
' comes from Activity rather than from the database.
Partial Public Class ActivityManager
    Inherits IRefreshableList(Of Activity)
    Implements IDisposable

#Region " Public Members "

    ''' <summary>
    ''' showDone decides whether finished rows are filtered out, orderByField and ascending choose
    ''' the database sort, and upToDate is only used in the second, in-memory pass for the EventDate
    ''' and EventTime sorts. The result is a new list each call.
    ''' </summary>
    Public Function List(showDone As Boolean, orderByField As OrderBy, ascending As Boolean, upToDate As WPFActivityList.Views) As List(Of Activity)
        ' Only the first call refreshes db, so later calls query through the same data context.
        ' InitialLoad is cleared afterwards whether or not the refresh ran.
        If InitialLoad Then
            RefreshDataContext()
        End If
        InitialLoad = False

        ' The query is only composed in the branches below; nothing reaches the database until it
        ' is enumerated in the For Each further down.
        Dim query As IQueryable(Of tblCurrentEvent)
        ' When ascending is True, every query in this branch orders descending. The Else branch
        ' holds the matching ascending queries, so the flag and the resulting database order run
        ' opposite ways.
        If ascending Then
            Select Case orderByField
                Case OrderBy.Company
                    If showDone Then
                        ' With showDone True no Where clause is applied, so done rows, not-done
                        ' rows and rows with a null fldDone all appear.
                        query = From a In db.tblCurrentEvents Order By a.fldCompanyName Descending
                    Else
                        ' fldDone = False gives a nullable result, and If(..., True) turns
                        ' Nothing into True. So rows with a null fldDone are kept along with
                        ' rows explicitly marked not done.
                        query = (From a In db.tblCurrentEvents Where (If(a.fldDone = False, True))).OrderByDescending(Function(a) a.fldCompanyName)
                    End If
                Case OrderBy.Contact
                    If showDone Then
                        query = From a In db.tblCurrentEvents Order By a.fldEventFrom Descending
                    Else
                        query = (From a In db.tblCurrentEvents Where (If(a.fldDone = False, True))).OrderByDescending(Function(a) a.fldEventFrom)
                    End If
                Case OrderBy.Description
                    If showDone Then
                        query = From a In db.tblCurrentEvents Order By a.fldDesc Descending
                    Else
                        query = (From a In db.tblCurrentEvents Where (If(a.fldDone = False, True))).OrderByDescending(Function(a) a.fldDesc)
                    End If
                Case OrderBy.EventDate
                    If showDone Then
                        ' Dates descend but times within one date ascend here, whereas EventTime
                        ' below descends on both keys. For example, two events on the same day at
                        ' 09:00 and 14:00 come out 09:00 first under EventDate and 14:00 first
                        ' under EventTime.
                        query = (From a In db.tblCurrentEvents Order By a.fldDate Descending, a.fldTime)
                    Else
                        query = (From a In db.tblCurrentEvents Where (If(a.fldDone = False, True))).OrderByDescending(Function(a) a.fldDate).ThenBy(Function(a) a.fldTime)
                    End If
                Case OrderBy.EventTime
                    If showDone Then
                        query = (From a In db.tblCurrentEvents Order By a.fldDate Descending, a.fldTime Descending)
                    Else
                        query = (From a In db.tblCurrentEvents Where (If(a.fldDone = False, True))).OrderByDescending(Function(a) a.fldDate).ThenByDescending(Function(a) a.fldTime)
                    End If
                Case OrderBy.EventType
                    If showDone Then
                        query = From a In db.tblCurrentEvents Order By a.fldEventTypeID Descending
                    Else
                        query = (From a In db.tblCurrentEvents Where (If(a.fldDone = False, True))).OrderByDescending(Function(a) a.fldEventTypeID)
                    End If
                Case OrderBy.Hours
                    If showDone Then
                        query = From a In db.tblCurrentEvents Order By a.fldBudgetHours Descending
                    Else
                        query = (From a In db.tblCurrentEvents Where (If(a.fldDone = False, True))).OrderByDescending(Function(a) a.fldBudgetHours)
                    End If
                Case OrderBy.Priority
                    If showDone Then
                        query = From a In db.tblCurrentEvents Order By a.fldPriority Descending
                    Else
                        query = (From a In db.tblCurrentEvents Where (If(a.fldDone = False, True))).OrderByDescending(Function(a) a.fldPriority)
                    End If
                Case OrderBy.Unread
                    If showDone Then
                        query = From a In db.tblCurrentEvents Order By a.fldUnread Descending
                    Else
                        query = (From a In db.tblCurrentEvents Where (If(a.fldDone = False, True))).OrderByDescending(Function(a) a.fldUnread)
                    End If
                Case OrderBy.Staff
                    If showDone Then
                        ' Staff sorts through the related employee record's initials rather than a
                        ' column on tblCurrentEvents itself.
                        query = (From a In db.tblCurrentEvents Order By a.tblEmployee.fldInitials Descending)
                    Else
                        query = (From a In db.tblCurrentEvents Where (If(a.fldDone = False, True))).OrderByDescending(Function(a) a.tblEmployee.fldInitials)
                    End If
            End Select
        Else
            Select Case orderByField
                Case OrderBy.Company
                    If showDone Then
                        query = From a In db.tblCurrentEvents Order By a.fldCompanyName
                    Else
                        query = (From a In db.tblCurrentEvents Where (If(a.fldDone = False, True))).OrderBy(Function(a) a.fldCompanyName)
                    End If
                Case OrderBy.Contact
                    If showDone Then
                        query = From a In db.tblCurrentEvents Order By a.fldEventFrom
                    Else
                        query = (From a In db.tblCurrentEvents Where (If(a.fldDone = False, True))).OrderBy(Function(a) a.fldEventFrom)
                    End If
                Case OrderBy.Description
                    If showDone Then
                        query = From a In db.tblCurrentEvents Order By a.fldDesc
                    Else
                        query = (From a In db.tblCurrentEvents Where (If(a.fldDone = False, True))).OrderBy(Function(a) a.fldDesc)
                    End If
                Case OrderBy.EventDate
                    If showDone Then
                        query = (From a In db.tblCurrentEvents Order By a.fldDate, a.fldTime)
                    Else
                        query = (From a In db.tblCurrentEvents Where (If(a.fldDone = False, True))).OrderBy(Function(a) a.fldDate).ThenBy(Function(a) a.fldTime)
                    End If
                ' In this direction EventTime builds exactly the same query as EventDate, date
                ' ascending then time ascending.
                Case OrderBy.EventTime
                    If showDone Then
                        query = (From a In db.tblCurrentEvents Order By a.fldDate, a.fldTime)
                    Else
                        query = (From a In db.tblCurrentEvents Where (If(a.fldDone = False, True))).OrderBy(Function(a) a.fldDate).ThenBy(Function(a) a.fldTime)
                    End If
                Case OrderBy.EventType
                    If showDone Then
                        query = From a In db.tblCurrentEvents Order By a.fldEventTypeID
                    Else
                        query = (From a In db.tblCurrentEvents Where (If(a.fldDone = False, True))).OrderBy(Function(a) a.fldEventTypeID)
                    End If
                Case OrderBy.Hours
                    If showDone Then
                        query = From a In db.tblCurrentEvents Order By a.fldBudgetHours
                    Else
                        query = (From a In db.tblCurrentEvents Where (If(a.fldDone = False, True))).OrderBy(Function(a) a.fldBudgetHours)
                    End If
                Case OrderBy.Priority
                    If showDone Then
                        query = From a In db.tblCurrentEvents Order By a.fldPriority
                    Else
                        query = (From a In db.tblCurrentEvents Where (If(a.fldDone = False, True))).OrderBy(Function(a) a.fldPriority)
                    End If
                Case OrderBy.Unread
                    If showDone Then
                        query = From a In db.tblCurrentEvents Order By a.fldUnread
                    Else
                        query = (From a In db.tblCurrentEvents Where (If(a.fldDone = False, True))).OrderBy(Function(a) a.fldUnread)
                    End If
                Case OrderBy.Staff
                    If showDone Then
                        query = (From a In db.tblCurrentEvents Order By a.tblEmployee.fldInitials)
                    Else
                        query = (From a In db.tblCurrentEvents Where (If(a.fldDone = False, True))).OrderBy(Function(a) a.tblEmployee.fldInitials)
                    End If
            End Select
        End If
        Dim result As New List(Of Activity)
        ' Enumerating runs the query. Each row becomes one Activity in the same position, so
        ' result keeps the database order until the re-sort below.
        For Each tbl In query
            Dim item As New Activity(tbl)
            result.Add(item)
        Next

        ' Only the date and time sorts get this second pass; every other field returns in database
        ' order unchanged.
        If orderByField = OrderBy.EventDate Or orderByField = OrderBy.EventTime Then
            If ascending Then
                ' The list is re-sorted by the key GetOrderByForView gives for the chosen view.
                ' Enumerable.OrderBy is stable, so activities with equal keys keep the date and
                ' time order from the database. As in the queries above, ascending True gives a
                ' descending order here.
                result = result.OrderByDescending(Function(x) x.GetOrderByForView(upToDate)).ToList
            Else
                result = result.OrderBy(Function(x) x.GetOrderByForView(upToDate)).ToList
            End If
        End If

        ' An empty list is returned when no row matches; it is never Nothing on this path.
        Return result

    End Function

#End Region

End Class
