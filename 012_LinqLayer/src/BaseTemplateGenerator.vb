' Builds email templates by running an ordered chain of text-substitution functions over a
' template's subject, plain-text body and HTML body. ProcessTemplate first fills the recipients,
' the base template info for company_id, and the attachments from a TemplateData bag. It then
' passes each of the three texts to every function in MergeFieldFunctionList in turn, and the
' output of one function feeds the next. The constructor seeds the chain with invoice-list,
' contact, company and date substitutions, then appends whatever extra functions a subclass passes
' in, such as the public shared factories below. One TemplateData instance is shared by all calls,
' and some functions add keys to it on first use so that later calls can reuse those lookups.
Imports System.IO
''' <summary>
''' Subclasses supply GenerateTemplate and pick their extra merge functions through the constructor.
''' ProcessTemplate is the shared routine that builds a BaseTemplate from data.
''' </summary>
Public MustInherit Class BaseTemplateGenerator
    Implements ITemplateGenerator

    ''' <summary>
    ''' Each tab and newline pair lets helpers pick HTML or plain separators from the forHTML flag.
    ''' The HTML tab uses non-breaking space entities because ordinary spaces collapse when HTML is
    ''' rendered.
    ''' </summary>
    Friend Shared HtmlTab As String = "&nbsp;&nbsp;&nbsp;&nbsp;"
    Friend Shared PlainTab As String = vbTab
    Friend Shared HtmlNewLine As String = "<br>"
    Friend Shared PlainNewLine As String = vbCrLf
    ''' <summary>
    ''' Each entry takes the current text, the shared TemplateData and whether the text is the HTML
    ''' body, and returns the text with its placeholders filled. The list order is the substitution
    ''' order.
    ''' </summary>
    Private Property MergeFieldFunctionList As New List(Of Func(Of String, TemplateData, Boolean, String))
    ''' <summary>
    ''' {0} appears twice, so the href and the visible text are the same URL.
    ''' </summary>
    Shared Property FillableHTMLLink = "<a href=""{0}"">{0}</a>"
    ''' <summary>
    ''' Derives the portal base address from the API endpoint stored in the registry, falling back
    ''' to the built-in default. The result always ends in "/", so GetCombinedLinks can append
    ''' relative paths directly. The registry is read on every access.
    ''' </summary>
    Public Shared ReadOnly Property PortalLink()
        Get
            Dim baseURL = LinqLayer.RegistrySettings.GetRegistryValue(Of String)("PortalEndpoint", "https://www.hub.example/")
            ' The "qaapi" check has to come first; otherwise the general replace would turn
            ' "qaapi" into "qawww". In the Else branch, every "api" in the string becomes "www".
            If baseURL.Contains("qaapi") Then
                baseURL = baseURL.Replace("qaapi", "qa")
            Else
                baseURL = baseURL.Replace("api", "www")
            End If
            If baseURL.Last() <> "/" Then
                baseURL &= "/"
            End If
            Return baseURL
        End Get
    End Property

    ''' <summary>
    ''' The four base functions are added before the caller's, so the functions passed in always run
    ''' after the contact, company and date substitutions. ReplaceInvoiceList comes first so that
    ''' list rows are filled per invoice before the contact pass. That pass's
    ''' ReplaceAdvancedBillingInfo can fill the same &lt;&lt;InvoiceNumber&gt;&gt;,
    ''' &lt;&lt;InvoiceDate&gt;&gt;, &lt;&lt;InvoiceBalance&gt;&gt; and
    ''' &lt;&lt;InvoiceBalanceTotal&gt;&gt; keys with contact-wide values.
    ''' </summary>
    Public Sub New(ParamArray params() As Func(Of String, TemplateData, Boolean, String))
        'The order of these mergefields matter. make sure sub template function calls are at the end 
        MergeFieldFunctionList.Add(ReplaceInvoiceList())
        MergeFieldFunctionList.Add(ReplaceBaseContactFields())
        MergeFieldFunctionList.Add(ReplaceMyCompanyInfo())
        MergeFieldFunctionList.Add(ReplaceDateRelatedFields())
        ' An explicitly passed Nothing is skipped. With no arguments, ParamArray gives an empty
        ' array, and the loop adds nothing.
        If params IsNot Nothing Then
            For Each item In params
                MergeFieldFunctionList.Add(item)
            Next
        End If
    End Sub

    Public MustOverride Function GenerateTemplate(ID As Integer, ID_Type As String, TemplateData As TemplateData) As ITemplate Implements ITemplateGenerator.GenerateTemplate
    ''' <summary>
    ''' Builds a new BaseTemplate in a fixed order: recipients, base info for company_id and
    ''' templateType, attachments, merge substitution, then subject cleanup. company_id is required
    ''' here and again by ReplaceMyCompanyInfo. The merge pass works on the Subject, TextBody and
    ''' HTMLBody as they stand after FillBaseTemplateInfo, so it must stay after that call.
    ''' </summary>
    Public Overridable Function ProcessTemplate(templateType As TemplateTypes, data As TemplateData) As BaseTemplate
        Dim returnTemplate As New BaseTemplate
        ' Each recipient key is optional and may hold one address string or a String array. An
        ' absent key leaves that recipient list as BaseTemplate sets it.
        If data.ContainsKey("email_to") Then
            returnTemplate.EmailTo = ExtractEmails(data("email_to"))
        End If
        If data.ContainsKey("email_cc") Then
            returnTemplate.EmailCC = ExtractEmails(data("email_cc"))
        End If
        If data.ContainsKey("email_bcc") Then
            returnTemplate.EmailBCC = ExtractEmails(data("email_bcc"))
        End If
        returnTemplate.FillBaseTemplateInfo(CInt(data("company_id")), templateType)

        ProcessAttachments(returnTemplate, data)
        ' Merge functions may add keys such as contact_id, document_ids and document_file_names to
        ' this same data instance, and later functions see them.
        ProcessMergeFieldsList(returnTemplate, data)
        ' This step runs last so it also catches any "<br>" that merge substitution put into the
        ' subject.
        RemoveHTMLFromSubject(returnTemplate)

        Return returnTemplate
    End Function
    <Obsolete("should not need to call this, but will leave this here as a reminder")>
    Private Sub ConvertToHTML(ByRef template As ITemplate)
    End Sub

    ''' <summary>
    ''' Every exact lowercase "&lt;br&gt;" becomes one space; for example, "Due&lt;br&gt;Now"
    ''' becomes "Due Now". Other tags and casings such as "&lt;BR&gt;" are left as they are.
    ''' </summary>
    Private Sub RemoveHTMLFromSubject(ByRef template As BaseTemplate)
        template.Subject = template.Subject.Replace("<br>", " ")
    End Sub

    ''' <summary>
    ''' Accepts exactly String or String(), and a single address becomes a one-element array. The
    ''' check compares exact runtime types, so a List(Of String) throws InvalidCastException.
    ''' </summary>
    Private Function ExtractEmails(obj As Object) As String()
        Dim emails() As String
        If obj.GetType() Is GetType(String) Then
            emails = {CStr(obj)}
        ElseIf obj.GetType() Is GetType(String()) Then
            emails = DirectCast(obj, String())
        Else
            Throw New InvalidCastException("Could not convert object of type " & obj.GetType().ToString() & " to String() array")
        End If
        Return emails
    End Function
    ''' <summary>
    ''' Runs each function over Subject, TextBody and HTMLBody in that order before moving to the
    ''' next function, so each function sees all three texts already processed by the earlier ones.
    ''' Only HTMLBody gets forHTML True, so encoding and "&lt;br&gt;" separators appear only there.
    ''' Because Subject is processed first, functions that cache lookups into data do that work on
    ''' the Subject call. Any exception stops the chain and propagates to the caller.
    ''' </summary>
    Private Sub ProcessMergeFieldsList(ByRef Template As ITemplate, templateData As TemplateData)
        For Each item In MergeFieldFunctionList
            Try
                Template.Subject = item.Invoke(Template.Subject, templateData, False)
                Template.TextBody = item.Invoke(Template.TextBody, templateData, False)
                Template.HTMLBody = item.Invoke(Template.HTMLBody, templateData, True)
            Catch ex As Exception
                Throw ex
            End Try
        Next
    End Sub
    ''' <summary>
    ''' Accepts a FileInfo, a FileInfo(), a path String or a String() under "attachments". Paths are
    ''' wrapped in FileInfo without checking that the file exists. Any other type throws
    ''' InvalidConstraintException, and a missing key leaves Attachments unchanged.
    ''' </summary>
    Private Sub ProcessAttachments(template As BaseTemplate, data As TemplateData)
        If data.ContainsKey("attachments") Then
            Dim attachments = data.Item("attachments")
            If attachments.GetType() Is GetType(FileInfo) Then
                template.Attachments = New IO.FileInfo() {DirectCast(attachments, IO.FileInfo)}
            ElseIf attachments.GetType() Is GetType(FileInfo()) Then
                template.Attachments = DirectCast(attachments, IO.FileInfo())
            ElseIf attachments.GetType() Is GetType(String) Then
                template.Attachments = New IO.FileInfo() {New IO.FileInfo(CStr(attachments))}
            ElseIf attachments.GetType() Is GetType(String()) Then
                template.Attachments = CType(attachments, String()).Select(Function(x) New IO.FileInfo(x)).ToArray()
            Else
                Throw New InvalidConstraintException("Could not attach item to email of type " & attachments.GetType().ToString())
            End If
        End If
    End Sub

    ''' <summary>
    ''' Fills contact merge fields. When contact_id is absent but invoice_ids is present, the
    ''' contact of the first invoice is looked up and stored in data. Since the Subject call comes
    ''' first, the TextBody and HTMLBody calls then find the key and skip the lookup. With neither
    ''' key, the text is returned unchanged.
    ''' </summary>
    Private Function ReplaceBaseContactFields() As Func(Of String, TemplateData, Boolean, String)
        Return Function(s, data, forHTML)
                   If Not data.ContainsKey("contact_id") AndAlso
                   data.ContainsKey("invoice_ids") Then
                       data.Add("contact_id", GetInvoiceContactID(ConvertToIntArray(data, "invoice_ids")(0)))
                   End If

                   If data.ContainsKey("contact_id") Then
                       s = ProcessContactMergeFields(s, data, forHTML)
                   End If

                   Return s
               End Function
    End Function
    ''' <summary>
    ''' Fills month placeholders from the clock at each call, using full month names ("MMMM") in the
    ''' current culture. AddMonths handles the year rollover: when the current month is January, the
    ''' previous-month key becomes December and its month-year variant shows the prior year. No data
    ''' keys are read.
    ''' </summary>
    Private Function ReplaceDateRelatedFields() As Func(Of String, TemplateData, Boolean, String)
        Return Function(s, data, forHTML)
                   Dim curDate = Date.Now
                   s = s.Replace(EmailTemplateManager.PREVIOUSMONTHKEY, curDate.AddMonths(-1).ToString("MMMM"))
                   s = s.Replace(EmailTemplateManager.CURRENTMONTHKEY, curDate.ToString("MMMM"))
                   s = s.Replace(EmailTemplateManager.NEXTMONTHKEY, curDate.AddMonths(1).ToString("MMMM"))
                   s = s.Replace(EmailTemplateManager.PREVIOUSMONTHYEARKEY, curDate.AddMonths(-1).ToString("MMMM, yyyy"))
                   s = s.Replace(EmailTemplateManager.CURRENTMONTHYEARKEY, curDate.ToString("MMMM, yyyy"))
                   s = s.Replace(EmailTemplateManager.NEXTMONTHYEARKEY, curDate.AddMonths(1).ToString("MMMM, yyyy"))

                   Return s
               End Function
    End Function
    ''' <summary>
    ''' company_id is required even when the text has no company placeholders, because the check
    ''' comes first. Each lookup runs only when its placeholder is present, and forHTML lets the
    ''' address, phone and logo helpers choose their markup.
    ''' </summary>
    Private Function ReplaceMyCompanyInfo() As Func(Of String, TemplateData, Boolean, String)
        Return Function(s, data, forHTML)
                   If Not data.ContainsKey("company_id") Then
                       Throw New MissingFieldException("The company_id key needs to be set to use ReplaceMyCompanyInfo()")
                   End If
                   Dim myCoId As Integer = data("company_id")

                   If s.Contains(EmailTemplateManager.MYCOMPANYNAMEKEY) Then
                       s = s.Replace(EmailTemplateManager.MYCOMPANYNAMEKEY, GetMyCompanyNameByID(myCoId))
                   End If
                   If s.Contains(EmailTemplateManager.MYCOMPANYINFOKEY) Then
                       s = s.Replace(EmailTemplateManager.MYCOMPANYINFOKEY, GetMyCompanyAddressBlock(myCoId, forHTML))
                   End If
                   If s.Contains(EmailTemplateManager.MYCOMPANYADDRESSKEY) Then
                       s = s.Replace(EmailTemplateManager.MYCOMPANYADDRESSKEY, GetMyCompanyAddressLine(myCoId, forHTML))
                   End If
                   If s.Contains(EmailTemplateManager.MYCOMPANYPHONEKEY) Then
                       s = s.Replace(EmailTemplateManager.MYCOMPANYPHONEKEY, GetMyCompanyPhone(myCoId, forHTML))
                   End If
                   If s.Contains(EmailTemplateManager.MYCOMPANYLOGOKEY) Then
                       s = s.Replace(EmailTemplateManager.MYCOMPANYLOGOKEY, GetMyCompanyLogo(myCoId, forHTML))
                   End If

                   Return s
               End Function
    End Function

    ''' <summary>
    ''' Shared factory for subclasses to pass to the constructor. The general portal key always
    ''' receives the base link. The item key receives one link per relative path in
    ''' "portalwebitemlink" (a String or String()), or the base link when that key is absent.
    ''' </summary>
    Public Shared Function ReplaceBasePortalInfo() As Func(Of String, TemplateData, Boolean, String)
        Return Function(s, data, forHTML)

                   s = s.Replace(EmailTemplateManager.PORTALWEBLINKKEY, String.Format(FillableHTMLLink, PortalLink))

                   Dim links As String = ""
                   If data.ContainsKey("portalwebitemlink") Then
                       links = GetCombinedLinks(data("portalwebitemlink"), forHTML)

                   Else
                       links = String.Format(FillableHTMLLink, PortalLink)
                   End If

                   s = s.Replace(EmailTemplateManager.PORTALWEBITEMLINKKEY, links)

                   Return s
               End Function
    End Function
    ''' <summary>
    ''' Handles String and String() inputs only. Each path is appended to PortalLink and wrapped in
    ''' an anchor. For example, {"a","b"} with forHTML True gives anchor(base &amp; "a") &amp;
    ''' "&lt;br&gt;" &amp; anchor(base &amp; "b").
    ''' </summary>
    Public Shared Function GetCombinedLinks(array As Object, forHTML As Boolean) As String
        Dim aryValue() As String
        Select Case array.GetType()
            Case GetType(String)
                aryValue = {array}
            Case GetType(String())
                aryValue = DirectCast(array, String())
        End Select

        Dim links As String = ""
        For Each item In aryValue
            ' links is empty only before the first item, so a separator is added only between
            ' links, never before the first one.
            links += If(Not String.IsNullOrEmpty(links), If(forHTML, HtmlNewLine, PlainNewLine), "") _
                            & String.Format(FillableHTMLLink, PortalLink & item)
        Next
        Return links
    End Function
    ''' <summary>
    ''' Requires invoice_ids and fills the invoice details key. It passes True, False to
    ''' GetInvoiceDetails, whereas ReplaceInvoicePayNowInfo passes True, True.
    ''' </summary>
    Public Shared Function ReplaceInvoiceInfo() As Func(Of String, TemplateData, Boolean, String)
        Return Function(s, data, forHTML)
                   If Not data.ContainsKey("invoice_ids") Then
                       Throw New MissingFieldException("The invoice_ids key needs to be set to use ReplaceInvoiceInfo()")
                   End If
                   Return s.Replace(EmailTemplateManager.INVOICEDETAILSKEY, GetInvoiceDetails(ConvertToIntArray(data, "invoice_ids"), True, False))

               End Function
    End Function
    ''' <summary>
    ''' The invoice IDs are converted once and reused for both the details block and the pay-now
    ''' link.
    ''' </summary>
    Public Shared Function ReplaceInvoicePayNowInfo() As Func(Of String, TemplateData, Boolean, String)
        Return Function(s, data, forHTML)
                   If Not data.ContainsKey("invoice_ids") Then
                       Throw New MissingFieldException("The invoice_ids key needs to be set to use ReplaceInvoiceInfo()")
                   End If
                   Dim ary = ConvertToIntArray(data, "invoice_ids")

                   s = s.Replace(EmailTemplateManager.INVOICEDETAILSKEY, GetInvoiceDetails(ary, True, True))
                   s = s.Replace(EmailTemplateManager.PAYNOWLINKKEY, GetPayNowLink(ary, True))
                   Return s
               End Function
    End Function
    ''' <summary>
    ''' Reads its four keys without checking for them first, so callers must put paynow_link_key,
    ''' paynow_expiry_key, retainer_amount and retainer_description into data. The values are
    ''' inserted as given, without encoding.
    ''' </summary>
    Public Shared Function ReplaceRetainerPayNowInfo() As Func(Of String, TemplateData, Boolean, String)
        Return Function(s, data, forHTML)
                   s = s.Replace(EmailTemplateManager.PAYNOWLINKKEY, data("paynow_link_key"))
                   s = s.Replace(EmailTemplateManager.PAYNOWEXPIRYKEY, data("paynow_expiry_key"))
                   s = s.Replace(EmailTemplateManager.RETAINERAMOUNTKEY, data("retainer_amount"))
                   s = s.Replace(EmailTemplateManager.RETAINERDESCRIPTIONKEY, data("retainer_description"))
                   Return s
               End Function
    End Function
    ''' <summary>
    ''' Expands a repeating row section between the invoice-list start and end markers. Text without
    ''' both markers passes through untouched, and invoice_ids is required only once both markers
    ''' are present. The row template is copied once per invoice in InvoiceManager order and its
    ''' tokens are filled. The balances are summed into &lt;&lt;InvoiceBalanceTotal&gt;&gt;, and the
    ''' markers are removed.
    ''' </summary>
    Public Shared Function ReplaceInvoiceList() As Func(Of String, TemplateData, Boolean, String)
        Return Function(s, data, forHTML)
                   If Not s.Contains(EmailTemplateManager.INVOICELISTSTARTKEY) OrElse Not s.Contains(EmailTemplateManager.INVOICELISTENDKEY) Then
                       Return s
                   End If

                   If Not data.ContainsKey("invoice_ids") Then
                       Throw New MissingFieldException("The invoice_ids key needs to be set to use ReplaceInvoiceInfo()")
                   End If
                   Dim listStr = GetListRowTemplate(s, EmailTemplateManager.INVOICELISTSTARTKEY, EmailTemplateManager.INVOICELISTENDKEY)
                   ' An empty row template leaves the text as it is, markers included. This
                   ' happens when the markers are adjacent or either one sits at position 0.
                   If listStr = String.Empty Then
                       Return s
                   End If

                   Dim ary = ConvertToIntArray(data, "invoice_ids")
                   Dim totalAmt As Double = 0
                   Dim newList As String = String.Empty


                   Using mgr As New InvoiceManager(ary, InvoiceManager.Optimization_Type.None)
                       ' An empty manager gives no iterations, so newList stays empty and the row
                       ' section vanishes from the text while the total shows zero.
                       For i = 0 To mgr.Count - 1
                           ' The new copy is appended before the replacements. Earlier rows no
                           ' longer contain tokens, so each Replace on the whole string only
                           ' affects the row just added. For example, two invoices with balances
                           ' 100 and 50.5 give two filled rows and a total of 150.5, shown by "c2"
                           ' as currency with two decimals in the current culture.
                           newList &= listStr
                           newList = newList.Replace("<<InvoiceBalance>>", mgr(i).Balance.ToString("c2"))
                           newList = newList.Replace("<<InvoiceDate>>", mgr(i).InvoiceDate.ToShortDateString())
                           newList = newList.Replace("<<InvoiceNumber>>", mgr(i).InvoiceNumber)
                           newList = newList.Replace(EmailTemplateManager.PAYNOWLINKKEY, mgr(i).APXPayNowLink)
                           totalAmt += mgr(i).Balance
                       Next
                   End Using

                   ' Swaps every occurrence of the original row text for the expanded rows before
                   ' the surrounding markers are stripped.
                   s = s.Replace(listStr, newList) 'Put the Rows back in
                   s = s.Replace("<<InvoiceBalanceTotal>>", totalAmt.ToString("c2"))
                   s = s.Replace(EmailTemplateManager.INVOICELISTSTARTKEY, String.Empty)
                   s = s.Replace(EmailTemplateManager.INVOICELISTENDKEY, String.Empty)
                   Return s
               End Function
    End Function
    ''' <summary>
    ''' Returns the text strictly between the first startKey and the first endKey. For example, in
    ''' "X&lt;&lt;S&gt;&gt;row&lt;&lt;E&gt;&gt;" startKey is found at 1 and endKey at 9; startTag
    ''' becomes 1+5=6, and Substring(6, 3) gives "row". An empty string is returned unless both keys
    ''' are found past position 0.
    ''' </summary>
    Private Shared Function GetListRowTemplate(htmlBody As String, startKey As String, endKey As String) As String
        Dim startTag = htmlBody.IndexOf(startKey)
        Dim endTag = htmlBody.IndexOf(endKey)

        If startTag <= 0 OrElse endTag <= 0 Then
            Return String.Empty
        End If

        startTag += startKey.Length
        Return htmlBody.Substring(startTag, endTag - startTag)
    End Function
    ''' <summary>
    ''' Requires payment_id, whose value is passed to GetPaymentDetails as stored.
    ''' </summary>
    Public Shared Function ReplacePaymentInfo() As Func(Of String, TemplateData, Boolean, String)
        Return Function(s, data, forHTML)
                   If Not data.ContainsKey("payment_id") Then
                       Throw New MissingFieldException("The payment_id key needs to be set to use ReplacePaymentInfo()")
                   End If
                   Return s.Replace(EmailTemplateManager.PAYMENTDETAILSKEY, GetPaymentDetails(data("payment_id"), True))
               End Function
    End Function
    ''' <summary>
    ''' When only portal IDs are given, resolves document_ids from file_portal_id, then resolves the
    ''' file names. Both are cached in data, so the TextBody and HTMLBody calls skip the database.
    ''' </summary>
    Public Shared Function ReplaceDocumentInfo() As Func(Of String, TemplateData, Boolean, String)
        Return Function(s, data, forHTML)
                   If Not data.ContainsKey("document_ids") Then
                       If Not data.ContainsKey("file_portal_id") Then
                           Throw New MissingFieldException("The document_ids key needs to be set to use ReplaceDocumentInfo()")
                       End If
                       Dim ary As New List(Of Integer)
                       For Each item In ConvertToIntArray(data, "file_portal_id")
                           ' Portal IDs with no document return 0 and are skipped, as are repeats,
                           ' so the cached array holds distinct nonzero IDs.
                           Dim Docid As Integer = DLookup("fldDocumentID", "tblDocuments", "PortalID = @p0", New SqlClient.SqlParameter("@p0", item))
                           If Docid <> 0 AndAlso Not ary.Contains(Docid) Then
                               ary.Add(Docid)
                           End If
                       Next
                       ' This Add is reached only when the key is absent, so it cannot collide
                       ' with an existing entry.
                       data.Add("document_ids", ary.ToArray())
                   End If

                   ' Adding a Nothing entry lets the next block treat a missing key and a
                   ' caller-supplied Nothing the same way.
                   If Not data.ContainsKey("document_file_names") Then
                       data.Add("document_file_names", Nothing)
                   End If

                   If data("document_file_names") Is Nothing Then
                       Dim DocA As New List(Of String) From {}
                       For Each item In ConvertToIntArray(data, "document_ids")
                           Dim nDocname As String = DLookup("fldDocumentFileName", "tblDocuments", "fldDocumentID = @p0", New SqlClient.SqlParameter("@p0", item))
                           ' Blank names and case-insensitive duplicates are dropped; of
                           ' "Report.pdf" and "report.pdf", only the first is kept.
                           If Not String.IsNullOrWhiteSpace(nDocname) AndAlso Not DocA.Any(Function(x) x.ToLower = nDocname.ToLower) Then
                               DocA.Add(nDocname)
                           End If
                       Next
                       data("document_file_names") = DocA.ToArray
                   End If


                   If data.ContainsKey("document_file_names") Then
                       ' By this point document_file_names is always present, so the placeholder
                       ' is filled from the file names.
                       s = s.Replace(EmailTemplateManager.DOCUMENTDETAILSKEY, Utility.GetDocumentInfo(ConvertToStringArray(data, "document_file_names"), forHTML))
                   Else
                       s = s.Replace(EmailTemplateManager.DOCUMENTDETAILSKEY, Utility.GetDocumentInfo(ConvertToIntArray(data, "document_ids"), forHTML))
                   End If

                   Return s
               End Function
    End Function
    ''' <summary>
    ''' Requires project_id and uses only its first element. Nothing for an Integer is 0, so an ID
    ''' of 0 throws InvalidCastException. The ProjectManager is disposed when Return leaves the
    ''' Using block.
    ''' </summary>
    Public Shared Function ReplaceProjectInfo() As Func(Of String, TemplateData, Boolean, String)
        Return Function(s, data, forHTML)
                   If Not data.ContainsKey("project_id") Then
                       Throw New MissingFieldException("The project_id key needs to be set to use ReplaceProjectInfo()")
                   End If

                   Dim projID = ConvertToIntArray(data, "project_id")(0)
                   If projID = Nothing Then
                       Throw New InvalidCastException("ProjectID Or ID's passed in were not of an expected type")
                   End If
                   Using mgr As New ProjectManager(projID, CByte(1))
                       s = s.Replace(EmailTemplateManager.PROJECTDETAILSKEY, mgr(0).Description)
                       s = s.Replace(EmailTemplateManager.PROJECTCURRENTSTATUSKEY, mgr(0).StatusDescription)
                       s = s.Replace(EmailTemplateManager.PROJECTMISSINGITEMSKEY, GetProjectMissingItemsString(projID, forHTML))

                       Return s
                   End Using
               End Function
    End Function
    ''' <summary>
    ''' Builds a numbered list of a project's missing items, one per line, each starting with a tab
    ''' and "n. ". The description, issuer and note follow, joined by " - ", and the dash is dropped
    ''' when the earlier parts are empty. For example, in plain text the items ("Form", "Bank", "")
    ''' and ("", "", "Sign") give vbTab &amp; "1. Form - Bank" &amp; vbCrLf &amp; vbTab &amp; "2.
    ''' Sign". No items gives an empty string.
    ''' </summary>
    Public Shared Function GetProjectMissingItemsString(ProjectID As Integer, forHTML As Boolean) As String
        Dim combinedStr As String = ""
        Using mgr As New MissingInfoManager(ProjectID, False)
            Dim cnt As Integer = 1
            For Each item In mgr
                Dim itemDesc = Utility.GetMissingInfoItemDesc(item.ItemID)

                ' The separator is added only before the second and later lines, so the result
                ' neither starts nor ends with a newline.
                If combinedStr <> "" Then combinedStr &= If(forHTML, HtmlNewLine, PlainNewLine)
                combinedStr &= String.Format("{0}{1}. {2}", If(forHTML, HtmlTab, PlainTab), cnt, itemDesc)

                If item.Issuer <> "" Then combinedStr &= If(itemDesc = "", item.Issuer, " - " & item.Issuer)
                If item.Description <> "" Then combinedStr &= If(itemDesc = "" And item.Issuer = "", item.Description, " - " & item.Description)
                cnt += 1
            Next
        End Using
        Return combinedStr
    End Function
    ''' <summary>
    ''' Contact values are HTML-encoded only for the HTML body, so "A &amp; B" becomes "A &amp;amp;
    ''' B" there and stays as it is in the plain text and the subject.
    ''' </summary>
    Private Shared Function EncodeForBody(value As String, forHTML As Boolean) As String
        If forHTML Then
            Return System.Net.WebUtility.HtmlEncode(value)
        End If
        Return value
    End Function
    ''' <summary>
    ''' Loads the contact for contact_id and throws KeyNotFoundException when none matches. It walks
    ''' the client form-letter field list and replaces only the keys present in the text. Keys with
    ''' no contact mapping here go to ReplaceAdvancedBillingInfo. Both the manager and the contact
    ''' are disposed on exit, including on the Return path.
    ''' </summary>
    Private Function ProcessContactMergeFields(s As String, data As TemplateData, forHTML As Boolean) As String
        Dim ContactID = CInt(data("contact_id"))

        Using Mgr As New ContactManager(ContactID, ContactManager.ID_Type.ContactID, ActiveMode.All)
            If Mgr.Count = 0 Then
                Throw New System.Collections.Generic.KeyNotFoundException($"There is no contact with the ContactID: {ContactID} found in the current database")
            End If
            Using cont = Mgr(0)
                Dim generalMergeFields As List(Of MergeField) = FormLetterManager.GetFormLetterFields(FormLetter.Form_Letter_Type.Client)

                For Each mergeField In generalMergeFields
                    ' Skipping absent keys also avoids the billing queries in Case Else for fields
                    ' the text does not use.
                    If s.Contains(mergeField.Key) Then
                        Select Case mergeField.Key
                            Case "<<ExtraPhone2>>"
                                s = s.Replace(mergeField.Key, EncodeForBody(cont.ExtraPhone2, forHTML))
                            Case "<<ExtraPhone2Desc>>"
                                s = s.Replace(mergeField.Key, EncodeForBody(cont.ExtraPhone2Desc, forHTML))
                            Case "<<Pager>>"
                                s = s.Replace(mergeField.Key, EncodeForBody(cont.Pager, forHTML))
                            Case "<<CustomerServicePhone>>"
                                s = s.Replace(mergeField.Key, EncodeForBody(cont.CustServPhone, forHTML))
                            Case "<<TechSupportPhone>>"
                                s = s.Replace(mergeField.Key, EncodeForBody(cont.TechSupportPhone, forHTML))
                            Case "<<SocialSecurityNumber>>"
                                s = s.Replace(mergeField.Key, EncodeForBody(cont.SocialSecurityNum, forHTML))
                            Case "<<FEIN>>"
                                s = s.Replace(mergeField.Key, EncodeForBody(cont.FEIN, forHTML))
                            Case "<<CustomerNumber>>"
                                s = s.Replace(mergeField.Key, EncodeForBody(cont.CustomerNumber, forHTML))
                            Case "<<AccountNumber>>"
                                s = s.Replace(mergeField.Key, EncodeForBody(cont.AccountNumber, forHTML))
                            Case "<<AddressLine1>>"
                                s = s.Replace(mergeField.Key, EncodeForBody(cont.AddressLine1, forHTML))
                            Case "<<AddressLine2>>"
                                s = s.Replace(mergeField.Key, EncodeForBody(cont.AddressLine2, forHTML))
                            Case "<<City>>"
                                s = s.Replace(mergeField.Key, EncodeForBody(cont.City, forHTML))
                            Case "<<State/Province>>"
                                s = s.Replace(mergeField.Key, EncodeForBody(cont.StateName, forHTML))
                            Case "<<ZipCode>>"
                                s = s.Replace(mergeField.Key, EncodeForBody(cont.ZipCode, forHTML))
                            Case "<<EmailAddress>>"
                                ' In HTML, the address becomes a mailto anchor with encoded text.
                                ' An empty or whitespace-only address becomes "" in both modes.
                                If forHTML Then
                                    s = s.Replace(mergeField.Key, If(String.IsNullOrWhiteSpace(cont.EmailAddress), "", $"<a href=""mailto:{EncodeForBody(cont.EmailAddress, True)}"">" _
                                                  & EncodeForBody(cont.EmailAddress, True) & "</a>"))
                                Else
                                    s = s.Replace(mergeField.Key, If(String.IsNullOrWhiteSpace(cont.EmailAddress), "", cont.EmailAddress))
                                End If

                            Case "<<WebAddress>>"
                                If forHTML Then
                                    s = s.Replace(mergeField.Key, If(String.IsNullOrWhiteSpace(cont.WebAddress), "", "<a href=""" & EncodeForBody(cont.WebAddress, True) & """>" & EncodeForBody(cont.WebAddress, True) & "</a>"))
                                Else
                                    s = s.Replace(mergeField.Key, If(String.IsNullOrWhiteSpace(cont.WebAddress), "", cont.WebAddress))
                                End If

                            Case "<<AccountManager>>"
                                s = s.Replace(mergeField.Key, EncodeForBody(cont.AccountManagerName, forHTML))
                            Case "<<FYEnding>>"
                                ' NullDate means no fiscal year end has been set. Otherwise only
                                ' the month and day are shown, so June 30 gives "6/30".
                                s = s.Replace(mergeField.Key, If(cont.FYEnding <> NullDate, cont.FYEnding.ToString("M/d"), ""))
                            Case "<<EntityTypeDesc>>"
                                ' Looks up the description of the contact's entity type; when no
                                ' row is found, nz turns the result into "".
                                s = s.Replace(mergeField.Key, nz(DLookup("fldEntityTypeDesc", "valTblEntityTypes", $"fldEntityTypeID = {cont.EntityTypeID}"), ""))
                            Case "<<Profession>>"
                                s = s.Replace(mergeField.Key, EncodeForBody(cont.ProfessionIDString, forHTML))
                            Case "<<Industry>>"
                                s = s.Replace(mergeField.Key, EncodeForBody(cont.IndustryDesc, forHTML))
                            Case "<<ContactType>>"
                                s = s.Replace(mergeField.Key, EncodeForBody(cont.ContactTypeString, forHTML))
                            Case "<<CompanyName>>"
                                s = s.Replace(mergeField.Key, EncodeForBody(cont.FullName, forHTML))
                            Case "<<FirstName>>"
                                s = s.Replace(mergeField.Key, EncodeForBody(cont.FirstName, forHTML))
                            Case "<<LastName>>"
                                s = s.Replace(mergeField.Key, EncodeForBody(cont.LastName, forHTML))
                            Case "<<Title>>"
                                s = s.Replace(mergeField.Key, EncodeForBody(cont.Title, forHTML))
                            Case "<<WorkPhone>>"
                                s = s.Replace(mergeField.Key, EncodeForBody(cont.WorkPhone, forHTML))
                            Case "<<FaxPhone>>"
                                s = s.Replace(mergeField.Key, EncodeForBody(cont.FaxPhone, forHTML))
                            Case "<<WorkExtension>>"
                                s = s.Replace(mergeField.Key, EncodeForBody(cont.WorkExtension, forHTML))
                            Case "<<HomePhone>>"
                                s = s.Replace(mergeField.Key, EncodeForBody(cont.HomePhone, forHTML))
                            Case "<<MobilePhone>>"
                                s = s.Replace(mergeField.Key, EncodeForBody(cont.MobilePhone, forHTML))
                            Case "<<ExtraPhone1>>"
                                s = s.Replace(mergeField.Key, EncodeForBody(cont.ExtraPhone1, forHTML))
                            Case "<<ExtraPhone1Desc>>"
                                s = s.Replace(mergeField.Key, EncodeForBody(cont.ExtraPhone1Desc, forHTML))
                            Case "<<LastInvoice>>"
                                s = s.Replace(mergeField.Key, cont.LastInvoice)
                            Case "<<DOI>>"
                                ' DOI is nullable, and Nothing is mapped to NullDate so that both
                                ' the null and the unset cases print as empty.
                                Dim doiDate As Date = If(cont.DOI, NullDate)
                                s = s.Replace(mergeField.Key, If(doiDate <> NullDate, doiDate.ToShortDateString(), ""))
                            Case "<<DOB>>"
                                Dim dobDate As Date = If(cont.DOB, NullDate)
                                s = s.Replace(mergeField.Key, If(dobDate <> NullDate, dobDate.ToShortDateString(), ""))
                            Case "<<InternationalPhone>>"
                                s = s.Replace(mergeField.Key, EncodeForBody(cont.IntPhone, forHTML))
                            Case "<<StateBoardNumber>>"
                                s = s.Replace(mergeField.Key, EncodeForBody(cont.StateBoardNumber, forHTML))
                            Case "<<EDDNumber>>"
                                s = s.Replace(mergeField.Key, EncodeForBody(cont.EDDNumber, forHTML))
                            Case "<<Salutation>>"
                                s = s.Replace(mergeField.Key, EncodeForBody(cont.Salutation, forHTML))
                            Case "<<PrintAs>>"
                                s = s.Replace(mergeField.Key, EncodeForBody(cont.PrintAs, forHTML))
                            Case "<<ReferredBy>>"
                                s = s.Replace(mergeField.Key, EncodeForBody(cont.ReferredByString, forHTML))
                            Case "<<ClientSince>>"
                                Dim clientSinceDate As Date = If(cont.ClientSince, NullDate)
                                s = s.Replace(mergeField.Key, If(clientSinceDate <> NullDate, clientSinceDate.ToShortDateString, ""))
                            Case "<<Country>>"
                                s = s.Replace(mergeField.Key, EncodeForBody(cont.Country, forHTML))
                            ' Lines run in this order: full name, up to three address lines, then
                            ' city and state name. The city and state go together as "City, State"
                            ' when both exist, or on separate lines otherwise, and the zip follows
                            ' after a space on the last line. For example, in plain text, a name,
                            ' "1 Main St", "Springfield", "Ohio" and "43000" give name & vbCrLf &
                            ' "1 Main St" & vbCrLf & "Springfield, Ohio 43000". Empty parts add no
                            ' line.
                            Case "<<AddressBlock>>"
                                Dim addressBlock = ""
                                addressBlock &= EncodeForBody(cont.FullName, forHTML)
                                If cont.AddressLine1 <> "" Then addressBlock &= If(forHTML, HtmlNewLine, PlainNewLine) & EncodeForBody(cont.AddressLine1, forHTML)
                                If cont.AddressLine2 <> "" Then addressBlock &= If(forHTML, HtmlNewLine, PlainNewLine) & EncodeForBody(cont.AddressLine2, forHTML)
                                If cont.AddressLine3 <> "" Then addressBlock &= If(forHTML, HtmlNewLine, PlainNewLine) & EncodeForBody(cont.AddressLine3, forHTML)
                                If cont.City <> "" And GetStateName(cont.State) <> "" Then
                                    addressBlock &= If(forHTML, HtmlNewLine, PlainNewLine) & EncodeForBody(cont.City, forHTML) & ", " & EncodeForBody(GetStateName(cont.State), forHTML)
                                Else
                                    If cont.City <> "" Then addressBlock &= If(forHTML, HtmlNewLine, PlainNewLine) & EncodeForBody(cont.City, forHTML)
                                    If GetStateName(cont.State) <> "" Then addressBlock &= If(forHTML, HtmlNewLine, PlainNewLine) & EncodeForBody(GetStateName(cont.State), forHTML)
                                End If
                                If cont.ZipCode <> "" Then addressBlock &= " " & EncodeForBody(cont.ZipCode, forHTML)
                                s = s.Replace(mergeField.Key, addressBlock)
                            Case "<<Custom1>>"
                                s = s.Replace(mergeField.Key, EncodeForBody(cont.Custom1, forHTML))
                            Case "<<Custom2>>"
                                s = s.Replace(mergeField.Key, EncodeForBody(cont.Custom2, forHTML))
                            Case "<<Custom3>>"
                                s = s.Replace(mergeField.Key, EncodeForBody(cont.Custom3, forHTML))
                            Case "<<Custom4>>"
                                s = s.Replace(mergeField.Key, EncodeForBody(cont.Custom4, forHTML))
                            Case "<<Custom5>>"
                                s = s.Replace(mergeField.Key, EncodeForBody(cont.Custom5, forHTML))
                            Case "<<MainPhone>>"
                                s = s.Replace(mergeField.Key, EncodeForBody(cont.MainPhone, forHTML))
                            Case "<<StateIDNumber>>"
                                s = s.Replace(mergeField.Key, EncodeForBody(cont.StateID, forHTML))
                            Case Else
                                ' Every form-letter key without a contact mapping above is passed
                                ' here.
                                s = ReplaceAdvancedBillingInfo(mergeField.Key, s, data, forHTML)
                        End Select
                    End If
                Next
            End Using
            Return s
        End Using
    End Function
    ''' <summary>
    ''' Fills billing placeholders for one key. ContactID comes from contact_id and stays 0 when
    ''' that read throws. The invoice number, date and balance keys use invoice_ids when present;
    ''' otherwise they use the contact's invoices whose amount plus discount plus finance charge
    ''' minus payments exceeds 0.009. The total and past-due keys always use all of the contact's
    ''' invoices. Keys not listed here return s unchanged.
    ''' </summary>
    Private Function ReplaceAdvancedBillingInfo(key As String, s As String, data As TemplateData, forHTML As Boolean) As String
        If Not s.Contains(key) Then Return s

        Dim ContactID As Int32
        Try
            ContactID = data("contact_id")
        Catch ex As Exception
            'We'll assume that this is invoice number list rather than contactid
            Dim msg = ex.Message
        End Try

        Select Case key
            Case "<<InvoiceNumber>>"
                Dim query = ""
                If data.ContainsKey("invoice_ids") Then
                    query = "SELECT ISNULL(fldInvoiceNumber, 0) AS fldInvoiceNumber FROM tblInvoice WHERE fldInvoiceID IN ( " & String.Join(",", ConvertToIntArray(data, "invoice_ids")) & " )"
                Else
                    query = "SELECT ISNULL(fldInvoiceNumber, 0) AS fldInvoiceNumber FROM tblInvoice left join ( select fldPIInvoiceID, sum( fldPIAmount ) as [Amount] from tblPaymentInvoice group by fldPIInvoiceID ) p on p.fldPIInvoiceID = fldInvoiceID WHERE  (fldInvoiceAmount + isnull( fldInvoiceDiscount, 0 ) + isnull( fldFinanceChargeAmount, 0 ) - isnull( p.Amount, 0 )) > 0.009 AND fldInvoiceContactID = " & ContactID
                End If
                Dim dt = ScalarConnection.DTable(query)

                Dim newList As String = ""
                ' Numbers are joined with ", " in row order, so 101 and 102 give "101, 102". No
                ' rows gives "", which erases the key from the text.
                For Each row In dt.Rows
                    If newList = "" Then
                        newList &= Math.Round(row("fldInvoiceNumber"), 2).ToString()
                    Else
                        newList &= ", " & Math.Round(row("fldInvoiceNumber"), 2).ToString()
                    End If
                Next
                Return s.Replace(key, newList)
            Case "<<InvoiceDate>>"
                Dim query = ""
                If data.ContainsKey("invoice_ids") Then
                    query = "SELECT ISNULL(fldInvoiceDate, '1/1/1970') AS fldInvoiceDate FROM tblInvoice WHERE fldInvoiceID IN ( " & String.Join(",", ConvertToIntArray(data, "invoice_ids")) & " )"
                Else
                    query = "SELECT ISNULL(fldInvoiceDate, '1/1/1970') AS fldInvoiceDate FROM tblInvoice left join ( select fldPIInvoiceID, sum( fldPIAmount ) as [Amount] from tblPaymentInvoice group by fldPIInvoiceID ) p on p.fldPIInvoiceID = fldInvoiceID WHERE  (fldInvoiceAmount + isnull( fldInvoiceDiscount, 0 ) + isnull( fldFinanceChargeAmount, 0 ) - isnull( p.Amount, 0 )) > 0.009 AND fldInvoiceContactID = " & ContactID
                End If
                Dim dt = ScalarConnection.DTable(query)

                Dim newList As String = ""
                ' Each date is parsed from its row and shown in short date format, with the dates
                ' joined by ", ".
                For Each row In dt.Rows
                    If newList <> "" Then newList &= ", "
                    newList &= Date.Parse(row("fldInvoiceDate")).ToShortDateString
                Next
                Return s.Replace(key, newList)
            Case "<<InvoiceBalance>>"
                Dim ary As New List(Of Integer)
                If data.ContainsKey("invoice_ids") Then
                    ary.AddRange(ConvertToIntArray(data, "invoice_ids"))
                Else
                    Dim dt = ScalarConnection.DTable("SELECT fldInvoiceID AS fldInvoiceID FROM tblInvoice left join ( select fldPIInvoiceID, sum( fldPIAmount ) as [Amount] from tblPaymentInvoice group by fldPIInvoiceID ) p on p.fldPIInvoiceID = fldInvoiceID WHERE  (fldInvoiceAmount + isnull( fldInvoiceDiscount, 0 ) + isnull( fldFinanceChargeAmount, 0 ) - isnull( p.Amount, 0 )) > 0.009 AND fldInvoiceContactID = " & ContactID)

                    For Each row In dt.Rows
                        ary.Add(row("fldInvoiceID"))
                    Next
                End If
                ' When no invoices match, the placeholder stays in the text.
                If ary.Count <= 0 Then Return s

                Using IM As InvoiceManager = New InvoiceManager(ContactID, ary, False)

                Dim balanceList As String = ""
                For Each inv In IM
                    ' Entries are separated by a comma and a line break, and each reads like
                    ' "$10.00 for Invoice # 101" (in a US culture) followed by the invoice's short
                    ' date.
                    If balanceList <> "" Then balanceList &= ", " & If(forHTML, HtmlNewLine, PlainNewLine)
                    balanceList &= inv.Balance.ToString("c2") & " for Invoice # " & inv.InvoiceNumber.ToString & " " & inv.InvoiceDate.ToShortDateString
                Next

                Return s.Replace(key, balanceList)
                End Using
            Case "<<InvoiceBalanceTotal>>"
                Using IM As New InvoiceManager(ContactID)

                Dim total As Double = 0
                For Each itm In IM
                    ' Only invoices dated on or before now with a balance above 0.009 count, so
                    ' future-dated invoices and sub-cent remainders are left out. For example,
                    ' balances 20 and 0.005 give 20, shown as currency. A total of 0.009 or less
                    ' prints "(No Balance Due)".
                    If itm.InvoiceDate <= DateTime.Now AndAlso itm.Balance > 0.009 Then
                        total += itm.Balance
                    End If
                Next
                If total > 0.009 Then
                    Return s.Replace(key, total.ToString("c2"))
                Else
                    Return s.Replace(key, "(No Balance Due)")
                End If
                End Using
            Case "<<InvoiceDaysPastDue>>"
                Using IM As New InvoiceManager(ContactID)

                Dim res = IM.Where(Function(x) x.Balance > 0.009 AndAlso x.InvoiceDate <= Date.Now)
                Dim newList As String = ""
                For Each item In res
                    If newList <> "" Then newList &= If(forHTML, HtmlNewLine, PlainNewLine)
                    ' Age is measured from InvoiceDate to now and rounded to whole days, so 10.4
                    ' days shows as "10 days past due". Each open invoice gets its own line.
                    newList &= "Invoice # " & item.InvoiceNumber.ToString & " is " & Math.Round((DateTime.Now - item.InvoiceDate).TotalDays, 0) & " days past due"
                Next

                Return s.Replace(key, newList)
                End Using
            Case Else
                Dim missingField As New MissingFieldException("Could not find MergeField for key " & key)
        End Select

        Return s
    End Function
End Class
