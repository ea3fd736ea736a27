' Shared helpers for the data layer: turning loose time text into a time of day, replacing null
' values with fallbacks, generating account numbers, building document folder paths, resolving
' payment types through a payment service, and date arithmetic. Most database reads go through
' DLookup, ScalarConnection.RunScalar or the LINQ context db, and company settings come from
' MyCompany.Cache. The folder helpers all end in CheckPathExists or CreateDirectory, so asking for
' a path can create it on disk. Payment lookups chain: a transaction ID yields a payment method
' ID, which yields a payment type ID from PaymentTypeManager.
Imports LinqLayer.OTMy
Imports System.Data.SqlClient
Imports System.Data.Linq
Imports System.Data.Linq.SqlClient
Imports System.String
Imports System.Text.RegularExpressions
Imports System.Data.Linq.Mapping
Imports System.Reflection
Imports RestSharp
Imports System.Math
Imports System.Dynamic
Imports Telerik.WinControls.UI

Partial Public Module Utility

    ''' <summary>
    ''' The date that stands for "no date" (later than the dates the code treats as unset, 1/1/1900 and
    ''' before, and one SQL Server stores): 1/1/1970, the suite's missing-date mark.
    ''' </summary>
    Public NullDate As Date = #1/1/1970#


    ''' <summary>
    ''' Turns loose time text into a Date on the base date, returns True on success and leaves
    ''' dtValidTime set. Any failure, including a conversion error caught by On Error, jumps to
    ''' Err_ValidateTime and returns False, the Boolean default. Examples: "9:30" gives 9:30 AM,
    ''' "2:15" gives 2:15 PM, "3p" gives 3:00 PM and "11:45 am" gives 11:45 AM.
    ''' </summary>
    Public Function ValidateTimeSilent(ByVal strOriginalTime As Object, ByRef dtValidTime As Date, Optional ByVal varBeginningTime As Object = Nothing) As Boolean
        On Error GoTo Err_ValidateTime
        Dim lngHours As Long, lngMinutes As Long, lngColonPos As Long, lngSpacePos As Long, _
           strTimePortion As String, strHM As String, dtmBeginningTime As Date, blnIs24Hour As Boolean

        ' Nothing and DBNull both become an empty string, which later fails the length checks.
        strHM = nz(strOriginalTime, "")
        ' A bare hour of one or two digits gains "00" minutes, so "5" becomes "500" and reads as
        ' 5:00.
        If (Len(strHM) = 1 Or Len(strHM) = 2) And IsNumeric(Right(strHM, 1)) Then
            strHM &= "00"
        End If
        ' Only the first colon and then the first space are removed, so "11:45 am" becomes
        ' "1145am".
        If InStr(1, strHM, ":") Then
            lngColonPos = InStr(1, strHM, ":")
            strHM = Left(strHM, lngColonPos - 1) & Right(strHM, Len(strHM) - lngColonPos)
        End If
        If InStr(1, strHM, " ") Then
            lngSpacePos = InStr(1, strHM, " ")
            strHM = Left(strHM, lngSpacePos - 1) & Right(strHM, Len(strHM) - lngSpacePos)
        End If

        ' Four digits whose first two exceed LLC are flagged as 24-hour input, which changes the
        ' 12-hour adjustment below.
        If strHM.Length = 4 Then
            If IsNumeric(Left(strHM, 2)) Then
                If Int32.Parse(Left(strHM,2)) > LLC Then
                    blnIs24Hour = True
                End If
            End If
        End If

        ' A two-letter suffix is cut to one letter, so "1145am" becomes "1145a", and both suffix
        ' forms reach the letter-ending branch with the same layout. Short forms are padded with
        ' minutes: "10a" becomes "1000a" and "3p" becomes "300p".
        If UCase(Right(strHM, 2)) = "AM" Or UCase(Right(strHM, 2)) = "PM" Then
            strTimePortion = UCase(Right(strHM, 2))
            strHM = Left(strHM, Len(strHM) - 1)
            If Len(strHM) = 3 Then
                strHM = Left(strHM, 2) & "00" & Right(strHM, 1)
            ElseIf Len(strHM) = 2 Then
                strHM = Left(strHM, 1) & "00" & Right(strHM, 1)
            End If
        ElseIf UCase(Right(strHM, 1)) = "A" Or UCase(Right(strHM, 1)) = "P" Then
            ' A single "A" or "P" becomes "AM" or "PM".
            strTimePortion = Right(UCase(Right(strHM, 1)) & "M", 2)
            If Len(strHM) = 3 Then
                strHM = Left(strHM, 2) & "00" & Right(strHM, 1)
            ElseIf Len(strHM) = 2 Then
                strHM = Left(strHM, 1) & "00" & Right(strHM, 1)
            End If
        End If
        ' A numeric ending means there is no suffix. The last two characters are the minutes and
        ' the rest are the hours, so only 3 or 4 characters are allowed. Without a suffix, hours 7
        ' to 11 count as morning and every other hour as afternoon, so "215" is 2:15 PM.
        If IsNumeric(Right(strHM, 1)) Then
            If Len(strHM) < 3 Or Len(strHM) > 4 Then
                GoTo Err_ValidateTime
            Else
                lngMinutes = Right(strHM, 2)
                lngHours = Left(strHM, Len(strHM) - 2)
                If IsNullOrEmpty(strTimePortion) Then
                    If lngHours >= 7 And lngHours <= 11 Then
                        strTimePortion = "AM"
                    Else
                        strTimePortion = "PM"
                    End If
                End If
            End If
        Else
            ' With a letter ending, the minutes are the two characters before the letter and the
            ' hours are whatever precedes them, so only 4 or 5 characters are allowed.
            If IsNullOrEmpty(strTimePortion) Then GoTo Err_ValidateTime
            If Len(strHM) < 4 Or Len(strHM) > 5 Then
                GoTo Err_ValidateTime
            Else
                lngMinutes = Left(Right(strHM, 3), 2)
                lngHours = Left(strHM, Len(strHM) - 3)
            End If
        End If
        ' 12/30/1899 is the OLE Automation zero date, so only the time of day carries meaning in
        ' the result.
        dtValidTime = #12/30/1899#
        ' 12 AM maps to midnight because only the minutes are added.
        If lngHours = 12 And UCase(strTimePortion) = "AM" Then
            dtValidTime = DateAdd("n", lngMinutes, dtValidTime)
        Else
            dtValidTime = DateAdd("n", lngMinutes, DateAdd("h", lngHours, dtValidTime))
            ' And binds tighter than Or. So 12 hours are added for a PM time other than 12 that is
            ' not flagged as 24-hour, or for a flagged time whose hours are below LLC.
            If UCase(strTimePortion) = "PM" And lngHours <> 12 And Not blnIs24Hour Or lngHours < LLC  And blnIs24Hour Then
                dtValidTime = DateAdd("h", 12, dtValidTime)
            End If
        End If
        ' varBeginningTime converts implicitly to Date; a value that cannot convert takes the
        ' error path.
        If Not varBeginningTime Is Nothing Then
            dtmBeginningTime = varBeginningTime
        End If
        ' An unset beginning time stays at the Date default, which equals the midnight literal, so
        ' the check is skipped. Otherwise a morning result earlier than the beginning time moves
        ' to the evening: with a beginning time of 2:00 PM on the base date, "9:00" (9 AM) becomes
        ' 9 PM.
        If dtmBeginningTime <> #12:00:00 AM# Then
            If dtmBeginningTime > dtValidTime And dtValidTime < #12/30/1899 12:00:00 PM# Then
                dtValidTime = DateAdd("h", 12, dtValidTime)
            End If
        End If
        ValidateTimeSilent = True
        Exit Function

Err_ValidateTime:

    End Function

    Public Function GetEmployeeID() As Integer
        Return RegistrySettings.EmployeeID
    End Function

    ''' <summary>
    ''' Prepends zeros up to Length. A longer value is returned unchanged, not cut: ("7", 3) gives
    ''' "007".
    ''' </summary>
    Public Function PadWithZeros(ByVal strValue As String, ByVal Length As Integer) As String
        Dim strTemp As String = ""
        For i As Integer = 1 To Length - strValue.Length
            strTemp &= "0"
        Next
        strTemp &= strValue
        Return strTemp
    End Function

    ''' <summary>
    ''' Runs the SQL text exactly as given through ScalarConnection.RunScalar, with no parameters.
    ''' </summary>
    Public Function ExecuteScalar(sql As String) As Object
        ExecuteScalar = ScalarConnection.RunScalar(sql)
    End Function

    ''' <summary>
    ''' Case-insensitive substring test over the list that stops at the first hit. An empty search
    ''' term matches any non-empty list, because every string contains the empty string.
    ''' </summary>
    Public Function ContainsPartialMatch(ByVal searchTerms As String, ByVal searchList As List(Of String)) As Boolean
        Dim bFound As Boolean = False

        For Each s As String In searchList
            If s.ToLower().Contains(searchTerms.ToLower()) Then bFound = True
            If bFound Then Exit For
        Next

        Return bFound
    End Function

    Public Function GetBillingManagerID(ByVal ContactID As Integer) As Integer

        Dim myValue As Integer = 0

        ' If several rows match, the last one read wins; no match or a null manager ID gives 0.
        For Each contact In db.tblContacts.Where(Function(x) x.fldContactID = ContactID)
            myValue = CInt(nz(contact.fldBillingManagerID, 0))
        Next

        Return myValue

    End Function

    ''' <summary>
    ''' Parses with the current culture; any parse failure returns NullDate instead of throwing.
    ''' </summary>
    Public Function TextToDate(ByVal value As String) As Date
        Dim dt As Date

        Try
            StripNumber(value)
            dt = NullDate
            dt = Date.Parse(value)
        Catch ex As Exception
            dt = NullDate
        End Try

        Return dt

    End Function

    ''' <summary>
    ''' Treats both Nothing and DBNull.Value as missing, so it works on values from DLookup and from
    ''' data rows alike.
    ''' </summary>
    Public Function nz(ByVal value As Object, ByVal retVal As Object) As Object


        If value Is Nothing Then
            Return retVal
        ElseIf value Is DBNull.Value Then
            Return retVal
        Else
            Return value
        End If

    End Function

    ''' <summary>
    ''' In this nullable Date overload the fallback is used only when value has no value.
    ''' </summary>
    Public Function nz(ByVal value As Date?, ByVal retVal As Date) As Date


        If value.HasValue AndAlso value.HasValue Then
            Return CType(value, Date)
        Else
            Return retVal
        End If


    End Function

    'this seems dumb, but sometimes we need information back from the database to be constrained to one of the lookup values
    'by setting the string to a * (wildcard) we will return all records, for example
    Public Function ne(ByVal value As Object, ByVal retval As String) As String

        ' Empty strings also count as missing, so both null and "" yield retval, such as the "*"
        ' wildcard.
        If String.IsNullOrEmpty(nz(value, retval)) Then
            Return retval
        End If

        Return nz(value, retval)

    End Function

    Public Function IsTextRTF(ByVal str As String) As Boolean

        ' Purpose:   Detect whether a string is RTF text.
        ' Arguments: str = The text to test.
        ' Returns:   True if the string appears to be RTF text, False if not.

        Dim strType As Boolean = False

        If str = Nothing Then
            Return False
        ElseIf str.Length < 7 Then
            Return False
        Else
            ' Compares the first seven characters exactly, so case matters and leading whitespace
            ' makes the test fail.
            If str.Substring(0, 7) = "{\rtf1\" Then
                Return True
            Else
                Return False
            End If
        End If

    End Function

    Public Function RunRegex(ByVal s As String, ByVal regex As String) As Boolean
        ' Builds a new Regex from the pattern on every call; an invalid pattern throws
        ' ArgumentException.
        Return RunRegex(s, New Regex(regex))
    End Function

    ''' <summary>
    ''' The match is unanchored, so the result is True if the pattern matches anywhere in s.
    ''' </summary>
    Public Function RunRegex(ByVal s As String, ByVal regex As Regex) As Boolean
        Dim regexResult As Match = regex.Match(s)
        Return regexResult.Success
    End Function

    ''' <summary>
    ''' Collects the IDs of private event types whose delimited PrivateStaffID list does not contain
    ''' the current employee's ID; public types are never included. The Using block disposes the
    ''' manager once the list is built.
    ''' </summary>
    Public Function GetPrivateEventTypeList() As List(Of Integer)
        Using emgr As New EventTypeManager(True)
            Dim result As New List(Of Integer)

            Dim managerStaffIDs = New List(Of Integer)

            If emgr IsNot Nothing AndAlso emgr.Count > 0 Then

                For Each et As EventType In emgr

                    If et.IsPrivate AndAlso Not utility.GetIntListFromDelimitedString(et.PrivateStaffID).Contains(OTMy.MyNamespace.EmployeeID) Then
                        result.Add(et.EventTypeID)
                    End If

                Next
            End If
            Return result
        End Using

    End Function

    Public Function syncEntityToLacerte(ByVal entityTypeID As Integer, ByVal CompanyID As Integer) As Boolean
        ' Applies only when the company-level sync setting is on. Returns True if any path entry
        ' for CompanyID lists entityTypeID among its entity IDs.
        If MyCompany.Cache.MyCompany2.SyncToLacerte Then
            Dim lfpm As New LacerteFilePathManager(CompanyID)
            Return lfpm.Where(Function(x) x.lstEntityIDs.Contains(entityTypeID)).Count > 0
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Makes two service calls: the transaction status supplies the payment method ID, and the next
    ''' function resolves that ID with a second call. Any exception is logged through
    ''' HandleExceptionXML, and Return Nothing yields 0 in an Integer function.
    ''' </summary>
    Public Function GetPaymentTypeFromTransactionID(transactionId As String) As Integer
        Try
            Using apxPay = New APXProPay()
                'Get detailed information about this transaction
                Dim transactionStatus = CType(apxPay.GetAPXTransactionStatus(transactionId), APXTransactionStatusResponse)

                ' Get the payment method used for the transaction
                Return GetPaymentTypeFromPaymentMethodID(transactionStatus.response.paymentMethodId)
            End Using
        Catch ex As Exception
            Utility.HandleExceptionXML(ex)
            Return Nothing
        End Try
    End Function

    Public Function GetPaymentTypeFromPaymentMethodID(paymentMethodId As String) As Integer
        Try

            Using apxPay = New APXProPay()
                Dim paymentMethodResult = CType(apxPay.GetAPXPaymentMethod(paymentMethodId), APXPaymentMethodResponse)
                ' A bank account is classed as ACH. So is a method with no expiration value,
                ' including one with a null paymentMethod or dataValues. Otherwise the card type
                ' text names the payment type.
                If If(paymentMethodResult.paymentMethod?.isBankAccount, False) _
                        OrElse String.IsNullOrEmpty(paymentMethodResult.paymentMethod?.dataValues?.expiration) Then
                    Return GetPaymentTypeID("ACH")
                Else
                    Return GetPaymentTypeID(paymentMethodResult.paymentMethod.dataValues.creditCardType)
                End If


            End Using
        Catch ex As Exception
            Utility.HandleExceptionXML(ex)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Blank text gives 0. So does a description that matches no payment type or more than one,
    ''' because only a single match is accepted.
    ''' </summary>
    Private Function GetPaymentTypeID(paymentTypeDesc As String) As Integer
        Dim myValue As Integer = 0

        If String.IsNullOrWhiteSpace(paymentTypeDesc) Then
            Return myValue
        End If

        Using ptm As New PaymentTypeManager(paymentTypeDesc)
            If ptm.Count = 1 Then
                myValue = ptm.FirstOrDefault.PaymentTypeID
            End If
        End Using

        Return myValue
    End Function
    ''' <summary>
    ''' Determines if the event type is of the type in which we have said can repeat automatically
    ''' </summary>
    ''' <param name="id"></param>
    ''' <returns></returns>
    Public Function IsRecurableEventType(id As Integer) As Boolean
        ' Applies only when scheduled recurrence is enabled for the company; a missing row or a
        ' null flag reads as False.
        If MyCompany.Cache.MyCompany1.ScheduleRecur Then
            Return nz(DLookup("fldAutoRecur", "valtblScheduleColor", "fldScheduleColorID = @p0", New SqlParameter("@p0", id)), False)
        End If

        Return False
    End Function

    ''' <summary>
    ''' Builds the document folder for a contact, optionally for an invoice, year, project or
    ''' category, and makes sure it exists. Returns "" if the folder cannot be found or created.
    ''' Settings come from the cache entry of the contact's company. Pieces are joined directly, so
    ''' the configured Path must end with a backslash. Example: Path "D:\Docs\", name "Acme",
    ''' selection 3, year Y and project "Audit" give "D:\Docs\Acme\Y\Audit\".
    ''' </summary>
    Public Function GetDocumentFolderPath(ByVal ContactID As Integer, ByVal ProjectID As Integer, Optional ByVal InvoiceID As Integer = 0, Optional ByVal CategoryID As Integer = 0, Optional ByVal Year As Integer = 0, Optional ByVal isProFile As Boolean = False) As String
        Dim stringOfPath As String
        Dim FolderName As String
        Dim CategoryDescription As String
        Dim strCoName As String

        Dim coID As Integer = Utility.GetContactCompanyID(ContactID)

        Dim UseAcctNo As Boolean = MyCompany.Cache(coID).MyCompany2.UseAcctNumberInDocMgmt
        Dim SelectionType As Integer = MyCompany.Cache(coID).MyCompany1.DocumentManageFoldersSelection
        Dim CreateFolders As Boolean = MyCompany.Cache(coID).MyCompany1.DocumentManageFolders
        Dim Path As String = MyCompany.Cache(coID).MyCompany1.DocumentManageFoldersPath
        Dim UseCategory As Boolean = MyCompany.Cache(coID).MyCompany1.DocManageFileType

        ' The account number replaces the company name only when it is not blank. The chosen name
        ' is then made usable as a folder name.
        If UseAcctNo Then
            Dim AcctNo As String = Utility.GetCompanyAccountNumber(ContactID).Trim
            If AcctNo = "" Then AcctNo = Utility.GetCompanyName(ContactID)
            strCoName = AcctNo
        Else
            strCoName = Utility.GetCompanyName(ContactID)
        End If
        strCoName = Utility.MakeStringPathFriendly(strCoName)

        ' Any nonzero InvoiceID takes the invoice branch, which ignores CreateFolders, project and
        ' category. Only selection 3 with a positive Year adds a year level. Throughout, isProFile
        ' inserts "\ProFile" after the company folder.
        If InvoiceID <> Nothing Then
            'Create InvoiceDirectory, used DocumentsFolder information
            If SelectionType = 3 Then
                If Year > 0 Then
                    If isProFile Then
                        stringOfPath = Path & strCoName & "\ProFile\" & Year & "\Invoices\"
                    Else
                        stringOfPath = Path & strCoName & "\" & Year & "\Invoices\"
                    End If

                Else
                    If isProFile Then
                        stringOfPath = Path & strCoName & "\ProFile\Invoices\"
                    Else
                        stringOfPath = Path & strCoName & "\Invoices\"
                    End If

                End If
            Else
                If isProFile Then
                    stringOfPath = Path & strCoName & "\ProFile\Invoices\"
                Else
                    stringOfPath = Path & strCoName & "\Invoices\"
                End If

            End If
        Else
            ' With folder creation off, the base Path is used as it is. In every selection type,
            ' an empty company name also falls back to Path.
            If CreateFolders Then
                'Create CompanyDirectory, used DocumentsFolder information
                If SelectionType = 3 Then
                    If strCoName <> "" Then
                        If isProFile Then
                            stringOfPath = Path & strCoName & "\ProFile\"
                        Else
                            stringOfPath = Path & strCoName & "\"
                        End If

                        ' Selection 3 uses year folders. A nonzero Year adds "\Year\", and a
                        ' project adds its DisplayAsNoYear name below it. Without a year the
                        ' project is ignored.
                        If Year <> Nothing Then
                            If ProjectID <> Nothing Then

                                ' Indexing with (0) expects the project to exist; inactive
                                ' projects are included.
                                FolderName = (New ProjectManager(ProjectID, ProjectManagerOptions.IncludeInactive))(0).DisplayAsNoYear.Trim
                                FolderName = MakeStringPathFriendly(FolderName)
                                If isProFile Then
                                    stringOfPath = Path & strCoName & "\ProFile\" & Year & "\" & FolderName & "\"
                                Else
                                    stringOfPath = Path & strCoName & "\" & Year & "\" & FolderName & "\"
                                End If
                            Else
                                If isProFile Then
                                    stringOfPath = Path & strCoName & "\ProFile\" & Year & "\"
                                Else
                                    stringOfPath = Path & strCoName & "\" & Year & "\"
                                End If
                            End If
                        End If
                    Else
                        stringOfPath = Path
                    End If
                ElseIf SelectionType = 2 Then
                    If strCoName <> "" Then
                        If isProFile Then
                            stringOfPath = Path & strCoName & "\ProFile\"
                        Else
                            stringOfPath = Path & strCoName & "\"
                        End If

                        If ProjectID <> Nothing Then

                            FolderName = (New ProjectManager(ProjectID, ProjectManagerOptions.IncludeInactive))(0).DisplayAs.Trim
                            FolderName = MakeStringPathFriendly(FolderName)
                            If isProFile Then
                                stringOfPath = Path & strCoName & "\ProFile\" & FolderName & "\"
                            Else
                                stringOfPath = Path & strCoName & "\" & FolderName & "\"
                            End If
                        End If
                    Else
                        stringOfPath = Path
                    End If
                Else
                    If strCoName <> "" Then
                        If isProFile Then
                            stringOfPath = Path & strCoName & "\ProFile\"
                        Else
                            stringOfPath = Path & strCoName & "\"
                        End If
                    Else
                        stringOfPath = Path
                    End If
                End If
            Else
                stringOfPath = Path
            End If

            ' The category description is appended without a trailing backslash. It is skipped
            ' when no category row is found.
            If UseCategory Then
                If CategoryID <> Nothing Then
                    Using dcm As New DocCategoryManager(CategoryID)
                        If dcm.FirstOrDefault IsNot Nothing Then
                            CategoryDescription = MakeStringPathFriendly(dcm(0).Description)
                            stringOfPath = stringOfPath & CategoryDescription
                        End If
                    End Using

                End If
            End If

        End If

        ' Creates the folder when it is missing; an empty path or one that cannot be created
        ' returns "".
        If Not utility.CheckPathExists(stringOfPath) Then
            stringOfPath = ""
        End If

        Return stringOfPath
    End Function

    ''' <summary>
    ''' An empty path gives False and an existing directory gives True; otherwise the result of
    ''' CreateDirectory decides.
    ''' </summary>
    Public Function CheckPathExists(ByVal Path As String) As Boolean
        If Path = "" Then
            Return False
        Else
            Dim folderExists As System.IO.DirectoryInfo = New System.IO.DirectoryInfo(Path)
            If Not folderExists.Exists Then
                Return CreateDirectory(Path)
            Else
                Return True
            End If
        End If

    End Function

    ''' <summary>
    ''' Searches the machine's uninstall registry entries for a matching DisplayName and uses that
    ''' entry's InstallLocation. The empty Catch skips any subkey that cannot be read.
    ''' </summary>
    Public Function DocInstallPath() As String
        Dim strInstallPath As String = String.Empty
        Dim rgkLocalMachine As Microsoft.Win32.RegistryKey
        Dim arrstrValueNames() As String
        Dim rgkOTAppKey As Microsoft.Win32.RegistryKey


        rgkLocalMachine = My.Computer.Registry.LocalMachine.OpenSubKey("Software\Microsoft\Windows\CurrentVersion\Uninstall", False)
        arrstrValueNames = rgkLocalMachine.GetSubKeyNames

        For Each strVal In arrstrValueNames
            Try
                rgkOTAppKey = rgkLocalMachine.OpenSubKey(strVal)
                If rgkOTAppKey.GetValue("DisplayName") = "PelriNor Professional" Then
                    strInstallPath = rgkOTAppKey.GetValue("InstallLocation")

                    Exit For
                End If
            Catch ex As Exception

            End Try
        Next

        ' A missing InstallLocation compares equal to "" in VB, so it falls back to a default
        ' folder. The %programfiles% token in that default is returned unexpanded.
        If strInstallPath = "" Then
            strInstallPath = "%programfiles%\PelriNor\Practice Management 2011"
        End If

        ' Drops one trailing backslash so callers can append "\name" themselves.
        If strInstallPath(strInstallPath.Length - 1).ToString = "\" Then
            strInstallPath = strInstallPath.Remove(strInstallPath.Length - 1, 1)
        End If

        Return strInstallPath


    End Function

    ''' <summary>
    ''' gets the last invoiced date for a contact
    ''' </summary>
    ''' <param name="ContactID">invoice contact id</param>
    ''' <param name="InvoiceID">current invoice id (not saved yet)</param>
    ''' <param name="dtInvoiceDate">current invoice date (not saved yet)</param>
    ''' <returns></returns>
    ''' <remarks>need to query the database to find the max invoice date that is not greater than our current invoice date, also need to exclude current invoice id
    ''' or who knows when we will find invoices with future dates...</remarks>
    Public Function GetLastInvoiceDate(ByVal ContactID As Integer, ByVal InvoiceID As Integer, ByVal dtInvoiceDate As Date) As Date
        ' Picks the newest other invoice for the contact that has a non-negative summary amount
        ' and comes before the current one: either an earlier date, or the same date with a lower
        ' ID. If none is found, the server's current date and time is returned.
        Return ScalarConnection.RunScalar("SELECT ISNULL(MAX(fldInvoiceDate), GETDATE()) AS MaxInvoiceDate FROM tblInvoice WHERE fldInvoiceID <> @p2 AND (fldInvoiceSummaryAmount >= 0 AND fldInvoiceContactID = @p0 AND ((fldInvoiceDate = @p1 AND fldInvoiceID < @p2) OR (fldInvoiceDate < @p1)))", New SqlParameter("@p0", ContactID), New SqlParameter("@p1", dtInvoiceDate), New SqlParameter("@p2", InvoiceID))
    End Function

    ''' <summary>
    ''' Keeps month ends aligned, so April 30 gives March 31. Otherwise AddMonths(-1) keeps the day,
    ''' clamped to the shorter month: March 30 gives February 28, or 29 in a leap year. The February
    ''' branch returns that same last day explicitly.
    ''' </summary>
    Public Function GetSameDatePriorMonth(ByVal dtDate As Date) As Date
        If Date.DaysInMonth(dtDate.Year, dtDate.Month) = dtDate.Day Then
            'last day, make sure prior month last day
            Dim priorMonth As Date = dtDate.AddMonths(-1)
            Return (New Date(priorMonth.Year, priorMonth.Month, Date.DaysInMonth(priorMonth.Year, priorMonth.Month)))
        Else
            Dim priorMonth As Date = dtDate.AddMonths(-1)
            If priorMonth.Month = 2 Then
                'priormonth is feb, day is more than 28,then return last day in month, otherwise the same date will work
                If dtDate.Day > 28 Then
                    Return (New Date(priorMonth.Year, priorMonth.Month, Date.DaysInMonth(priorMonth.Year, priorMonth.Month)))
                Else
                    Return priorMonth
                End If
            Else
                Return priorMonth
            End If

        End If

    End Function

    ''' <summary>
    ''' Same rule over any number of months. Abs makes the sign irrelevant, so it always moves back;
    ''' 0 returns the same day, or the same month end.
    ''' </summary>
    Public Function GetSameDatePriorMonth(ByVal dtDate As Date, months As Integer) As Date
        If Date.DaysInMonth(dtDate.Year, dtDate.Month) = dtDate.Day Then
            'last day, make sure prior month last day
            Dim priorMonth As Date = dtDate.AddMonths(Abs(months) * -1)
            Return (New Date(priorMonth.Year, priorMonth.Month, Date.DaysInMonth(priorMonth.Year, priorMonth.Month)))
        Else
            Dim priorMonth As Date = dtDate.AddMonths(Abs(months) * -1)
            If priorMonth.Month = 2 Then
                'priormonth is feb, day is more than 28,then return last day in month, otherwise the same date will work
                If dtDate.Day > 28 Then
                    Return (New Date(priorMonth.Year, priorMonth.Month, Date.DaysInMonth(priorMonth.Year, priorMonth.Month)))
                Else
                    Return priorMonth
                End If
            Else
                Return priorMonth
            End If

        End If

    End Function

    ''' <summary>
    ''' Returns a subfolder of the per-user roaming application data folder, creating it when
    ''' missing.
    ''' </summary>
    Public Function GetOTAppDataDirectory() As System.IO.DirectoryInfo
        Dim strDirectory As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)

        strDirectory = My.Computer.FileSystem.CombinePath(strDirectory, "PelriNor Professional")

        Dim di As System.IO.DirectoryInfo = New System.IO.DirectoryInfo(strDirectory)
        If Not di.Exists Then
            CreateDirectory(strDirectory)
        End If

        Return di

    End Function

    ''' <summary>
    ''' Pass the contact's company name, the account number that's returned is the Administration Setup defaults
    ''' but exclusive if the company flag is 0, then the account number is the next sequence
    ''' </summary>
    ''' <param name="companyName"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CreateAccountNumber(ByVal companyName As String) As String
        ' The letter and digit counts come from the current employee's company settings,
        ' defaulting to 4 each when unset.
        Dim companyID As Integer = GetEmployeeCompanyID(GetEmployeeID)
        Dim lettersInAccount As Integer = nz(DLookup("fldAGANLetters", "tblMyCompanyInfo", "fldCompanyID = @p0", New SqlParameter("@p0", companyID)), 4)
        Dim numbersInAccount As Integer = nz(DLookup("fldAGANNumbers", "tblMyCompanyInfo", "fldCompanyID = @p0", New SqlParameter("@p0", companyID)), 4)
        Dim AcctNumber As String = ""
        ' With no letters, the number is one more than the largest floored numeric account number
        ' across all contacts, or "1" when there is none. It is optionally left-padded with zeros
        ' to the digit count, so a maximum of 41 with 4 digits gives "0042".
        If lettersInAccount = 0 And numbersInAccount > 0 Then  'Then create the next sequence number
            'Sort all the account numbers and pull the next numerical sorted account number
            Dim maxAccount As String = nz(DLookup("MAX(FLOOR(fldAccountNumber))", "tblContacts", "IsNumeric(fldAccountNumber) = 1"), "")
            If maxAccount <> "" Then
                AcctNumber = (CInt(maxAccount) + 1).ToString
            Else
                AcctNumber = "1"
            End If
            'determine if padded with zeroes
            If MyCompany.Cache.MyCompany1.AGANLeadingZeroes = True Then
                AcctNumber = AcctNumber.PadLeft(numbersInAccount, "0")
            End If
        Else
            'strip non alphanumeric characters
            companyName = Utility.Strip(companyName)
            'account is a numeric sequence - find the next available
            If companyName.Length < lettersInAccount Then
                ' A stripped name shorter than the letter count is padded with "0" so Substring
                ' cannot run past its end.
                companyName = companyName.PadRight(lettersInAccount, "0")
            End If
            'seed the account number with the company name based upon specs
            AcctNumber = companyName.Substring(0, lettersInAccount)
            'add number sequence
            Dim sequence As Integer = 1
            AcctNumber = AcctNumber & sequence.ToString.PadLeft(numbersInAccount, "0")
            ' Counts the digits upward until no contact has that account number. Example: "A&B Co"
            ' with 4 letters and 4 digits gives "abco0001", or "abco0002" if that is taken, and is
            ' returned as "ABCO0001". PadLeft never truncates, so past 9999 the number gains a
            ' fifth digit.
            Do While nz(utility.DLookup("COUNT(fldContactID)", "tblContacts", "fldAccountNumber = @p0", New SqlParameter("@p0", AcctNumber)), 0) > 0
                sequence += 1
                AcctNumber = companyName.Substring(0, lettersInAccount) & sequence.ToString.PadLeft(numbersInAccount, "0")
            Loop

        End If

        Return AcctNumber.ToUpper

    End Function

    ''' <summary>
    ''' Lowercases the text, then keeps only ASCII letters and digits: "Café-1" gives "caf1" because
    ''' é is not in the list.
    ''' </summary>
    Public Function Strip(ByVal s As String) As String
        'remove non alphanumeric characters
        Dim clean As String = ""
        Dim valid As String = "abcdefghijklmnopqrstuvwxyz0123456789"

        For Each ch As Char In s.ToLower
            If valid.Contains(ch) Then
                clean &= ch
            End If
        Next

        Return clean
    End Function

    ''' <summary>
    ''' Returns the contacts whose billing contact is ContactID; the contact itself is included only
    ''' if it lists itself.
    ''' </summary>
    Public Function GetBillingGroupContacts(ByVal ContactID As Integer) As List(Of Integer)
        Dim result As New List(Of Integer)
        Return (From x In db.tblContacts
                Where x.fldBillingContactID = ContactID
                Select x.fldContactID).ToList
    End Function
    ''' <summary>
    ''' returns the temporary drop folder directory
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetTemporaryDirectory() As System.IO.DirectoryInfo
        ' Works like the application data folder one level deeper, and is created when missing.
        Dim strDirectory As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)

        strDirectory = My.Computer.FileSystem.CombinePath(strDirectory, "PelriNor Professional\Drop Folder Temp")

        Dim di As System.IO.DirectoryInfo = New System.IO.DirectoryInfo(strDirectory)
        If Not di.Exists Then
            CreateDirectory(strDirectory)
        End If

        Return di
    End Function

    Public Function GetInvoiceContactID(ByVal InvoiceID As Integer) As Integer
        ' Returns 0 when the invoice does not exist or has no contact.
        Return utility.nz(utility.DLookup("fldInvoiceContactID", "tblInvoice", "fldInvoiceID = @p0", New SqlParameter("@p0", InvoiceID)), 0)
    End Function

End Module
