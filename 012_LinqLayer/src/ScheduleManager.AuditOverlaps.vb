' Gathers a user's schedules dated within an inclusive range, both those assigned to the employee
' directly and those reached through multiple-staff groups, flags each against the user's
' exclusions and returns them without repeated schedule IDs.
Imports System.Data.Linq, System.Data.Linq.SqlClient

Partial Public Class ScheduleManager
	Implements IAuditManager(Of Schedule), IDisposable

	Private Function UserSchedulesToOverlapBetween(_UserID As Integer, _FromDate As Date, _ToDate As Date) As List(Of Schedule)
		' Refreshes the data context on every call except one made while InitialLoad is set.
		If Not Me.InitialLoad Then
			Me.RefreshDataContext()
		End If
		Me.InitialLoad = False

		Dim retList As New List(Of Schedule)

		Dim schedQuery = From x In db.tblSchedules
						 Where x.fldScheduleEmployeeID = _UserID _
						 And x.fldScheduleDate >= _FromDate And x.fldScheduleDate <= _ToDate
						 Order By x.fldScheduleBegin Descending
						 Select New Schedule(x)
		' Matches schedules whose multiple group lists the user as staff.
		Dim schedMultQuery = From schd In db.tblSchedules
							 Join mult In db.tblScheduleMultiples.DefaultIfEmpty
							 On schd.fldScheduleMultipleID Equals mult.fldScheduleMultipleID
							 Join memp In db.tblScheduleMultipleStaffs.DefaultIfEmpty
							 On mult.fldScheduleMultipleID Equals memp.fldScheduleMultipleID
							 Where memp.fldStaffID = _UserID _
							 And schd.fldScheduleDate >= _FromDate And schd.fldScheduleDate <= _ToDate
							 Order By schd.fldScheduleBegin Descending
							 Select New Schedule(schd)


		For Each i As Schedule In schedQuery.AsParallel
			i.IsInExcludedList = Me.userExclusions.Contains(i.ContactID)
			retList.Add(i)
		Next

		For Each i As Schedule In schedMultQuery.AsParallel
			i.IsInExcludedList = Me.userExclusions.Contains(i.ContactID)
			' Direct schedules are added first, so a group schedule with the same ID is skipped.
			If retList.LongCount(Function(c) c.ScheduleID = i.ScheduleID) = 0 Then retList.Add(i)
		Next

		Return retList
	End Function

End Class
