' Works out document-management folder paths for contacts, moves files and folders into those
' paths, and supplies small helpers for mail, invoices, permissions and display. GetContactPath
' and GetContactRoot build folder paths from the company settings reached through
' GetContactCompanyID and from the contact's account number or name. FolderStructureCheck and
' MoveFilesRecursively then move files to match those paths. Company IDs and time-card decimal
' settings are held in module-level dictionaries that persist for the process, so later calls skip
' the database until an entry is removed or cleared.
Imports System.IO
Imports System.Data.SqlClient
Imports System.Linq
Imports System.Web
Imports LinqLayer.Extensions
Imports Newtonsoft.Json
Imports PortalService.ServiceModel
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Text
Imports System.Reflection
Imports System.Threading
Imports System.Runtime.InteropServices
Imports System.Security.Principal
Imports System.Security.AccessControl
Imports System.Runtime.CompilerServices
Imports LinqLayer.OTMy 'Please do not remove this. This is needed for the Windows application
Imports OTEntities

Partial Public Module Utility
    ''' <summary>
    ''' Guards CompanyIDCache only; the two decimal caches are locked on the dictionaries
    ''' themselves. Company IDs are keyed by contact ID, and both decimal caches are keyed by
    ''' company ID.
    ''' </summary>
    Private CompanyIDCacheLock As New Object
    Private CompanyIDCache As New Dictionary(Of Integer, Integer)
    Private DecimalPlacesCache As New Dictionary(Of Integer, Integer)
    Private DecimalPlacesActualCache As New Dictionary(Of Integer, Integer)

    ''' <summary>
    ''' Returns the main document folder plus one contact folder, with a trailing backslash. When
    ''' account numbers are in use, Old=True takes the folder name already in use from the
    ''' document's stored location, and Old=False reads the current account number (falling back to
    ''' Name when it is blank).
    ''' </summary>
    Public Function GetContactPath(d As Document, Name As String, Old As Boolean) As String
        Dim UseApplicationsDifferentFolderStructure As Boolean = MyCompany.Cache(GetContactCompanyID(d.ContactID)).MyCompany2.UseAcctNumberInDocMgmt
        Dim ori As String = GetMainDocManagementFolder(-1)
        If UseApplicationsDifferentFolderStructure Then
            If Old Then 'Accounting number vs name.  Amazingly the account number might not make the code below (this sub) unreliable, because even inside subfolders, a contact is always one "level"

                ' Takes the first path segment after the main folder. Example: main folder
                ' "D:\Docs\" and PhysicalLocation "D:\Docs\Smith\Sub\a.pdf" give
                ' "Smith\Sub\a.pdf", then "Smith", so the result is "D:\Docs\Smith\".
                Dim tmp As String = d.PhysicalLocation.Substring(d.PhysicalLocation.IndexOf(ori) + Len(ori))
                tmp = tmp.Substring(0, tmp.IndexOf("\"))
                ori &= MakeStringPathFriendly(tmp) & "\"
            Else
                Dim tmp As String = nz(DLookup("fldAccountNumber", "tblContacts", "fldContactID = @p0", New SqlParameter("@p0", d.ContactID)), "").ToString().Trim()
                If tmp = "" Then
                    tmp = Name
                End If
                ori &= MakeStringPathFriendly(tmp) & "\"
            End If
        Else
            ori &= MakeStringPathFriendly(Name) & "\"
        End If
        Return ori
    End Function

    ''' <summary>
    ''' Moves the document's file into the old-style contact folder (GetContactPath with Old=True),
    ''' keeping whatever subfolders followed the contact name in Path. The move happens only when
    ''' the target differs from d.ScanPath.
    ''' </summary>
    Private Sub FolderStructureCheck(ByRef d As Document, OldPath As IO.FileInfo, Path As String, OldName As String, NewName As String)
        Dim UseApplicationsDifferentFolderStructure As Boolean = MyCompany.Cache(GetContactCompanyID(d.ContactID)).MyCompany2.UseAcctNumberInDocMgmt
        Dim tempAcctNumber As String = Nothing, existingInnerFolder As String = Nothing, NewPath As String = GetContactPath(d, OldName, True)
        ' Drops the trailing backslash so the inner folder text, which starts with "\", can be
        ' appended directly.
        NewPath = NewPath.Substring(0, NewPath.Length - 1)
        If Not UseApplicationsDifferentFolderStructure Then
            ' Everything after the first occurrence of the contact folder name is the inner part.
            ' Example: Path "D:\Docs\Acme\Y\" and NewName "Acme" give "\Y\", which is trimmed
            ' below to "\Y".
            existingInnerFolder = Path.Substring(Path.IndexOf(NewName) + Len(NewName))
        Else
            tempAcctNumber = nz(DLookup("fldAccountNumber", "tblContacts", "fldContactID = @p0", New SqlParameter("@p0", d.ContactID)), "").ToString().Trim()
            If tempAcctNumber = "" Then
                tempAcctNumber = NewName
            End If
            existingInnerFolder = Path.Substring(Path.IndexOf(tempAcctNumber) + Len(tempAcctNumber))
        End If
        If existingInnerFolder.Substring(existingInnerFolder.Length - 1) = "\" Then
            existingInnerFolder = existingInnerFolder.Substring(0, existingInnerFolder.Length - 1)
        End If
        ' Compared without a trailing backslash because ScanPath is checked against it in that
        ' form. The backslash is added back before the file name is appended.
        Dim actualNewPath As String = NewPath & existingInnerFolder
        If Not d.ScanPath = actualNewPath Then
            existingInnerFolder &= "\"

            ' Creation and move failures are logged rather than raised, so the caller continues
            ' with the file still at OldPath.
            Try

                CreateDirectory(NewPath & existingInnerFolder)
                OldPath.MoveTo(NewPath & existingInnerFolder & d.FileName)
            Catch ex As Exception
                HandleExceptionXML(ex)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Merges the Source tree into Target. Subfolders are handled first by recursion, reusing
    ''' target folders that already exist. Only files are moved, so the source folders themselves
    ''' remain. Each recursive call has its own Try, so a failure inside one subfolder is logged and
    ''' the parent carries on with the remaining items.
    ''' </summary>
    Public Sub MoveFilesRecursively(ByRef Source As DirectoryInfo, ByRef Target As DirectoryInfo)
        Try
            ' Copy each subdirectory using recursion.
            For Each sourceDir As DirectoryInfo In Source.GetDirectories()
                Dim tmpTargetStr As String = Target.FullName
                If tmpTargetStr.Substring(tmpTargetStr.Length - 1) <> "\" Then
                    tmpTargetStr &= "\"
                End If
                tmpTargetStr &= sourceDir.Name
                Dim targetDir As DirectoryInfo

                If Directory.Exists(tmpTargetStr) Then
                    targetDir = Target.GetDirectories(sourceDir.Name).FirstOrDefault
                    MoveFilesRecursively(sourceDir, targetDir)
                Else
                    targetDir = Target.CreateSubdirectory(sourceDir.Name)
                    MoveFilesRecursively(sourceDir, targetDir)
                End If
            Next

            ' Move each file into its new directory.
            For Each sourceFile As FileInfo In Source.GetFiles()
                Dim sourceFileName As String = sourceFile.Name
                Dim targetOverrideFileName As String = ""
                Dim tmpTargetStr As String = Target.FullName
                If tmpTargetStr.Substring(tmpTargetStr.Length - 1) <> "\" Then
                    tmpTargetStr &= "\"
                End If
                tmpTargetStr &= sourceFileName
                Dim targetFileInfo As FileInfo = New FileInfo(tmpTargetStr)
                ' On a name clash, picks the first free "name(n).ext" in the target. Example: if
                ' Target holds "a.txt" and "a(1).txt", the file goes in as "a(2).txt". The source
                ' file is renamed in place first and then moved under that name.
                If targetFileInfo.Exists Then
                    Dim cnt As Integer = 1
                    Dim tmpName As String = MakeStringPathFriendly(IO.Path.GetFileNameWithoutExtension(sourceFile.Name)) & "(" & CStr(cnt) & ")" & sourceFile.Extension
                    Do While New FileInfo(IO.Path.Combine(Target.FullName, tmpName)).Exists
                        cnt += 1
                        tmpName = MakeStringPathFriendly(IO.Path.GetFileNameWithoutExtension(sourceFile.Name)) & "(" & CStr(cnt) & ")" & sourceFile.Extension
                    Loop
                    targetOverrideFileName = tmpName
                    Dim newSourceFileFullname As String = Source.FullName
                    If newSourceFileFullname.Substring(newSourceFileFullname.Length - 1) <> "\" Then
                        newSourceFileFullname &= "\"
                    End If
                    newSourceFileFullname &= tmpName
                    sourceFile.MoveTo(newSourceFileFullname)
                End If
                If Not targetOverrideFileName = "" Then
                    tmpTargetStr = tmpTargetStr.Replace(sourceFileName, targetOverrideFileName)
                End If
                sourceFile.MoveTo(tmpTargetStr)
            Next
        Catch ex As Exception
            HandleExceptionXML(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True as soon as the folder's access rules, explicit and inherited, contain any Allow
    ''' entry, whatever right it grants. Returns False when there is none, or when reading the ACL
    ''' throws, for example on a missing folder or denied access.
    ''' </summary>
    Public Function GetWritePermission(ByVal folderLocation As String) As Boolean
        Try
            Dim acl As AuthorizationRuleCollection = Directory.GetAccessControl(folderLocation).GetAccessRules(True, True, GetType(NTAccount))
            For Each rules As System.Security.AccessControl.FileSystemAccessRule In acl
                If rules.AccessControlType = System.Security.AccessControl.AccessControlType.Allow Then
                    GetWritePermission = True
                    Exit Function
                End If
            Next
        Catch ex As Exception
            GetWritePermission = False
        End Try
    End Function

    ''' <summary>
    ''' Builds the full folder for a document, with a trailing backslash at every step. The order is
    ''' the company's main folder, then the account number or company name, then an optional
    ''' "ProFile" folder, then the year, project and category folders picked by the company's folder
    ''' selection. Example: YearSlashProject with YearString "Y", ProjectString "P", category
    ''' included and CategoryString "C" gives root\Acme\Y\P\C\, assuming the names pass through
    ''' MakeStringPathFriendly unchanged.
    ''' </summary>
    Friend Function GetContactRoot(d As Document) As String
        Dim UseApplicationsDifferentFolderStructure As Boolean = MyCompany.Cache(GetContactCompanyID(d.ContactID)).MyCompany2.UseAcctNumberInDocMgmt
        Dim CategoryFolderType As Integer = MyCompany.Cache(GetContactCompanyID(d.ContactID)).MyCompany1.DocumentManageFoldersSelection
        Dim IncludeCategoryInFilepath As Boolean = MyCompany.Cache(GetContactCompanyID(d.ContactID)).MyCompany1.DocManageFileType
        Dim ori As String = GetMainDocManagementFolder(GetContactCompanyID(d.ContactID))
        If ori.Substring(ori.Length - 1) <> "\" Then
            ori &= "\"
        End If
        If UseApplicationsDifferentFolderStructure Then
            Dim tmp As String = nz(DLookup("fldAccountNumber", "tblContacts", "fldContactID = @p0", New SqlParameter("@p0", d.ContactID)), "").ToString().Trim()
            If tmp = "" Then
                tmp = GetCompanyName(d.ContactID)
            End If
            ori &= MakeStringPathFriendly(tmp) & "\"
        Else
            ori &= MakeStringPathFriendly(GetCompanyName(d.ContactID)) & "\"
        End If
        If d.IsProFile Then
            ori &= MakeStringPathFriendly("ProFile") & "\"
        End If
        ' Selection values not listed here add no folders, so the document sits directly in the
        ' contact (or ProFile) folder.
        Select Case CategoryFolderType
            Case EnumDocumentManageFoldersSelection.Category
                If IncludeCategoryInFilepath AndAlso Not d.CategoryString = "" Then
                    ori &= MakeStringPathFriendly(d.CategoryString) & "\"
                End If
            Case EnumDocumentManageFoldersSelection.YearProject
                If Not d.YearProjectString = "" Then
                    ori &= MakeStringPathFriendly(d.YearProjectString) & "\"
                End If
                If IncludeCategoryInFilepath AndAlso Not d.CategoryString = "" Then
                    ori &= MakeStringPathFriendly(d.CategoryString) & "\"
                End If
            Case EnumDocumentManageFoldersSelection.YearSlashProject
                If Not d.YearString = "" Then
                    ori &= MakeStringPathFriendly(d.YearString) & "\"
                End If
                If Not d.ProjectString = "" Then
                    ori &= MakeStringPathFriendly(d.ProjectString) & "\"
                End If
                If IncludeCategoryInFilepath AndAlso Not d.CategoryString = "" Then
                    ori &= MakeStringPathFriendly(d.CategoryString) & "\"
                End If
        End Select
        Return ori
    End Function
    ''' <summary>
    ''' Returns the email of the first record ContactManager loads for this contact, or "" when none
    ''' is found.
    ''' </summary>
    Public Function GetContactEmail(contactID As Integer) As String
        Dim email As String = ""
        Using cm As New ContactManager(contactID, ContactManager.ID_Type.ContactID, -1)
            If cm.Count > 0 Then
                email = cm(0).EmailAddress
            End If
        End Using
        Return email
    End Function

    ''' <summary>
    ''' Looks up a contact's company once and caches it for the life of the process. A contact with
    ''' no row is cached as 0 and stays that way until RemoveContactFromCompanyIDCache drops it,
    ''' after which the next call reads the database again.
    ''' </summary>
    Public Function GetContactCompanyID(ContactID As Integer) As Integer
        GetContactCompanyID = 0
        SyncLock CompanyIDCacheLock
            If Not CompanyIDCache.ContainsKey(ContactID) Then
                CompanyIDCache.Add(ContactID, nz(DLookup("fldCompanyID", "tblContacts", "fldContactID = @p0", New SqlParameter("@p0", ContactID)), 0))
            End If
            GetContactCompanyID = CompanyIDCache(ContactID)
        End SyncLock

    End Function
    Public Sub RemoveContactFromCompanyIDCache(contactID As Integer)
        SyncLock CompanyIDCacheLock
            If CompanyIDCache.ContainsKey(contactID) Then
                CompanyIDCache.Remove(contactID)
            End If
        End SyncLock
    End Sub

    ''' <summary>
    ''' Caches the time-card decimals per company, not per contact, so every contact of one company
    ''' shares the first value read. SetTimeCardDecimalPlaces is the way to refresh it.
    ''' </summary>
    Public Function GetTimeCardDecimalPlaces(ContactID As Integer) As Integer
        GetTimeCardDecimalPlaces = 0
        Dim CID As Integer = GetContactCompanyID(ContactID)
        SyncLock DecimalPlacesCache
            If Not DecimalPlacesCache.ContainsKey(CID) Then
                DecimalPlacesCache.Add(CID, MyCompany.Cache(GetContactCompanyID(ContactID)).MyCompany1.TimeCardDecimals)
            End If
            Return DecimalPlacesCache(CID)
        End SyncLock
    End Function
    ''' <summary>
    ''' Same per-company caching as GetTimeCardDecimalPlaces, but for the actual-time decimal
    ''' setting held in MyCompany2.
    ''' </summary>
    Public Function GetTimeCardDecimalPlacesActual(ContactID As Integer) As Integer
        GetTimeCardDecimalPlacesActual = 0
        Dim CID As Integer = GetContactCompanyID(ContactID)
        SyncLock DecimalPlacesActualCache
            If Not DecimalPlacesActualCache.ContainsKey(CID) Then
                DecimalPlacesActualCache.Add(CID, MyCompany.Cache(GetContactCompanyID(ContactID)).MyCompany2.TimeCardDecimalsActual)
            End If
            Return DecimalPlacesActualCache(CID)
        End SyncLock
    End Function

    ''' <summary>
    ''' Clears the cached entries of every company and reloads only this contact's company. The
    ''' other companies are reloaded lazily on their next Get call.
    ''' </summary>
    Public Function SetTimeCardDecimalPlaces(ContactID As Integer) As Integer
        Dim CID As Integer = GetContactCompanyID(ContactID)
        DecimalPlacesCache.Clear()
        DecimalPlacesCache.Add(CID, MyCompany.Cache(GetContactCompanyID(ContactID)).MyCompany1.TimeCardDecimals)
        Return DecimalPlacesCache(CID)
    End Function
    Public Function SetTimeCardDecimalPlacesActual(ContactID As Integer) As Integer
        Dim CID As Integer = GetContactCompanyID(ContactID)
        DecimalPlacesActualCache.Clear()
        DecimalPlacesActualCache.Add(CID, MyCompany.Cache(CID).MyCompany2.TimeCardDecimalsActual)
        Return DecimalPlacesActualCache(CID)
    End Function
    ''' <summary>
    ''' Returns the shell icon for the file's type, scaled to size. The thumbnail is a new image, so
    ''' it outlives the disposed icon and bitmap. Returns Nothing for a null or missing file, or
    ''' when extraction fails.
    ''' </summary>
    Public Function GetIconImage(f As FileInfo, size As Size) As Image
        Try
            If Not f Is Nothing AndAlso f.Exists Then
                Using ico As Icon = Icon.ExtractAssociatedIcon(f.FullName)
                    Using newBM As Bitmap = ico.ToBitmap
                        Return newBM.GetThumbnailImage(size.Width, size.Height, Nothing, IntPtr.Zero)
                    End Using
                End Using
            Else
                Return Nothing
            End If
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    Public Function GetSQLScript(filename As String) As String
        ' The resource key is the file name with every ".sql" removed, so "Foo.sql" looks up
        ' "Foo". The surrounding CRLFs keep concatenated scripts on separate lines, and a missing
        ' resource yields just the two line breaks.
        Dim content As String = My.Resources.ResourceManager.GetString(filename.Replace(".sql", ""))
        Return vbCrLf & content & vbCrLf
    End Function
    ''' <summary>
    ''' Reads a boolean column for the current EmployeeID, giving False when the row or value is
    ''' missing. The six listed flags are taken as stored. Any other column also passes when
    ''' fldAdmin is set, so admins hold every right except those six.
    ''' </summary>
    Public Function UserRights(fldField As String) As Boolean
        UserRights = False
        Select Case (fldField)
            Case "fldSuperUser", "fldSuperAdmin", "fldPortalUpdateProjects", "fldPortalUpdateContacts", "fldPortalUpdateInvoices", "fldPortalUpdateDocuments"
                UserRights = nz(DLookup(fldField, "tblEmployees", "fldEmployeeID = @p0", New SqlParameter("@p0", EmployeeID)), False)
            Case Else
                UserRights = nz(DLookup(fldField, "tblEmployees", "fldEmployeeID = @p0", New SqlParameter("@p0", EmployeeID)), False) Or nz(DLookup("fldAdmin", "tblEmployees", "fldEmployeeID = @p0", New SqlParameter("@p0", EmployeeID)), False)
        End Select
    End Function

    ''' <summary>
    ''' Maps an entity type name to a tax form code. The match is exact and case-sensitive, and any
    ''' unlisted type returns "".
    ''' </summary>
    Function GetLacerteTaxForm(EntityType As String) As String
        Dim fldTaxForm As String = ""
        Select Case EntityType
            Case "Corporation"
                fldTaxForm = "1120"
            Case "Estate"
                fldTaxForm = "706"
            Case "Exempt Organization"
                fldTaxForm = "990"
            Case "Fiduciary"
                fldTaxForm = "1041"
            Case "Gift"
                fldTaxForm = "709"
            Case "Individual"
                fldTaxForm = "1040"
            Case "Partnership"
                fldTaxForm = "1065"
            Case "S-Corporation"
                fldTaxForm = "1120S"
        End Select

        Return fldTaxForm
    End Function

    Public Function GetUserName() As String
        Try
            Return Environment.UserDomainName & "\" & Environment.UserName
        Catch ex As Exception
            HandleExceptionXML(ex)
            Return Environment.UserName
        End Try
    End Function

    ''' <summary>
    ''' Produces one line per invoice, with number, date and balance, joined by &lt;br&gt; or CRLF.
    ''' The pay-now variant uses the stored Balance and adds a second line with the payment link
    ''' written as an HTML anchor, whatever forHTML is. The other variant computes the balance with
    ''' GetInvoiceBalance and rounds it to two places.
    ''' </summary>
    Public Function GetInvoiceDetails(invoiceIDs As Integer(), forHTML As Boolean, isPayNowTemplate As Boolean) As String
        Dim InvoiceDetails As String = String.Empty
        Dim LineBreak = If(forHTML, "<br>", vbCrLf)
        Using im = New InvoiceManager(invoiceIDs.ToList, InvoiceManager.Optimization_Type.None)
            If Not im Is Nothing AndAlso im.Count > 0 Then
                For Each i In im
                    If Not String.IsNullOrEmpty(InvoiceDetails) Then
                        InvoiceDetails = InvoiceDetails & LineBreak
                    End If
                    InvoiceDetails = InvoiceDetails & "Invoice #: " & i.InvoiceNumber.ToString
                    InvoiceDetails = InvoiceDetails & " Invoice Date: " & i.InvoiceDate.ToShortDateString
                    If isPayNowTemplate Then
                        InvoiceDetails = InvoiceDetails & " Invoice Balance: " & i.Balance.ToString("c2")
                        InvoiceDetails = InvoiceDetails & LineBreak
                        InvoiceDetails = InvoiceDetails & String.Format("<a href=""{0}"">{0}</a>", i.APXPayNowLink)
                    Else
                        InvoiceDetails = InvoiceDetails & " Invoice Balance: " & Math.Round(GetInvoiceBalance(i), 2).ToString("c2")
                    End If
                Next
            End If
        End Using
        Return InvoiceDetails
    End Function
    ''' <summary>
    ''' Only the first loaded invoice's pay-now link is returned, even when several IDs are passed.
    ''' The result is "" when none load.
    ''' </summary>
    Public Function GetPayNowLink(invoiceIDs As Integer(), forHTML As Boolean) As String
        Dim PayNowLink = String.Empty
        Using im = New InvoiceManager(invoiceIDs.ToList, InvoiceManager.Optimization_Type.None)
            If Not im Is Nothing AndAlso im.Count > 0 Then
                PayNowLink = im.FirstOrDefault.APXPayNowLink
            End If
        End Using
        Return PayNowLink
    End Function
    ''' <summary>
    ''' A zero ID returns "". A missing payment row shows amount 0 and NullDate. The text starts
    ''' with a line break, for example "&lt;br&gt;Payment Amount: $10.00&lt;br&gt;Payment Date: ..."
    ''' with currency and date in the current culture.
    ''' </summary>
    Public Function GetPaymentDetails(paymentID As Integer, forHTML As Boolean) As String
        If paymentID = 0 Then
            Return ""
        End If
        Dim PaymentDetails As String = String.Empty
        Dim LineBreak = If(forHTML, "<br>", vbCrLf)
        Dim Amount As Double = nz(DLookup("fldPaymentAmount", "tblPayment", "fldPaymentID = @p0", New SqlParameter("@p0", paymentID)), 0)
        Dim Dt As Date = nz(DLookup("fldPaymentDate", "tblPayment", "fldPaymentID = @p0", New SqlParameter("@p0", paymentID)), NullDate)
        If Not String.IsNullOrEmpty(PaymentDetails) Then
            PaymentDetails &= LineBreak
        End If
        PaymentDetails &= LineBreak & "Payment Amount: " & Amount.ToString("c2")
        PaymentDetails &= LineBreak & "Payment Date: " & Dt.ToShortDateString
        Return PaymentDetails
    End Function

    ''' <summary>
    ''' Joins the file names of the loaded documents, in the order DocumentManager returns them,
    ''' separated by &lt;br&gt; or CRLF. A null or empty ID array returns "".
    ''' </summary>
    Public Function GetDocumentInfo(IDs As Integer(), forHTML As Boolean) As String
        If IDs Is Nothing OrElse IDs.Count = 0 Then
            Return ""
        End If
        Dim DocumentInfo As String = ""
        Using dm = New DocumentManager(IDs.ToList)
            For Each d In dm
                If Not String.IsNullOrEmpty(DocumentInfo) Then
                    DocumentInfo = DocumentInfo & If(forHTML, "<br>", vbCrLf)
                End If
                DocumentInfo = DocumentInfo & d.FileName
            Next
        End Using

        Return DocumentInfo
    End Function

    ''' <summary>
    ''' Strips folders from each path before joining. If any entry makes Path.GetFileName throw, the
    ''' whole result falls back to the first entry exactly as given.
    ''' </summary>
    Public Function GetDocumentInfo(fileNames As String(), forHTML As Boolean) As String
        If fileNames Is Nothing OrElse fileNames.Count = 0 Then
            Return ""
        End If
        Dim DocumentInfo As String = ""
        Try
            For Each filename In fileNames
                If Not String.IsNullOrEmpty(DocumentInfo) Then
                    DocumentInfo = DocumentInfo & If(forHTML, "<br>", vbCrLf)
                End If
                DocumentInfo = DocumentInfo & Path.GetFileName(filename)
            Next
        Catch
            DocumentInfo = fileNames(0)
        End Try
        Return DocumentInfo
    End Function

    ''' <summary>
    ''' Enum.GetName returns Nothing for a value with no named member. Because T is unconstrained,
    ''' passing a non-enum type throws at run time.
    ''' </summary>
    Public Function GetEnumName(Of T)(ByVal value As T) As String
        Return System.Enum.GetName(GetType(T), value)
    End Function

    <Obfuscation(Exclude:=True, StripAfterObfuscation:=True)>
    Function IsValidEmail(s As String) As Boolean
        Return RunRegex(s, "^[A-Za-z0-9_\+-]+(\.[A-Za-z0-9_\+-]+)*@[A-Za-z0-9-]+(\.[A-Za-z0-9-]+)*\.([A-Za-z]{2,4})$")
    End Function
    ''' <summary>
    ''' The desktop mail client SendEmailUsingOutlook drives. There is no COM here, so asking for it
    ''' throws and SendEmailUsingOutlook reports that nothing was sent.
    ''' </summary>
    Private ReadOnly Property OutlookApp As Object
        Get
            Throw New NotSupportedException("Outlook is not available on this machine.")
        End Get
    End Property

    Public Function SendEmailUsingOutlook(ByVal SendTo As String, ByVal Subject As String, ByVal Body As String) As Boolean
        Try
            With OutlookApp
                Dim [NameSpace] = .GetNamespace("MAPI")

                'Create an email message
                Dim MessageBody = .CreateItem(0)
                MessageBody.To = SendTo
                MessageBody.Subject = Subject
                MessageBody.Body = Body

                If SendTo = "" Then
                    MessageBody.Display()
                Else
                    MessageBody.Send()
                End If
            End With
            Return True
        Catch ex As Exception
            'If something failed, the email will not be sent.
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Hands a mailto URI to the shell's default handler and returns False on any failure, such as
    ''' no registered handler. A null subject or body becomes empty. EscapeDataString already
    ''' encodes their line breaks, so the final Replace changes only CRLFs left in SendTo.
    ''' </summary>
    Public Function SendEmailUsingDefaultProvider(ByVal SendTo As String, ByVal Subject As String, ByVal Body As String) As Boolean
        Try
            Process.Start($"mailto:{SendTo}?Subject={Uri.EscapeDataString(If(Subject, ""))}&Body={Uri.EscapeDataString(If(Body, ""))}".Replace(vbCrLf, "%0D%0A"))
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

End Module
