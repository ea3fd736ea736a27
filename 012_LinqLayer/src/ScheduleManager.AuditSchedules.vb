' Loads Schedule lists from the tblSchedules data context, filtered by contact and/or employee and
' sorted with the newest begin first. Each read after the first calls RefreshDataContext, tracked
' by the shared InitialLoad flag. Each result is then tagged with IsInExcludedList from
' ExcludedEMployeeIDs.
Imports System.Linq.Expressions

Partial Public Class ScheduleManager
    Implements IAuditManager(Of Schedule), IDisposable

#Region "Methods"


    ReadOnly Property Schedules(contactid As Integer?, employeeid As Integer?) As List(Of Schedule)
        Get
            ' With no filter at all, return an empty list rather than every schedule, and leave
            ' InitialLoad untouched.
            If contactid Is Nothing AndAlso employeeid Is Nothing Then
                Return New List(Of Schedule)
            End If

            ' The first read uses the context as it is; every later read refreshes it first.
            If Not InitialLoad Then
                RefreshDataContext()
            End If
            InitialLoad = False

            Dim _list = New List(Of Schedule)
            ' A Nothing id matches any value, so contactid 5 with employeeid Nothing returns all
            ' of contact 5's schedules.
            Dim _x = (From _i In db.tblSchedules
                      Where (contactid Is Nothing OrElse _i.fldScheduleContactID = contactid) And (employeeid Is Nothing OrElse _i.fldScheduleEmployeeID = employeeid)
                      Order By _i.fldScheduleBegin Descending
                      Select New Schedule(_i))

            ' AsOrdered keeps the descending begin order through the parallel run.
            For Each _i In _x.AsParallel.AsOrdered
                ' Flags each schedule whose ContactID appears in ExcludedEMployeeIDs.
                _i.IsInExcludedList = ExcludedEMployeeIDs.Contains(_i.ContactID)
                _list.Add(_i)
            Next

            Return _list
        End Get

    End Property
    ReadOnly Property Schedules(contactid As Integer?, employeeid As Integer?, showsubmitted As Boolean) As List(Of Schedule)
        Get
            If contactid Is Nothing AndAlso employeeid Is Nothing Then
                Return New List(Of Schedule)
            End If

            If Not InitialLoad Then
                RefreshDataContext()
            End If
            InitialLoad = False

            Dim _list = New List(Of Schedule)
            Dim _x As IQueryable(Of Schedule)
            ' When showsubmitted is True, completed schedules are kept too; only contactid filters
            ' the rows.
            If showsubmitted Then
                _x = (From _i In db.tblSchedules
                              Where _i.fldScheduleContactID = contactid
                              Order By _i.fldScheduleBegin Descending
                              Select New Schedule(_i))
            Else
                ' A schedule counts as unsubmitted when fldScheduleCompleted is null or False.
                _x = (From _i In db.tblSchedules
                              Where _i.fldScheduleContactID = contactid And (_i.fldScheduleCompleted.HasValue = False Or _i.fldScheduleCompleted = False)
                              Order By _i.fldScheduleBegin Descending
                              Select New Schedule(_i))
            End If

            For Each _i In _x.AsParallel.AsOrdered
                _i.IsInExcludedList = ExcludedEMployeeIDs.Contains(_i.ContactID)
                _list.Add(_i)
            Next

            Return _list
        End Get

    End Property
#End Region
End Class
