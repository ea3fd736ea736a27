' Loads one employee's open schedule entries and open project assignments into this activity list,
' each step running only when its flag in the RebuildEventArgs is set. Both methods count their
' query results, walk them while reporting progress, wrap each row in a Schedule or
' ProjectAssignment, and pass it with this manager to Utility.CreateActivityListEvent. Each
' wrapper is then disposed unless it is already disposed.
Imports LinqLayer.DatabaseUpdate

Partial Public Class ActivityManager
    Inherits IRefreshableList(Of Activity)
    Implements IDisposable

#Region "thread functions"
#Region "load initialization methods"

    Friend Sub FillSchedule(ByVal args As RebuildEventArgs)
        If args.Schedule Then ' load only if set in args
            Dim SubList As List(Of Integer)
            SubList = Utility.GetPrivateEventTypeList()
            ' A null completed or cancelled flag counts as open. The join only returns schedules
            ' that have a multiple-staff row, so it matches the employee as owner or as extra
            ' staff.
            Dim qryResults = From x In db.tblSchedules Join y In db.tblScheduleMultipleStaffs On x.fldScheduleMultipleID Equals y.fldScheduleMultipleID Where ((x.fldScheduleCompleted.HasValue = False OrElse x.fldScheduleCompleted = False) AndAlso (x.fldScheduleCancelled.HasValue = False OrElse x.fldScheduleCancelled = False)) AndAlso (x.fldScheduleEmployeeID = args.EmployeeID Or (y.fldStaffID.HasValue AndAlso y.fldStaffID = args.EmployeeID)) Select x
            ' Adds owned schedules that have no multiple-staff row; Union drops schedules that
            ' both queries return.
            Dim qryFinal = qryResults.Union(
                    (From x In db.tblSchedules Where ((x.fldScheduleCompleted.HasValue = False OrElse x.fldScheduleCompleted = False) AndAlso (x.fldScheduleCancelled.HasValue = False OrElse x.fldScheduleCancelled = False)) AndAlso x.fldScheduleEmployeeID = args.EmployeeID Select x))
            Dim RecordCount As Double = qryFinal.Count
            Dim icnt As Double = 0
            For Each ts In qryFinal
                icnt += 1
                ReportProgress("Processing Current Events : Schedule", RecordCount, icnt)
                Dim temp As Schedule = New Schedule(ts)
                If temp.Popup Then
                    ' Joins the date part of ScheduleDate with the time part of ScheduleTime by
                    ' formatting and parsing text, so both steps use the current culture.
                    Dim ScheduleDateTime As DateTime = Convert.ToDateTime(temp.ScheduleDate.ToShortDateString + " " + temp.ScheduleTime.ToLongTimeString)
                    temp.ReminderTime = Utility.GetReminderDate(ScheduleDateTime, temp.PopupUnit, temp.PopupValue)
                End If
                Utility.CreateActivityListEvent(temp, True, Me)
                If temp.IsDisposed = False Then temp.Dispose()
            Next
            qryFinal = Nothing
        End If
    End Sub

    Friend Sub FillAssignments(ByVal args As RebuildEventArgs)
        If args.Assignments Then
            ' A status linked to several open projects yields one row per project, and each row
            ' becomes its own assignment with that project's ID.
            Dim qryResults = From x In db.tblProjectStatus Join y In db.tblProjectStatusRelations On x.fldStatusID Equals y.fldProjectStatusID Join z In db.tblProjects On y.fldProjectID Equals z.fldProjectID Where x.fldStatusEmployeeID = args.EmployeeID And (z.fldProjectCompleted = False Or z.fldProjectCompleted.HasValue = False) And (x.fldStatusCompleted = False Or x.fldStatusCompleted.HasValue = False) And x.CanAssign
            Dim RecordCount As Double = qryResults.Count
            Dim icnt As Double = 0
            For Each tsp In qryResults
                icnt += 1
                ReportProgress("Processing Current Events : Assignments", RecordCount, icnt)
                Dim temp As New ProjectAssignment(tsp.x, tsp.z.fldProjectID)
                Utility.CreateActivityListEvent(temp, True, Me, False)
                If temp.IsDisposed = False Then temp.Dispose()
            Next
            qryResults = Nothing
        End If
    End Sub
#End Region
#End Region
End Class
