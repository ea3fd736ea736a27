' Gathers helpers that share the Utility module. They cover background dispatch of activity-list
' events, an XML exception log, date formatting and the WIP/invoice lock check, ID padding in
' dBASE tables started by FixLacerteAltContactIDs, merge-field replacement for invoices, and
' letterhead image generation. Exceptions passed to HandleExceptionXML, including those caught by
' the table-padding code, are appended to an XML file located by GetUnhandledFile and serialised
' with their inner-exception chain by LogException. Two results are kept in module fields: the
' lock date until RefreshWIPInvoiceLockDate clears it, and per-company letterhead bytes, which
' CreateLetterheadImageFromText draws and ConvertImageToByte encodes, for up to five minutes.
Imports System.Data.SqlClient
Imports PortalServiceModel
Imports PortalService.ServiceModel
Imports Newtonsoft.Json
Imports System.Xml.Serialization
Imports System.IO
Imports System.Deployment.Application
Imports System.Text.RegularExpressions
Imports System.Drawing.Imaging
Imports otp.schd
Imports System.Reflection
Imports System.Data.Linq
Imports System.Linq.Expressions
Imports System.Data.Linq.Mapping
Imports otCryptoProvider
Imports Microsoft.Win32

Partial Public Module Utility

    ''' <summary>
    ''' Caption for the message box shown by IsDateLockedForWIPAndInvoice when a date is locked.
    ''' </summary>
    Public Const PELRINOR_TITLE As String = "PelriNor™"

    Public Sub CreateActivityListEventAsync(a As ProjectAssignment, Optional PostponeRefresh As Boolean = False)
        ' The lambda captures the object, so it is read when the task runs, not when this
        ' method is called. Nothing awaits or observes the task.
        Task.Factory.StartNew(Sub() CreateActivityListEvent(a, PostponeRefresh))
    End Sub

    ''' <summary>
    ''' Schedule overload; it starts its task the same way as the ProjectAssignment overload above.
    ''' </summary>
    Public Sub CreateActivityListEventAsync(s As Schedule, Optional PostponeRefresh As Boolean = False)
        Task.Factory.StartNew(Sub() CreateActivityListEvent(s, PostponeRefresh))
    End Sub

    ''' <summary>
    ''' DocumentReview overload with the same background dispatch.
    ''' </summary>
    Public Sub CreateActivityListEventAsync(dr As DocumentReview, Optional PostponeRefresh As Boolean = False)
        Task.Factory.StartNew(Sub() CreateActivityListEvent(dr, PostponeRefresh))
    End Sub

    ''' <summary>
    ''' Returns the log file's location in the app-data directory. If a log file sits in the program
    ''' directory, it is moved there first.
    ''' </summary>
    Public Function GetUnhandledFile() As FileInfo
        Dim f As String = Combine(GetOTAppDataDirectory.FullName, "unhandled.xml")
        Dim progF As String = Combine(My.Application.Info.DirectoryPath, "unhandled.xml")

        ' Any failure of the move is ignored, for example when the app-data file already exists,
        ' and the app-data path is still returned. Callers must therefore check Exists themselves.
        Try
            If File.Exists(progF) Then
                File.Move(progF, f)
            End If
        Catch ex As Exception

        End Try

        Return New FileInfo(f)
    End Function

    ''' <summary>
    ''' Appends one Exception element for the given exception to the XML log and rewrites the whole
    ''' file. Any error while logging is swallowed, so this never throws back to the code that is
    ''' reporting an error.
    ''' </summary>
    Public Sub HandleExceptionXML(ex As Exception)
        Try
            Dim FileWriter As FileInfo = GetUnhandledFile()

            Dim ExceptionLog As XDocument

            ' An existing log is loaded in full, so each call costs more as the file grows.
            If FileWriter.Exists Then
                ExceptionLog = XDocument.Load(FileWriter.FullName)
            Else
                ' On first use the document gets an XML declaration and an empty ExceptionRoot
                ' element, so that Root is never Nothing at the Add below.
                ExceptionLog = New XDocument(New XDeclaration("1.0", "utf-8", Nothing))
                ExceptionLog.Add(New XElement(XName.Get("ExceptionRoot", ""), ""))
                Dim d As New XDocument(ExceptionLog)
                ExceptionLog = d
            End If

            ExceptionLog.Root.Add(LogException(ex))
            ExceptionLog.Save(FileWriter.FullName)
            ExceptionLog = Nothing

        Catch exp As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Builds one Exception element with a timestamp, type, application version, message, stack
    ''' trace and any SQL, change-conflict or Data details. It calls itself on InnerException, so an
    ''' exception chain becomes nested Exception elements, innermost last. The result is also
    ''' written out through DebugPrint.
    ''' </summary>
    Private Function LogException(ex As Exception) As XElement
        Dim Exception As New XElement(XName.Get("Exception"))
        Exception.Add(New XAttribute(XName.Get("DateTime"), DateTime.Now.ToString))
        Exception.Add(New XElement(XName.Get("Exception_Type"), ex.GetType.ToString))

        Exception.Add(New XElement(XName.Get("Application_Version"), My.Application.Info.Version.ToString))
        Exception.Add(New XElement(XName.Get("Message"), ex.Message))

        If ex.TargetSite IsNot Nothing AndAlso ex.TargetSite.Module IsNot Nothing Then
            Exception.Add(New XElement(XName.Get("Target_Site"), ex.TargetSite.Module.Name))
        End If

        ' For SQL errors, each SqlError becomes a numbered child ERROR1, ERROR2 and so on under
        ' SQL_Errors, in the order the collection yields them.
        If TypeOf ex Is SqlException Then
            Dim e As SqlException = ex
            Exception.Add(New XElement(XName.Get("Procedure"), e.Procedure))

            Dim Err As New XElement(XName.Get("SQL_Errors"))
            Dim i As Integer = 1
            For Each e2 As SqlError In e.Errors
                Dim el As New XElement(XName.Get("ERROR" & i))
                el.Add(New XElement(XName.Get("Procedure"), e2.Procedure))
                el.Add(New XElement(XName.Get("Line_Number"), e2.LineNumber))
                el.Add(New XElement(XName.Get("Message"), e2.Message))
                Err.Add(el)
                i += 1
            Next e2
            Exception.Add(Err)
        ElseIf TypeOf ex Is ObjectResolutionFailedException Then
            Dim e As ObjectResolutionFailedException = ex
            If e.ChangeConflict IsNot Nothing Then
                Dim ChangeConflictException As New XElement(XName.Get("ChangeConflict"))
                ChangeConflictException.Add(New XElement(XName.Get("IsDeleted"), e.ChangeConflict.IsDeleted))
                ChangeConflictException.Add(New XElement(XName.Get("IsResolved"), e.ChangeConflict.IsResolved))

                Dim MemberConflicts As New XElement(XName.Get("MemberConflicts"))
                For Each m As MemberChangeConflict In e.ChangeConflict.MemberConflicts
                    Dim MemberConflict As New XElement(XName.Get("MemberConflict"))

                    MemberConflict.Add(New XAttribute(XName.Get("Name"), m.Member.Name))
                    MemberConflict.Add(New XAttribute(XName.Get("Type"), m.Member.DeclaringType.Name))
                    MemberConflict.Add(New XAttribute(XName.Get("IsResolved"), m.IsResolved))
                    MemberConflict.Add(New XAttribute(XName.Get("IsModified"), m.IsModified))
                    MemberConflict.Add(New XAttribute(XName.Get("OriginalValue"), If(m.OriginalValue, "")))

                    If m.IsModified Then

                        MemberConflict.Add(New XAttribute(XName.Get("CurrentValue"), If(m.CurrentValue, "")))
                    Else
                        MemberConflict.Add(New XAttribute(XName.Get("DatabaseValue"), If(m.DatabaseValue, "")))

                    End If

                    ChangeConflictException.Add(MemberConflict)
                Next

                Exception.Add(ChangeConflictException)
            End If
        End If

        ' Data entries are read by position from the Keys and Values collections. A pair whose key
        ' or value is Nothing is skipped. Each kept pair becomes an element named after the key,
        ' with the value in a Value attribute.
        If ex.Data IsNot Nothing Then
            If ex.Data.Count > 0 Then
                Dim data As New XElement(XName.Get("Data"))
                For i As Integer = 0 To ex.Data.Count - 1

                    Dim de_Key = ex.Data.Keys.Cast(Of Object).ElementAtOrDefault(i)
                    Dim de_Value = ex.Data.Values.Cast(Of Object).ElementAtOrDefault(i)
                    If de_Key IsNot Nothing AndAlso de_Value IsNot Nothing Then
                        Dim element As New XElement(XName.Get(de_Key.ToString), New XAttribute(XName.Get("Value"), de_Value.ToString))
                        data.Add(element)
                    End If

                Next i
                ' The Data element is added only if at least one pair survived.
                If data.HasElements Then Exception.Add(data)
            End If
        End If

        Exception.Add(New XElement(XName.Get("Stack_Trace"), ex.StackTrace))

        If ex.InnerException IsNot Nothing Then
            Exception.Add(LogException(ex.InnerException))
        End If

        DebugPrint(Exception.ToString)

        Return Exception
    End Function

#Region "SQL Day"

    ''' <summary>
    ''' Formats with millisecond precision in the year-month-day order SQL text literals use;
    ''' 14:05:09.250 on a day becomes that day followed by "14:05:09.250".
    ''' </summary>
    Public Function ToSQLLongDateFormat(ByVal dt As Date) As String
        Return dt.ToString("yyyy-MM-dd HH:mm:ss.fff")
    End Function

    ''' <summary>
    ''' Date part only, year-month-day, with the time dropped.
    ''' </summary>
    Public Function ToSQLShortDateFormat(ByVal dt As Date) As String
        Return dt.ToString("yyyy-MM-dd")
    End Function

    ''' <summary>
    ''' Keeps the calendar day of dt and takes the hour and minute of time. Seconds and milliseconds
    ''' of both are dropped, so a time of 14:35:50 gives the day at 14:35:00.
    ''' </summary>
    Public Function StealTime(ByVal dt As Date, ByVal time As Date) As Date

        Dim d = dt.Date
        d = d.AddHours(time.Hour)
        d = d.AddMinutes(time.Minute)
        Return d

    End Function

    ''' <summary>
    ''' Time elapsed since midnight of dt's own day; 14:35:50.250 gives a TimeSpan of 14:35:50.25.
    ''' </summary>
    Public Function Time(ByVal dt As Date) As TimeSpan
        Return dt.Subtract(dt.Date)
    End Function

#End Region

#Region "WIP and Invoice Locking"

    ''' <summary>
    ''' Cached WIP/invoice lock date. Nothing means not yet loaded, or loaded with no value stored.
    ''' </summary>
    Private _wipLockDate As Date?

    ''' <summary>
    ''' Loads the lock date from company record 0 on first use and then serves the cached value. If
    ''' the stored value is empty, the field stays Nothing, the database is queried again on the
    ''' next call, and NullDate is returned.
    ''' </summary>
    Public Function GetWIPInvoiceLockDate() As Date

        If Not _wipLockDate.HasValue Then

            Using c As New MyCompany(0)

                _wipLockDate = c.MyCompany2.WIPInvoiceLockDate

            End Using

        End If

        If _wipLockDate.HasValue Then
            Return _wipLockDate
        Else
            Return NullDate
        End If

    End Function

    ''' <summary>
    ''' Returns True when dtDate is on or before the lock date. Admins are never locked, and a lock
    ''' date equal to NullDate or Date.MinValue means no lock is in force. A dtDate of NullDate or
    ''' MinValue is never locked. The warning is shown only when the result is True and
    ''' displayWarnMessage is set.
    ''' </summary>
    Public Function IsDateLockedForWIPAndInvoice(ByVal dtDate As Date, ByVal displayWarnMessage As Boolean) As Boolean

        If OTMy.MyNamespace.IsAnyAdmin Then Return False

        Dim lockDate As Date = GetWIPInvoiceLockDate()

        If lockDate.Equals(NullDate) OrElse lockDate.Equals(Date.MinValue) Then
            Return False

        ElseIf Not dtDate.Equals(NullDate) AndAlso Not dtDate.Equals(Date.MinValue) AndAlso dtDate <= lockDate Then
            If displayWarnMessage Then
                MsgBox(String.Format("Time and Invoices have been locked as of this date: {0}.", _
                                     lockDate.ToString("MM/dd/yyyy")), MsgBoxStyle.Exclamation, PELRINOR_TITLE)
            End If
            Return True

        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Uses the same admin and empty-date rules as IsDateLockedForWIPAndInvoice, but only reports
    ''' whether any lock date is in force.
    ''' </summary>
    Public Function IsWIPAndInvoiceLockEnabled() As Boolean

        If OTMy.MyNamespace.IsAnyAdmin Then Return False

        Dim lockDate As Date = GetWIPInvoiceLockDate()

        If lockDate.Equals(NullDate) OrElse lockDate.Equals(Date.MinValue) Then
            Return False
        Else
            Return True
        End If

    End Function

    ''' <summary>
    ''' Drops the cached lock date and reloads it at once, so that later checks see a value changed
    ''' in the database.
    ''' </summary>
    Public Sub RefreshWIPInvoiceLockDate()
        _wipLockDate = Nothing
        GetWIPInvoiceLockDate()
    End Sub

#End Region

    ''' <summary>
    ''' Looks up the folder path for a tax type, matching case-insensitively on the trimmed type. An
    ''' empty string comes back when no row matches.
    ''' </summary>
    Private Function GetLacertePath(ByVal LacerteEntityType As String) As String
        Dim s As String = CStr(nz(DLookup("LTRIM(RTRIM(LacerteFilePath))", _
                                                         "LacerteFileLocations", _
                                                         "LacerteFilePath IS NOT NULL AND LTRIM(RTRIM(LOWER(LacerteTaxType))) = @p0", _
                                                         New SqlParameter("@p0", LacerteEntityType.Trim.ToLower)), ""))

        Return s
    End Function

    ''' <summary>
    ''' Maps an entity-type description, trimmed and case-insensitive, to a table-name prefix plus
    ''' the last two digits of the year. For example "individual" with year 2021 gives "data2i21",
    ''' and year 5 gives "data2i05". An unmatched description returns an empty string, so no year is
    ''' appended.
    ''' </summary>
    Private Function GetLacerteAltContactsTable(ByVal EntityTypeDescription As String, ByVal LYear As Integer) As String
        Dim tableName As String = ""
        'data2i = > Individual Thread
        'data2t = > Estate Thread
        'data2c = > Corporation Thread
        'data2r = > Exempt Organization Thread
        'data2s = > S - Corporation Thread
        'data2p = > Partnership Thread
        'data2n = > Gift Thread
        'data2f = > Fiduciary Thread
        Select Case EntityTypeDescription.Trim.ToLower
            Case "individual"
                tableName = "data2i"

            Case "corporation"
                tableName = "data2c"

            Case "estate"
                tableName = "data2t"

            Case "exempt organization"
                tableName = "data2r"

            Case "fiduciary"
                tableName = "data2f"

            Case "gift"
                tableName = "data2n"

            Case "partnership"
                tableName = "data2p"

            Case "s-corporation"
                tableName = "data2s"

        End Select

        If Not String.IsNullOrEmpty(tableName) Then
            tableName = tableName & LYear.ToString("00").Substring(LYear.ToString("00").Length - 2, 2)
        End If
        Return tableName
    End Function
    ''' <summary>
    ''' For each contact, finds the rows whose key column C2_0 matches the contact's LacerteID
    ''' (trimmed, case-insensitive). It rewrites each such row's C2_0 left-padded with spaces to 8
    ''' characters, so "1234567" becomes " 1234567". Rows are told apart by C2_1. Nothing is done
    ''' when the folder or the table name cannot be resolved.
    ''' </summary>
    Private Sub FixLacerteAltContact(ByVal LConnString As String, ByVal LYear As Integer, ByVal LEntityType As String, ByVal LImports As List(Of Contact))

        Dim lacerteFolder As String = GetLacertePath(LEntityType)
        If Not String.IsNullOrWhiteSpace(lacerteFolder) Then
            Dim lacerteTable As String = GetLacerteAltContactsTable(LEntityType, LYear)
            If Not String.IsNullOrWhiteSpace(lacerteTable) Then
                ' Only the first letter of the table name is upper-cased, so "data2i21" becomes
                ' "Data2i21".
                lacerteTable = lacerteTable.Chars(0).ToString.ToUpper() & lacerteTable.Substring(1)
                Try
                    ' LConnString is a format string; its {0} is replaced by the folder path,
                    ' which acts as the data source for the dBASE tables.
                    Using lacerteCon As New System.Data.OleDb.OleDbConnection(String.Format(LConnString, lacerteFolder))
                        For Each c In LImports
                            Try
                                ' The connection is opened and then closed in Finally for every
                                ' contact, so an OleDb failure on one contact is logged and the
                                ' loop goes on with the next. Any other exception leaves the whole
                                ' loop and is logged by the outer Catch.
                                lacerteCon.Open()
                                'update all alternate contacts
                                Using lacerteCmd As New System.Data.OleDb.OleDbCommand()
                                    lacerteCmd.Connection = lacerteCon
                                    lacerteCmd.CommandType = CommandType.Text
                                    lacerteCmd.CommandText = String.Format("SELECT RTRIM(LTRIM(C2_0)) as C2_0, C2_1 FROM {0} WHERE LTRIM(RTRIM(LCASE(C2_0))) = ?", lacerteTable)
                                    lacerteCmd.Parameters.AddWithValue("?", c.LacerteID.Trim.ToLower)

                                    Using lacerteRdr As System.Data.OleDb.OleDbDataReader = lacerteCmd.ExecuteReader()
                                        While lacerteRdr.Read
                                            'lacerte has a bug where the Client ID must match up with its socialsecuritynumber field (in this case, where it goes from the taxpayer name to the remarks). So, since we want to keep a taxpayer's ID, we need to unlink the alternate contacts by padding the client ID length to 8, which is the client ID length.
                                            Dim newLacerteId As String = lacerteRdr("C2_0")
                                            Dim lacerteIndex As Integer = lacerteRdr("C2_1")

                                            'update the rest
                                            Using lacerteCmd2 As New System.Data.OleDb.OleDbCommand
                                                lacerteCmd2.Connection = lacerteCon
                                                lacerteCmd2.CommandType = CommandType.Text
                                                ' The update matches on the trimmed key plus the row
                                                ' index C2_1, so only the row just read is changed.
                                                ' A key that is already 8 characters is rewritten
                                                ' unchanged.
                                                lacerteCmd2.CommandText = String.Format("UPDATE {0} SET C2_0 = ? WHERE LTRIM(RTRIM(C2_0)) = ? AND C2_1 = ?", lacerteTable)
                                                lacerteCmd2.Parameters.AddWithValue("?", newLacerteId.PadLeft(8))
                                                lacerteCmd2.Parameters.AddWithValue("?", newLacerteId)
                                                lacerteCmd2.Parameters.AddWithValue("?", lacerteIndex)
                                                lacerteCmd2.ExecuteNonQuery()
                                            End Using
                                        End While
                                    End Using
                                End Using
                            Catch ex As OleDb.OleDbException
                                HandleExceptionXML(ex)
                            Finally
                                lacerteCon.Close()
                            End Try
                        Next
                    End Using
                Catch ex As Exception
                    HandleExceptionXML(ex)
                End Try
            End If
        End If

    End Sub

    ''' <summary>
    ''' Entry point for the ID padding. It runs only when a nonzero year is stored in
    ''' tblMyCompanyInfo2. For every tax type marked SyncToLacerte, it passes FixLacerteAltContact
    ''' the entity-type contacts whose description equals that tax type.
    ''' </summary>
    Public Sub FixLacerteAltContactIDs()
        'Jet
        Dim conString = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source={0};Extended Properties=dBASE IV; User ID=Admin;Password=;"

        ' A missing or null year becomes 0 through the nz default, and then no work is done.
        Dim lacerteYear As Integer = CInt(nz(DLookup("LacerteYear", "tblMyCompanyInfo2", ""), 0))
        If lacerteYear <> 0 Then
            Using cMgr As New ContactManager(True, -1)
                'Client ID length is an administrative setting in Lacerte.  It typically defaults to 7.  We need to change it to 8 in order to unlink alternate contacts from taxpayers that have the same personcode number.

                Dim LEntities As New List(Of String)

                Dim lacerteFilePathMgr As New LacerteFilePathManager(0)

                For Each lf In lacerteFilePathMgr.Where(Function(x) x.SyncToLacerte)
                    LEntities.Add(lf.LacerteTaxType)
                Next

                For Each e In LEntities
                    ' The contact filter compares descriptions exactly and case-sensitively, while
                    ' GetLacerteAltContactsTable lowers the same string. So a tax type whose case
                    ' differs from the contacts' descriptions still finds a table but no contacts.
                    FixLacerteAltContact(conString, lacerteYear, e, cMgr.Where(Function(c) c.IsEntityType AndAlso c.EntityTypeDescription = e).ToList)
                Next

            End Using
        End If

    End Sub

#Region "Personal Doc Wrapper Methods"

    Public Function GetCategoryFromString(ByVal s As String, Optional createIfNeeded As Boolean = False) As Integer
        ' Exact match on the description. With no row, nz falls back to 0.
        Dim dbCategory As Integer = nz(DLookup("fldFileTypeID", "valtblFileType", "fldFileTypeDescription = @p0", New SqlParameter("@p0", s)), 0)

        ' When no category matches and createIfNeeded is set, a new current category with this
        ' description is saved and its new ID is returned; otherwise 0 is returned.
        If dbCategory = 0 AndAlso createIfNeeded Then
            Using dcm As New DocCategoryManager(0)
                Dim d = dcm.AddNew
                d.Current = True
                d.Description = s
                dcm.Save(d)
                dbCategory = d.FileTypeID
            End Using
        End If

        Return dbCategory
    End Function

#End Region

    ''' <summary>
    ''' True when a payment row carries this QBOId and its fldPaymentID is nonzero. A missing row
    ''' becomes 0 and gives False.
    ''' </summary>
    Public Function PaymentExistsInOTP(ByVal qboId As String) As Boolean
        Return nz(DLookup("fldPaymentID", "tblPayment", "QBOId = @p0", New SqlParameter("@p0", qboId)), 0) <> 0
    End Function

    ''' <summary>
    ''' Replaces every occurrence of each date-based merge-field key with a value computed from the
    ''' invoice date. Keys for office hours, office name, address, state, zip, city and phone match
    ''' cases that do nothing, so those keys stay in the text unchanged. Month names and formats
    ''' follow the current culture.
    ''' </summary>
    Public Function ReplaceMergeField(ByVal text As String, ByVal Inv As Invoice) As String
        Dim newText As String = text
        Dim fields As List(Of MergeField) = FormLetterManager.GetFormLetterFields
        For Each f In fields
            Select Case f.FieldID
                Case MergeFieldEnum.LettDateOfPreviousMonth
                    If newText.Contains(f.Key) Then
                        newText = newText.Replace(f.Key, Inv.InvoiceDate.AddMonths(-1).ToString("MMMM"))
                    End If
                Case MergeFieldEnum.LettPrevYear
                    If newText.Contains(f.Key) Then
                        newText = newText.Replace(f.Key, Inv.InvoiceDate.AddYears(-1).ToString("yyyy"))
                    End If
                Case MergeFieldEnum.CurrentMo, MergeFieldEnum.LettCurrentMonth
                    If newText.Contains(f.Key) Then
                        newText = newText.Replace(f.Key, Inv.InvoiceDate.ToString("MMMM"))
                    End If
                Case MergeFieldEnum.CurrentYr, MergeFieldEnum.LettCurrentYear
                    If newText.Contains(f.Key) Then
                        newText = newText.Replace(f.Key, Inv.InvoiceDate.ToString("yyyy"))
                    End If
                Case MergeFieldEnum.LettDateOfNextMonth
                    If newText.Contains(f.Key) Then
                        newText = newText.Replace(f.Key, Inv.InvoiceDate.AddMonths(1).ToString("MMMM"))
                    End If
                Case MergeFieldEnum.LettDateOfPreviousMonthAndYear, MergeFieldEnum.PreviousMoYr
                    If newText.Contains(f.Key) Then
                        newText = newText.Replace(f.Key, Inv.InvoiceDate.AddMonths(-1).ToString("MMMM yyyy"))
                    End If
                Case MergeFieldEnum.LettCurrentMonthAndYear, MergeFieldEnum.CurrentMoYr
                    If newText.Contains(f.Key) Then
                        newText = newText.Replace(f.Key, Inv.InvoiceDate.ToString("MMMM yyyy"))
                    End If
                Case MergeFieldEnum.LettNextMonthAndYear, MergeFieldEnum.NextMoYr
                    If newText.Contains(f.Key) Then
                        newText = newText.Replace(f.Key, Inv.InvoiceDate.AddMonths(1).ToString("MMMM yyyy"))
                    End If
                Case MergeFieldEnum.LettThisMondayDate
                    If newText.Contains(f.Key) Then
                        ' Moves back to the Monday of the invoice date's Sunday-first week.
                        ' DayOfWeek runs from Sunday as 0, so a Wednesday (3) adds -3+1 = -2 days
                        ' and gives the Monday before. A Sunday (0) adds +1 and gives the
                        ' following day.
                        newText = newText.Replace(f.Key, Inv.InvoiceDate.AddDays(-1 * CInt(Inv.InvoiceDate.DayOfWeek) + 1).ToString("dddd, MMMM d"))
                    End If
                Case MergeFieldEnum.LettLastMondayDate
                    If newText.Contains(f.Key) Then
                        ' Same Monday calculation, then a further 7 days back, giving the previous
                        ' week's Monday.
                        newText = newText.Replace(f.Key, Inv.InvoiceDate.AddDays(-1 * CInt(Inv.InvoiceDate.DayOfWeek) + 1).AddDays(-7).ToString("dddd, MMMM d"))
                    End If
                Case MergeFieldEnum.LettOfficeHours
                Case MergeFieldEnum.OfficeName
                Case MergeFieldEnum.Address1
                Case MergeFieldEnum.Address2
                Case MergeFieldEnum.State
                Case MergeFieldEnum.ZipCode
                Case MergeFieldEnum.City
                Case MergeFieldEnum.Phone
            End Select
        Next
        Return newText
    End Function

    ''' <summary>
    ''' The bitmap as a frozen WPF image (PNG-encoded in memory), for WPF bindings.
    ''' </summary>
    Public Function GetBitmapImageFromBitmap(ByVal bmp As Bitmap) As System.Windows.Media.Imaging.BitmapImage
        Dim img As New System.Windows.Media.Imaging.BitmapImage
        Using ms As New MemoryStream
            bmp.Save(ms, System.Drawing.Imaging.ImageFormat.Png)
            ms.Position = 0
            img.BeginInit()
            ' OnLoad makes the image decode the stream fully during EndInit, so the MemoryStream
            ' can be disposed when the Using ends without leaving the image empty.
            img.CacheOption = System.Windows.Media.Imaging.BitmapCacheOption.OnLoad
            img.StreamSource = ms
            img.EndInit()
        End Using
        ' Freezing makes the image read-only, so it can be used from threads other than the one
        ' that created it.
        img.Freeze()
        Return img
    End Function

    ''' <summary>
    ''' A letterhead drawn from the office's name and address lines, as
    ''' FormLetterTemplate.CreateLetterheadFromText draws it, centred on a white width x height image
    ''' with fonts scaled to the height.
    ''' </summary>
    Public Function CreateLetterheadImageFromText(ByVal CompanyID As Integer, ByVal width As Integer, ByVal height As Integer) As Image
        Dim co = MyCompany.Cache(CompanyID).MyCompany1
        Dim address As String = co.AddressLine1
        ' The second address line is appended only when it is non-blank after trimming, which
        ' avoids a dangling ", ".
        If Not Trim(co.AddressLine2) = "" Then address &= ", " & co.AddressLine2
        Dim lines() As String = {co.CompanyName, address, String.Format("{0}, {1} {2}", co.City, co.State, co.Zip)}
        Dim image1 As New Bitmap(width, height)
        Using g As Graphics = Graphics.FromImage(image1),
              nameFont As New Font("Arial", CSng(height / 6), FontStyle.Bold, GraphicsUnit.Pixel),
              textFont As New Font("Arial", CSng(height / 8), GraphicsUnit.Pixel)
            g.FillRectangle(Brushes.White, 0, 0, width, height)
            ' Top margin is height/20 and the gap between lines is height/40; at height 576 these
            ' are 28.8 px and 14.4 px. Each line is centred on its measured width, and text wider
            ' than the image starts at a negative x and is clipped at both sides.
            Dim y As Single = CSng(height / 20)
            For i As Integer = 0 To lines.Length - 1
                Dim f As Font = If(i = 0, nameFont, textFont)
                Dim size As SizeF = g.MeasureString(lines(i), f)
                g.DrawString(lines(i), f, Brushes.Black, (width - size.Width) / 2, y)
                y += size.Height + CSng(height / 40)
            Next
        End Using
        Return image1
    End Function

    ''' <summary>
    ''' Returns the image's encoded bytes by saving it to a file in the temporary directory and
    ''' reading the file back.
    ''' </summary>
    Public Function ConvertImageToByte(ByVal img As Image) As Byte()
        Dim inBytes As Byte() = Nothing
        ' The file name uses the current OLE Automation date rounded to a whole number. It changes
        ' only about once a day, so calls in between write to and read from the same file.
        Dim imageLocation = Combine(GetTemporaryDirectory.FullName, "img" & CInt(Now.ToOADate) & ".png")
        img.Save(imageLocation)

        Dim fi As New FileInfo(imageLocation)

        Dim fs = fi.OpenRead()
        Dim leng = fs.Length
        Dim bi As New BinaryReader(fs)
        inBytes = bi.ReadBytes(leng)
        bi.Close()
        fs.Dispose()

        Return inBytes
    End Function

    ''' <summary>
    ''' Per-company letterhead cache: the encoded bytes, the time they were built and the width and
    ''' height they were built at. All three dictionaries are keyed by company ID and updated
    ''' together.
    ''' </summary>
    Private _letterheadBytes As New Dictionary(Of Integer, Byte())

    Private _letterheadTTL As New Dictionary(Of Integer, Date)
    Private _letterheadSize As New Dictionary(Of Integer, Size)

    ''' <summary>
    ''' Returns cached bytes only when they are at most 5 minutes old, were built at the requested
    ''' size and MyCompany.NeedsNewLetterhead is False. Otherwise it redraws, re-encodes and
    ''' restamps all three cache entries. For example, a call for 1000x300 after a cached 2130x576
    ''' build always redraws.
    ''' </summary>
    Public Function CreateLetterheadBytesFromText(ByVal CompanyID As Integer, Optional ByVal width As Integer = 2130, Optional ByVal height As Integer = 576) As Byte()
        If _letterheadBytes.ContainsKey(CompanyID) Then
            If _letterheadTTL.ContainsKey(CompanyID) Then
                If Date.Now.Subtract(_letterheadTTL.Item(CompanyID)).TotalMinutes > Math.Abs(5) Then GoTo everything
            End If
            ' A size mismatch jumps straight to the rebuild, even when the entry is still fresh.
            If _letterheadSize.ContainsKey(CompanyID) AndAlso _letterheadSize.Item(CompanyID) <> New Size(width, height) Then GoTo everything
            If Not MyCompany.NeedsNewLetterhead Then Return _letterheadBytes(CompanyID)
        End If
' The rebuild path is reached by the GoTo jumps or by falling through, when nothing is cached or
' the letterhead is flagged as needing a rebuild.
everything:
        Dim temp As Byte() = ConvertImageToByte(CreateLetterheadImageFromText(CompanyID, width, height))
        If _letterheadBytes.ContainsKey(CompanyID) Then
            _letterheadBytes(CompanyID) = temp
        Else
            _letterheadBytes.Add(CompanyID, temp)
        End If
        If _letterheadTTL.ContainsKey(CompanyID) Then
            _letterheadTTL(CompanyID) = Date.Now
        Else
            _letterheadTTL.Add(CompanyID, Date.Now)
        End If
        If _letterheadSize.ContainsKey(CompanyID) Then
            _letterheadSize(CompanyID) = New Size(width, height)
        Else
            _letterheadSize.Add(CompanyID, New Size(width, height))
        End If
        ' The flag is cleared after a rebuild, so later calls reuse the cached bytes until their
        ' age or a size change forces the next rebuild.
        MyCompany.NeedsNewLetterhead = False
        Return _letterheadBytes(CompanyID)
    End Function

End Module
