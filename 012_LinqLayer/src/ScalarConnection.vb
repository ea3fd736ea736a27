Imports System.Data.SqlClient

' This class simply returns the DatabaseQuery
' Singleton instance. So application level
' calls to query the database are are 
' routed to the active implementation of 
' IDatabaseQuery, i.e. them if the service is connected
' or local if it is not. At startup and when
' the connection is lost the Local and then
' in time Remote connection classes will 
' replace DatabaseQuery.Instance with their 
' respective singleton implementations.
'
Public Class ScalarConnection

    ''' <summary>
    ''' This is read once when the class initializes. A later change to DatabaseQuery.Instance
    ''' reaches these calls only if this property is set as well.
    ''' </summary>
    Public Shared Property Instance As IDatabaseQuery = DatabaseQuery.Instance

#Region "delegation"

    ''' <summary>
    ''' Every call reads Instance at call time, so assigning a new implementation redirects all
    ''' later queries.
    ''' </summary>
    Public Shared Sub ResetConnection(version As String)
        Instance.ResetConnection(version)
    End Sub
    ''' <summary>
    ''' Callers may pass no parameters. The array goes through to the implementation unchanged.
    ''' </summary>
    Public Shared Sub RunSQL(sql As String, ParamArray params() As SqlClient.SqlParameter)
        Instance.RunSql(sql, params)
    End Sub
    Public Shared Function DLookup(field As String, table As String, where As String, ParamArray params() As SqlClient.SqlParameter) As Object
        Return Instance.DLookup(field, table, where, params)
    End Function
    Public Shared Function DRow(sql As String, ParamArray params() As SqlClient.SqlParameter) As DataRow
        Return Instance.DRow(sql, params)
    End Function
    Public Shared Function DTable(sql As String, dt As DataTable, ParamArray parameters() As SqlClient.SqlParameter) As DataTable
        Return Instance.DTable(sql, dt, parameters)
    End Function
    Public Shared Function DTable(sql As String, ParamArray parameters() As SqlClient.SqlParameter) As DataTable
        Return Instance.DTable(sql, parameters)
    End Function
    Public Shared Function GetServerConnections() As DataTable
        Return Instance.GetServerConnections()
    End Function
    Public Shared Function GetServerList(n40sOnly As Boolean) As List(Of String)
        Return Instance.GetServerList(n40sOnly)
    End Function
    Public Shared Function GetTableSchema(tableName As String) As DataColumnCollection
        Return Instance.GetTableSchema(tableName)
    End Function
    Public Shared Function GetTextFieldLength(table As String, field As String) As Integer
        Return Instance.GetTextFieldLength(table, field)
    End Function
    Public Shared Function RunScalar(sql As String, ParamArray params() As SqlClient.SqlParameter) As Object
        Return Instance.RunScalar(sql, params)
    End Function
    ''' <summary>
    ''' Optional defaults are compiled into each caller, so changing them here affects a caller only
    ''' when it is rebuilt.
    ''' </summary>
    Public Shared Function ServerAvailable(server As String, sqlInstance As String, Optional database As String = "Main", Optional user As String = "sa", Optional pass As String = "<password>") As Boolean
        Return Instance.ServerAvailable(server, sqlInstance, database, user, pass)
    End Function
    ''' <summary>
    ''' The exception comes back through sqlError and the Boolean result, so callers check both
    ''' instead of catching.
    ''' </summary>
    Public Shared Function TryRunSql(sql As String, ByRef sqlError As Exception, ParamArray params() As SqlClient.SqlParameter) As Boolean
        Return Instance.TryRunSql(sql, sqlError, params)
    End Function

#End Region


End Class
