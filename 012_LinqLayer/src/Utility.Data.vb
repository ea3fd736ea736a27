Imports System.Data.SqlClient

''' <summary>
''' The data-access half of Utility: the connection string built from RegistrySettings, and the
''' DLookup/RunSQL family, which hands every statement to ScalarConnection (and so to the active
''' IDatabaseQuery) rather than opening its own connections.
''' </summary>
Partial Public Module Utility

#Region "Connection string"
    Public Enum ConnCmdTimeout
        [DEFAULT] = 120
    End Enum

    Public Enum ConnectionTimeoutValues
        RegX = 120
    End Enum

    ''' <summary>
    ''' The name every connection of this library gives SQL Server as its Application Name.
    ''' DatabaseQuery.GetServerConnections and EmployeeManager find this program's sessions by it.
    ''' </summary>
    Public ReadOnly otAppName As String = "PelriNor"

    ''' <summary>
    ''' Set by DatabaseQuery.ResetConnection when the database is changed.
    ''' </summary>
    Public AppVersion As String

    Private _sqlConnectionString As String
    Private _overrideSqlConnectionString As String
    Private scalarSqlConn As SqlConnection

    ''' <summary>
    ''' Services that keep their SQL settings elsewhere (a company's registry folder or a config
    ''' file) hand in the whole string once; every later GetSQLConnectionString starts from it.
    ''' </summary>
    Public Sub ForceOverrideSQLConnectionString(connectionString As String)
        _overrideSqlConnectionString = connectionString
    End Sub

    ''' <summary>
    ''' Drops the string built from the registry so the next call reads the settings again.
    ''' </summary>
    Public Sub ResetConnectionString()
        _sqlConnectionString = Nothing
    End Sub

    ''' <summary>
    ''' The connection string with the given connect timeout in seconds. Server, instance,
    ''' database, user and password come from RegistrySettings unless a string was forced.
    ''' </summary>
    Public Function GetSQLConnectionString(Optional timeout As Integer = 120) As String
        Dim builder As New SqlConnectionStringBuilder(BaseConnectionString()) With {
            .ConnectTimeout = timeout
        }
        Return builder.ConnectionString
    End Function

    Public Function GetNonMarsSqlConnectionString(Optional timeout As Integer = 120) As String
        Dim builder As New SqlConnectionStringBuilder(GetSQLConnectionString(timeout)) With {
            .MultipleActiveResultSets = False
        }
        Return builder.ConnectionString
    End Function

    Private Function BaseConnectionString() As String
        If Not String.IsNullOrEmpty(_overrideSqlConnectionString) Then Return _overrideSqlConnectionString
        If _sqlConnectionString Is Nothing Then
            Dim server As String = RegistrySettings.SQLServer
            If RegistrySettings.OverrideDNSWithIP Then server = GetIPFromHostName(server)
            ' An empty instance name means the default instance: the server name alone.
            If Not String.IsNullOrEmpty(RegistrySettings.Instance) Then server &= "\" & RegistrySettings.Instance
            Dim builder As New SqlConnectionStringBuilder With {
                .DataSource = server,
                .InitialCatalog = RegistrySettings.Database,
                .UserID = RegistrySettings.SQLUser,
                .Password = RegistrySettings.SQLPass,
                .MultipleActiveResultSets = RegistrySettings.EnableMARS,
                .PacketSize = RegistrySettings.SqlPacketOverride,
                .ApplicationName = otAppName
            }
            If Not String.IsNullOrEmpty(RegistrySettings.SqlFailover) Then builder.FailoverPartner = RegistrySettings.SqlFailover
            _sqlConnectionString = builder.ConnectionString
        End If
        Return _sqlConnectionString
    End Function

    ''' <summary>
    ''' The first IPv4 address of the host, or the name itself when it cannot be resolved.
    ''' </summary>
    Public Function GetIPFromHostName(hostName As String) As String
        Try
            Dim address = Net.Dns.GetHostAddresses(hostName).FirstOrDefault(Function(a) a.AddressFamily = Net.Sockets.AddressFamily.InterNetwork)
            If address IsNot Nothing Then Return address.ToString
        Catch ex As Exception
        End Try
        Return hostName
    End Function

    ''' <summary>
    ''' The shared data context of the Utility functions, created on first use and dropped by
    ''' ChangeDatabase.
    ''' </summary>
    Public ReadOnly Property db As PelriNorDataContext
        Get
            If _db Is Nothing Then _db = New PelriNorDataContext(GetSQLConnectionString(120))
            Return _db
        End Get
    End Property
#End Region

#Region "Domain functions"
    ''' <summary>
    ''' The first column of SELECT field FROM table WHERE where; Nothing when no row matches and
    ''' DBNull.Value when the value is null. An empty where selects from the whole table.
    ''' </summary>
    Public Function DLookup(field As String, table As String, where As String, ParamArray params() As SqlParameter) As Object
        Return ScalarConnection.DLookup(field, table, where, params)
    End Function

    ''' <summary>
    ''' DLookup of a column stored encrypted, returned decrypted ("" when there is no value).
    ''' </summary>
    Public Function DLookupD(field As String, table As String, where As String, ParamArray params() As SqlParameter) As String
        Return Decrypt(CStr(nz(DLookup(field, table, where, params), String.Empty)))
    End Function

    Public Function DCount(field As String, table As String, where As String, ParamArray params() As SqlParameter) As Integer
        Return CInt(nz(DLookup(String.Format("COUNT({0})", field), table, where, params), 0))
    End Function

    ''' <summary>
    ''' The sum, or DBNull.Value when no row matches.
    ''' </summary>
    Public Function DSum(field As String, table As String, where As String, ParamArray params() As SqlParameter) As Object
        Return DLookup(String.Format("SUM({0})", field), table, where, params)
    End Function

    Public Sub RunSQL(sql As String, ParamArray params() As SqlParameter)
        ScalarConnection.RunSQL(sql, params)
    End Sub

    Public Function RunScalar(sql As String, ParamArray params() As SqlParameter) As Object
        Return ScalarConnection.RunScalar(sql, params)
    End Function

    Public Function DTable(sql As String, ParamArray params() As SqlParameter) As DataTable
        Return ScalarConnection.DTable(sql, params)
    End Function

    ''' <summary>
    ''' The first row the query returns, or Nothing when it returns none.
    ''' </summary>
    Public Function DRow(sql As String, ParamArray params() As SqlParameter) As DataRow
        Dim dt As DataTable = DTable(sql, params)
        If dt Is Nothing OrElse dt.Rows.Count = 0 Then Return Nothing
        Return dt.Rows(0)
    End Function
#End Region

#Region "Environment"
    ''' <summary>
    ''' The major version number of the running operating system (Windows: 6 from Vista on).
    ''' </summary>
    Public ReadOnly Property WindowsVersion As Integer
        Get
            Return Environment.OSVersion.Version.Major
        End Get
    End Property

    ''' <summary>
    ''' True for the sample database shipped with the program, whose name contains "Sample".
    ''' </summary>
    Public ReadOnly Property IsSample As Boolean
        Get
            If Not _isSample.HasValue Then
                _isSample = RegistrySettings.Database.IndexOf("Sample", StringComparison.OrdinalIgnoreCase) >= 0
            End If
            Return _isSample.Value
        End Get
    End Property

    ''' <summary>
    ''' The open activity list window, set by the window itself when it loads.
    ''' </summary>
    Public Property ActivityForm As WPFActivityList
        Get
            Return DirectCast(_ActivityForm, WPFActivityList)
        End Get
        Set(value As WPFActivityList)
            _ActivityForm = value
        End Set
    End Property

    Public Function RegistryKeyExists(keyPath As String) As Boolean
        Using key = My.Computer.Registry.CurrentUser.OpenSubKey(keyPath)
            Return key IsNot Nothing
        End Using
    End Function

    ''' <summary>
    ''' False when the directory cannot be created.
    ''' </summary>
    Public Function CreateDirectory(path As String) As Boolean
        Try
            IO.Directory.CreateDirectory(path)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Private _computerNameID As Integer
    Private _computerLoginNameID As Integer

    ''' <summary>
    ''' The ID of this machine's name in valTblComputerNames, added on first use.
    ''' </summary>
    Public ReadOnly Property ComputerNameID As Integer
        Get
            If _computerNameID = 0 Then _computerNameID = LookupOrAddName("valTblComputerNames", "fldComputerID", "fldComputerName", My.Computer.Name)
            Return _computerNameID
        End Get
    End Property

    ''' <summary>
    ''' The ID of the Windows login name in valTblComputerLogins, added on first use.
    ''' </summary>
    Public ReadOnly Property ComputerLoginNameID As Integer
        Get
            If _computerLoginNameID = 0 Then _computerLoginNameID = LookupOrAddName("valTblComputerLogins", "fldLoginID", "fldLoginName", Environment.UserName)
            Return _computerLoginNameID
        End Get
    End Property

    Private Function LookupOrAddName(table As String, idField As String, nameField As String, name As String) As Integer
        Dim id As Integer = CInt(nz(DLookup(idField, table, nameField & " = @p0", New SqlParameter("@p0", name)), 0))
        If id = 0 Then
            RunSQL(String.Format("INSERT INTO {0} ({1}) VALUES (@p0)", table, nameField), New SqlParameter("@p0", name))
            id = CInt(nz(DLookup(idField, table, nameField & " = @p0", New SqlParameter("@p0", name)), 0))
        End If
        Return id
    End Function
#End Region

#Region "Debug output and progress"
    ''' <summary>
    ''' When set, DebugPrint hands its text here as well; Log.IsDebugModeEnabled reads it.
    ''' </summary>
    Public _debugPrintDele As Action(Of String)

    Public Sub DebugPrint(text As String)
        Debug.WriteLine(text)
        If _debugPrintDele IsNot Nothing Then _debugPrintDele.Invoke(text)
    End Sub

    Private _progressForm As ProgressForm

    ''' <summary>
    ''' Shows or updates the shared progress window; does nothing when DisableUI is set.
    ''' </summary>
    Public Sub DisplayProgress(caption As String, maximum As Integer, value As Integer, Optional showPercent As Boolean = False, Optional showTime As Boolean = True)
        If DisableUI Then Return
        If _progressForm Is Nothing OrElse _progressForm.IsDisposed Then _progressForm = New ProgressForm
        _progressForm.StartUpdateProgress(caption, maximum, value, showPercent, showTime)
    End Sub

    Public Sub HideProgress()
        If _progressForm IsNot Nothing AndAlso Not _progressForm.IsDisposed Then
            _progressForm.StartCloseProgress()
        End If
        _progressForm = Nothing
    End Sub
#End Region

#Region "Background work"
    ''' <summary>
    ''' The data layer's background task queue (Tasks.TaskQueue "linqlayer_core"); jobs added to it
    ''' run one at a time on its worker thread.
    ''' </summary>
    Public ReadOnly Property Queue As Tasks.TaskQueue
        Get
            Dim q = Tasks.TaskQueue.Instance(Tasks.TaskQueue.Constants.LINQLAYER_CORE)
            q.Start()
            Return q
        End Get
    End Property
#End Region

End Module
