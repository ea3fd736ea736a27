' Builds activity entries for one employee from incomplete projects in tblProjects, in three
' passes, each gated by a flag on RebuildEventArgs. Deadlines and unprocessed projects need the
' Projects flag, while alerts need the Alerts flag. Each pass reports progress per row, wraps the
' row in a Project, hands it with this manager to a helper, then disposes it.
Imports LinqLayer.CollapseHelper
Imports System.Data.Linq

Partial Public Class ActivityManager
    Inherits IRefreshableList(Of Activity)
    Implements IDisposable

    Friend Sub FillDeadlines(args As RebuildEventArgs)
        If args.Projects Then
            ' A null fldProjectCompleted counts as not completed, so only projects explicitly
            ' marked complete are left out.
            Dim results = (From x In LinqLayer.db.tblProjects Where (If(x.fldProjectCompleted, False) = False And x.fldProjectEmployeeID = args.EmployeeID))
            ' Count runs as its own query, separate from the rows read by the loop.
            Dim p_count As Double = results.Count
            Dim x_count As Double = 0

            For Each d In results
                x_count += 1
                DatabaseUpdate.ReportProgress("Processing Current Events : Deadlines", CInt(p_count), CInt(x_count))
                Dim p As New Project(d)
                Call Utility.CreateActivityListEvent(p, True, Me)

                ' Each Project is disposed right after use unless it is already disposed.
                If p.IsDisposed = False Then p.Dispose()
            Next
            results = Nothing
        End If
    End Sub

    Friend Sub FillAlerts(args As RebuildEventArgs)
        If args.Alerts Then
            ' A project matches if the employee is in any of the four yellow or red cost or price
            ' staff fields.
            Dim results = (From x In LinqLayer.db.tblProjects Where (If(x.fldProjectCompleted, False) = False And (x.fldProjectActivityListYellowCostStaff = args.EmployeeID OrElse x.fldProjectActivityListYellowPriceStaff = args.EmployeeID OrElse x.fldProjectActivityListRedPriceStaff = args.EmployeeID OrElse x.fldProjectActivityListRedCostStaff = args.EmployeeID)))
            Dim p_count As Double = results.Count
            Dim x_count As Double = 0

            For Each x In results
                x_count += 1
                DatabaseUpdate.ReportProgress("Processing Current Events : Budget Alerts", CInt(p_count), CInt(x_count))
                Dim p As New Project(x)
                Call Project.EvaluateAlerts(p, Me)
                If p.IsDisposed = False Then p.Dispose()
            Next
        End If
    End Sub

    Friend Sub FillNoStatus(args As RebuildEventArgs)
        If args.Projects Then
            ' Applies the same incomplete test as FillDeadlines, written as False or no value.
            Dim results = (From x In LinqLayer.db.tblProjects Where (x.fldProjectCompleted = False Or x.fldProjectCompleted.HasValue = False) And x.fldProjectEmployeeID = args.EmployeeID)
            Dim p_count As Double = results.Count
            Dim x_count As Double = 0

            ' ToList reads every row into memory before the loop starts.
            For Each d In results.ToList
                x_count += 1
                DatabaseUpdate.ReportProgress("Processing Current Events : Unprocessed Projects", CInt(p_count), CInt(x_count))
                Dim p As New Project(d)
                Call Utility.CreateActivityListEvent(p, 15, True, Me)
                If p.IsDisposed = False Then p.Dispose()
            Next
            results = Nothing
        End If
    End Sub
End Class
