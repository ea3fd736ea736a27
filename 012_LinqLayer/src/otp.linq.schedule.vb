' Loads the schedule entries tied to one ID and marks each one whose contact is in an exclusion
' list. The constructor stores the owning manager, the kind of ID, the ID value and the exclusion
' list. GetSchedules reads these fields, picks the table column that matches the kind of ID, and
' queries the manager's data context. It returns the wrapped rows with the newest start first. The
' manager's InitialLoad flag is shared state that decides whether that context is refreshed before
' querying.
Imports System.Data.SqlClient
Partial Public Class ScheduleManager
    Implements IAuditManager(Of Schedule), IDisposable

    ''' <summary>
    ''' Loads schedule entries for one ID of the kind given by idType, flagging entries whose contact
    ''' is in excludedContactIDs.
    ''' </summary>
    Friend Class SchedulesByIDQuery
        ''' <summary>
        ''' Supplies the db context and the InitialLoad flag that GetSchedules reads and then
        ''' clears.
        ''' </summary>
        Friend manager As ScheduleManager
        Friend excludedContactIDs As List(Of Integer)
        Friend idType As ID_Type
        Friend idValue As Integer

        ''' <summary>
        ''' ID is matched against the column chosen by Type; every branch calls
        ''' excludedContactIDs.Contains, so ExcludeList must be passed.
        ''' </summary>
        Friend Sub New(ByVal Schedule As ScheduleManager, ByVal Type As ID_Type, ByVal ID As Integer, Optional ByVal ExcludeList As List(Of Integer) = Nothing)
            manager = Schedule
            idType = Type
            idValue = ID
            excludedContactIDs = ExcludeList
        End Sub

        Friend Function GetSchedules() As List(Of Schedule)
            ' When InitialLoad is True the existing context is used as is. The flag is then
            ' cleared, so every later call through this manager refreshes the context before it
            ' queries.
            If manager.InitialLoad = False Then
                manager.RefreshDataContext()
            End If
            manager.InitialLoad = False
            Dim results As New List(Of Schedule)
            Select Case idType
                Case ID_Type.ContactID
                    ' Rows are sorted by fldScheduleBegin descending and each row is wrapped in a
                    ' Schedule.
                    Dim query = From x In manager.db.tblSchedules Where x.fldScheduleContactID = idValue Order By x.fldScheduleBegin Descending Select New Schedule(x)
                    For Each itm In query.AsParallel
                        itm.IsInExcludedList = excludedContactIDs.Contains(itm.ContactID)
                        results.Add(itm)
                    Next
                Case ID_Type.EmployeeID

                    Dim query2 = From x In manager.db.tblSchedules Where x.fldScheduleEmployeeID = idValue Order By x.fldScheduleBegin Descending Select New Schedule(x)
                    For Each itm In query2.AsParallel
                        itm.IsInExcludedList = excludedContactIDs.Contains(itm.ContactID)
                        results.Add(itm)
                    Next

                    'Need to find all employees who are part of a multiple entry
                    Dim wmo = From schd In manager.db.tblSchedules Join mult In manager.db.tblScheduleMultiples.DefaultIfEmpty On schd.fldScheduleMultipleID Equals mult.fldScheduleMultipleID Join memp In manager.db.tblScheduleMultipleStaffs.DefaultIfEmpty On mult.fldScheduleMultipleID Equals memp.fldScheduleMultipleID Where schd.fldScheduleEmployeeID = idValue Or memp.fldStaffID = idValue Order By schd.fldScheduleBegin Descending Select New Schedule(schd)
                    ' This second pass adds schedules reached through tblScheduleMultipleStaffs,
                    ' where the employee is listed as fldStaffID. Each entry is checked by ID
                    ' against results, so a schedule found by both passes appears only once. For
                    ' example, with direct schedule 10 and multiple-staff schedules 10 and 12,
                    ' results ends as 10 then 12. Entries from this pass follow all direct
                    ' entries, so the list is not sorted by begin time across the two passes.
                    For Each itm In wmo.AsParallel
                        itm.IsInExcludedList = excludedContactIDs.Contains(itm.ContactID)
                        'make sure schedule ent is not already in the list
                        If results.LongCount(Function(x) x.ID = itm.ID) = 0 Then
                            results.Add(itm)
                        End If
                    Next
                Case ID_Type.ProjectID
                    Dim query = From x In manager.db.tblSchedules Where x.fldScheduleProjectID = idValue Order By x.fldScheduleBegin Descending Select New Schedule(x)
                    For Each itm In query.AsParallel
                        itm.IsInExcludedList = excludedContactIDs.Contains(itm.ContactID)
                        results.Add(itm)
                    Next
                Case ID_Type.MultipleID
                    Dim query = From x In manager.db.tblSchedules Where x.fldScheduleMultipleID = idValue Order By x.fldScheduleBegin Descending Select New Schedule(x)
                    For Each itm In query.AsParallel
                        itm.IsInExcludedList = excludedContactIDs.Contains(itm.ContactID)
                        results.Add(itm)
                    Next

                Case Else
                    ' Any other kind of ID is matched against fldScheduleID.
                    Dim query = From x In manager.db.tblSchedules Where x.fldScheduleID = idValue Order By x.fldScheduleBegin Descending Select New Schedule(x)
                    For Each itm In query.AsParallel
                        itm.IsInExcludedList = excludedContactIDs.Contains(itm.ContactID)
                        results.Add(itm)
                    Next
            End Select
            ' An ID with no matching rows gives an empty list, not Nothing.
            Return results

        End Function
    End Class

End Class
