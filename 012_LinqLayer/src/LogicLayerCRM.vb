' Holds four separate pieces. The first is a list of per-employee VOIP settings: it loads stored
' rows through one data context, adds unsaved blank entries for employees who have no row yet, and
' writes changed Crexendo entries back as XML. The second is an attribute for marking custom
' functions. The third is a silent database upgrade, driven by one shared DatabaseUpdate instance:
' `DoUpdates` creates it, compares versions, adds schema and values, runs update queries, stamps
' the new version and disposes it. The last is a DTO that wraps a `DocAccessRelation` row, tracks
' changes and takes its editability from a lockable manager.
Imports System.Data.SqlClient
Imports Microsoft.Win32
Imports NLog
Imports Newtonsoft.Json
Imports OTPServiceLogic
Imports RestSharp
Imports System.Data.Linq.SqlClient
Imports System.Net.Mail
Imports OfficeOpenXml
Imports DevExpress.XtraPrinting
Imports otUpdateService
Imports DevExpress.XtraSpellChecker.Parser

''' <summary>
''' A list with one settings object per loaded or created row for a system type. It owns the data
''' context that both loads and saves its entries, so it must stay undisposed until `Save` has run.
''' </summary>
Public Class VOIPSettingsManager
    Inherits List(Of IVOIPSystemSettings)
    Implements IDisposable

    Public Enum IDTypes As Integer
        employeeID
        systemTypeID
    End Enum

    ''' <summary>
    ''' Entities loaded here stay tracked by this context. New rows are only queued for insert on it
    ''' in `Save`, so every write goes through this single instance.
    ''' </summary>
    Private db As PelriNorDataContext
    ''' <summary>
    ''' Loads every row for the system type, across all employees. Only Crexendo rows become
    ''' entries; rows of any other type are skipped.
    ''' </summary>
    Public Sub New(ByVal systemTypeID As VOIPSystemTypes)
        db = New PelriNorDataContext(GetSQLConnectionString(120))
        Dim res = From x In db.VOIPSettings
                  Where x.VOIPSystemID = systemTypeID
        For Each voip As VOIPSettings In res
            If voip.VOIPSystemID = VOIPSystemTypes.Crexendo Then
                ' The row is kept as `DataSource` so that `Save` can serialize back into the same
                ' tracked entity instead of creating a new one.
                Dim xtension As CrexendoSystemSettings = CrexendoSystemSettings.FromXML(voip.VOIPSystemSettings)
                xtension.DataSource = voip
                Me.Add(xtension)
            End If
        Next
        ' Runs after loading, so the `Any` check inside sees the loaded entries. Called earlier,
        ' it would add a second entry for employees who already have a row.
        CreateVOIPSettingsForEmployee(systemTypeID)
    End Sub

    ''' <summary>
    ''' Same load as the other constructor, narrowed to one employee, then adds a blank entry if
    ''' that employee has none.
    ''' </summary>
    Public Sub New(ByVal employeeID As Integer, ByVal systemTypeID As VOIPSystemTypes)
        db = New PelriNorDataContext(GetSQLConnectionString(120))
        Dim res = From x In db.VOIPSettings
                  Where x.EmployeeID = employeeID AndAlso x.VOIPSystemID = systemTypeID
        For Each voip As VOIPSettings In res
            If voip.VOIPSystemID = VOIPSystemTypes.Crexendo Then
                Dim xtension As CrexendoSystemSettings = CrexendoSystemSettings.FromXML(voip.VOIPSystemSettings)
                xtension.DataSource = voip
                Me.Add(xtension)
            End If
        Next
        CreateVOIPSettingsForEmployee(employeeID, systemTypeID)
    End Sub

    ''' <summary>
    ''' Builds an unsaved row, whose ID stays 0 until it is inserted, and wraps it in settings
    ''' appended to this list. Any system type other than Crexendo throws `NotImplementedException`.
    ''' Both constructors reach this for each employee who lacks an entry.
    ''' </summary>
    Public Function AddNew(ByVal EmployeeID As Integer, ByVal systemTypeID As VOIPSystemTypes) As IVOIPSystemSettings
        Dim newSettings As New VOIPSettings
        newSettings.VOIPSystemID = systemTypeID
        newSettings.EmployeeID = EmployeeID
        Dim result As IVOIPSystemSettings
        If systemTypeID = VOIPSystemTypes.Crexendo Then
            Dim settings As New CrexendoSystemSettings
            settings.DataSource = newSettings
            Me.Add(settings)
            result = settings
        Else
            Throw New NotImplementedException
        End If
        Return result
    End Function

    Public Sub Save()
        For Each setting In Me
            Save(setting)
        Next
    End Sub

    Public Sub Save(ByVal settings As IVOIPSystemSettings)
        ' The check is on the exact type, so a subclass of `CrexendoSystemSettings` is not
        ' written. Entries whose `HasChanged` is false are skipped entirely.
        If settings.HasChanged AndAlso settings.GetType Is GetType(CrexendoSystemSettings) Then
            Dim crexSettings As CrexendoSystemSettings = TryCast(settings, CrexendoSystemSettings)
            crexSettings.DataSource.VOIPSystemSettings = crexSettings.ToXML
            ' ID 0 marks a row created by `AddNew` that was never stored, so it is queued for
            ' insert. A loaded row is already tracked and is updated by the submit.
            If crexSettings.DataSource.ID = 0 Then
                db.VOIPSettings.InsertOnSubmit(crexSettings.DataSource)
            End If
            ' Submits once per changed entry, so the parameterless `Save` over three changed
            ' entries submits three times.
            SubmitChanges(db)
        End If
    End Sub

    ''' <summary>
    ''' Drops the employees who already have an entry and creates entries for the rest. Example:
    ''' employees 1, 2 and 3 with a loaded entry for 2 get new entries for 1 and 3.
    ''' </summary>
    Private Sub CreateVOIPSettingsForEmployee(ByVal systemTypeID As VOIPSystemTypes)
        Using empMan As New EmployeeManager(True)
            empMan.RemoveAll(Function(e)
                                 Return Me.Any(Function(v) v.EmployeeID = e.EmployeeID)
                             End Function)
            For Each emp As Employee In empMan
                AddNew(emp.EmployeeID, systemTypeID)
            Next
        End Using
    End Sub

    Private Sub CreateVOIPSettingsForEmployee(ByVal employeeID As Integer, ByVal systemTypeID As VOIPSystemTypes)
        Using empMan As New EmployeeManager(employeeID)
            ' Uses the first employee the manager holds and creates an entry only when none exists
            ' for that ID.
            If Not Me.Any(Function(v) v.EmployeeID = empMan(0).EmployeeID) Then
                AddNew(empMan(0).EmployeeID, systemTypeID)
            End If
        End Using
    End Sub

    Private disposedValue As Boolean

    ''' <summary>
    ''' Disposes the data context only on an explicit dispose. The flag makes repeated calls do
    ''' nothing.
    ''' </summary>
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing AndAlso db IsNot Nothing Then db.Dispose()
        End If
        Me.disposedValue = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(disposing:=True)

    End Sub
End Class


#Region "Custom Function Attribute"
''' <summary>
''' Defaults `IsCustomFunction` and `IsVisible` to True. `Description` stays Nothing until it is
''' set.
''' </summary>
Public Class CustomFunctionAttribute
    Inherits Attribute

    Private _IsCustomFunction As Boolean
    Public Property IsCustomFunction As Boolean
        Get
            Return _IsCustomFunction
        End Get
        Set(value As Boolean)
            _IsCustomFunction = value
        End Set
    End Property

    Private _IsVisible As Boolean
    Public Property IsVisible As Boolean
        Get
            Return _IsVisible
        End Get
        Set(value As Boolean)
            _IsVisible = value
        End Set
    End Property

    Private _Description As String
    Public Property Description As String
        Get
            Return _Description
        End Get
        Set(value As String)
            _Description = value
        End Set
    End Property

    Public Sub New()
        IsCustomFunction = True
        IsVisible = True
    End Sub

End Class
#End Region

Public Class SilentDatabaseUpdate
    ''' <summary>
    ''' Shared state read by `UpdateDatabaseToCurrent` and `RunUpdateQueries`. `DoUpdates` replaces
    ''' it on each run and disposes it in its `Finally` without clearing it.
    ''' </summary>
    Public Shared Property _update As DatabaseUpdate

    ''' <summary>
    ''' Every exception is logged through `HandleExceptionXML` and not rethrown. A failure inside
    ''' `UpdateDatabaseToCurrent` also skips `FindAndFixMissingFields` for this run.
    ''' </summary>
    Public Shared Sub DoUpdates(Optional hideProgress As Boolean = True)
        Try
            _update = New DatabaseUpdate(True, True)
            If _update.NeedsUpdates Then
                Dim updates As DataTable = _update.GetTableUpdates
                Dim curVer As Double = _update.CheckDBVersion
                Dim upVer As Double = _update.GetUpdateVersion(updates)
                Try
                    ' Schema changes run only when the stored version is behind.
                    ' `FindAndFixMissingFields` still runs when the versions are equal.
                    If curVer < upVer Then

                        Dim updatemessage As String = String.Format("Database Update begin at {0}{1}", DateTime.Now, Environment.NewLine)
                        updatemessage += String.Format("Updating database from {0} to {1}{2}", curVer, upVer, Environment.NewLine)
                        _update.WriteToUpdateLog(updatemessage)
                        UpdateDatabaseToCurrent(curVer, upVer, updates)
                    End If
                    _update.FindAndFixMissingFields(updates)
                Catch ex As Exception
                    HandleExceptionXML(ex)
                Finally
                    ' The update table is disposed whether or not the upgrade succeeded.
                    updates.Dispose()
                End Try
            End If
        Catch ex As Exception
            HandleExceptionXML(ex)
        Finally
            If _update IsNot Nothing Then _update.Dispose()

        End Try

    End Sub

    Protected Shared Sub UpdateDatabaseToCurrent(curVer As Double, upVer As Double, updates As DataTable)

        ' A deferred query over the rows newer than the current version. Example: with curVer 3.1
        ' and rows at 3.0, 3.2 and 3.3, only 3.2 and 3.3 are pending.
        Dim updatesToRun = From x In updates Where x("Version") > curVer

        'add tables and fields as needed for the entire update
        Dim tableAdds As Integer = _update.AddTables(curVer, updates)
        Dim fieldAdds As Integer = _update.AddFields(curVer, updates)
        Dim valUpdates As Integer = _update.AddValues(curVer, updates)
        Dim indexAdds As Integer = _update.AddIndexes(curVer, updates)

        Try
            ' Update queries and the version stamp run only when at least one row is pending.
            If updatesToRun.Count > 0 Then
                Try
                    ' On success, the version is stamped at `upVer` along with the counts from
                    ' every step.
                    Dim queryUpdates As Integer = RunUpdateQueries(curVer, updates)
                    _update.UpdateVersionNumber(curVer, upVer, tableAdds, fieldAdds, valUpdates, queryUpdates, indexAdds)
                Catch ocex As OperationCanceledException

                    ' `RunUpdateQueries` tagged the cancelling row's version. Stamping the highest
                    ' version strictly below it means the next run resumes at that row. Example:
                    ' curVer 3.1, cancelled at 3.3 with 3.2 pending, so 3.2 is stamped.
                    Dim maxV = (From x In updates
                              Where x("Version") > curVer AndAlso
                              x("Version") < ocex.Data("Version")
                              Select x("Version")).Max

                    _update.UpdateVersionNumber(curVer, maxV, tableAdds, fieldAdds, valUpdates, CInt(ocex.Data("UpdateQueryCount")), indexAdds)
                End Try

            End If
        Catch ex As Exception
            'throw exceptions as nececsary.  tableAdds() will throw expections because the table exists already
            'but it happens before any changes to the database, so there is no need to update the version.
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Handles rows newer than `version` whose `IsUpdateQuery` is nonzero. A Table value beginning
    ''' with "{" is handed to `RunCustomQueries`. Every other row becomes an UPDATE statement.
    ''' Failures are logged and the loop continues; only cancellation stops it. An empty Table value
    ''' makes `Substring` throw outside the inner `Try`, ending the loop.
    ''' </summary>
    Public Shared Function RunUpdateQueries(version As Double, updates As DataTable) As Integer
        Dim updatesToRun = From x In updates Where x("Version") > version AndAlso x("IsUpdateQuery") <> 0

        Dim result = 0
        Dim count = 0
        Dim i = updatesToRun.Count

        For Each qu In updatesToRun
            count += 1
            ' Custom queries are not added to `result`, so the returned count covers only the
            ' plain UPDATEs that succeeded.
            If qu("Table").ToString.Substring(0, 1) = "{" Then
                Try
                    _update.RunCustomQueries(qu("Table"))
                Catch ocex As OperationCanceledException
                    ' These keys are read by the catch in `UpdateDatabaseToCurrent`. `result`
                    ' holds the UPDATEs that succeeded before this row.
                    ocex.Data.Add("Version", qu("Version"))
                    ocex.Data.Add("UpdateQueryCount", result)
                    Throw ocex
                Catch ex As Exception
                    _update.WriteToUpdateLog(String.Format("Error in RunQuery : {0}", ex.Message))
                End Try
            Else
                Dim tempSQL As String
                Dim val = qu("UpdateValue")
                ' Example: Table "Orders", Field "Status", UpdateValue "0" and UpdateFilter
                ' "Status != 1" give `UPDATE Orders SET Status = 0 WHERE Status <> 1`.
                tempSQL = String.Format("UPDATE {0} SET {1} = {2}", qu("Table"), qu("Field"), qu("UpdateValue"))

                Dim filter = qu("UpdateFilter")

                If qu("UpdateFilter") <> "" Then
                    ' `!=` in stored filters is rewritten to `<>` before being appended.
                    tempSQL &= String.Format(" WHERE {0}", filter.Replace("!=", "<>"))
                End If

                _update.WriteToUpdateLog(String.Format("Running Update Query : '{0}'", tempSQL))

                Try
                    ' Passes True so a failure reaches the catch below. `result` grows only when
                    ' the statement ran without error.
                    RunSQL(tempSQL, True)
                    result += 1
                Catch ex As Exception
                    _update.WriteToUpdateLog(String.Format("Error in RunQuery : {0}", ex.Message))
                End Try
            End If

        Next

        Return result
    End Function

    ''' <summary>
    ''' With `throwOnError` True, opens a dedicated connection with a 120 argument and rethrows any
    ''' error to the caller. With False, it delegates to `ScalarConnection.RunSql`.
    ''' </summary>
    Protected Shared Sub RunSQL(sql As String, throwOnError As Boolean)
        If throwOnError Then
            Dim conn As SqlConnection = Nothing
            Dim cmd As SqlCommand = Nothing
            Try
                conn = New SqlConnection(GetSQLConnectionString(120))
                cmd = New SqlCommand(sql, conn)

                conn.Open()
                cmd.ExecuteNonQuery()
            Catch ex As Exception
                Throw ex
            Finally
                If conn IsNot Nothing Then conn.Dispose()
                If cmd IsNot Nothing Then cmd.Dispose()
            End Try
        Else
            ScalarConnection.RunSql(sql)
        End If

    End Sub

End Class

Partial Public Class DocAccessRelations
    Inherits ManagedDTO
    Implements ILockableObject(Of DocAccessRelations)


    ''' <summary>
    ''' The wrapped row. Every property except `DocAccessRelationID` writes through to it and sets
    ''' `HasChanged`.
    ''' </summary>
    Private _DocAccessRelationTable As DocAccessRelation
    Private manager As DocAccessRelationsManager
    Private _editableBinding As Func(Of Boolean)
    ''' <summary>
    ''' Starts from a blank, unsaved row.
    ''' </summary>
    Public Sub New()
        Dim c As New DocAccessRelation
        Me.DocAccessRelationTable = c
    End Sub
    Public Sub New(ByVal DocAccessRelationTable As DocAccessRelation)
        Me.DocAccessRelationTable = DocAccessRelationTable
    End Sub

    Public Overrides Property DataSource() As Object
        Get
            Return Me.DocAccessRelationTable
        End Get
        Set(ByVal value As Object)
            Me.DocAccessRelationTable = DirectCast(value, DocAccessRelation)
        End Set
    End Property

    Public Property editableBinding As Func(Of Boolean)
        Get
            Return _editableBinding
        End Get
        Set(value As Func(Of Boolean))
            _editableBinding = value
        End Set
    End Property

    ''' <summary>
    ''' `DirectCast` throws `InvalidCastException` for a manager of any other type. The lambda reads
    ''' the field each time it is invoked, so if the manager is later set to Nothing, `IsEditable`
    ''' returns True.
    ''' </summary>
    Private Property manager1 As ILockableManager(Of DocAccessRelations) Implements ILockableObject(Of DocAccessRelations).manager
        Get
            Return manager
        End Get
        Set(value As ILockableManager(Of DocAccessRelations))
            manager = DirectCast(value, DocAccessRelationsManager)
            If manager IsNot Nothing Then
                Me.editableBinding = Function() manager Is Nothing OrElse manager.IsEditable
            End If
        End Set
    End Property


    Public Property DocAccessRelationTable() As DocAccessRelation
        Get
            Return Me._DocAccessRelationTable
        End Get
        Set(ByVal value As DocAccessRelation)
            Me._DocAccessRelationTable = value
        End Set
    End Property

    ''' <summary>
    ''' The identity used by the managed base is the row's primary key.
    ''' </summary>
    Public Overrides ReadOnly Property Identity() As Integer
        Get
            Return Me.DocAccessRelationID
        End Get
    End Property

    Public Property DocAccessRelationID() As Integer
        Get
            ' A missing key reads as 0.
            Return nz(Me.DocAccessRelationTable.DocAccessRelationID, 0)
        End Get
        Set(ByVal value As Integer)
            ' Unlike the other setters, this one leaves `HasChanged` untouched.
            Me.DocAccessRelationTable.DocAccessRelationID = value
        End Set
    End Property

    Public Property ObjectType() As String
        Get
            Return nz(Me.DocAccessRelationTable.ObjectType, "")
        End Get
        Set(ByVal value As String)

            Me.DocAccessRelationTable.ObjectType = value
            Me.HasChanged = True
        End Set
    End Property

    Public Property ObjectID() As Integer
        Get
            Return nz(Me.DocAccessRelationTable.ObjectID, "")
        End Get
        Set(ByVal value As Integer)
            Me.DocAccessRelationTable.ObjectID = value
            Me.HasChanged = True
        End Set
    End Property

    Public Property EmployeeID() As Integer
        Get
            Return nz(Me.DocAccessRelationTable.EmployeeID, "")
        End Get
        Set(ByVal value As Integer)
            Me.DocAccessRelationTable.EmployeeID = value
            Me.HasChanged = True
        End Set
    End Property

    Public Property AccessTypeID() As Integer
        Get
            Return nz(Me.DocAccessRelationTable.AccessTypeID, "")
        End Get
        Set(ByVal value As Integer)
            Me.DocAccessRelationTable.AccessTypeID = value
            Me.HasChanged = True
        End Set
    End Property

    Protected Overrides Sub Dispose(disposing As Boolean)
        If Not disposedValue Then
            ' After disposal the row reference is Nothing, so later property access dereferences
            ' Nothing.
            Me.DocAccessRelationTable = Nothing
        End If
        disposedValue = True
    End Sub

    ''' <summary>
    ''' With no manager assigned, the object counts as editable.
    ''' </summary>
    Public ReadOnly Property IsEditable() As Boolean
        Get
            If editableBinding IsNot Nothing Then
                Return editableBinding.Invoke
            Else
                Return True
            End If
        End Get
    End Property

End Class
