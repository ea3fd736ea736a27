Imports System.IO
Imports System.Net
Imports System.Net.Mail
Imports NLog

Partial Public Module Utility
    Private _db As PelriNorDataContext

    ' Held as Object so that this module loads where WPF is absent (Mono); ActivityForm casts it.
    Private _ActivityForm As Object
    Private BillingRateCache As BillingRateDictionary
    Private _isSample As Nullable(Of Boolean)


#Region "Logging"
    Private _loggingFactory As NLog.LogFactory
    Private _objectLoggingFactory As NLog.LogFactory

    Private _loggers As New Dictionary(Of String, NLog.Logger)
    Private _objectLoggers As New Dictionary(Of String, NLog.Logger)
    Public Sub SetupLogger()
        Dim loggingConfig As NLog.Config.LoggingConfiguration = New NLog.Config.LoggingConfiguration()
        Dim logFileLayout As String = "${longdate} [${level:uppercase=true}] ${logger}: ${message}${onexception:inner= ${exception:format=ToString}}"

        ' This is the per-user temp folder, e.g. %TEMP%\PelriNor\OTW_Logs.
        Dim logArchivesDirectory As String = Path.Combine(Path.GetTempPath(), "PelriNor\OTW_Logs")
        Try
            ' Determine path to log archives
            System.IO.Directory.CreateDirectory(Path.Combine(logArchivesDirectory, "OTW_Log_Archives\"))
        Catch ex As Exception
            'Not critical, archives don't seem to be super useful.
        End Try

        Dim logfile = New NLog.Targets.FileTarget()
        logfile.Layout = logFileLayout
        With logfile
            .FileName = Path.Combine(logArchivesDirectory, "WorkSpace_Logs.txt")
            .ArchiveFileName = Path.Combine(logArchivesDirectory, "OTW_Log_Archives\${logger}_{####}.txt")
            .ArchiveDateFormat = "yyyy-MM-dd"
            .ArchiveEvery = NLog.Targets.FileArchivePeriod.Day
            ' With daily archiving plus a size limit, more than one archive in a day gets a
            ' sequence number after the date.
            .ArchiveNumbering = NLog.Targets.ArchiveNumberingMode.DateAndSequence
            .MaxArchiveFiles = 5
            ' This is 1,000,000,000 bytes. The file is archived at day change or when it grows
            ' past this size, and MaxArchiveFiles keeps only the 5 newest archives.
            .ArchiveAboveSize = 1000000000 ' 1000000Kb == 1GB ~= Fileserver unix partition size
        End With

        loggingConfig.AddTarget("OTWLogger", logfile)

        ' Write all events with include and above loglevel to the specified target.
        loggingConfig.LoggingRules.Add(New NLog.Config.LoggingRule("*", NLog.LogLevel.Trace, logfile))

        Try
            ' When the flag is off or missing, only Trace and Info are dropped; Debug and above
            ' are still written. If the registry read throws, the rule stays at Trace and every
            ' level is written.
            If RegistrySettings.GetRegistryValue(Of Boolean)("OTXDebuggingEnabled", False) = False Then
                For Each rule In loggingConfig.LoggingRules
                    rule.DisableLoggingForLevel(LogLevel.Trace)
                    rule.DisableLoggingForLevel(LogLevel.Info)
                Next
            End If
        Catch ex As Exception
            'Weird things can happen with registery settings since the OTPAX comtypes CLsid was moved. I don't want to trace that.
        End Try

        'Keep loggers from opening the file exclusively
        _loggingFactory = New NLog.LogFactory(loggingConfig)

        'Create object logger that only logs object-related tracing.
        Dim objectLoggingConfig As NLog.Config.LoggingConfiguration = New NLog.Config.LoggingConfiguration()
        Dim objectLogFile = New NLog.Targets.FileTarget()
        objectLogFile.Layout = logFileLayout
        With objectLogFile
            .FileName = Path.Combine(logArchivesDirectory, "WorkSpace_Object_Logs.txt")
            .ArchiveFileName = Path.Combine(logArchivesDirectory, "OTW_Log_Archives\${logger}_{####}.txt")
            .ArchiveDateFormat = "yyyy-MM-dd"
            .ArchiveEvery = NLog.Targets.FileArchivePeriod.Day
            .ArchiveNumbering = NLog.Targets.ArchiveNumberingMode.DateAndSequence
            .MaxArchiveFiles = 5
            .ArchiveAboveSize = 1000000000 ' 1000000Kb == 1GB ~= Fileserver unix partition size
        End With

        objectLoggingConfig.AddTarget("OTWObjectLogger", objectLogFile)

        ' Write all events with include and above loglevel to the specified target.
        objectLoggingConfig.LoggingRules.Add(New NLog.Config.LoggingRule("*", NLog.LogLevel.Trace, objectLogFile))

        Try
            ' This is the same level filtering as the main log, read from its own flag, so object
            ' tracing can be switched on without the main trace.
            If RegistrySettings.GetRegistryValue(Of Boolean)("OTWObjectDebuggingEnabled", False) = False Then
                For Each rule In objectLoggingConfig.LoggingRules
                    rule.DisableLoggingForLevel(LogLevel.Trace)
                    rule.DisableLoggingForLevel(LogLevel.Info)
                Next
            End If
        Catch ex As Exception
            'Weird things can happen with registery settings since the OTPAX comtypes CLsid was moved. I don't want to trace that.
        End Try

        '*** ObjectLogger Essentially serves as a separately written log file for object tracing since there is a lot of it when debugging that makes complex code relationships hard to trace.
        'It still runs at the log level of the main logfile (so can be turned off with it). However object tracings don't appear in the main logfile at all.

        'Keep loggers from opening the file exclusively
        _objectLoggingFactory = New NLog.LogFactory(objectLoggingConfig)
    End Sub

    ''' <summary>
    ''' Use this trace to write standard log traces that will identify what actions user was taking when things went wrong.
    ''' </summary>
    ''' <param name="message"></param>
    ''' <param name="sourceLineNumber"></param>
    Public Sub LogTrace(ByVal caller As Object, ByVal message As String,
 <System.Runtime.CompilerServices.CallerLineNumber()> Optional sourceLineNumber As Integer = 0)

        ' The logger name is the runtime type's short name, so classes with the same name in
        ' different namespaces share one logger. The caller must not be Nothing.
        GetLogger(caller.GetType.Name).Trace($"{message}:Traced from line {sourceLineNumber}")
    End Sub

    ''' <summary>
    ''' Use this trace call to write logs to a separate Workspaces_Object_Logs.txt file. This separate logger will contain every OTP UI Object trace,
    ''' allowing you to trace what OTP is trying to do when debugging without the other non-object logic that is kept view the normal LogTrace call
    ''' </summary>
    ''' <param name="caller"></param>
    ''' <param name="message"></param>
    ''' <param name="sourceLineNumber"></param>
    Public Sub LogObjectTrace(ByVal caller As Object, ByVal message As String,
 <System.Runtime.CompilerServices.CallerLineNumber()> Optional sourceLineNumber As Integer = 0)

        GetObjectLogger(caller.GetType.Name).Trace($"{message}:Traced from line {sourceLineNumber}")
    End Sub

    Public Sub LogException(message As String, ex As Exception)
        ' This is the fallback when TargetSite is Nothing, e.g. for an exception that was created
        ' but never thrown, which makes the lookup below fail.
        Dim CallerTypeName As String = "LinqLayer.Utility"
        Try
            'Try to get the name of the class that raised the exception.
            CallerTypeName = ex.TargetSite.DeclaringType.Name
        Catch

        End Try
        ' This is written at Debug so exceptions still reach the log when Trace and Info are
        ' disabled.
        GetLogger(CallerTypeName).Debug(ex, message)
    End Sub

    Private Function GetLogger(callerTypeName As String) As NLog.Logger
        ' The cache keeps one logger per type name. The ContainsKey check stops Add from throwing
        ' on a repeat name.
        SyncLock _loggers
            If _loggers.ContainsKey(callerTypeName) = False Then
                _loggers.Add(callerTypeName, _loggingFactory.GetLogger(callerTypeName))
            End If
            Return (_loggers(callerTypeName))
        End SyncLock
    End Function

    Private Function GetObjectLogger(callerTypeName As String) As NLog.Logger
        SyncLock _objectLoggers
            If _objectLoggers.ContainsKey(callerTypeName) = False Then
                _objectLoggers.Add(callerTypeName, _objectLoggingFactory.GetLogger(callerTypeName))
            End If
            Return (_objectLoggers(callerTypeName))
        End SyncLock
    End Function


    Public Sub WriteCurrentStackToLogFile()
        Try
            Dim stack As New StackTrace
            Dim stackLog As New System.Text.StringBuilder($"Stack Trace for '{DateTime.Now.ToString}'")
            stackLog.AppendLine($"OTP Version {System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.ToString}")
            stackLog.AppendLine(stack.ToString)
            Dim l As New FileInfo(ExtensionMethods.Combine(GetOTAppDataDirectory.FullName, "stacklog.txt"))
            Dim logVal As String
            ' The separator is only added when the file already exists, so a new file does not
            ' start with a blank line.
            If l.Exists Then
                logVal = ControlChars.CrLf + stackLog.ToString
            Else
                logVal = stackLog.ToString
            End If
            ' Opened in append mode, so earlier stack dumps are kept.
            Dim file As New StreamWriter(l.FullName, True)
            file.WriteLine(logVal)
            file.Close()
            DebugPrint(logVal)
        Catch ex As Exception
            ' Failures here are handed to HandleExceptionXML and not rethrown.
            HandleExceptionXML(ex)
        End Try
    End Sub

    ''' <summary>
    ''' The mail is sent synchronously, and send errors go to the caller. The account's password is
    ''' the SMTPPass registry setting.
    ''' </summary>
    Friend Sub SendSecureSMTPMail(Subject As String, body As String)
        Dim SmtpMail As New SmtpClient("smtp.gmail.com ", 587)
        SmtpMail.EnableSsl = True
        SmtpMail.Credentials = New NetworkCredential("notify@vendor.example", RegistrySettings.GetRegistryValue("SMTPPass", ""))
        Dim mail As New MailMessage("notify@vendor.example", "beta@vendor.example", Subject, body)
        SmtpMail.Send(mail)
    End Sub
#End Region
    ''' <summary>
    ''' The connection string is reset first, so the connection built further down points at the new
    ''' database.
    ''' </summary>
    Public Sub ChangeDatabase(AppVersion As String)
        'If the server or the database are stored in the Properties.Settings, redefine the settings:
        ResetConnectionString()
        'Caches that need to be reset because of changing database:

        ScalarConnection.ResetConnection(AppVersion)
        MyCompany.ClearCache()
        ' The connection is replaced only if one existed; a Nothing connection stays Nothing.
        If scalarSqlConn IsNot Nothing Then
            If scalarSqlConn.State = ConnectionState.Open Then
                scalarSqlConn.Close()
            End If
            'Grab a new connection with the correct database name now
            scalarSqlConn = New SqlClient.SqlConnection(GetSQLConnectionString(120))
        End If

        ' Clearing these keeps no value or context from the previous database after the switch.
        _isSample = Nothing
        If _db IsNot Nothing Then
            _db.Dispose()
            _db = Nothing
        End If
        If _ActivityForm IsNot Nothing Then
            _ActivityForm = Nothing
        End If
        ' The billing cache is swapped for an empty one only if it had been created.
        If BillingRateCache IsNot Nothing Then
            BillingRateCache = New BillingRateDictionary
        End If
    End Sub

    Public Function GetCompanyID() As Integer
        Return OTMy.MyNamespace.CompanyID
    End Function

    Public Sub SetImageInDatabase(path As String, table As String, field As String, Optional ByVal [where] As String = "")
        Dim imgarray() As Byte = Nothing
        Dim fi As New System.IO.FileInfo(path)
        ' Length throws for a missing file before any database work is done.
        Dim numb As Long = fi.Length
        Dim fs As New FileStream(fi.FullName, FileMode.Open, FileAccess.Read)
        Dim br As New BinaryReader(fs)
        ' CInt overflows for files over Integer.MaxValue bytes.
        imgarray = br.ReadBytes(CInt(numb))
        br.Close()
        fs.Close()
        fs.Dispose()

        Using cn As New SqlClient.SqlConnection(GetSQLConnectionString(120))
            ' Table, field and where go into the command text as given; only the image bytes are
            ' passed as a parameter.
            Dim cmdstr As String = String.Format("UPDATE {0} SET {1} = @ImageData", table, field)
            ' An empty where updates every row in the table.
            If [where] <> "" Then
                cmdstr = cmdstr & " WHERE " & [where]
            End If
            Dim cm As New SqlClient.SqlCommand(cmdstr, cn)
            ' Errors opening or executing are passed on to the caller after the cleanup below
            ' has run.
            Try
                cm.Parameters.Add(New SqlClient.SqlParameter("@ImageData", imgarray))
                cn.Open()
                cm.ExecuteNonQuery()
            Catch ex As Exception
                Throw
            Finally
                cm.Dispose()
                If Not cn.State = ConnectionState.Closed Then
                    cn.Close()
                End If
                cn.Dispose()
                fi = Nothing
                imgarray = Nothing
            End Try
        End Using
    End Sub
End Module
