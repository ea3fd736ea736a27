' Builds the audit list of schedules dated within the signed-in user's optional date bounds,
' flagging those whose contact is an excluded customer. Schedules found by date alone are added
' first. Schedules joined to multiple and staff rows are then added only when their ScheduleID is
' not yet listed. Every call after the first refreshes the data context.
Partial Public Class ScheduleManager
    Implements System.IDisposable
    Implements IAuditManager(Of Schedule)

#Region "Class Control Region"

    Public Function GetAudits() As List(Of Schedule)
        ' A missing bound becomes Date.MinValue or Date.MaxValue, so an unset limit leaves that
        ' side of the range open.
        Dim dteMin As Date = If(Me.SignIn.dteMin, Date.MinValue)
        Dim dteMax As Date = If(Me.SignIn.dteMax, Date.MaxValue)
        Dim excludedIDs = ScheduleManager.ExcludedCustomerIDs

        Dim loadAudits As Func(Of List(Of Schedule)) =
            Function()
                ' InitialLoad is true only before the first load, so the first call skips the
                ' refresh.
                If Not Me.InitialLoad Then
                    Me.RefreshDataContext()
                End If
                Me.InitialLoad = False

                Dim tmpSchedules As New List(Of Schedule)

                Dim dateSchedules = From x In Me.db.tblSchedules
                                    Where x.fldScheduleDate >= dteMin And x.fldScheduleDate <= dteMax
                                    Order By x.fldScheduleBegin Descending
                                    Select New Schedule(x)

                Dim mySchedules = From schd In Me.db.tblSchedules
                                  Join mult In Me.db.tblScheduleMultiples.DefaultIfEmpty
                                  On schd.fldScheduleMultipleID Equals CType(mult.fldScheduleMultipleID, Integer?)
                                  Join memp In Me.db.tblScheduleMultipleStaffs.DefaultIfEmpty
                                  On CType(mult.fldScheduleMultipleID, Integer?) Equals memp.fldScheduleMultipleID
                                  Where schd.fldScheduleDate >= dteMin And schd.fldScheduleDate <= dteMax
                                  Order By schd.fldScheduleBegin Descending
                                  Select New Schedule(schd)

                For Each sked As Schedule In dateSchedules.AsParallel
                    ' Each schedule's IsInExcludedList is set from ExcludedCustomerIDs, which is
                    ' read once before loading.
                    sked.IsInExcludedList = excludedIDs.Contains(sked.ContactID)
                    tmpSchedules.Add(sked)
                Next

                For Each multiSked As Schedule In mySchedules.AsParallel
                    multiSked.IsInExcludedList = excludedIDs.Contains(multiSked.ContactID)
                    ' Each staff row can yield the same schedule again, and the date query may
                    ' already hold it, so each ScheduleID is kept once.
                    If tmpSchedules.LongCount(Function(i) i.ScheduleID = multiSked.ScheduleID) = 0 Then
                        tmpSchedules.Add(multiSked)
                    End If
                Next

                Return tmpSchedules
            End Function

        Return loadAudits()
    End Function

#End Region

End Class
