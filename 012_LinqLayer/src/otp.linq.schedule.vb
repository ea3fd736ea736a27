Imports System.Data.SqlClient
Partial Public Class ScheduleManager
    Implements IAuditManager(Of Schedule), IDisposable

    ''' <summary>
    ''' Loads schedule entries for one ID of the kind given by ddf, flagging entries whose contact
    ''' is in ddd.
    ''' </summary>
    Friend Class aab
        Friend ddg As ScheduleManager
        Friend ddd As List(Of Integer)
        Friend ddf As ID_Type
        Friend dde As Integer

        ''' <summary>
        ''' ID is matched against the column chosen by Type; every branch calls ddd.Contains, so
        ''' ExcludeList must be passed.
        ''' </summary>
        Friend Sub New(ByVal Schedule As ScheduleManager, ByVal Type As ID_Type, ByVal ID As Integer, Optional ByVal ExcludeList As List(Of Integer) = Nothing)
            ddg = Schedule
            ddf = Type
            dde = ID
            ddd = ExcludeList
        End Sub

        Friend Function ddh() As List(Of Schedule)
            ' The first load uses the context as it is; every later call refreshes it first,
            ' because the flag is cleared below.
            If ddg.InitialLoad = False Then
                ddg.RefreshDataContext()
            End If
            ddg.InitialLoad = False
            Dim results As New List(Of Schedule)
            Select Case ddf
                Case ID_Type.ContactID
                    Dim query = From x In ddg.db.tblSchedules Where x.fldScheduleContactID = dde Order By x.fldScheduleBegin Descending Select New Schedule(x)
                    For Each itm In query.AsParallel
                        itm.IsInExcludedList = ddd.Contains(itm.ContactID)
                        results.Add(itm)
                    Next
                Case ID_Type.EmployeeID

                    Dim query2 = From x In ddg.db.tblSchedules Where x.fldScheduleEmployeeID = dde Order By x.fldScheduleBegin Descending Select New Schedule(x)
                    For Each itm In query2.AsParallel
                        itm.IsInExcludedList = ddd.Contains(itm.ContactID)
                        results.Add(itm)
                    Next

                    'Need to find all employees who are part of a multiple entry
                    Dim wmo = From schd In ddg.db.tblSchedules Join mult In ddg.db.tblScheduleMultiples.DefaultIfEmpty On schd.fldScheduleMultipleID Equals mult.fldScheduleMultipleID Join memp In ddg.db.tblScheduleMultipleStaffs.DefaultIfEmpty On mult.fldScheduleMultipleID Equals memp.fldScheduleMultipleID Where schd.fldScheduleEmployeeID = dde Or memp.fldStaffID = dde Order By schd.fldScheduleBegin Descending Select New Schedule(schd)
                    ' Entries from the first employee query match here again, and a group entry
                    ' yields one row per staff member, so the same ID can arrive several times;
                    ' only its first copy is kept.
                    For Each itm In wmo.AsParallel
                        itm.IsInExcludedList = ddd.Contains(itm.ContactID)
                        'make sure schedule ent is not already in the list
                        If results.LongCount(Function(x) x.ID = itm.ID) = 0 Then
                            results.Add(itm)
                        End If
                    Next
                Case ID_Type.ProjectID
                    Dim query = From x In ddg.db.tblSchedules Where x.fldScheduleProjectID = dde Order By x.fldScheduleBegin Descending Select New Schedule(x)
                    For Each itm In query.AsParallel
                        itm.IsInExcludedList = ddd.Contains(itm.ContactID)
                        results.Add(itm)
                    Next
                Case ID_Type.MultipleID
                    Dim query = From x In ddg.db.tblSchedules Where x.fldScheduleMultipleID = dde Order By x.fldScheduleBegin Descending Select New Schedule(x)
                    For Each itm In query.AsParallel
                        itm.IsInExcludedList = ddd.Contains(itm.ContactID)
                        results.Add(itm)
                    Next

                Case Else
                    ' Any other type is treated as a single schedule ID.
                    Dim query = From x In ddg.db.tblSchedules Where x.fldScheduleID = dde Order By x.fldScheduleBegin Descending Select New Schedule(x)
                    For Each itm In query.AsParallel
                        itm.IsInExcludedList = ddd.Contains(itm.ContactID)
                        results.Add(itm)
                    Next
            End Select
            Return results

        End Function
    End Class

End Class
