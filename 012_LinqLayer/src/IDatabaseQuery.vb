' Contract for running SQL Server commands and queries that return nothing, a scalar, one row or a
' table, and for probing servers, connections and table schema. Values travel as SqlParameter
' arguments beside the SQL text.
Imports System.Data.SqlClient

Public Interface IDatabaseQuery
    Sub ResetConnection(version As String)
    Sub RunSql(sql As String, ParamArray params() As SqlParameter)
    Function DLookup(field As String, table As String, where As String, ParamArray params() As SqlParameter) As Object
    Function DRow(sql As String, ParamArray params() As SqlParameter) As DataRow
    Function DTable(sql As String, dt As DataTable, ParamArray parameters() As SqlParameter) As DataTable
    Function DTable(sql As String, ParamArray parameters() As SqlParameter) As DataTable
    Function GetServerConnections() As DataTable
    Function GetServerList(n40sOnly As Boolean) As List(Of String)
    Function GetTableSchema(tableName As String) As DataColumnCollection
    Function GetTextFieldLength(table As String, field As String) As Integer
    Function RunScalar(sql As String, ParamArray params() As SqlParameter) As Object
    ''' <summary>
    ''' The optional arguments supply a database, user and password when the caller gives only the
    ''' server and instance.
    ''' </summary>
    Function ServerAvailable(server As String, instance As String, Optional database As String = "Main", Optional user As String = "sa", Optional pass As String = "<password>") As Boolean
    ''' <summary>
    ''' Success comes back as the Boolean result, and any error is handed back through the ByRef
    ''' exception argument.
    ''' </summary>
    Function TryRunSql(sql As String, ByRef sqlError As Exception, ParamArray params() As SqlParameter) As Boolean
End Interface
