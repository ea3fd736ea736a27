Imports System.Data.SqlClient
Imports System.Data.Sql
Imports System.Collections.Generic
Imports System.Text.RegularExpressions
Imports System.Windows.Forms
Imports System.Data
''' <summary>Call functions like public method "DatabaseQuery.Instance.RunSql(sql, params)"</summary>
''' <summary>SQL Commands with our generic connection string.  Use Miscellaneous.RunSql and DatabaseQuery.RunScalar</summary>
Public Class DatabaseQuery
    Implements IDatabaseQuery
    Private Shared _instance As DatabaseQuery
    Private Sub New()
    End Sub
    ''' <summary>
    ''' Created on first use and shared after that. Typed Object, so callers cast to
    ''' IDatabaseQuery or bind late.
    ''' </summary>
    Public Shared ReadOnly Property Instance() As Object
        Get
            If _instance Is Nothing Then
                _instance = New DatabaseQuery()
            End If
            Return _instance
        End Get
    End Property

    Public Sub ResetConnection(version As String) Implements IDatabaseQuery.ResetConnection
        Utility.AppVersion = version
    End Sub

    ''' <summary>
    ''' Errors only go to the console, so callers cannot tell failure from success. An
    ''' SqlParameter can belong to only one command, so pass new instances on each call.
    ''' </summary>
    Public Sub RunSql(sql As String, ParamArray params As SqlParameter()) Implements IDatabaseQuery.RunSql
        Dim sc As SqlConnection = GetConnection()
        Dim sm As New SqlCommand(sql, sc)
        Try
            For Each item In params
                sm.Parameters.Add(item)
            Next
            sm.ExecuteNonQuery()
        Catch ex As Exception
            Console.WriteLine(ex.ToString)
        Finally
            sm.Dispose()
            sc.Close()
        End Try
    End Sub

    ''' <summary>
    ''' True only when the statement ran. sqlError is written only on failure, so a value from
    ''' an earlier call survives a success.
    ''' </summary>
    Public Function TryRunSql(sql As String, ByRef sqlError As Exception, ParamArray params As SqlParameter()) As Boolean Implements IDatabaseQuery.TryRunSql
        Dim success As Boolean = False
        Dim sc As SqlConnection = GetConnection()
        Dim sm As New SqlCommand(sql, sc)
        Try
            For Each item In params
                sm.Parameters.Add(item)
            Next
            sm.ExecuteNonQuery()
            success = True
        Catch ex As Exception
            sqlError = ex
        Finally
            sm.Dispose()
            sc.Close()
        End Try
        Return success
    End Function

    Public Function DLookup(field As String, table As String, where As String, ParamArray params As SqlParameter()) As Object Implements IDatabaseQuery.DLookup
        Dim dom As String = "SELECT {0} FROM {1}"
        If Not where.IsNullOrEmpty Then
            dom = dom & " WHERE {2}"
        End If
        Dim sc As SqlConnection = GetConnection()
        Dim sm As New SqlCommand(String.Format(dom, field, table, where), sc)
        Dim output As Object = Nothing
        Try
            For Each item In params
                sm.Parameters.Add(item)
            Next
            ' Nothing when no row comes back or the query fails; DBNull.Value when the first
            ' column is null.
            output = sm.ExecuteScalar()
        Catch ex As Exception
            'Handle this gracefully.
        Finally
            sm.Dispose()
            sc.Close()
        End Try
        Return output
    End Function

    ''' <summary>
    ''' Same result rules as DLookup: errors are swallowed and give Nothing.
    ''' </summary>
    Public Function RunScalar(sql As String, ParamArray params As SqlParameter()) As Object Implements IDatabaseQuery.RunScalar
        Dim sc As SqlConnection = GetConnection()
        Dim sm As New SqlCommand(sql, sc)
        Dim output As Object = Nothing
        Try
            For Each item In params
                sm.Parameters.Add(item)
            Next
            output = sm.ExecuteScalar()
        Catch ex As Exception
            'our dlookup wrapper should be the one to handle the various circumstances
        Finally
            sm.Dispose()
            sc.Close()
        End Try
        Return output
    End Function

    Public Function DRow(sql As String, ParamArray params As SqlParameter()) As DataRow Implements IDatabaseQuery.DRow
        Dim sc As SqlConnection = GetConnection()
        Dim sm As New SqlCommand(sql, sc)
        Dim output As DataRow = Nothing
        Dim dr As SqlDataReader = Nothing
        Dim dt As DataTable
        Try
            For Each item In params
                sm.Parameters.Add(item)
            Next
            ' SingleRow lets the provider stop after the first row; further rows are ignored.
            dr = sm.ExecuteReader(CommandBehavior.SingleRow)
            dt = New DataTable
            dt.Load(dr)
            ' Nothing for an empty result or an error. The row stays attached to its
            ' DataTable.
            If dt.Rows.Count > 0 Then
                output = dt.Rows(0)
            End If
        Catch ex As Exception
            'handled in dlookup
        Finally
            If dr IsNot Nothing Then
                If Not dr.IsClosed Then dr.Close()
            End If
            sm.Dispose()
            sc.Close()
        End Try
        Return output
    End Function

    Public Function DTable(sql As String, ParamArray parameters() As SqlParameter) As DataTable Implements IDatabaseQuery.DTable
        Dim dt As New DataTable
        dt = DTable(sql, dt, parameters)
        ' When the loaded table has no name, it is guessed from the FROM clause.
        If dt.TableName.IsNullOrEmpty Then
            'Attempt to find table name in the query.
            FindTableName(dt, sql)
        End If
        Return dt
    End Function

    Public Function DTable(sql As String, dt As DataTable, ParamArray parameters() As SqlParameter) As DataTable Implements IDatabaseQuery.DTable
        ' Command timeout is 1800 seconds (30 minutes).
        Dim sc As SqlConnection = GetConnection(600)
        Dim sm As New SqlCommand(sql, sc) With {
            .CommandTimeout = 1800
        }
        Dim dr As SqlDataReader = Nothing
        Try
            For Each sp In parameters
                sm.Parameters.Add(sp)
            Next
            dr = sm.ExecuteReader()
            ' Load merges into whatever dt already holds. On error, dt is returned with what
            ' was loaded before the failure.
            dt.Load(dr)
        Catch ex As Exception
            Utility.HandleExceptionXML(ex)
        Finally
            If dr IsNot Nothing Then
                If Not dr.IsClosed Then dr.Close()
            End If
            sm.Dispose()
            sc.Close()
        End Try
        Return dt
    End Function

    Private Sub FindTableName(dt As DataTable, sql As String)
        'Just because we couldn't find the table name in Datatable, find it in the SQL.
        Dim tableRegexPattern As String = "(?i)( from )[\s*\S+\s*]+(( where )|( order by )|( group by ))"
        Dim noiseRegexPattern As String = "(?i)(( where )|( order by )|( group by ))"    'NOTE: This regex removes the noise words like where clause and order by from the string, ghetto ass way to do but considering the usage it is fine.
        ' Example: "SELECT * FROM Employees e WHERE ID = 1" matches " FROM Employees e WHERE
        ' ". Substring(5) drops " FROM", and cutting at the keyword leaves "Employees e". The
        ' alias is then split off, giving "Employees". Keywords need a space on both sides.
        ' The greedy class runs to the last keyword, so the second cut goes to the first one.
        Dim regEx As New Regex(tableRegexPattern)
        If regEx.IsMatch(sql) Then
            'Okay, it matched, but it could have stuff that we don't want in the string.
            Dim table As String = regEx.Match(sql).Value.Substring(5)
            'Now let's clean up the noise.
            regEx = New Regex(noiseRegexPattern)
            table = table.Substring(0, regEx.Match(table).Index).Trim
            ' A bracketed name such as "[Time Sheets]" keeps its spaces.
            If table.Contains(" ") AndAlso table(0) <> "["c Then table = table.Split(" "c).First
            dt.TableName = table
        Else
            ' Used when no where, order by or group by keyword follows; the match runs to the
            ' end of the text.
            regEx = New Regex("(?i)( from )[\s*\S+]+")
            If regEx.IsMatch(sql) Then
                'Just grabbing the table for cases where there is no where clause in the query.
                Dim table As String = regEx.Match(sql).Value.Substring(5).Trim
                If table.Contains(" ") AndAlso table(0) <> "["c Then table = table.Split(" "c).First
                dt.TableName = table
            End If
        End If
    End Sub

    Public Function GetTableSchema(tableName As String) As DataColumnCollection Implements IDatabaseQuery.GetTableSchema
        'NOTE: Since we just need the schema, the returned datatable will have no rows and we're using CommandBehavior.SchemaOnly to grab the columns only so that we get a hold of the schema in 
        Dim sc As SqlConnection = GetConnection(600)
        Dim dt As New DataTable
        Dim dr As SqlDataReader = Nothing
        ' TOP 0 with SchemaOnly returns the columns and no rows. tableName is pasted into the
        ' text.
        Dim sm As New SqlCommand("SELECT TOP 0 * FROM " & tableName, sc) With {
            .CommandTimeout = 600
        }
        Try
            dr = sm.ExecuteReader(CommandBehavior.SchemaOnly)
            dt.Load(dr)
        Catch ex As Exception
            'Nothing...
        Finally
            If dr IsNot Nothing Then
                If Not dr.IsClosed Then dr.Close()
            End If
            sm.Dispose()
            sc.Close()
        End Try
        ' Empty collection when the query fails.
        Return dt.Columns
    End Function

    ''' <summary>
    ''' Returns length of passed in table.field if it is of type string, if not it returns -1
    ''' </summary>
    ''' <param name="table">Can I tell you what table is?</param>
    ''' <param name="field">Ditto on the column</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetTextFieldLength(table As String, field As String) As Integer Implements IDatabaseQuery.GetTextFieldLength
        ' -1 when the column is missing, is not a string, or the schema could not be read.
        Dim length As Integer = -1
        Dim schema As DataColumnCollection = GetTableSchema(table)
        For Each column As DataColumn In schema
            If column.ColumnName = field AndAlso column.DataType Is GetType(String) Then
                length = column.MaxLength
            End If
        Next
        Return length
    End Function

    ''' <summary>This is used in all our SQL connections within otpUtility so we can keep our connection string in once place.</summary>
    Private Function GetConnection(Optional timeout As Integer = 120) As SqlConnection
        ' Opened here; each caller in this class closes it in its Finally.
        Dim s As New SqlConnection(Utility.GetSQLConnectionString(timeout))
        s.Open()
        Return s
    End Function

    ''' <summary>Get list of all open connections.  This function will filter out the connection from this application, and any that are inactive, accordingly.</summary>
    Public Function GetServerConnections() As DataTable Implements IDatabaseQuery.GetServerConnections
        Dim c As SqlConnection = GetConnection()
        Dim dr As SqlDataReader
        Dim results As New DataTable
        Try
            ' sp_who2 lists the sessions; sys.sysprocesses then supplies blocked, waittime and
            ' nt_username per spid.
            Dim sC As New SqlCommand("sp_who2", c) With {
                .CommandType = CommandType.StoredProcedure
            }
            'run the query
            dr = sC.ExecuteReader()
            results.Load(dr)
            dr.Close()
            dr = Nothing
            'add columns for our data
            results.Columns.Add("blocked")
            results.Columns.Add("waittime")
            results.Columns.Add("ntusername")
            results.Columns.Add("lastquery")
            'run a query to pick up the blocks
            sC.CommandType = CommandType.Text
            sC.CommandText = "SELECT * FROM sys.sysprocesses"
            dr = sC.ExecuteReader()
            Dim sys As New DataTable
            sys.Load(dr)
            dr.Close()
            dr = Nothing
            sC.Dispose()
            'filter - collect the rows to remove and remove them afterwards
            Dim process As DataRow
            Dim block As DataRow
            ' Rows are removed after the loop, because removing from Rows during For Each
            ' breaks the enumeration.
            Dim toRem As New List(Of DataRow)
            For Each process In results.Rows
                'if not our database then remove row
                If Utility.nz(process.Item("DBName"), "").ToString.ToLower <> RegistrySettings.Database.ToLower Then
                    toRem.Add(process)
                ElseIf Utility.nz(process.Item("ProgramName"), "") <> "" AndAlso Not process.Item("ProgramName").ToString.Contains(Utility.otAppName) Then
                    toRem.Add(process)
                Else
                    For Each block In sys.Rows
                        If block.Item("spid") = process.Item("SPID") Then
                            process.Item("blocked") = block.Item("blocked")
                            process.Item("waittime") = block.Item("waittime")
                            process.Item("ntusername") = block.Item("nt_username")
                            Exit For
                        End If
                    Next
                End If
            Next
            For Each r As DataRow In toRem
                results.Rows.Remove(r)
            Next
        Catch ex As Exception
            'Nothing...
        Finally
            ' On error the table is returned as far as it got.
            c.Close()
        End Try
        Return results
    End Function

    ''' <summary>Function to check to see if a server is avalible and responding.</summary>
    Public Function ServerAvailable(server As String, instance As String,
                                    Optional database As String = "Main", Optional user As String = "sa", Optional pass As String = "<password>") As Boolean Implements IDatabaseQuery.ServerAvailable
        Dim connectionString As String
        Dim isAlive As Boolean = False
        ' Connect Timeout=5 caps the wait at five seconds. Example: "SRV" and "INST" give Data
        ' Source=SRV\INST.
        connectionString = String.Format("Data Source={0}\{1};Initial Catalog={2};User id={3};Password={4};Connect Timeout=5;", server, instance, database, user, pass)
        Using c As New SqlConnection(connectionString)
            Try
                c.Open()
                c.Close()
                c.Dispose()
                ' True only when Open succeeded.
                isAlive = True
            Catch ex As Exception
                'Do nothing on this just continue
            End Try
        End Using
        Return isAlive
    End Function

    ''' <summary>Returns a string list of all servers that can be connected to, all will be SQL but not all have our databases.</summary>
    Public Function GetServerList(beltanorOnly As Boolean) As List(Of String) Implements IDatabaseQuery.GetServerList
        Dim s As New List(Of String)
        ' Enumeration relies on network broadcast replies, so it can be slow and the list may
        ' be incomplete.
        Dim dt As DataTable = SqlDataSourceEnumerator.Instance.GetDataSources()
        For Each dr In dt.Rows
            ' A default instance has no InstanceName, so only the server name is used.
            Dim farg As String = dr("ServerName").ToString()
            If Utility.nz(dr("InstanceName"), "").ToString <> "" Then farg = String.Format("{0}\{1}", dr("ServerName"), dr("InstanceName"))
            ' With beltanorOnly set, only instances with that name, ignoring case, are kept.
            If Not beltanorOnly Or (Utility.nz(dr("InstanceName"), "").ToString.ToLower = "dormetrosystems") Then
                s.Add(farg)
            End If
        Next
        ' Sorted with the default string comparer.
        s.Sort()
        Return s
    End Function

End Class
