' Runs schema and maintenance work against the SQL Server database: a fixed batch of indexes and
' statistics, tuning and install scripts stored as resources and split into batches by
' ParseTuningScript, default values for document category columns, column type changes, and a
' table-by-table integrity check. The integrity check reads sp_who through GetAllConnections and
' gets this session's id from GetMySPID. KillAllSPIDs then ends the other sessions on the target
' database, and RunIntegrityCheck switches the database to single-user, runs DBCC CHECKTABLE with
' repair on each user table and switches it back to multi-user. Disposing the object writes
' OriginalEmployeeID back to RegistrySettings.EmployeeID when it is nonzero.
Imports System.Data.SqlClient
Imports LinqLayer.LinqModel.DataContext

Partial Public Class DatabaseUpdate
    Implements IDisposable
    ''' <summary>
    ''' When this holds a nonzero value, Dispose copies it back into RegistrySettings.EmployeeID;
    ''' zero means Dispose leaves that setting alone.
    ''' </summary>
    Private OriginalEmployeeID As Integer

    <CustomFunction(IsCustomFunction:=True, IsVisible:=True, Description:="Adds indexes and statistics to greatly enhance query performance of the WIP queries")>
    Private Sub AddWipIndexes()
        ' Statements are kept in execution order, and SET ANSI_PADDING ON comes first so that it
        ' precedes every CREATE INDEX and CREATE STATISTICS that follows. The entries cover
        ' tblTimeCard, tblProjectDescriptions, tblInvoice, tblContacts, tblProject,
        ' tblTimeCardExpense, tblTimeCardMileage and tblEmployees.
        Dim sqls() As String = { _
                "SET ANSI_PADDING ON", _
                "CREATE NONCLUSTERED INDEX [_dta_index_tblTimeCard_9_770101784__K10_K13_K1_K17_K6_K2_K4_K3_K5_9_11_12_14_19_20] ON [dbo].[tblTimeCard] ( [fldTimeCardDate] ASC, [fldTimeCardBillable] ASC, [fldTimeCardID] ASC, [fldTimeCardInvoiceCodeID] ASC, [fldTimeCardWorkCodeID] ASC, [fldTimeCardContactID] ASC, [fldTimeCardEmployeeID] ASC, [fldTimeCardInvoiceID] ASC, [fldTimeCardProjectID] ASC ) INCLUDE ( [fldTimeCardTotalTime], [fldTimeCardNote], [fldTimeCardBillableTime], [fldTimeCardBillableRate], [fldTimeCardMarkUpHrs], [fldTimeCardMarkUpDollars]) WITH (SORT_IN_TEMPDB = OFF, DROP_EXISTING = OFF, ONLINE = OFF) ON [PRIMARY]", _
                "CREATE NONCLUSTERED INDEX [_dta_index_tblTimeCard_9_770101784__K1_K2] ON [dbo].[tblTimeCard] ( [fldTimeCardID] ASC, [fldTimeCardContactID] ASC )WITH (SORT_IN_TEMPDB = OFF, DROP_EXISTING = OFF, ONLINE = OFF) ON [PRIMARY]", _
                "CREATE STATISTICS [_dta_stat_770101784_1_10] ON [dbo].[tblTimeCard]([fldTimeCardID], [fldTimeCardDate])", _
                "CREATE STATISTICS [_dta_stat_770101784_17_10_13] ON [dbo].[tblTimeCard]([fldTimeCardInvoiceCodeID], [fldTimeCardDate], [fldTimeCardBillable])", _
                "CREATE STATISTICS [_dta_stat_770101784_6_10_13_1] ON [dbo].[tblTimeCard]([fldTimeCardWorkCodeID], [fldTimeCardDate], [fldTimeCardBillable], [fldTimeCardID])", _
                "CREATE STATISTICS [_dta_stat_770101784_5_10_13_1] ON [dbo].[tblTimeCard]([fldTimeCardProjectID], [fldTimeCardDate], [fldTimeCardBillable], [fldTimeCardID])", _
                "CREATE STATISTICS [_dta_stat_770101784_2_10_13_1] ON [dbo].[tblTimeCard]([fldTimeCardContactID], [fldTimeCardDate], [fldTimeCardBillable], [fldTimeCardID])", _
                "CREATE STATISTICS [_dta_stat_770101784_3_10_13_1] ON [dbo].[tblTimeCard]([fldTimeCardInvoiceID], [fldTimeCardDate], [fldTimeCardBillable], [fldTimeCardID])", _
                "CREATE STATISTICS [_dta_stat_770101784_4_10_13_1_17] ON [dbo].[tblTimeCard]([fldTimeCardEmployeeID], [fldTimeCardDate], [fldTimeCardBillable], [fldTimeCardID], [fldTimeCardInvoiceCodeID])", _
                "CREATE STATISTICS [_dta_stat_770101784_10_13_1_17_3_2_4] ON [dbo].[tblTimeCard]([fldTimeCardDate], [fldTimeCardBillable], [fldTimeCardID], [fldTimeCardInvoiceCodeID], [fldTimeCardInvoiceID], [fldTimeCardContactID], [fldTimeCardEmployeeID])", _
                "CREATE STATISTICS [_dta_stat_770101784_13_1_2_4_6_3_17] ON [dbo].[tblTimeCard]([fldTimeCardBillable], [fldTimeCardID], [fldTimeCardContactID], [fldTimeCardEmployeeID], [fldTimeCardWorkCodeID], [fldTimeCardInvoiceID], [fldTimeCardInvoiceCodeID])", _
                "CREATE STATISTICS [_dta_stat_770101784_2_1_4_6_3_17_10] ON [dbo].[tblTimeCard]([fldTimeCardContactID], [fldTimeCardID], [fldTimeCardEmployeeID], [fldTimeCardWorkCodeID], [fldTimeCardInvoiceID], [fldTimeCardInvoiceCodeID], [fldTimeCardDate])", _
                "CREATE STATISTICS [_dta_stat_770101784_1_2_4_6_3_17_5_10] ON [dbo].[tblTimeCard]([fldTimeCardID], [fldTimeCardContactID], [fldTimeCardEmployeeID], [fldTimeCardWorkCodeID], [fldTimeCardInvoiceID], [fldTimeCardInvoiceCodeID], [fldTimeCardProjectID], [fldTimeCardDate])", _
                "CREATE STATISTICS [_dta_stat_770101784_10_13_1_17_5_2_4_6] ON [dbo].[tblTimeCard]([fldTimeCardDate], [fldTimeCardBillable], [fldTimeCardID], [fldTimeCardInvoiceCodeID], [fldTimeCardProjectID], [fldTimeCardContactID], [fldTimeCardEmployeeID], [fldTimeCardWorkCodeID])", _
                "CREATE STATISTICS [_dta_stat_770101784_10_13_1_17_2_4_6_3_5] ON [dbo].[tblTimeCard]([fldTimeCardDate], [fldTimeCardBillable], [fldTimeCardID], [fldTimeCardInvoiceCodeID], [fldTimeCardContactID], [fldTimeCardEmployeeID], [fldTimeCardWorkCodeID], [fldTimeCardInvoiceID], [fldTimeCardProjectID])", _
                "CREATE NONCLUSTERED INDEX [_dta_index_tblProjectDescriptions_9_549576996__K1_2] ON [dbo].[tblProjectDescriptions] ( [fldProjectID] ASC ) INCLUDE ( [ProjectDesc]) WITH (SORT_IN_TEMPDB = OFF, DROP_EXISTING = OFF, ONLINE = OFF) ON [PRIMARY]", _
                "CREATE NONCLUSTERED INDEX [_dta_index_tblInvoice_9_578101100__K4D_K23_1_2_7] ON [dbo].[tblInvoice] ( [fldInvoiceDate] DESC, [fldInvoiceStatusID] ASC ) INCLUDE ( [fldInvoiceID], [fldInvoiceContactID], [fldInvoiceAmount]) WITH (SORT_IN_TEMPDB = OFF, DROP_EXISTING = OFF, ONLINE = OFF) ON [PRIMARY]", _
                "CREATE NONCLUSTERED INDEX [_dta_index_tblInvoice_9_578101100__K1_K23] ON [dbo].[tblInvoice] ( [fldInvoiceID] ASC, [fldInvoiceStatusID] ASC )WITH (SORT_IN_TEMPDB = OFF, DROP_EXISTING = OFF, ONLINE = OFF) ON [PRIMARY]", _
                "CREATE STATISTICS [_dta_stat_578101100_1_2] ON [dbo].[tblInvoice]([fldInvoiceID], [fldInvoiceContactID])", _
                "CREATE STATISTICS [_dta_stat_578101100_2_23_4] ON [dbo].[tblInvoice]([fldInvoiceContactID], [fldInvoiceStatusID], [fldInvoiceDate])", _
                "CREATE STATISTICS [_dta_stat_578101100_2_23_1_4] ON [dbo].[tblInvoice]([fldInvoiceContactID], [fldInvoiceStatusID], [fldInvoiceID], [fldInvoiceDate])", _
                "CREATE NONCLUSTERED INDEX [_dta_index_tblContacts_9_542624976__K1_3_23_32_34] ON [dbo].[tblContacts] ( [fldContactID] ASC ) INCLUDE ( [fldCompanyName], [fldAccountNumber], [fldAssignedEmpID], [fldEntityTypeID]) WITH (SORT_IN_TEMPDB = OFF, DROP_EXISTING = OFF, ONLINE = OFF) ON [PRIMARY]", _
                "CREATE NONCLUSTERED INDEX [_dta_index_tblContacts_9_542624976__K243_1_3_23] ON [dbo].[tblContacts] ( [fldBillingContactID] ASC ) INCLUDE ( [fldContactID], [fldCompanyName], [fldAccountNumber]) WITH (SORT_IN_TEMPDB = OFF, DROP_EXISTING = OFF, ONLINE = OFF) ON [PRIMARY]", _
                "CREATE NONCLUSTERED INDEX [_dta_index_tblContacts_9_542624976__K1_169] ON [dbo].[tblContacts] ( [fldContactID] ASC ) INCLUDE ( [fldCompanyID]) WITH (SORT_IN_TEMPDB = OFF, DROP_EXISTING = OFF, ONLINE = OFF) ON [PRIMARY]", _
                "CREATE NONCLUSTERED INDEX [_dta_index_tblContacts_9_542624976__K1] ON [dbo].[tblContacts] ( [fldContactID] ASC ) WITH (SORT_IN_TEMPDB = OFF, DROP_EXISTING = OFF, ONLINE = OFF) ON [PRIMARY]", _
                "CREATE STATISTICS [_dta_stat_542624976_1_169] ON [dbo].[tblContacts]([fldContactID], [fldCompanyID])", _
                "CREATE STATISTICS [_dta_stat_542624976_34_1_169] ON [dbo].[tblContacts]([fldEntityTypeID], [fldContactID], [fldCompanyID])", _
                "CREATE STATISTICS [_dta_stat_542624976_1_34_32_243] ON [dbo].[tblContacts]([fldContactID], [fldEntityTypeID], [fldAssignedEmpID], [fldBillingContactID])", _
                "CREATE STATISTICS [_dta_stat_542624976_32_1_169_34] ON [dbo].[tblContacts]([fldAssignedEmpID], [fldContactID], [fldCompanyID], [fldEntityTypeID])", _
                "CREATE STATISTICS [_dta_stat_542624976_1_243_169_34_32] ON [dbo].[tblContacts]([fldContactID], [fldBillingContactID], [fldCompanyID], [fldEntityTypeID], [fldAssignedEmpID])", _
                "CREATE NONCLUSTERED INDEX [_dta_index_tblProject_9_258099960__K1_K13_14_107] ON [dbo].[tblProject] ( [fldProjectID] ASC, [fldProjectCurrentStatusID] ASC ) INCLUDE ( [fldProjectCompleted], [fldEstimateRetailDollars]) WITH (SORT_IN_TEMPDB = OFF, DROP_EXISTING = OFF, ONLINE = OFF) ON [PRIMARY]", _
                "CREATE NONCLUSTERED INDEX [_dta_index_tblTimeCardExpense_9_1250103494__K2_K6_K5_4_11] ON [dbo].[tblTimeCardExpense] ( [fldTCExpenseTimeCardID] ASC, [fldTCExpenseBillable] ASC, [fldTCExpenseCodeID] ASC ) INCLUDE ( [fldTCExpenseAmount], [fldTCExpenseMarkupAmt]) WITH (SORT_IN_TEMPDB = OFF, DROP_EXISTING = OFF, ONLINE = OFF) ON [PRIMARY]", _
                "CREATE STATISTICS [_dta_stat_1250103494_5_2] ON [dbo].[tblTimeCardExpense]([fldTCExpenseCodeID], [fldTCExpenseTimeCardID])", _
                "CREATE STATISTICS [_dta_stat_1250103494_6_5_2] ON [dbo].[tblTimeCardExpense]([fldTCExpenseBillable], [fldTCExpenseCodeID], [fldTCExpenseTimeCardID])", _
                "CREATE NONCLUSTERED INDEX [_dta_index_tblTimeCardMileage_9_1410104064__K8_K2_5_6_7] ON [dbo].[tblTimeCardMileage] ( [fldTCMileageBillable] ASC, [fldTCMileageTimeCardID] ASC ) INCLUDE ( [fldTCMileageTotal], [fldTCMileageCostPerMile], [fldTCMileageFlatRate]) WITH (SORT_IN_TEMPDB = OFF, DROP_EXISTING = OFF, ONLINE = OFF) ON [PRIMARY]", _
                "CREATE NONCLUSTERED INDEX [_dta_index_tblEmployees_9_162099618__K1_3_4_67_134_144] ON [dbo].[tblEmployees] ( [fldEmployeeID] ASC ) INCLUDE ( [fldFirstName], [fldLastName], [fldMiddleInitial], [FullName], [fldEmployeeBurden]) WITH (SORT_IN_TEMPDB = OFF, DROP_EXISTING = OFF, ONLINE = OFF) ON [PRIMARY]", _
                "CREATE NONCLUSTERED INDEX [_dta_index_tblEmployees_9_162099618__K1_134] ON [dbo].[tblEmployees] ( [fldEmployeeID] ASC ) INCLUDE ( [FullName]) WITH (SORT_IN_TEMPDB = OFF, DROP_EXISTING = OFF, ONLINE = OFF) ON [PRIMARY]" _
            }

        ' The whole array goes to RunCompoundScript as one job under a single title, in the same
        ' order as the array above.
        RunCompoundScript("Adding WIP Related Indexes and Statistics....", sqls)

    End Sub

    ''' <summary>
    ''' Splits a script on lines that hold only GO and turns each batch into a single line. For
    ''' example, "A" + newline + "GO" + newline + "B" becomes "A" + newline + "GO" + newline + "B" +
    ''' newline at the first step, splits into "A" and "B" + newline, and the newline is then
    ''' replaced, giving "A" and "B ".
    ''' </summary>
    <CustomFunction(IsCustomFunction:=False, IsVisible:=False)>
    Private Function ParseTuningScript(script As String) As String()
        ' The extra trailing newline lets a GO on the script's last line match the separator
        ' pattern, which needs a newline on both sides.
        script &= vbNewLine
        ' Upper-case separator lines are lowered so one Split pattern handles both spellings; only
        ' "GO" and "go" are matched, not "Go", and a GO on the very first line has no newline
        ' before it and is not treated as a separator.
        script = script.Replace(vbNewLine & "GO" & vbNewLine, vbNewLine & "go" & vbNewLine)
        ' RemoveEmptyEntries drops the empty pieces left by consecutive GO lines or by a separator
        ' at the end of the script.
        Dim lines As String() = script.Split(New String() {vbNewLine & "go" & vbNewLine}, StringSplitOptions.RemoveEmptyEntries)
        For i As Integer = 0 To lines.Length - 1
            ' Newlines become spaces so each batch runs as one line. The double-space replacement
            ' is a single pass, so four spaces shrink to two and not to one.
            lines(i) = lines(i).Replace(vbNewLine, " ").Replace("  ", " ")
        Next
        Return lines
    End Function

    <CustomFunction(IsCustomFunction:=True, IsVisible:=True)>
    Private Sub database_tuning_001()
        ' Each tuning routine follows this pattern: it reads its own resource script, splits it
        ' into batches and hands them with a numbered title to RunCompoundScript.
        Dim sqls As String() = ParseTuningScript(My.Resources.database_tuning_001)
        Dim title As String = "Database Tuning Routine 001"

        RunCompoundScript(title, sqls)
    End Sub

    <CustomFunction(IsCustomFunction:=True, IsVisible:=True)>
    Private Sub database_tuning_002()
        Dim sqls As String() = ParseTuningScript(My.Resources.database_tuning_002)
        Dim title As String = "Database Tuning Routine 002"

        RunCompoundScript(title, sqls)
    End Sub

    <CustomFunction(IsCustomFunction:=True, IsVisible:=True)>
    Private Sub database_tuning_003()
        Dim sqls As String() = ParseTuningScript(My.Resources.database_tuning_003)
        Dim title As String = "Database Tuning Routine 003"

        RunCompoundScript(title, sqls)
    End Sub

    <CustomFunction(IsCustomFunction:=True, IsVisible:=True)>
    Private Sub database_tuning_004()
        Dim sqls As String() = ParseTuningScript(My.Resources.database_tuning_004)
        Dim title As String = "Database Tuning Routine 004"

        RunCompoundScript(title, sqls)
    End Sub

    <CustomFunction(IsCustomFunction:=True, IsVisible:=True)>
    Private Sub database_tuning_005()
        Dim sqls As String() = ParseTuningScript(My.Resources.database_tuning_005)
        Dim title As String = "Database Tuning Routine 005"

        RunCompoundScript(title, sqls)
    End Sub

    <CustomFunction(IsCustomFunction:=True, IsVisible:=True)>
    Private Sub database_tuning_006()
        Dim sqls As String() = ParseTuningScript(My.Resources.database_tuning_006)
        Dim title As String = "Database Tuning Routine 006"

        RunCompoundScript(title, sqls)
    End Sub

    <CustomFunction(IsCustomFunction:=True, IsVisible:=True, Description:="Installs the DB and Index Maintenance Routines")>
    Private Sub InstallHollingren()
        Using conn As New SqlConnection(GetSQLConnectionString(120))
        conn.Open()
        ' Only the existence of an object named DatabaseIntegrityCheck is checked; when it exists,
        ' the install script is skipped entirely.
        Dim cmd As New SqlCommand("SELECT isnull(name, '') as name FROM sys.sysobjects WHERE name = 'DatabaseIntegrityCheck'", conn)
        ' When no row matches, ExecuteScalar returns Nothing, the comparison is False and the
        ' install goes ahead. Leaving through Exit Sub still disposes the connection because it is
        ' inside the Using block.
        If cmd.ExecuteScalar = "DatabaseIntegrityCheck" Then Exit Sub
        ' Each batch from the install resource runs on the same command and connection, in script
        ' order; the first batch that throws stops the loop.
        Dim mySqls As String() = ParseTuningScript(My.Resources.Install)
        For Each s In mySqls
            cmd.CommandText = s
            cmd.ExecuteNonQuery()
        Next
        End Using
    End Sub

    <CustomFunction(IsCustomFunction:=True, IsVisible:=True, Description:="Sets the Document Category fields to their default values")>
    Private Sub SetDocumentCategoryDefaults()
        Using conn As New SqlConnection(GetSQLConnectionString(120))
        conn.Open()
        ' All rows are read into a DataTable and the reader is closed before any UPDATE runs, so
        ' the updates never overlap an open reader.
        Dim cmd As New SqlCommand("SELECT fldCompanyID, fldNote2DocumentCategory, fldToDo2DocumentCategory, fldCall2DocumentCategory, fldAppt2DocumentCategory FROM tblMyCompanyInfo2", conn)
        Dim dt As New DataTable
        Using r = cmd.ExecuteReader
            dt.Load(r)
        End Using

        ' One category value, looked up once by its name, serves as the fallback for all four
        ' columns on every row.
        Dim defaultCategory As Integer = GetCategoryFromString("Events", True)

        For Each r As DataRow In dt.Rows
            Dim ID As Integer = r("fldCompanyID")
            ' A null column comes through nz as 0 and is then treated the same as a stored 0. For
            ' example, a row holding 7 and NULL keeps 7 and gets the default for the second
            ' column.
            Dim note2 As Integer = nz(r("fldNote2DocumentCategory"), 0)
            If note2 = 0 Then note2 = defaultCategory
            Dim todo2 As Integer = nz(r("fldToDo2DocumentCategory"), 0)
            Dim call2 As Integer = nz(r("fldCall2DocumentCategory"), 0)
            Dim appt2 As Integer = nz(r("fldAppt2DocumentCategory"), 0)
            If todo2 = 0 Then todo2 = defaultCategory
            If call2 = 0 Then call2 = defaultCategory
            If appt2 = 0 Then appt2 = defaultCategory

            ' Every row is written back, including rows whose four values were already nonzero; in
            ' that case the UPDATE just rewrites the same values.
            RunSQL("UPDATE tblMyCompanyInfo2 SET fldNote2DocumentCategory = {0}, fldToDo2DocumentCategory = {1}, fldCall2DocumentCategory = {2}, fldAppt2DocumentCategory = {3} WHERE fldCompanyID = {4}".FormatA(note2, todo2, call2, appt2, ID))
        Next
        End Using
    End Sub

    Private Sub FixPortalAPIKeyField()
        ' Redefines the column as nvarchar(100); SQL Server rejects the change if any existing
        ' value is longer than the new size.
        RunSQL("alter table tblMyCompanyInfo2 alter column PortalApiKey nvarchar(100)")
    End Sub

    Private Sub FixContactUpdateQueue()
        ' Redefines the zip code column as nvarchar(30); as above, existing values must fit the
        ' new length.
        RunSQL("alter table tblContactUpdateQueue alter column fldZipCode nvarchar(30)")
    End Sub

    Private Sub RunDatabaseIntegrityCheck()
        Dim conn As New SqlConnection(GetSQLConnectionString(120))
        Dim cmd As New SqlCommand
        conn.Open()
        ' Arguments are evaluated left to right, so GetAllConnections runs sp_who on the shared
        ' command before GetMySPID reuses it for SELECT @@spid. Because GetMySPID returns an
        ' Integer, the Integer overload of KillAllSPIDs is chosen.
        Try

        ' Get the list of SPIDs and kill them, except for this one
        KillAllSPIDs(conn, cmd, GetAllConnections(conn, cmd), "PelriNorPro", GetMySPID(conn, cmd))

        ' Other sessions on PelriNorPro are killed before this, because SET SINGLE_USER without
        ' a termination clause waits for them to disconnect. Only sessions whose sp_who dbname
        ' equals "PelriNorPro" are killed, and this connection's own spid is excluded.
        RunIntegrityCheck(conn, cmd)

        Finally
        ' The connection is closed in Finally so that it is released even when killing sessions or
        ' the check throws; Open runs before the Try, so a failed Open leaves nothing to close.
        conn.Close()
        conn.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' The table list is read completely and the reader closed first, because the same connection
    ''' then runs the ALTER DATABASE and DBCC commands, and a connection cannot run another command
    ''' while a reader is open on it.
    ''' </summary>
    Private Sub RunIntegrityCheck(conn As SqlClient.SqlConnection, cmd As SqlClient.SqlCommand)
        ' xtype 'U' limits the list to user tables, so system tables are not checked.
        Dim sSql As String = "SELECT name FROM sysobjects WHERE xtype = 'U'"
        cmd.CommandText = sSql
        cmd.CommandType = CommandType.Text
        Dim dr As SqlClient.SqlDataReader = cmd.ExecuteReader
        Dim tables As New List(Of String)
        While dr.Read
            tables.Add(dr("name"))
        End While
        dr.Close()
        cmd.Dispose()
        Try
            DebugPrint("Setting PelriNorPro database to SINGLE_USER")
            ' DBCC repair options such as REPAIR_REBUILD require the database to be in single-user
            ' mode, which is why this switch comes before the table loop.
            cmd = New SqlCommand("ALTER DATABASE PelriNorPro SET SINGLE_USER;", conn)
            cmd.CommandType = CommandType.Text
            cmd.ExecuteNonQuery()
            cmd.Dispose()
            DisplayStatusText("Database 'PelriNorPro' set to SINGLE_USER", "Database Integrity Check")

            For Each t In tables
                Try
                    DebugPrint("Running CHECKTABLE on " & t)
                    DisplayStatusText(String.Format("Checking Table '{0}' - ", t), "Database Integrity Check")
                    ' A closing bracket in a table name is doubled so the name stays inside its
                    ' brackets; for example, a table called a]b is written as [a]]b].
                    cmd = New SqlCommand(String.Format("DBCC CHECKTABLE ([{0}], REPAIR_REBUILD) WITH ALL_ERRORMSGS;", t.Replace("]", "]]")), conn)
                    cmd.CommandType = CommandType.Text
                    cmd.ExecuteNonQuery()
                    cmd.Dispose()
                Catch ex As Exception
                    DebugPrint("Error: " & ex.Message)
                End Try

            Next
            DebugPrint("Setting PelriNorPro database to MULTI_USER")
            ' Returns the database to multi-user once every table has been tried, whether or not
            ' individual checks failed.
            cmd = New SqlCommand("ALTER DATABASE PelriNorPro SET MULTI_USER;", conn)
            cmd.CommandType = CommandType.Text
            cmd.ExecuteNonQuery()
            cmd.Dispose()
            DisplayStatusText("Database 'PelriNorPro' set to MULTI_USER", "Database Integrity Check")

        Catch ex As Exception
            DebugPrint("Error: " & ex.Message)
        End Try
    End Sub

    Private Function GetMySPID(conn As SqlClient.SqlConnection, cmd As SqlClient.SqlCommand) As Integer
        cmd.CommandType = CommandType.Text
        cmd.CommandText = "SELECT @@spid"
        Return cmd.ExecuteScalar
    End Function

    Private Function GetAllConnections(conn As SqlClient.SqlConnection, cmd As SqlClient.SqlCommand) As Dictionary(Of Integer, String)
        DisplayStatusText("Gathering all Database Connections...", "Database Integrity Check")
        ' sp_who returns one row per session, with the columns spid and dbname that the loop below
        ' reads.
        cmd.CommandType = CommandType.StoredProcedure
        cmd.CommandText = "sp_who"

        Dim r As SqlDataReader = cmd.ExecuteReader
        Dim dt As New DataTable
        dt.Load(r)
        r.Close()

        Dim l As New Dictionary(Of Integer, String)
        For Each row As DataRow In dt.Rows
            ' If sp_who returns more than one row for the same spid, the last row's value is kept. A null
            ' dbname is stored as "NULL", so it never matches the database name passed to
            ' KillAllSPIDs.
            l(row("spid")) = nz(row("dbname"), "NULL")
        Next
        Return l
    End Function

    ''' <summary>
    ''' Kills every session whose recorded database equals dbname, except those whose ids are in
    ''' exceptions. The comparison is ordinary string equality, so sessions recorded as "NULL" or
    ''' under another database are left running.
    ''' </summary>
    Private Sub KillAllSPIDs(conn As SqlClient.SqlConnection, cmd As SqlClient.SqlCommand, spids As Dictionary(Of Integer, String), dbname As String, exceptions As List(Of Integer))
        Dim sql As String = "kill {0}"
        For Each i In spids
            If i.Value = dbname AndAlso (Not exceptions.Contains(i.Key)) Then
                DebugPrint("Killing SPID " & i.Key)
                ' The spid comes from the Integer dictionary key, so the formatted text is always
                ' "kill" followed by a number, for example "kill 57".
                cmd.CommandText = String.Format(sql, i.Key)
                cmd.CommandType = CommandType.Text
                cmd.ExecuteNonQuery()
                DisplayStatusText("Killing SPID " & i.Key, "Database Integrity Check")
            End If
        Next
    End Sub

    ''' <summary>
    ''' Same as the list overload, but with a single spid to spare; RunDatabaseIntegrityCheck uses
    ''' it to keep its own session alive.
    ''' </summary>
    Private Sub KillAllSPIDs(conn As SqlClient.SqlConnection, cmd As SqlClient.SqlCommand, spids As Dictionary(Of Integer, String), dbname As String, exceptions As Integer)
        Dim sql As String = "kill {0}"
        For Each i In spids
            If i.Value = dbname AndAlso (Not exceptions.Equals(i.Key)) Then
                DebugPrint("Killing SPID " & i.Key)
                cmd.CommandText = String.Format(sql, i.Key)
                cmd.CommandType = CommandType.Text
                cmd.ExecuteNonQuery()
                DisplayStatusText("Killing SPID " & i.Key, "Database Integrity Check")
            End If
        Next
    End Sub

    ''' <summary>
    ''' Maps True to 1 and False to 0, the form used for bit values in SQL text.
    ''' </summary>
    Private Function BOOL(b As Boolean) As Integer
        If b Then Return 1
        Return 0
    End Function

#Region "IDisposable Support"

    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' The flag makes repeated Dispose calls harmless: the employee id is restored only once.
        If Not Me.disposedValue Then
            If disposing Then
                ' A zero OriginalEmployeeID is skipped, so RegistrySettings.EmployeeID keeps its
                ' current value.
                If OriginalEmployeeID <> 0 Then
                    RegistrySettings.EmployeeID = OriginalEmployeeID
                End If
            End If
        End If
        Me.disposedValue = True
    End Sub


    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        ' No finalizer is declared in this class; the call still follows the standard disposable
        ' pattern so a derived class's finalizer is not run after an explicit Dispose.
        GC.SuppressFinalize(Me)
    End Sub

#End Region

End Class
