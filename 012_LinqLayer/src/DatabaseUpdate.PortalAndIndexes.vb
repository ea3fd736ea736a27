' Runs one-off database upgrade steps: schema changes, index and statistics creation, email
' template rewrites from embedded HTML resources, and repairs to invoice, payment and portal data.
' The portal and payment steps first read a company flag through MyCompany (Portal2Enabled or
' APXEnabled) and return early when it is off. They then gather records through a manager class,
' build DTOs and send them through a Portal2Update instance, calling AuthenticateCredentials
' before any update call. Single statements go through RunSQL, while multi-statement index scripts
' go through RunCompoundScript, which counts an object that already exists as success and writes
' one log entry per script.
Imports System.Text
Imports System.IO
Imports System.Data.SqlClient

Partial Public Class DatabaseUpdate
    Implements IDisposable

    ''' <summary>
    ''' Widens both payer ID columns to nvarchar(max) so that the contact's APXPayerID and the
    ''' payment's PayerID can hold values of any length.
    ''' </summary>
    Public Sub UpdateAPXPayerIDLength()
        RunSQL("ALTER TABLE tblContacts ALTER COLUMN APXPayerID nvarchar(max)")
        RunSQL("ALTER TABLE tblAPXPayment ALTER COLUMN PayerID nvarchar(max)")
    End Sub

    Private Sub CleanUpAPXFields()
        ' Both columns are dropped in a single ALTER TABLE statement, so a failure affects the
        ' pair together.
        RunSQL("ALTER TABLE tblMyCompanyInfo2 DROP COLUMN APXToken, APXTokenExpiration")
        ' Turns APX off for every company row and sets the registration check date to a fixed
        ' value.
        RunSQL("UPDATE tblMyCompanyInfo2 SET APXEnabled = 0, APXRegCheckDate = '1970-01-01'")
    End Sub

    Public Sub UpdateAPXPayNowEmailTemplate()

        ' The template body comes from an HTML file embedded in this assembly, found by its
        ' manifest resource name.
        Dim assemb = Reflection.Assembly.GetExecutingAssembly
        Dim HtmlBody As String = String.Empty
        Using reader As New System.IO.StreamReader(assemb.GetManifestResourceStream("LinqLayer.BillingAPXEmailInvoice.html"))
            HtmlBody = reader?.ReadToEnd()
        End Using

        ' Replaces subject, closing and body of standard template 26 in one statement. The body
        ' goes in as a SQL parameter, so quotes inside the HTML need no escaping. The
        ' <<MyCompanyName>> token is written into the subject as literal text.
        RunSQL("UPDATE tblEmailTemplates SET " &
               "fldEmailSubject = 'New Invoice from <<MyCompanyName>>', " &
               "EmailSubjectHTML = null, " &
               "fldEmailClosing = '', " &
               "EmailClosingHTML = '', " &
               "EmailBodyHTML = @fldEmailBodyHTML " &
               "WHERE fldStandardTemplateID = 26", New SqlParameter("@fldEmailBodyHTML", HtmlBody))
    End Sub

    Public Sub UpdatePortalContactTaxEntities()
        '//Get whether or not we're connected to the portal first
        Dim portalEnabled As Boolean = False
        ' The MyCompany instance is disposed right after the flag is read, so it is not held open
        ' during the portal calls below.
        Using company As New MyCompany()
            portalEnabled = company.MyCompany2.Portal2Enabled
        End Using

        If Not portalEnabled Then
            Exit Sub
        End If

        Dim contacts As List(Of Contact)
        Using cm As New ContactManager()
            contacts = cm.ToList()
        End Using

        ' Also returns before any portal authentication when the contact list is null or empty.
        If contacts Is Nothing OrElse Not contacts.Any() Then Exit Sub

        Dim updatePortal2 As New Portal2Update
        ' Authenticates once, before the loop, and every UpdateTaxEntity call below reuses this
        ' one Portal2Update instance.
        updatePortal2.AuthenticateCredentials()

        For Each cnt In contacts
            Try
                ' Each contact becomes one UpdateTaxEntityDTO keyed by its TaxEntityID. The phone
                ' fields keep only digits and '+', so "(555) 123-4567" becomes "5551234567" and
                ' "+1 555.1234" becomes "+15551234".
                Dim utedto = New PortalServiceModel.ViewModels.UpdateTaxEntityDTO() With {
                   .ID = cnt.TaxEntityID,
                   .FileAs = cnt.FullName,
                   .PrintAs = cnt.PrintAs,
                   .APXPayerID = cnt.APXPayerID,
                   .ContactAccountNumber = cnt.AccountNumber,
                   .AddressLine1 = cnt.AddressLine1,
                   .AddressLine2 = cnt.AddressLine2,
                   .AddressLine3 = cnt.AddressLine3,
                   .City = cnt.City,
                   .State = cnt.StateName,
                   .ZipCode = cnt.ZipCode,
                   .Country = cnt.Country,
                   .Email = cnt.EmailAddress,
                   .Website = cnt.WebAddress,
                   .Twitter = cnt.TwitterPage,
                   .Facebook = cnt.FacebookPage,
                   .LinkedIn = cnt.LinkedInPage,
                   .FirstName = cnt.FirstName,
                   .LastName = cnt.LastName,
                   .Title = cnt.Title,
                   .WorkPhone = System.Text.RegularExpressions.Regex.Replace(cnt.WorkPhone, "[^0-9+]", ""),
                   .HomePhone = System.Text.RegularExpressions.Regex.Replace(cnt.HomePhone, "[^0-9+]", ""),
                   .MobilePhone = System.Text.RegularExpressions.Regex.Replace(cnt.MobilePhone, "[^0-9+]", ""),
                   .AltPhone = System.Text.RegularExpressions.Regex.Replace(cnt.ExtraPhone1, "[^0-9+]", ""),
                   .InternationalPhone = System.Text.RegularExpressions.Regex.Replace(cnt.IntPhone, "[^0-9+]", ""),
                   .Fax = System.Text.RegularExpressions.Regex.Replace(cnt.FaxPhone, "[^0-9+]", ""),
                   .Custom1 = cnt.Custom1,
                   .Custom2 = cnt.Custom2,
                   .Custom3 = cnt.Custom3,
                   .Custom4 = cnt.Custom4,
                   .Custom5 = cnt.Custom5
            }

                ' Each contact is sent in its own call inside its own Try, so a failure is passed
                ' to HandleExceptionXML and the loop moves on to the next contact.
                updatePortal2.UpdateTaxEntity(utedto)
            Catch ex As Exception
                HandleExceptionXML(ex)
            End Try
        Next

    End Sub

    ''' <summary>
    ''' The flag is held as Object and converted with CBool. The method sends a single batch request
    ''' instead of one request per document.
    ''' </summary>
    <CustomFunction(IsCustomFunction:=True, IsVisible:=True)>
    Public Sub UpdatePortalAutodownloadFlags()

        Dim portalEnabled As Object
        Using company As New MyCompany()
            portalEnabled = company.MyCompany2.Portal2Enabled
        End Using

        If Not CBool(portalEnabled) Then Exit Sub

        '//Get a list of all the Portal2 transfer documents
        Dim docs = DocumentManager.GetLimitedDocuments("WHERE isnull(Portal2ID, 0) <> 0")

        '//If there aren't any, then we don't need to update any autodownload flags!
        If Not docs.Any() Then Exit Sub
        Dim batchUpdateDto = New PortalServiceModel.ViewModels.UpdateAllAutodownloadFlagsDTO()
        ' Distinct collapses repeated portal IDs, so two documents sharing one Portal2ID send that
        ' ID only once.
        batchUpdateDto.IDs = docs.Select(Function(x) x.LimitedDocumentPortal2ID).Distinct().ToList()

        Dim updatePortal2 As New Portal2Update
        updatePortal2.AuthenticateCredentials()
        ' Authentication must come before UpdateAutodownloadFlags on the same instance.
        updatePortal2.UpdateAutodownloadFlags(batchUpdateDto)

    End Sub

    ''' <summary>
    ''' Loads only invoices now marked Paid_In_Full and lets each one recompute its own status
    ''' through ValidateStatus.
    ''' </summary>
    <CustomFunction(IsCustomFunction:=True, IsVisible:=True, Description:="Fixes invoices that are in Paid In Full status but should be in Final or Partial Paid")>
    Public Sub FixPaidInFullInvoiceStatus()
        Using im As New InvoiceManager(InvoiceManager.Optimization_Type.None)
            Dim i As Integer = 0

            ' ToList fixes the set up front, so the count and the loop see the same invoices even
            ' if ValidateStatus changes their status.
            Dim LstInvoicesWithPartial = im.Where(Function(x) x.InvoiceStatus = InvoiceManager.InvoiceStatus.Paid_In_Full).ToList()
            Dim total As Integer = LstInvoicesWithPartial.Count()
            For Each inv In LstInvoicesWithPartial
                inv.ValidateStatus()
                ' Progress is reported before the counter is incremented, so with 5 invoices the
                ' reports run 0 through 4 out of 5.
                ReportProgress("Verifying Updates....", total, i)
                i += 1
            Next

            ' All status changes are saved in one Save call after the loop, so nothing is written
            ' until every invoice has been validated.
            im.Save()
        End Using
    End Sub

    Public Sub CreateStringInitCapFunction()
        ' The script is split on "GO" standing alone on a line between CRLF pairs, because GO is a
        ' client batch separator and not T-SQL. Each resulting batch is run separately.
        Dim lstSql = My.Resources.CreateInitCapFunction.Split(New String() {vbCrLf & "GO" & vbCrLf}, StringSplitOptions.RemoveEmptyEntries)
        For Each sql As String In lstSql
            ' Skips pieces that hold only whitespace, such as the text between two adjacent GO
            ' lines.
            If String.IsNullOrWhiteSpace(sql) Then Continue For
            RunSQL(sql)
        Next
    End Sub

    ''' <summary>
    ''' Each index keys on the date and amount columns and INCLUDEs the other columns that billing
    ''' statement reports read, so those queries can be answered from the index alone.
    ''' </summary>
    Public Sub CreateBillingStatementReportIndexes()
        RunSQL("CREATE NONCLUSTERED INDEX tblInvoice$ReportFields On tblInvoice (fldInvoiceDate,fldInvoiceAmount) INCLUDE(fldInvoiceDiscount, fldFinanceChargeAmount)")
        RunSQL("CREATE NONCLUSTERED INDEX tblPayment$ReportFields On tblPayment (fldPaymentAmount,fldPaymentDate)")
        RunSQL("CREATE NONCLUSTERED INDEX tblPaymentInvoice$ReportFields On tblPaymentInvoice (fldPIDate) INCLUDE(fldPIPaymentID, fldPIAmount, fldPICreditMemoID, fldDebitMemoID)")
    End Sub

    Public Sub SetPortal2AutoDownloadEnabled()
        ' Only NULL values are set to 1, so companies that already have an explicit 0 or 1 keep
        ' their choice.
        ScalarConnection.RunSql("UPDATE tblMyCompanyInfo2 SET Portal2AutoDownloadEnabled = 1 WHERE Portal2AutoDownloadEnabled IS NULL")
    End Sub

    Public Sub FixPayNowEmailSignatureColor()
        ' REPLACE removes one exact CSS rule text from the template 26 body. It matches only when
        ' the stored whitespace is identical, and otherwise leaves the body unchanged.
        RunSQL("UPDATE tblEmailTemplates SET " &
                "EmailBodyHTML = REPLACE(EmailBodyHTML, 'body a {      color: #1070D7;      text-decoration: none;    }    ', '') " &
                "WHERE fldStandardTemplateID in (26)")
    End Sub

    Public Sub AddDescriptionToRetainerRequestEmails()

        Dim Assemb = Reflection.Assembly.GetExecutingAssembly
        Dim HtmlBody As String = String.Empty
        ' Same embedded-resource approach as the invoice template, here loading the retainer HTML
        ' for standard template 28.
        Using reader As New System.IO.StreamReader(Assemb.GetManifestResourceStream("LinqLayer.BillingAPXEmailRetainer.html"))
            HtmlBody = reader?.ReadToEnd
        End Using

        RunSQL("UPDATE tblEmailTemplates SET " &
                "EmailBodyHTML = @fldEmailBodyHTML " &
                "WHERE fldStandardTemplateID = 28",
                New SqlParameter("@fldEmailBodyHTML", HtmlBody))
    End Sub

    ''' <summary>
    ''' Assigns a payment type to APX payments that still have PaymentTypeID 0, deriving it from
    ''' their APX transaction history ID.
    ''' </summary>
    <CustomFunction(IsCustomFunction:=True, IsVisible:=True)>
    Public Sub UpdateAPXPaymentMethodAssignment()
        '//Get whether or not we're connected to APX first
        Dim apxEnabled As Boolean = False
        Using company As New MyCompany()
            apxEnabled = company.MyCompany2.APXEnabled
        End Using

        If Not apxEnabled Then
            Exit Sub
        End If

        Using pm As New PaymentManager(0, PaymentManager.enIdType.APXTransactionHistoryID)
            ' Selects only payments that have a transaction history ID, are not flagged as old APX
            ' payments and have no type yet (0). Running the method again therefore skips payments
            ' it has already fixed.
            Dim payments = pm.Where(Function(x) Not String.IsNullOrEmpty(x.APXTransactionHistoryID) AndAlso Not x.IsOldAPXPayment AndAlso x.PaymentTypeID = 0).ToList()
            For Each payment In payments
                Try
                    ' Each payment is saved on its own inside the Try, so one failed lookup or
                    ' save is logged and the remaining payments still get updated.
                    payment.PaymentTypeID = GetPaymentTypeFromTransactionID(payment.APXTransactionHistoryID)
                    pm.Save(payment)
                Catch ex As Exception
                    HandleExceptionXML(ex)
                End Try
            Next
        End Using
    End Sub

    Public Sub SyncDocumentDetailsToFirmPortal()

        Dim portalEnabled As Object
        Using company As New MyCompany()
            portalEnabled = company.MyCompany2.Portal2Enabled
        End Using

        If Not CBool(portalEnabled) Then Exit Sub

        '//Get a list of all the Portal2 transfer documents
        Using dm As New DocumentManager(Function(x) Nz(x.Portal2ID, 0) <> 0)
            If Not dm.Any() Then Exit Sub

            Dim updateDocDetails = New List(Of PortalServiceModel.ViewModels.UpdateDocumentDetailsDTO)()
            For Each doc In dm
                ' Runs one lookup per document to map its file type to a portal category ID,
                ' falling back to 0 when the lookup returns null.
                Dim doccat As Integer = CInt(Nz(DLookup("PortalID", "valtblFileType", $"fldFileTypeID = {doc.FileTypeID}"), 0))

                ' Year and ProjectID are sent as Nothing unless they are positive, so a Year of 0
                ' or null leaves the portal field empty. Autodownload is always sent as False.
                updateDocDetails.Add(New PortalServiceModel.ViewModels.UpdateDocumentDetailsDTO() With {
                    .Document_ID = doc.Portal2ID,
                    .Filename = doc.FileName,
                    .Year = CType(IIf(doc.Year.GetValueOrDefault() > 0, doc.Year, Nothing), Integer?),
                    .Project_ID = CType(IIf(doc.ProjectID.GetValueOrDefault() > 0, doc.ProjectID, Nothing), Integer?),
                    .DocumentCategory_ID = doccat,
                    .Autodownload = False
                    })
            Next

            Dim batchUpdateDto = New PortalServiceModel.ViewModels.BatchUpdateDocumentDetailsDTO() With {
                .docDetailsList = updateDocDetails,
                .FirmAccountNumber = DLookup("prodCode", "tblMyCompanyInfo2", "fldCompanyID = 0")
            }

            Dim updatePortal2 As New Portal2Update
            updatePortal2.AuthenticateCredentials()
            ' Every document goes to the portal in one batch call after a single authentication.
            updatePortal2.BatchUpdateDocumentDetails(batchUpdateDto)

        End Using
    End Sub

    Public Sub UpdateDBVersion()
        ' The row with version 300 is deleted before the column type changes, so this comparison
        ' runs against the column's previous type.
        RunSQL("DELETE from tblDBVersion where fldProgramVersion = 300")

        RunSQL("ALTER TABLE tblDBVersion ALTER COLUMN fldProgramVersion nvarchar(16)")
        ' Touches only values that contain exactly one dot. Each is rebuilt from the first
        ' character, a new dot, then characters 2–4 and 5–7 of the old value.
        RunSQL("UPDATE tblDBVersion 
			SET fldProgramVersion = SUBSTRING(fldProgramVersion, 1, 1) + '.' + SUBSTRING(fldProgramVersion, 2, 3) + SUBSTRING(fldProgramVersion, 5, 3)
			WHERE fldProgramVersion is not null AND LEN(fldProgramVersion) - LEN(REPLACE(fldProgramVersion, '.', '')) = 1")
    End Sub


    Private Sub CreateMoreProfitLossReportIndexes()
        ' Each index sits in its own Try, so a failure on the first one, such as the index already
        ' existing, still lets the second one be created.
        Try
            RunSQL("CREATE NONCLUSTERED INDEX IX_tblTimeCard_ON_lineItemID ON [dbo].[tblTimeCard] ([LineItemID]) INCLUDE ([fldTimeCardInvoiceID],[fldTimeCardWorkCodeID])")
        Catch ex As Exception
            HandleExceptionXML(ex)
        End Try

        Try
            RunSQL("CREATE NONCLUSTERED INDEX IX_tblTimeCard_ON_fldTimeCardDate ON [dbo].[tblTimeCard] ([fldTimeCardDate]) INCLUDE ([fldTimeCardContactID],[fldTimeCardInvoiceID],[fldTimeCardEmployeeID],[fldTimeCardProjectID],[fldTimeCardWorkCodeID],[fldTimeCardTotalTime],[fldTimeCardBillableTime],[fldTimeCardBillableRate],[fldTimeCardMarkUpDollars],[fldTimeCardStaffRate])")
        Catch ex As Exception
            HandleExceptionXML(ex)
        End Try
    End Sub

    <CustomFunction(IsCustomFunction:=False, IsVisible:=False)>
    Private Sub RunCompoundScript(scriptTitle As String, sql As String())

        ' All commands run on one open connection and one SqlCommand, so session settings such as
        ' SET ANSI_PADDING ON apply to the commands that follow.
        Using sqlConn As New SqlConnection(GetSQLConnectionString(120))
            sqlConn.Open()

            Using sqlCommand As New SqlCommand()
                sqlCommand.Connection = sqlConn
                Dim ResponseLog As String = scriptTitle & vbCrLf
                For Each cmd In sql
                    ' Skips empty entries in the array without adding anything to the log.
                    If String.IsNullOrEmpty(cmd) Then Continue For
                    sqlCommand.CommandText = cmd
                    ResponseLog &= $"Running cmd '{cmd}'"
                    Try
                        sqlCommand.ExecuteNonQuery()
                        ResponseLog &= "Successful!" & vbCrLf
                    Catch ex As Exception
                        ' An error saying the index or statistics already exist is logged as
                        ' success, so the script can be rerun, and any other error is logged as a
                        ' failure without stopping the remaining commands.
                        If ex.Message.Contains("already exists on table") OrElse ex.Message.Contains("already statistics on table") Then
                            ResponseLog &= "Successful (already exists)!" & vbCrLf
                        Else
                            ResponseLog &= "Failed! - " & ex.Message & vbCrLf
                        End If
                    End Try
                Next
                ' The whole accumulated log is written once, after every command has been tried.
                WriteToUpdateLog(ResponseLog)
            End Using
        End Using


    End Sub

    <CustomFunction(IsCustomFunction:=True, IsVisible:=True, Description:="Adds indexes and statistics to greatly improve the query performance for DocumentEventRelationships")>
    Private Sub AddDocumentEventIndexes()
        ' The ANSI_PADDING setting comes first so that it applies to the index and statistics
        ' commands that follow in the same session.
        Dim sql = {
            "SET ANSI_PADDING ON",
            "CREATE STATISTICS [_dta_stat_1661248973_2_1] ON [dbo].[tblDocumentEventRelationship]([fldEventTypeID], [fldDocRelationID])",
            "CREATE STATISTICS [_dta_stat_1661248973_5_1_2] ON [dbo].[tblDocumentEventRelationship]([fldEventID], [fldDocRelationID], [fldEventTypeID])",
            "CREATE NONCLUSTERED INDEX [_dta_index_tblDocumentEventRelationship_9_1661248973__K5_K2_K1_3_4] ON [dbo].[tblDocumentEventRelationship] ( [fldEventID] ASC, [fldEventTypeID] ASC, [fldDocRelationID] ASC ) INCLUDE ( [fldDocumentID], [fldEventDesc] ) WITH (SORT_IN_TEMPDB = OFF, DROP_EXISTING = OFF, ONLINE = OFF) ON [PRIMARY]"
        }

        ' Goes through RunCompoundScript, so objects that already exist do not count as failures.
        RunCompoundScript("Adding DocumentEvent table Indexes and Statistics....", sql)
    End Sub

    <CustomFunction(IsCustomFunction:=True, IsVisible:=True, Description:="Adds indexes and statistics to greatly enhance query performance of the Time Card queries")>
    Private Sub AddTimeCardIndexes()
        ' Covers tblTimeCard, tblContacts, tblInvoice, InvoiceLineItems, tblTimeCardMileage and
        ' tblTimeCardExpense. Some statements build a covering index with INCLUDE columns, and
        ' others create only multi-column statistics.
        Dim sql = {
            "SET ANSI_PADDING ON",
            "CREATE NONCLUSTERED INDEX [_dta_index_tblTimeCard_5_1156199169__K52_12_14_20_56] ON [dbo].[tblTimeCard] ( [LineItemID] ASC ) INCLUDE ( [fldTimeCardBillableTime], [fldTimeCardBillableRate], [fldTimeCardMarkUpDollars], [OverrideDollars]) WITH (SORT_IN_TEMPDB = OFF, DROP_EXISTING = OFF, ONLINE = OFF) ON [PRIMARY]",
            "CREATE NONCLUSTERED INDEX [_dta_index_tblTimeCard_5_1156199169__K1_12_14_20_56] ON [dbo].[tblTimeCard] ( [fldTimeCardID] ASC ) INCLUDE ( [fldTimeCardBillableTime], [fldTimeCardBillableRate], [fldTimeCardMarkUpDollars], [OverrideDollars]) WITH (SORT_IN_TEMPDB = OFF, DROP_EXISTING = OFF, ONLINE = OFF) ON [PRIMARY]",
            "CREATE NONCLUSTERED INDEX [_dta_index_tblTimeCard_5_1156199169__K3_K1_K6] ON [dbo].[tblTimeCard] ( [fldTimeCardInvoiceID] ASC, [fldTimeCardID] ASC, [fldTimeCardWorkCodeID] ASC )WITH (SORT_IN_TEMPDB = OFF, DROP_EXISTING = OFF, ONLINE = OFF) ON [PRIMARY]",
            "CREATE NONCLUSTERED INDEX [_dta_index_tblTimeCard_5_1156199169__K6_K1_K3_K52] ON [dbo].[tblTimeCard] ( [fldTimeCardWorkCodeID] ASC, [fldTimeCardID] ASC, [fldTimeCardInvoiceID] ASC, [LineItemID] ASC )WITH (SORT_IN_TEMPDB = OFF, DROP_EXISTING = OFF, ONLINE = OFF) ON [PRIMARY]",
            "CREATE STATISTICS [_dta_stat_1156199169_3_52] ON [dbo].[tblTimeCard]([fldTimeCardInvoiceID], [LineItemID])",
            "CREATE STATISTICS [_dta_stat_1156199169_1_3] ON [dbo].[tblTimeCard]([fldTimeCardID], [fldTimeCardInvoiceID])",
            "CREATE STATISTICS [_dta_stat_1156199169_2_1] ON [dbo].[tblTimeCard]([fldTimeCardContactID], [fldTimeCardID])",
            "CREATE STATISTICS [_dta_stat_1156199169_1_52_3_6] ON [dbo].[tblTimeCard]([fldTimeCardID], [LineItemID], [fldTimeCardInvoiceID], [fldTimeCardWorkCodeID])",
            "CREATE STATISTICS [_dta_stat_1156199169_6_2_1_3] ON [dbo].[tblTimeCard]([fldTimeCardWorkCodeID], [fldTimeCardContactID], [fldTimeCardID], [fldTimeCardInvoiceID])",
            "CREATE NONCLUSTERED INDEX [_dta_index_tblContacts_5_620789519__K1_169] ON [dbo].[tblContacts] ( [fldContactID] ASC ) INCLUDE ( [fldCompanyID]) WITH (SORT_IN_TEMPDB = OFF, DROP_EXISTING = OFF, ONLINE = OFF) ON [PRIMARY]",
            "CREATE NONCLUSTERED INDEX [_dta_index_tblInvoice_5_1118627028__K2_K1_7_29_42_46_104] ON [dbo].[tblInvoice] ( [fldInvoiceContactID] ASC, [fldInvoiceID] ASC ) INCLUDE ( [fldInvoiceAmount], [fldInvoiceDiscount], [fldInvoiceExpenseOverrideAmount], [fldExpenseOverride], [SalesTax]) WITH (SORT_IN_TEMPDB = OFF, DROP_EXISTING = OFF, ONLINE = OFF) ON [PRIMARY]",
            "CREATE NONCLUSTERED INDEX [_dta_index_tblInvoice_5_1118627028__K1_K59_K87_29] ON [dbo].[tblInvoice] ( [fldInvoiceID] ASC, [fldInvoiceTypeNewID] ASC, [fldFinanceChargeAmount] ASC ) INCLUDE ( [fldInvoiceDiscount]) WITH (SORT_IN_TEMPDB = OFF, DROP_EXISTING = OFF, ONLINE = OFF) ON [PRIMARY]",
            "CREATE NONCLUSTERED INDEX [_dta_index_tblInvoice_5_1118627028__K1_K87_K59] ON [dbo].[tblInvoice] ( [fldInvoiceID] ASC, [fldFinanceChargeAmount] ASC, [fldInvoiceTypeNewID] ASC )WITH (SORT_IN_TEMPDB = OFF, DROP_EXISTING = OFF, ONLINE = OFF) ON [PRIMARY]",
            "CREATE STATISTICS [_dta_stat_1118627028_1_2] ON [dbo].[tblInvoice]([fldInvoiceID], [fldInvoiceContactID])",
            "CREATE NONCLUSTERED INDEX [_dta_index_InvoiceLineItems_5_1673317271__K1_K2_4] ON [dbo].[InvoiceLineItems] ( [LineItemID] ASC, [InvoiceID] ASC ) INCLUDE ( 	[Amount]) WITH (SORT_IN_TEMPDB = OFF, DROP_EXISTING = OFF, ONLINE = OFF) ON [PRIMARY]",
            "CREATE NONCLUSTERED INDEX [_dta_index_tblTimeCardMileage_5_1572200651__K8_K2_5_6_7_12] ON [dbo].[tblTimeCardMileage] ( [fldTCMileageBillable] ASC, [fldTCMileageTimeCardID] ASC ) INCLUDE ( [fldTCMileageTotal], [fldTCMileageCostPerMile], [fldTCMileageFlatRate], [IsTaxable]) WITH (SORT_IN_TEMPDB = OFF, DROP_EXISTING = OFF, ONLINE = OFF) ON [PRIMARY]",
            "CREATE STATISTICS [_dta_stat_1572200651_2_8] ON [dbo].[tblTimeCardMileage]([fldTCMileageTimeCardID], [fldTCMileageBillable])",
            "CREATE STATISTICS [_dta_stat_1460200252_2_6] ON [dbo].[tblTimeCardExpense]([fldTCExpenseTimeCardID], [fldTCExpenseBillable])",
            "CREATE STATISTICS [_dta_stat_1460200252_2_5] ON [dbo].[tblTimeCardExpense]([fldTCExpenseTimeCardID], [fldTCExpenseCodeID])",
            "CREATE STATISTICS [_dta_stat_1460200252_5_6_2] ON [dbo].[tblTimeCardExpense]([fldTCExpenseCodeID], [fldTCExpenseBillable], [fldTCExpenseTimeCardID])"
            }

        ' Every statement is tried even if an earlier one fails, and the results go to the update
        ' log as one entry.
        RunCompoundScript("Adding TimeCard Table Indexes and Statistics....", sql)
    End Sub

End Class
