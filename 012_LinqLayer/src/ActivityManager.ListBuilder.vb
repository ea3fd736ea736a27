' Builds the activity list for one employee from the tblCurrentEvents table, picking one LINQ
' query by sort column, sort direction and whether completed rows are included. The nested
' builder's fields must be set before BuildList runs. BuildList refreshes the manager's data
' context on the first load and runs the chosen query. It wraps each row in an Activity and, for
' date or time sorts, re-sorts the list in memory by a per-view key. The manager's InitialLoad
' flag is shared state: BuildList clears it, so later builds reuse the existing context.
Imports System.Data.Linq.SqlClient
Imports System.Data.SqlClient
Imports OTAudit

Partial Public Class ActivityManager
    Inherits IRefreshableList(Of Activity)
    Implements IDisposable

    Partial Friend NotInheritable Class ActivityListBuilder
        ''' <summary>
        ''' Supplies the data context (db), the InitialLoad flag and RefreshDataContext, so it must
        ''' be assigned before BuildList is called.
        ''' </summary>
        Friend manager As ActivityManager
        ''' <summary>
        ''' Every query keeps only rows whose fldEmployeeID equals this value, so a value matching
        ''' no row gives an empty list.
        ''' </summary>
        Friend employeeID As Integer
        ''' <summary>
        ''' Picks the primary sort column; only the OrderBy values named in the Select Case branches
        ''' below produce a query.
        ''' </summary>
        Friend sortOrder As OrderBy
        ''' <summary>
        ''' Sets the direction both for the SQL ORDER BY and for the in-memory re-sort used by date
        ''' and time ordering.
        ''' </summary>
        Friend orderDescending As Boolean
        ''' <summary>
        ''' True keeps rows already marked done; False adds the fldDone filter to the query.
        ''' </summary>
        Friend internalOrder As Boolean
        ''' <summary>
        ''' Passed to Activity.GetOrderByForView as the key selector input, and only read when
        ''' sorting by EventDate or EventTime.
        ''' </summary>
        Friend viewOrderBy As WPFActivityList.Views

        ''' <summary>
        ''' Returns a new list on every call, built in three steps: choose a deferred query, run it
        ''' into Activity objects, then optionally re-sort in memory.
        ''' </summary>
        Friend Function BuildList() As System.Collections.Generic.List(Of Activity)

            ' RefreshDataContext runs only while InitialLoad is set, that is, once before the
            ' first query.
            If manager.InitialLoad Then
                manager.RefreshDataContext()
            End If

            ' Cleared whether or not a refresh just happened, so every later call queries through
            ' the existing context without refreshing.
            manager.InitialLoad = False

            ' The query stays deferred: no SQL runs until the For Each below enumerates it.
            Dim query As System.Linq.IQueryable(Of tblCurrentEvent)
            If orderDescending = True Then
                Select Case sortOrder
                    Case OrderBy.Company
                        ' When internalOrder is True, completed activities are included. When it
                        ' is False, only rows not marked done (fldDone False or null) are returned.
                        ' Every case below repeats this same pair of queries.
                        If internalOrder Then
                            query = (From a In manager.db.tblCurrentEvents Where a.fldEmployeeID = employeeID Order By a.fldCompanyName Descending)
                        Else
                            ' With a nullable fldDone, "fldDone = False" yields Nothing for a null
                            ' value, and If(..., True) turns that Nothing into True. For example,
                            ' True gives False and the row is dropped, while null gives Nothing,
                            ' then True, and the row is kept.
                            query = (From a In manager.db.tblCurrentEvents Where a.fldEmployeeID = employeeID And If(a.fldDone = False, True) Order By a.fldCompanyName Descending)
                        End If
                    Case OrderBy.Contact
                        If internalOrder Then
                            ' In every case except Company, fldCompanyName is the last sort key,
                            ' so rows that tie on the chosen column come out in company order.
                            query = (From a In manager.db.tblCurrentEvents Where a.fldEmployeeID = employeeID Order By a.fldEventFrom Descending, a.fldCompanyName Descending)
                        Else
                            query = (From a In manager.db.tblCurrentEvents Where a.fldEmployeeID = employeeID And If(a.fldDone = False, True) Order By a.fldEventFrom Descending, a.fldCompanyName Descending)
                        End If
                    Case OrderBy.Description
                        If internalOrder Then
                            query = (From a In manager.db.tblCurrentEvents Where a.fldEmployeeID = employeeID Order By a.fldDesc Descending, a.fldCompanyName Descending)
                        Else
                            query = (From a In manager.db.tblCurrentEvents Where a.fldEmployeeID = employeeID And If(a.fldDone = False, True) Order By a.fldDesc Descending, a.fldCompanyName Descending)
                        End If
                    ' EventDate and EventTime share one query (date, then time, then company),
                    ' which gives the starting order that the in-memory re-sort further down
                    ' refines.
                    Case OrderBy.EventDate, OrderBy.EventTime
                        If internalOrder Then
                            query = (From a In manager.db.tblCurrentEvents Where a.fldEmployeeID = employeeID Order By a.fldDate Descending, a.fldTime Descending, a.fldCompanyName Descending)
                        Else
                            query = (From a In manager.db.tblCurrentEvents Where a.fldEmployeeID = employeeID And If(a.fldDone = False, True) Order By a.fldDate Descending, a.fldTime Descending, a.fldCompanyName Descending)
                        End If
                    Case OrderBy.EventType
                        If internalOrder Then
                            query = (From a In manager.db.tblCurrentEvents Where a.fldEmployeeID = employeeID Order By a.fldEventTypeID Descending, a.fldCompanyName Descending)
                        Else
                            query = (From a In manager.db.tblCurrentEvents Where a.fldEmployeeID = employeeID And If(a.fldDone = False, True) Order By a.fldEventTypeID Descending, a.fldCompanyName Descending)
                        End If
                    Case OrderBy.Hours
                        If internalOrder Then
                            query = (From a In manager.db.tblCurrentEvents Where a.fldEmployeeID = employeeID Order By a.fldBudgetHours Descending, a.fldCompanyName Descending)
                        Else
                            query = (From a In manager.db.tblCurrentEvents Where a.fldEmployeeID = employeeID And If(a.fldDone = False, True) Order By a.fldBudgetHours Descending, a.fldCompanyName Descending)
                        End If
                    Case OrderBy.Priority
                        If internalOrder Then
                            query = (From a In manager.db.tblCurrentEvents Where a.fldEmployeeID = employeeID Order By a.fldPriority Descending, a.fldCompanyName Descending)
                        Else
                            query = (From a In manager.db.tblCurrentEvents Where a.fldEmployeeID = employeeID And If(a.fldDone = False, True) Order By a.fldPriority Descending, a.fldCompanyName Descending)
                        End If
                    Case OrderBy.Unread
                        If internalOrder Then
                            query = (From a In manager.db.tblCurrentEvents Where a.fldEmployeeID = employeeID Order By a.fldUnread Descending, a.fldCompanyName Descending)
                        Else
                            query = (From a In manager.db.tblCurrentEvents Where a.fldEmployeeID = employeeID And If(a.fldDone = False, True) Order By a.fldUnread Descending, a.fldCompanyName Descending)
                        End If
                    Case OrderBy.Staff
                        If internalOrder Then
                            ' Sorting by staff goes through the tblEmployee association, so the
                            ' ordering uses the related employee's initials rather than a column
                            ' of the event row.
                            query = (From a In manager.db.tblCurrentEvents Where a.fldEmployeeID = employeeID Order By a.tblEmployee.fldInitials Descending, a.fldCompanyName Descending)
                        Else
                            query = (From a In manager.db.tblCurrentEvents Where a.fldEmployeeID = employeeID And If(a.fldDone = False, True) Order By a.tblEmployee.fldInitials Descending, a.fldCompanyName Descending)
                        End If
                End Select
            Else
                ' The ascending branch mirrors the descending one case for case, with only the
                ' Descending keywords removed; a change to one branch's filter or keys needs the
                ' same change in the other.
                Select Case sortOrder
                    Case OrderBy.Company
                        If internalOrder Then
                            query = (From a In manager.db.tblCurrentEvents Where a.fldEmployeeID = employeeID Order By a.fldCompanyName)
                        Else
                            query = (From a In manager.db.tblCurrentEvents Where a.fldEmployeeID = employeeID And If(a.fldDone = False, True) Order By a.fldCompanyName)
                        End If
                    Case OrderBy.Contact
                        If internalOrder Then
                            query = (From a In manager.db.tblCurrentEvents Where a.fldEmployeeID = employeeID Order By a.fldEventFrom, a.fldCompanyName)
                        Else
                            query = (From a In manager.db.tblCurrentEvents Where a.fldEmployeeID = employeeID And If(a.fldDone = False, True) Order By a.fldEventFrom, a.fldCompanyName)
                        End If
                    Case OrderBy.Description
                        If internalOrder Then
                            query = (From a In manager.db.tblCurrentEvents Where a.fldEmployeeID = employeeID Order By a.fldDesc, a.fldCompanyName)
                        Else
                            query = (From a In manager.db.tblCurrentEvents Where a.fldEmployeeID = employeeID And If(a.fldDone = False, True) Order By a.fldDesc, a.fldCompanyName)
                        End If
                    Case OrderBy.EventDate, OrderBy.EventTime
                        If internalOrder Then
                            query = (From a In manager.db.tblCurrentEvents Where a.fldEmployeeID = employeeID Order By a.fldDate, a.fldTime, a.fldCompanyName)
                        Else
                            query = (From a In manager.db.tblCurrentEvents Where a.fldEmployeeID = employeeID And If(a.fldDone = False, True) Order By a.fldDate, a.fldTime, a.fldCompanyName)
                        End If
                    Case OrderBy.EventType
                        If internalOrder Then
                            query = (From a In manager.db.tblCurrentEvents Where a.fldEmployeeID = employeeID Order By a.fldEventTypeID, a.fldCompanyName)
                        Else
                            query = (From a In manager.db.tblCurrentEvents Where a.fldEmployeeID = employeeID And If(a.fldDone = False, True) Order By a.fldEventTypeID, a.fldCompanyName)
                        End If
                    Case OrderBy.Hours
                        If internalOrder Then
                            query = (From a In manager.db.tblCurrentEvents Where a.fldEmployeeID = employeeID Order By a.fldBudgetHours, a.fldCompanyName)
                        Else
                            query = (From a In manager.db.tblCurrentEvents Where a.fldEmployeeID = employeeID And If(a.fldDone = False, True) Order By a.fldBudgetHours, a.fldCompanyName)
                        End If
                    Case OrderBy.Priority
                        If internalOrder Then
                            query = (From a In manager.db.tblCurrentEvents Where a.fldEmployeeID = employeeID Order By a.fldPriority, a.fldCompanyName)
                        Else
                            query = (From a In manager.db.tblCurrentEvents Where a.fldEmployeeID = employeeID And If(a.fldDone = False, True) Order By a.fldPriority, a.fldCompanyName)
                        End If
                    Case OrderBy.Unread
                        If internalOrder Then
                            query = (From a In manager.db.tblCurrentEvents Where a.fldEmployeeID = employeeID Order By a.fldUnread, a.fldCompanyName)
                        Else
                            query = (From a In manager.db.tblCurrentEvents Where a.fldEmployeeID = employeeID And If(a.fldDone = False, True) Order By a.fldUnread, a.fldCompanyName)
                        End If
                    Case OrderBy.Staff
                        If internalOrder Then
                            query = (From a In manager.db.tblCurrentEvents Where a.fldEmployeeID = employeeID Order By a.tblEmployee.fldInitials, a.fldCompanyName)
                        Else
                            query = (From a In manager.db.tblCurrentEvents Where a.fldEmployeeID = employeeID And If(a.fldDone = False, True) Order By a.tblEmployee.fldInitials, a.fldCompanyName)
                        End If
                End Select
            End If

            Dim eventList As New List(Of Activity)

            ' Enumerating the query sends the SQL to the database here; each returned row is
            ' wrapped in its own Activity in the database's order.
            For Each currentEvent In query
                Dim activityObject As New Activity(currentEvent)
                eventList.Add(activityObject)
            Next

            ' Only date and time sorts are re-ordered. LINQ's OrderBy is stable, so activities
            ' with equal view keys keep the order the SQL query gave them.
            Try
                If sortOrder = OrderBy.EventDate Or sortOrder = OrderBy.EventTime Then
                    If orderDescending Then
                        ' eventList is replaced only after ToList finishes. If GetOrderByForView
                        ' throws, the Catch leaves eventList in its SQL order instead of
                        ' half-sorted.
                        eventList = eventList.OrderByDescending(Function(x) x.GetOrderByForView(viewOrderBy)).ToList
                    Else
                        eventList = eventList.OrderBy(Function(x) x.GetOrderByForView(viewOrderBy)).ToList
                    End If
                End If
            Catch ex As Exception
                ' An exception in the re-sort is printed and swallowed, so the caller still
                ' receives the list in its database order.
                Utility.DebugPrint(ex.Message)
            End Try

            ' Holds every matching row, or is empty when none match.
            Return eventList

        End Function

    End Class

End Class
