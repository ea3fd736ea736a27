Imports System.Data.SqlClient

''' <summary>
''' Name and description lookups used across the library. Where DataStoreRepository already keeps
''' a cache of the value, these hand the call to it.
''' </summary>
Partial Public Module Utility

#Region "Contacts"
    Public Function GetCompanyName(contactID As Integer) As String
        Return DataStoreRepository.GetCompanyName(contactID)
    End Function

    Public Function GetCompanyAccountNumber(contactID As Integer) As String
        Return DataStoreRepository.GetAccountNumber(contactID)
    End Function

    ''' <summary>
    ''' The head of the contact's billing group (fldBillingContactID), 0 when none is set.
    ''' </summary>
    Public Function GetBillingContactID(contactID As Integer) As Integer
        Return CInt(nz(DLookup("fldBillingContactID", "tblContacts", "fldContactID = @p0", New SqlParameter("@p0", contactID)), 0))
    End Function

    ''' <summary>
    ''' The contact linked to the portal's tax entity and its office (fldCompanyID, as the contact
    ''' update queue files it); (0, 0) when no contact has that tax entity.
    ''' </summary>
    Public Function GetContactIDAndOfficeIDFromTaxEntityID(taxEntityID As Integer) As (ContactID As Integer, OfficeID As Integer)
        Dim row As DataRow = DRow("SELECT TOP 1 fldContactID, fldCompanyID FROM tblContacts WHERE TaxEntityID = @p0 ORDER BY fldContactID", New SqlParameter("@p0", taxEntityID))
        If row Is Nothing Then Return (0, 0)
        Return (CInt(row("fldContactID")), CInt(nz(row("fldCompanyID"), 0)))
    End Function

    ''' <summary>
    ''' The contact whose company name is the given text, 0 when there is none.
    ''' </summary>
    Public Function GetContactID(companyName As String) As Integer
        Return CInt(nz(DLookup("fldContactID", "tblContacts", "fldCompanyName = @p0", New SqlParameter("@p0", companyName)), 0))
    End Function

    ''' <summary>
    ''' "First Last" of the contact, the company name when the contact has no personal name.
    ''' </summary>
    Public Function GetCompanyContactName(contactID As Integer) As String
        Dim row = ScalarConnection.DRow("SELECT fldFirstName, fldLastName FROM tblContacts WHERE fldContactID = @p0", New SqlParameter("@p0", contactID))
        If row IsNot Nothing Then
            Dim name As String = Trim(nz(row("fldFirstName"), "").ToString & " " & nz(row("fldLastName"), "").ToString)
            If name <> "" Then Return name
        End If
        Return GetCompanyName(contactID)
    End Function

    ''' <summary>
    ''' True when new contacts get a generated account number (company setting fldAGANEnable).
    ''' </summary>
    Public ReadOnly Property AutoGenerateAccountNumber As Boolean
        Get
            Return CBool(nz(DLookup("fldAGANEnable", "tblMyCompanyInfo", "fldCompanyID = @p0", New SqlParameter("@p0", GetEmployeeCompanyID(GetEmployeeID))), False))
        End Get
    End Property

    ''' <summary>
    ''' True when the company keeps a document folder for each contact.
    ''' </summary>
    Public Function CreateFolders(companyID As Integer) As Boolean
        Return MyCompany.Cache(companyID).MyCompany1.DocumentManageFolders
    End Function

    Public Sub CreateDocManagementFolder(c As Contact)
        Dim folder As String = c.DocumentManagementFolder
        If folder <> "" Then CreateDirectory(folder)
    End Sub

    ''' <summary>
    ''' The contact of the document under review, 0 when the document is unknown.
    ''' </summary>
    Public Function GetDocumentReviewContactID(documentID As Integer) As Integer
        Return CInt(nz(DLookup("fldDocumentCompanyID", "tblDocuments", "fldDocumentID = @p0", New SqlParameter("@p0", documentID)), 0))
    End Function
#End Region

#Region "Staff"
    Public Function GetStaffInitials(employeeID As Integer) As String
        Return DataStoreRepository.GetEmployeeInitials(employeeID)
    End Function

    Public Function GetStaffFullName(employeeID As Integer) As String
        Return DataStoreRepository.GetEmployeeName(employeeID)
    End Function

    Public Function GetStaffFirstInitialLastName(employeeID As Integer) As String
        Return DataStoreRepository.GetEmployeeFirstInitialLastName(employeeID)
    End Function

    Public Function GetEmployeeName(employeeID As Integer) As String
        Return DataStoreRepository.GetEmployeeName(employeeID)
    End Function

    ''' <summary>
    ''' The employee's hourly cost (fldEmployeeBurden), 0 when unset.
    ''' </summary>
    Public Function GetEmployeeBurden(employeeID As Integer) As Double
        Return CDbl(nz(DLookup("fldEmployeeBurden", "tblEmployees", "fldEmployeeID = @p0", New SqlParameter("@p0", employeeID)), 0))
    End Function

    Public Sub ClearEmployeeInitialsCache()
        DataStoreRepository.EmployeeInitialsCache.Clear()
    End Sub

    ''' <summary>
    ''' Drops the employee's cached names and initials so the next lookup reads the saved values.
    ''' </summary>
    Public Sub UpdateEmployeeInitialsCache(employeeID As Integer)
        DataStoreRepository.ResetEmployee(employeeID)
    End Sub

    ''' <summary>
    ''' The first department the employee belongs to, 0 when none.
    ''' </summary>
    Public Function GetEmployeeDepartment(employeeID As Integer) As Integer
        Return CInt(nz(DLookup("TOP 1 fldDepartmentID", "tblEmployeeDeptRelationships", "fldEmployeeID = @p0", New SqlParameter("@p0", employeeID)), 0))
    End Function

    Public Function GetEmployeeDeptDesc(departmentID As Integer) As String
        Return DataStoreRepository.GetWorkCodeDeptDescription(departmentID)
    End Function
#End Region

#Region "Work codes and projects"
    Public Function GetWorkCodeDescription(workCodeID As Integer) As String
        Return DataStoreRepository.GetWorkCodeDescription(workCodeID)
    End Function

    Public Function GetWorkCodeLongDescription(workCodeID As Integer) As String
        Return DataStoreRepository.GetWorkCodeLongDescription(workCodeID)
    End Function

    Public Function GetWorkCodeGroupDesc(groupID As Integer) As String
        Return DataStoreRepository.GetWorkCodeGroupDescription(groupID)
    End Function

    Public Function GetWorkCodeGroupDescription(groupID As Integer) As String
        Return DataStoreRepository.GetWorkCodeGroupDescription(groupID)
    End Function

    ''' <summary>
    ''' The group the work code belongs to, 0 when none.
    ''' </summary>
    Public Function GetWorkCodeGroup(workCodeID As Integer) As Integer
        Return CInt(nz(DLookup("fldWorkCodeGroupID", "tblWorkCodeGroupRelationships", "fldWorkCodeID = @p0", New SqlParameter("@p0", workCodeID)), 0))
    End Function

    ''' <summary>
    ''' The text printed on invoices for the group, "" when the group has none.
    ''' </summary>
    Public Function GetWorkCodeGroupBillingDesc(groupID As Integer) As String
        Return CStr(nz(DLookup("fldBillingDesc", "valtblWorkCodeGroups", "fldWorkCodeGroupID = @p0", New SqlParameter("@p0", groupID)), ""))
    End Function

    ''' <summary>
    ''' The work code's number (fldWorkCodeNumeric), 0 when unset.
    ''' </summary>
    Public Function GetWorkCodeNumeric(workCodeID As Integer) As Integer
        Return CInt(nz(DLookup("fldWorkCodeNumeric", "valtblWorkCodes", "fldWorkCodeID = @p0", New SqlParameter("@p0", workCodeID)), 0))
    End Function

    Public Function GetProjectDescription(projectID As Integer) As String
        Return DataStoreRepository.GetProjectDescription(projectID)
    End Function

    Public Function GetProjectDescriptionID(projectID As Integer) As Integer
        Return DataStoreRepository.GetProjectDescID(projectID)
    End Function

    Public Function GetProjectDescriptionByDescID(descriptionID As Integer) As String
        Return DataStoreRepository.GetProjectDescriptionFromDescID(descriptionID)
    End Function

    Public Function GetProjectDisplayAs(projectID As Integer) As String
        Return DataStoreRepository.GetProjectDisplayAs(projectID)
    End Function

    ''' <summary>
    ''' The invoice text of the project's definition, "" when it has none.
    ''' </summary>
    Public Function GetProjectBillingDescription(projectID As Integer) As String
        Return CStr(nz(DLookup("v.fldBillingDesc", "tblProject p INNER JOIN valTblProjectDescriptions v ON v.fldProjectDescID = p.fldProjectDescriptionID", "p.fldProjectID = @p0", New SqlParameter("@p0", projectID)), ""))
    End Function

    ''' <summary>
    ''' The description of a project status (assignment), "" when unknown.
    ''' </summary>
    Public Function GetAssignmentDesc(statusDescriptionID As Integer) As String
        Return DataStoreRepository.GetProjectStatusDescription(statusDescriptionID)
    End Function

    Public Function GetMissingInfoItemDesc(itemID As Integer) As String
        Return CStr(nz(DLookup("ItemDescription", "MissingInfoItems", "ItemID = @p0", New SqlParameter("@p0", itemID)), ""))
    End Function
#End Region

#Region "My company"
    Public Function GetMyCompanyNameByID(companyID As Integer) As String
        Return MyCompany.Cache(companyID).MyCompany1.CompanyName
    End Function

    ''' <summary>
    ''' Name, street lines, "City, State Zip" and phone of the office, one per line: separated
    ''' by "&lt;br/&gt;" for HTML and by line breaks otherwise. Empty lines are left out.
    ''' </summary>
    Public Function GetMyCompanyAddressBlock(companyID As Integer, forHTML As Boolean) As String
        Dim co = MyCompany.Cache(companyID).MyCompany1
        Dim lines As New List(Of String) From {co.CompanyName, co.AddressLine1, co.AddressLine2,
                                                Trim(co.City & If(co.City <> "" AndAlso co.State <> "", ", ", "") & co.State & " " & co.Zip),
                                                co.VoicePhone1}
        Return String.Join(If(forHTML, "<br/>", vbCrLf), lines.Where(Function(l) Not String.IsNullOrWhiteSpace(l)))
    End Function

    ''' <summary>
    ''' The office address on one line: "Street, Street 2, City, State Zip".
    ''' </summary>
    Public Function GetMyCompanyAddressLine(companyID As Integer, forHTML As Boolean) As String
        Dim co = MyCompany.Cache(companyID).MyCompany1
        Dim parts As New List(Of String) From {co.AddressLine1, co.AddressLine2, co.City, Trim(co.State & " " & co.Zip)}
        Dim line As String = String.Join(", ", parts.Where(Function(l) Not String.IsNullOrWhiteSpace(l)))
        Return If(forHTML, Web.HttpUtility.HtmlEncode(line), line)
    End Function

    ''' <summary>
    ''' The invoice's open balance: its total less the payments applied to it (Invoice.Balance).
    ''' </summary>
    Public Function GetInvoiceBalance(inv As Invoice) As Double
        Return inv.Balance
    End Function

    Public Function GetMyCompanyPhone(companyID As Integer, forHTML As Boolean) As String
        Dim phone As String = MyCompany.Cache(companyID).MyCompany1.VoicePhone1
        Return If(forHTML, Web.HttpUtility.HtmlEncode(phone), phone)
    End Function

    ''' <summary>
    ''' The office's letterhead graphic (tblMyCompanyInfo.fldLetterheadGraphic) as an inline HTML
    ''' image; "" for plain text or when the office has none.
    ''' </summary>
    Public Function GetMyCompanyLogo(companyID As Integer, forHTML As Boolean) As String
        If Not forHTML Then Return ""
        Dim graphic = TryCast(DLookup("fldLetterheadGraphic", "tblMyCompanyInfo", "fldCompanyID = @p0", New System.Data.SqlClient.SqlParameter("@p0", companyID)), Byte())
        If graphic Is Nothing OrElse graphic.Length = 0 Then Return ""
        Return $"<img src=""data:image/png;base64,{Convert.ToBase64String(graphic)}"" alt=""""/>"
    End Function
#End Region

#Region "Text"
    ''' <summary>
    ''' The replacement when the value is Nothing or "", else the value.
    ''' </summary>
    Public Function IsEmptyString(value As String, replacement As String) As String
        If String.IsNullOrEmpty(value) Then Return replacement
        Return value
    End Function

    ''' <summary>
    ''' Only the digits: "(555) 123-4567" gives "5551234567".
    ''' </summary>
    Public Function StripNumber(value As String) As String
        If value Is Nothing Then Return ""
        Return New String(value.Where(Function(c) Char.IsDigit(c)).ToArray)
    End Function

    ''' <summary>
    ''' A US federal employer ID: nine digits become "12-3456789"; anything else is returned as given.
    ''' </summary>
    Public Function FormatFEIN(value As String) As String
        Dim digits As String = StripNumber(value)
        If digits.Length <> 9 Then Return nz(value, "").ToString
        Return digits.Substring(0, 2) & "-" & digits.Substring(2)
    End Function

    ''' <summary>
    ''' A Canadian business number: with style 0, nine digits become "123 456 789"; anything else is
    ''' returned as given.
    ''' </summary>
    Public Function FormatCanadaFEIN(value As String, style As Integer) As String
        Dim digits As String = StripNumber(value)
        If style <> 0 OrElse digits.Length <> 9 Then Return nz(value, "").ToString
        Return String.Format("{0} {1} {2}", digits.Substring(0, 3), digits.Substring(3, 3), digits.Substring(6))
    End Function

    ''' <summary>
    ''' Ten digits become "(555) 123-4567", seven "123-4567"; anything else is returned as given.
    ''' </summary>
    Public Function FormatPhoneNumber(value As String) As String
        Dim digits As String = StripNumber(value)
        Select Case digits.Length
            Case 10
                Return String.Format("({0}) {1}-{2}", digits.Substring(0, 3), digits.Substring(3, 3), digits.Substring(6))
            Case 7
                Return String.Format("{0}-{1}", digits.Substring(0, 3), digits.Substring(3))
            Case Else
                Return nz(value, "").ToString
        End Select
    End Function

    ''' <summary>
    ''' Web and e-mail columns are stored as hyperlinks, "display#address#". These return the
    ''' display part of a stored value.
    ''' </summary>
    Public Function ParseWebsite(stored As String) As String
        Return Split(nz(stored, "").ToString, "#")(0)
    End Function

    Public Function ParseEmail(stored As String) As String
        Return Split(nz(stored, "").ToString, "#")(0)
    End Function

    ''' <summary>
    ''' The stored hyperlink of a web address: "www.x.com" gives "www.x.com#http://www.x.com#".
    ''' </summary>
    Public Function CreateWebLink(address As String) As String
        If String.IsNullOrWhiteSpace(address) Then Return ""
        Dim target As String = If(address.StartsWith("http", StringComparison.OrdinalIgnoreCase), address, "http://" & address)
        Return address & "#" & target & "#"
    End Function

    ''' <summary>
    ''' The stored hyperlink of an e-mail address: "a@b.com" gives "a@b.com#mailto:a@b.com#".
    ''' </summary>
    Public Function CreateEmailLink(address As String) As String
        If String.IsNullOrWhiteSpace(address) Then Return ""
        Return address & "#mailto:" & address & "#"
    End Function

    ''' <summary>
    ''' The bare address from a stored e-mail hyperlink or a plain address: "a#mailto:b@c.com#"
    ''' gives "b@c.com".
    ''' </summary>
    Public Function GetEmail(stored As String) As String
        Dim s As String = nz(stored, "").ToString
        Dim parts = s.Split("#"c)
        If parts.Length > 1 AndAlso parts(1) <> "" Then s = parts(1)
        If s.StartsWith("mailto:", StringComparison.OrdinalIgnoreCase) Then s = s.Substring(7)
        Return s.Trim
    End Function

    Public Function GetIntListFromDelimitedString(value As String, Optional delimiter As String = ",") As List(Of Integer)
        Dim result As New List(Of Integer)
        For Each part In nz(value, "").ToString.Split(New String() {delimiter}, StringSplitOptions.RemoveEmptyEntries)
            Dim i As Integer
            If Integer.TryParse(part.Trim, i) Then result.Add(i)
        Next
        Return result
    End Function

    Public Function GetDelimitedStringFromIntList(values As IEnumerable(Of Integer), Optional delimiter As String = ",") As String
        If values Is Nothing Then Return ""
        Return String.Join(delimiter, values)
    End Function

    Public Function ConvertToRTF(text As String, fontName As String, fontSize As Single) As String
        If String.IsNullOrEmpty(fontName) Then fontName = Drawing.SystemFonts.DefaultFont.Name
        If fontSize <= 0 Then fontSize = Drawing.SystemFonts.DefaultFont.Size
        Using font As New Drawing.Font(fontName, fontSize)
            Return RTFConverter.ConvertToRTF(text, font)
        End Using
    End Function

    Public Function ConvertFromRTF(rtf As String) As String
        Return RTFConverter.ConvertToPlainText(rtf)
    End Function

    ''' <summary>
    ''' The next whole number at or above the value: 2.1 gives 3.
    ''' </summary>
    Public Function RoundUp(value As Double) As Integer
        Return CInt(Math.Ceiling(value))
    End Function

    ''' <summary>
    ''' A date variable's starting value for the time parsers.
    ''' </summary>
    Public Function NewDate() As Date
        Return NullDate
    End Function
#End Region

#Region "Billing rates"
    ''' <summary>
    ''' The fiscal year end a contact or company starts with: December 31.
    ''' </summary>
    Public ReadOnly Default_FYEnding As Date = New Date(1899, 12, 31)

    ''' <summary>
    ''' The employee's billing rate for the work code (tblEmployeeBillingRates), 0 when none is set.
    ''' </summary>
    Public Function FindBillingRate(workCodeID As Integer, employeeID As Integer, Optional contactID As Integer = 0, Optional projectID As Integer = 0) As Double
        Return CDbl(nz(DLookup("fldBillingRateAmount", "tblEmployeeBillingRates", "fldBillingRateEmployeeID = @p0 AND fldBillingRateWorkCodeID = @p1",
                               New SqlParameter("@p0", employeeID), New SqlParameter("@p1", workCodeID)), 0))
    End Function

    ''' <summary>
    ''' The employee's cost rate for the work code, the employee's burden when none is set.
    ''' </summary>
    Public Function FindStaffRate(workCodeID As Integer, employeeID As Integer, Optional contactID As Integer = 0, Optional projectID As Integer = 0) As Double
        Dim rate As Object = DLookup("fldStaffRate", "tblEmployeeBillingRates", "fldBillingRateEmployeeID = @p0 AND fldBillingRateWorkCodeID = @p1",
                                     New SqlParameter("@p0", employeeID), New SqlParameter("@p1", workCodeID))
        If rate Is Nothing OrElse rate Is DBNull.Value OrElse CDbl(rate) = 0 Then Return GetEmployeeBurden(employeeID)
        Return CDbl(rate)
    End Function

    ''' <summary>
    ''' The invoice code a new time card gets. No per-contact or per-work-code default is kept, so
    ''' this is the code passed in.
    ''' </summary>
    Public Function GetDefaultBillingCode(invoiceCodeID As Integer, contactID As Integer, workCodeID As Integer, projectID As Integer) As Integer
        Return invoiceCodeID
    End Function

    ''' <summary>
    ''' The signed-in user's company type (fldCompanyTypeID).
    ''' </summary>
    Public Function GetCompanyType() As Integer
        Return CInt(MyCompany.CompanyTypeID)
    End Function
#End Region

#Region "My company rows"
    ''' <summary>
    ''' Gives every company in tblMyCompanyInfo its tblMyCompanyInfo2 row, which the settings of
    ''' MyCompany2 are read from.
    ''' </summary>
    Public Sub FixMyCompanyInfoData()
        RunSQL("INSERT INTO tblMyCompanyInfo2 (fldCompanyID) SELECT fldCompanyID FROM tblMyCompanyInfo " &
               "WHERE fldCompanyID NOT IN (SELECT fldCompanyID FROM tblMyCompanyInfo2)")
    End Sub
#End Region

#Region "Payments"
    ''' <summary>
    ''' Sets each payment-invoice link's date to the later of its payment's date and its invoice's
    ''' date, after either has been changed.
    ''' </summary>
    Public Sub UpdatePIDate()
        RunSQL("UPDATE pi SET fldPIDate = CASE WHEN i.fldInvoiceDate > p.fldPaymentDate THEN i.fldInvoiceDate ELSE p.fldPaymentDate END " &
               "FROM tblPaymentInvoice pi INNER JOIN tblPayment p ON p.fldPaymentID = pi.fldPIPaymentID INNER JOIN tblInvoice i ON i.fldInvoiceID = pi.fldPIInvoiceID")
    End Sub
#End Region

#Region "Document management"
    ''' <summary>
    ''' Moves (or, with moveFile False, copies) the document's file into its contact's folder in
    ''' document management and returns the new full path. A name already taken there gets
    ''' "(0)", "(1)"... before its extension.
    ''' </summary>
    Public Function MoveDocToDocManagement(d As Document, Optional moveFile As Boolean = True) As String
        Dim dirName As String = GetContactRoot(d)
        If Not CreateDirectory(dirName) Then Throw New DocumentMoveFailedException("Unable to create folder " & dirName)
        If New IO.FileInfo(dirName & d.FileName).Exists Then
            Dim baseName As String = IO.Path.GetFileNameWithoutExtension(d.FileName)
            Dim c As Integer = 0
            While New IO.FileInfo(dirName & baseName & "(" & c & ")" & d.FileExtension).Exists
                c += 1
            End While
            d.FileName = baseName & "(" & c & ")" & d.FileExtension
        End If
        d.ScanPath = dirName.Substring(0, dirName.Length - 1)
        Dim target As String = dirName & d.FileName
        Dim source As String = d.DocumentPath
        If source.Contains("#") Then source = source.Split("#"c)(1)
        Try
            If source <> target Then
                If moveFile Then
                    My.Computer.FileSystem.MoveFile(source, target)
                Else
                    My.Computer.FileSystem.CopyFile(source, target)
                End If
            End If
        Catch ex As Exception
            Throw New DocumentMoveFailedException(ex.Message)
        End Try
        Return target
    End Function

    ''' <summary>
    ''' After a contact is renamed from oldName to newName, moves the document into the renamed
    ''' contact's folder (keeping its sub-folders) and returns its new full path.
    ''' </summary>
    Public Function GetNewDocumentPath(d As Document, oldName As String, newName As String) As String
        Dim oldFile As New IO.FileInfo(d.PhysicalLocation)
        FolderStructureCheck(d, oldFile, oldFile.DirectoryName & "\", oldName, newName)
        Dim inner As String = oldFile.DirectoryName.Substring(GetContactPath(d, oldName, True).Length - 1)
        Dim newFolder As String = GetContactPath(d, newName, False).TrimEnd("\"c) & inner
        Return newFolder.TrimEnd("\"c) & "\" & d.FileName
    End Function
#End Region

End Module
