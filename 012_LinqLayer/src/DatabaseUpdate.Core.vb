Imports System.Data.SqlClient

''' <summary>
''' The core of the database update: the list of schema changes (the dbVersion resource), the
''' version stamp in tblDBVersion, adding missing tables, fields, values and indexes, the update
''' log and the progress window. SilentDatabaseUpdate drives it.
''' </summary>
''' <remarks>
''' The dbVersion resource is CSV text with a header row and the columns
''' Version, Table, Field, FieldType, FieldSize, IsUpdateQuery, IsIndex, IsValue, UpdateValue,
''' UpdateFilter. A row is one of: a field (FieldType is a FieldTypes code; FieldSize is the length
''' of a text field), an index (IsIndex 1: Field is the column list, UpdateValue the index name),
''' a value (IsValue 1: Field is the column list, UpdateValue the values; it is inserted unless a
''' row matches UpdateFilter) or an update query (IsUpdateQuery 1: see RunUpdateQueries).
''' </remarks>
Partial Public Class DatabaseUpdate
    Implements IDisposable

    Private Shared _silent As Boolean
    Private ReadOnly _hideProgress As Boolean

    ''' <summary>
    ''' silent: no progress window is shown. hideProgress: the window is closed once the version
    ''' is stamped.
    ''' </summary>
    Public Sub New(silent As Boolean, hideProgress As Boolean)
        _silent = silent
        _hideProgress = hideProgress
        processed = New List(Of String)
    End Sub

#Region "Versions"
    ''' <summary>
    ''' The highest version stamped in tblDBVersion, 0 for a database never stamped.
    ''' </summary>
    Public Function CheckDBVersion() As Double
        Return CDbl(nz(DLookup("MAX(fldVersion)", "tblDBVersion", ""), 0))
    End Function

    ''' <summary>
    ''' The highest version in the update list, 0 when the list is empty.
    ''' </summary>
    Public Function GetUpdateVersion(updates As DataTable) As Double
        If updates.Rows.Count = 0 Then Return 0
        Return updates.AsEnumerable.Max(Function(r) CDbl(r("Version")))
    End Function

    ''' <summary>
    ''' True when the update list goes beyond the database's version.
    ''' </summary>
    Public ReadOnly Property NeedsUpdates As Boolean
        Get
            Using updates = GetTableUpdates()
                Return CheckDBVersion() < GetUpdateVersion(updates)
            End Using
        End Get
    End Property

    ''' <summary>
    ''' Stamps the new version, with the program version and the counts of the changes made.
    ''' </summary>
    Public Sub UpdateVersionNumber(oldVersion As Double, newVersion As Double, tableAdds As Integer, fieldAdds As Integer, valueUpdates As Integer, queryUpdates As Integer, indexAdds As Integer)
        RunSQL("INSERT INTO tblDBVersion (fldVersion, fldDate, fldProgramVersion) VALUES (@p0, @p1, @p2)",
               New SqlParameter("@p0", newVersion), New SqlParameter("@p1", Date.Now), New SqlParameter("@p2", nz(AppVersion, "").ToString))
        WriteToUpdateLog(String.Format("Database updated from {0} to {1}: {2} tables, {3} fields, {4} values, {5} queries, {6} indexes",
                                       oldVersion, newVersion, tableAdds, fieldAdds, valueUpdates, queryUpdates, indexAdds))
        If _hideProgress Then CloseProgressForm()
    End Sub
#End Region

#Region "Update list"
    ''' <summary>
    ''' The update list read from the dbVersion resource; empty (with its columns) when there is
    ''' none.
    ''' </summary>
    Public Function GetTableUpdates() As DataTable
        Dim dt As New DataTable("Updates")
        dt.Columns.Add("Version", GetType(Double))
        For Each name In {"Table", "Field"}
            dt.Columns.Add(name, GetType(String))
        Next
        For Each name In {"FieldType", "FieldSize", "IsUpdateQuery", "IsIndex", "IsValue"}
            dt.Columns.Add(name, GetType(Integer))
        Next
        For Each name In {"UpdateValue", "UpdateFilter"}
            dt.Columns.Add(name, GetType(String))
        Next

        Dim text As String = My.Resources.dbVersion
        If String.IsNullOrWhiteSpace(text) Then Return dt
        Using parser As New FileIO.TextFieldParser(New IO.StringReader(text))
            parser.SetDelimiters(",")
            parser.HasFieldsEnclosedInQuotes = True
            Dim header As String() = parser.ReadFields()
            While Not parser.EndOfData
                Dim values As String() = parser.ReadFields()
                Dim row As DataRow = dt.NewRow()
                For i As Integer = 0 To Math.Min(header.Length, values.Length) - 1
                    Dim col = dt.Columns(header(i).Trim)
                    If col Is Nothing Then Continue For
                    If col.DataType Is GetType(String) Then
                        row(col) = values(i)
                    ElseIf values(i).Trim <> "" Then
                        row(col) = Convert.ChangeType(values(i).Trim, col.DataType, Globalization.CultureInfo.InvariantCulture)
                    End If
                Next
                For Each col As DataColumn In dt.Columns
                    If row.IsNull(col) Then row(col) = If(col.DataType Is GetType(String), CObj(""), CObj(0))
                Next
                dt.Rows.Add(row)
            End While
        End Using
        Return dt
    End Function

    Private Shared Function FieldRows(updates As DataTable, afterVersion As Double) As IEnumerable(Of DataRow)
        Return From r In updates.AsEnumerable
               Where CDbl(r("Version")) > afterVersion AndAlso CInt(r("FieldType")) > 0 AndAlso
                     CInt(r("IsUpdateQuery")) = 0 AndAlso CInt(r("IsIndex")) = 0 AndAlso CInt(r("IsValue")) = 0
    End Function

    Private Shared Function TableExists(table As String) As Boolean
        Return DCount("TABLE_NAME", "INFORMATION_SCHEMA.TABLES", "TABLE_NAME = @p0", New SqlParameter("@p0", table)) > 0
    End Function

    Private Shared Function FieldExists(table As String, field As String) As Boolean
        Return DCount("COLUMN_NAME", "INFORMATION_SCHEMA.COLUMNS", "TABLE_NAME = @p0 AND COLUMN_NAME = @p1", New SqlParameter("@p0", table), New SqlParameter("@p1", field)) > 0
    End Function

    ''' <summary>
    ''' The SQL Server column type of a field row.
    ''' </summary>
    Private Shared Function SqlFieldType(row As DataRow) As String
        Select Case CType(CInt(row("FieldType")), FieldTypes)
            Case FieldTypes.fType_Bool : Return "bit"
            Case FieldTypes.fType_Integer : Return "smallint"
            Case FieldTypes.fType_Long : Return "int"
            Case FieldTypes.fType_Currency : Return "money"
            Case FieldTypes.fType_Single : Return "real"
            Case FieldTypes.fType_Double : Return "float"
            Case FieldTypes.fType_DateTime : Return "datetime"
            Case FieldTypes.fType_Text
                Dim size As Integer = CInt(row("FieldSize"))
                Return If(size > 0, String.Format("nvarchar({0})", size), "nvarchar(255)")
            Case FieldTypes.fType_Binary : Return "varbinary(max)"
            Case FieldTypes.fType_Memo : Return "nvarchar(max)"
            Case FieldTypes.fType_GUID : Return "uniqueidentifier"
            Case FieldTypes.fType_AutoNumber : Return "int IDENTITY(1,1) PRIMARY KEY"
            Case Else
                Throw New InvalidOperationException(String.Format("Unknown field type {0} for {1}.{2}", row("FieldType"), row("Table"), row("Field")))
        End Select
    End Function
#End Region

#Region "Adding tables, fields, values and indexes"
    ''' <summary>
    ''' Creates each table that a field row newer than version names and the database lacks, with
    ''' all of its fields in the list. Returns the number of tables created.
    ''' </summary>
    Public Function AddTables(version As Double, updates As DataTable) As Integer
        Dim count As Integer = 0
        ' A new database (no tblDBVersion yet): the Tables script creates every table, States and
        ' averyLabels fill the state list and the preset label layouts.
        If Not TableExists("tblDBVersion") Then
            Dim tables As String() = ParseTuningScript(My.Resources.Tables)
            RunCompoundScript("Creating the database tables", tables)
            RunCompoundScript("Adding the states", ParseTuningScript(My.Resources.States))
            RunCompoundScript("Adding the label layouts", ParseTuningScript(My.Resources.averyLabels))
            count = tables.Count(Function(s) s.Contains("CREATE TABLE"))
        End If
        For Each table In FieldRows(updates, version).Select(Function(r) CStr(r("Table"))).Distinct.ToList
            If TableExists(table) Then Continue For
            Dim columns = From r In FieldRows(updates, 0) Where CStr(r("Table")) = table
                          Select String.Format("[{0}] {1}", r("Field"), SqlFieldType(r))
            Dim sql As String = String.Format("CREATE TABLE [{0}] ({1})", table, String.Join(", ", columns))
            WriteToUpdateLog(sql)
            RunSQL(sql)
            count += 1
        Next
        Return count
    End Function

    ''' <summary>
    ''' Adds each field newer than version that its (existing) table lacks. Returns the number
    ''' added.
    ''' </summary>
    Public Function AddFields(version As Double, updates As DataTable) As Integer
        Dim count As Integer = 0
        For Each r In FieldRows(updates, version).ToList
            Dim table As String = CStr(r("Table")), field As String = CStr(r("Field"))
            If Not TableExists(table) OrElse FieldExists(table, field) Then Continue For
            Dim sql As String = String.Format("ALTER TABLE [{0}] ADD [{1}] {2}", table, field, SqlFieldType(r))
            WriteToUpdateLog(sql)
            RunSQL(sql)
            count += 1
        Next
        Return count
    End Function

    ''' <summary>
    ''' Inserts each value row newer than version, unless a row already matches its UpdateFilter.
    ''' Returns the number inserted.
    ''' </summary>
    Public Function AddValues(version As Double, updates As DataTable) As Integer
        Dim count As Integer = 0
        For Each r In updates.AsEnumerable.Where(Function(x) CDbl(x("Version")) > version AndAlso CInt(x("IsValue")) <> 0).ToList
            Dim table As String = CStr(r("Table"))
            Dim filter As String = CStr(r("UpdateFilter"))
            If filter <> "" AndAlso DCount("*", table, filter) > 0 Then Continue For
            Dim sql As String = String.Format("INSERT INTO [{0}] ({1}) VALUES ({2})", table, r("Field"), r("UpdateValue"))
            WriteToUpdateLog(sql)
            RunSQL(sql)
            count += 1
        Next
        Return count
    End Function

    ''' <summary>
    ''' Creates each index row newer than version. An index that already exists counts as
    ''' created; any other failure is logged. Returns the number created.
    ''' </summary>
    Public Function AddIndexes(version As Double, updates As DataTable) As Integer
        Dim count As Integer = 0
        For Each r In updates.AsEnumerable.Where(Function(x) CDbl(x("Version")) > version AndAlso CInt(x("IsIndex")) <> 0).ToList
            Dim sql As String = String.Format("CREATE INDEX [{0}] ON [{1}] ({2})", r("UpdateValue"), r("Table"), r("Field"))
            Dim sqlError As Exception = Nothing
            If ScalarConnection.TryRunSql(sql, sqlError) OrElse sqlError.Message.Contains("already exists") Then
                count += 1
            Else
                WriteToUpdateLog(String.Format("Error in AddIndexes : {0} : {1}", sql, sqlError.Message))
            End If
        Next
        Return count
    End Function

    ''' <summary>
    ''' Creates any table and adds any field of the whole list that the database lacks, whatever
    ''' its version says.
    ''' </summary>
    Public Sub FindAndFixMissingFields(updates As DataTable)
        Dim tables As Integer = AddTables(0, updates)
        Dim fields As Integer = AddFields(0, updates)
        If tables + fields > 0 Then WriteToUpdateLog(String.Format("Missing items added: {0} tables, {1} fields", tables, fields))
    End Sub
#End Region

#Region "Log and progress"
    ''' <summary>
    ''' Appends a time-stamped line to DatabaseUpdate.log in the program's data folder.
    ''' </summary>
    Public Shared Sub WriteToUpdateLog(message As String)
        Dim path As String = IO.Path.Combine(GetOTAppDataDirectory().FullName, "DatabaseUpdate.log")
        IO.File.AppendAllText(path, String.Format("{0:yyyy-MM-dd HH:mm:ss} {1}{2}", Date.Now, message, Environment.NewLine))
    End Sub

    ''' <summary>
    ''' Shows the shared progress window, unless the update is silent or DisableUI is set.
    ''' </summary>
    Public Shared Sub ReportProgress(caption As String, maximum As Integer, value As Integer)
        If _silent OrElse DisableUI Then Return
        If status Is Nothing OrElse status.IsDisposed Then status = New ProgressForm
        status.StartUpdateProgress(caption, maximum, value, True, True)
    End Sub
#End Region

End Class
