' Provides create, read, update and delete operations for schedules, together with audit-history
' lookups, through one LINQ to SQL context that each method shares, so entities loaded here stay
' tracked for later updates and deletes. A second context opened on a different connection is
' exposed for reporting. Both contexts live as long as the manager, and Dispose releases them
' together.
Imports SolreDex.Core

Partial Public Class ScheduleManager
    Implements IAuditManager(Of Schedule)
    Implements IDisposable

    ''' <summary>
    ''' Main data context on AppCnx; every read and write below goes through it, so its change
    ''' tracking spans calls.
    ''' </summary>
    Private context As DataClassesDataContext
    ''' <summary>
    ''' Reporting context on Cnx, disposed alongside the main context.
    ''' </summary>
    Dim _reports As DataClassesDataContext

    Public Sub New()
        context = New DataClassesDataContext(AppCnx)
        _reports = New DataClassesDataContext(Cnx)
    End Sub

    Public ReadOnly Property Reports As DataClassesDataContext
        Get
            Return _reports
        End Get
    End Property

    Public Sub Insert(ByVal item As Core.Schedule) Implements InterfacesLayer.IBasicDataManager(Of Core.Schedule).Insert
        ' A nonzero ID marks an existing row, so the call then does nothing; only new schedules
        ' are stamped with the current user and submitted.
        If item.ScheduleID = 0 Then
            item.User = SecurityManager.CurrentUserName

            context.Schedules.InsertOnSubmit(item)
            context.SubmitChanges()
        End If
    End Sub

    Public Sub Update(ByVal item As Core.Schedule) Implements InterfacesLayer.IBasicDataManager(Of Core.Schedule).Update
        ' Loads the row tracked by this context so that the changes from item are applied to it
        ' through BulkUpdate and saved by SubmitChanges.
        Dim query = From j In context.Schedules Where j.ScheduleID = item.ScheduleID
        Dim resultItem = query.SingleOrDefault
        resultItem.BulkUpdate(item)
        resultItem.User = SecurityManager.CurrentUserName
        context.SubmitChanges()
    End Sub

    Public Sub Update(ByVal item As Core.Schedule, ByVal ParamArray properties() As System.Linq.Expressions.Expression(Of System.Func(Of Core.Schedule, Object))) Implements InterfacesLayer.IBasicDataManager(Of Core.Schedule).Update
        ' Delegates to the single-argument Update.
        Me.Update(item)
    End Sub

    Public Sub Delete(ByVal Item As Schedule) Implements IBasicDataManager(Of Schedule).Delete

        ' Child Task and ScheduleTiming rows are queued for deletion before the schedule itself,
        ' and a single SubmitChanges sends all three together.
        Dim query = From j In context.Tasks Where j.ScheduleID = Item.ScheduleID
        context.Tasks.DeleteAllOnSubmit(query)

        Dim query2 = From j In context.ScheduleTimings Where j.ScheduleID = Item.ScheduleID
        context.ScheduleTimings.DeleteAllOnSubmit(query2)

        context.Schedules.DeleteOnSubmit(Item)
        context.SubmitChanges()
    End Sub

    Public Sub DeleteJobTaskOntarioWorks(Employer As Employer)
        ' The multi-line lambda cannot become an expression tree, so the filter runs in memory for
        ' each task. Tasks whose client is missing are skipped, and only those whose client
        ' belongs to the given employer are kept.
        Dim qry = context.Tasks.Where(Function(t)

                                          Dim client = t.Schedule.Order.Job.Client
                                          If client Is Nothing Then
                                              Return False
                                          Else
                                              Return (client.EmployerID = Employer.EmployerID)
                                          End If
                                      End Function)


        ' Collects each distinct schedule once. For example, tasks with schedule IDs 5, 5 and 7
        ' give two schedules, so Delete runs twice.
        Dim schedules As List(Of Schedule) = New List(Of Schedule)

        For Each task In qry
            Dim Flag As Boolean = False
            For Each sc In schedules
                If task.ScheduleID = sc.ScheduleID Then
                    Flag = True
                End If
            Next
            If Flag = False Then
                schedules.Add(task.Schedule)
            End If

        Next

        For Each schedule In schedules
            ' Each Delete also removes that schedule's tasks and timings and submits immediately.
            Me.Delete(schedule)
        Next

    End Sub


    Public Function [Select](ByVal ID As Integer) As Core.Schedule Implements InterfacesLayer.IBasicDataManager(Of Core.Schedule).Select
        Dim query = From j In context.Schedules Where j.ScheduleID = ID

        ' Returns Nothing when no schedule has this ID.
        Return query.SingleOrDefault
    End Function

    Public Function [Select](ByVal ParamArray properties() As System.Linq.Expressions.Expression(Of System.Func(Of Core.Schedule, Object))) As System.Collections.Generic.List(Of Core.Schedule) Implements InterfacesLayer.IBasicDataManager(Of Core.Schedule).Select
        Return Me.ListAll()
    End Function


    Function ListAll() As List(Of Schedule)

        Dim query = context.Schedules


        ' Loads all schedules, then sorts them by name in memory.
        Return query.ToList.OrderBy(Function(i) i.ScheduleName).ToList
    End Function

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                context.Dispose()
                _reports.Dispose()
            End If
        End If
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "
    ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

    Public Function ReadHistoryTable(id As Integer) As List(Of ScheduleHistory) Implements IAuditManager(Of Schedule).ReadHistoryTable
        ' Audit rows for one schedule, oldest first by history ID.
        Return context.ScheduleHistories.Where(Function(f) f.ScheduleID = id).OrderBy(Function(i) i.ID).ToList
    End Function

    Public ReadOnly Property TableHistory As System.Data.Linq.Table(Of ScheduleHistory) Implements IAuditManager(Of Schedule).TableHistory
        Get
            Return context.ScheduleHistories
        End Get
    End Property

    Public Function FindColumn(TableName As String, ColumnName As String) As System.Data.Linq.Mapping.MetaDataMember Implements IAuditManager(Of Schedule).FindColumn
        ' Searches the persistent column metadata of the ScheduleHistory mapping by member name
        ' and returns Nothing when no member matches.
        Return context.Mapping.GetTable(GetType(ScheduleHistory)).RowType.PersistentDataMembers.SingleOrDefault(Function(s) s.Name = ColumnName)
    End Function
End Class
