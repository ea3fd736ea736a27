' Applies one-off schema and data corrections to the application database, each as a separate
' routine on the shared DatabaseUpdate class. Most routines send raw SQL through RunSQL, either
' directly or via Utility, to change column types, drop or add columns, indexes and constraints,
' or repair rows. A few load entities through manager classes, edit them and save them back. None
' of these routines keeps state in fields, so they depend on each other only through the schema
' and rows they leave behind. Several ALTER and DROP statements have no existence check, while
' others first test with IF NOT EXISTS or a lookup.
Imports System.Text.RegularExpressions
Imports System.Xml.Serialization
Imports NLog


Partial Public Class DatabaseUpdate
    Implements IDisposable

    ''' <summary>
    ''' Renames four known misspellings in place and saves every country, changed or not. For each
    ''' outer country it then removes duplicate names and keeps the lowest CountryID. Because the
    ''' duplicate pass runs inside the outer loop, a duplicate created by a later rename is caught
    ''' on a later pass. Example: rows 7 "Sweeden" and 12 "Sweden" become two "Sweden" rows, and row
    ''' 12 is deleted.
    ''' </summary>
    <CustomFunctionAttribute(IsCustomFunction:=True, IsVisible:=True, Description:="Corrects the wrong spelled countries in the database and also deleted the duplicates")>
    Private Shared Sub FixCountries()
        Using cm As New CountryManager
            For Each c As Country In cm
                If c.Name = "Afghan" Then
                    c.Name = "Afghanistan"
                ElseIf c.Name = "Azerbauan" Then
                    c.Name = "Azerbaijan"
                ElseIf c.Name = "Sweeden" Then
                    c.Name = "Sweden"
                ElseIf c.Name = "Zimbawe" Then
                    c.Name = "Zimbabwe"
                End If
                ' The save is unconditional, so unchanged countries are written back as well.
                cm.Save(c)

                Using cm2 As New CountryManager
                    ' A snapshot, because deleting a duplicate takes it out of cm2; a country already
                    ' deleted as a duplicate is skipped.
                    For Each c2 As Country In cm2.ToList
                        If c2.IsDisposed Then Continue For
                        ' Ordering by CountryID makes the lowest ID the first match, so Skip(1)
                        ' keeps that row and yields only the later copies to delete.
                        Dim results = From x In cm2.OrderBy(Function(x) x.CountryID)
                                      Where x.Name = c2.Name
                        For Each duplicate As Country In results.Skip(1)
                            cm2.Delete(duplicate)
                        Next
                    Next
                End Using
            Next
        End Using


    End Sub

    ''' <summary>
    ''' Converts fldeventTypes to INT in place; SQL Server rejects the change if any existing value
    ''' cannot convert to INT.
    ''' </summary>
    <CustomFunctionAttribute(IsCustomFunction:=True, IsVisible:=True, Description:="Changes fldEventTypes to int")>
    Private Shared Sub FixtblAutoReminderIntervals()
        Utility.RunSQL("ALTER TABLE tblAutoReminderIntervals ALTER COLUMN fldeventTypes INT")
    End Sub

    ''' <summary>
    ''' Makes ID 1 of valTblProjectStatuses the 'Unprocessed' status. If row 1 holds another,
    ''' non-blank description, that description moves to a newly inserted row with a fresh identity.
    ''' Row 1 is then renamed, and tblprojectstatus rows that pointed at 1 are repointed to the new
    ''' ID. If there is no row 1, it is inserted with that explicit ID under identity_insert.
    ''' Example: row 1 'Open' becomes 'Unprocessed', a new row such as 42 gets 'Open', and statuses
    ''' with 1 now use 42.
    ''' </summary>
    Private Sub FixvalTblProjectStatusesUnprocessed()
        Utility.RunSQL("declare @desc nvarchar(max) declare @id int IF NOT EXISTS (SELECT * FROM valTblProjectStatuses where fldProjectStatusDescID = 1 and fldProjectStatusDesc = 'Unprocessed') begin set @desc = isnull((select fldProjectStatusDesc from valTblProjectStatuses where fldProjectStatusDescID = 1), '') if (@desc > '') begin insert into valTblProjectStatuses (fldProjectStatusDesc, fldCurrent, fldDefaultStatusWorkCodeID, AllowViewOnPortal) values (@desc, 1, 0, 0) update valTblProjectStatuses set fldProjectStatusDesc = 'Unprocessed' where fldProjectStatusDescID = 1 set @id = (select fldProjectStatusDescID from valTblProjectStatuses where fldProjectStatusDesc = @desc) update tblprojectstatus set fldStatusDescriptionID = @id where fldStatusDescriptionID = 1 end else begin set identity_insert valtblprojectstatuses ON insert into valtblprojectstatuses (fldprojectstatusdescid, fldprojectstatusdesc, fldcurrent, flddefaultstatusworkcodeid, allowviewonportal) values (1, 'Unprocessed', 1, 0, 0) set identity_insert valtblprojectstatuses OFF end end")
    End Sub

    ''' <summary>
    ''' Reads CSV text into a DataTable through the Jet text driver, using a file named States.csv
    ''' in the app data directory. dataString is written only when that file does not exist yet, so
    ''' an existing file is read as it stands and the argument is ignored. isFirstRowHeader picks
    ''' HDR=Yes or HDR=No, which decides whether the first row supplies column names or is returned
    ''' as data.
    ''' </summary>
    <CustomFunctionAttribute(IsCustomFunction:=False, IsVisible:=False)>
    Public Shared Function GetTableFromCSV(ByVal dataString As String, ByVal isFirstRowHeader As Boolean) As DataTable
        Dim file As New IO.FileInfo(IO.Path.Combine(Utility.GetOTAppDataDirectory.FullName, "States.csv"))
        If Not file.Exists Then
            Using sw As IO.StreamWriter = file.CreateText()
                sw.Write(dataString)
                sw.Flush()
            End Using
        End If

        Dim header As String = If(isFirstRowHeader, "Yes", "No")
        ' The text driver treats the folder as the database and each file as a table, so the file
        ' name in brackets is the table name.
        Dim query As String = "SELECT * FROM [" + file.Name + "]"
        Dim csv As New DataTable()
        ' Data Source must be the folder, not the file; the Extended Properties select text-file
        ' parsing and the header mode.
        Using conn As New OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + file.DirectoryName + ";Extended Properties=""Text;HDR=" + header + """")
            Using cmd As New OleDb.OleDbCommand(query, conn)
                Using da As New OleDb.OleDbDataAdapter(cmd)
                    da.Fill(csv)
                End Using
            End Using
        End Using
        Return csv
    End Function

    ''' <summary>
    ''' Turns the sync flag on for alternate contacts that have a positive relationship number and
    ''' for family rows that have a positive dependent number. A NULL number counts as 0, so those
    ''' rows are left untouched.
    ''' </summary>
    Private Sub UpdateSyncToLacerteDefaultValues()
        Utility.RunSQL("UPDATE tblAltContacts SET SyncToLacerte=1 WHERE ISNULL(LacerteRelationshipNumber, 0) > 0")
        Utility.RunSQL("UPDATE tblFamilyInfo SET SyncToLacerte=1 WHERE ISNULL(DependentNumber, 0) > 0")
    End Sub

    ''' <summary>
    ''' Changes TaxRate and TaxRate2 to float. Both columns are part of the INCLUDE list of an
    ''' existing index on tblInvoice, and SQL Server refuses to alter a column that an index uses.
    ''' The index is therefore dropped first, both columns are altered, and then it is recreated
    ''' with the same name and definition.
    ''' </summary>
    <CustomFunctionAttribute(IsCustomFunction:=True, IsVisible:=True, Description:="Changes TaxRate and TaxRate2 to float")>
    Private Sub UpdateInvoiceTaxRateFieldType()
        Dim dropIndexSql = "DROP INDEX [_dta_index_tblInvoice_6_578101100__K2_K4_K1_3_5_6_7_8_9_10_11_12_13_14_15_16_17_18_19_20_21_22_23_24_25_26_27_28_29_30_31_32_] ON [dbo].[tblInvoice]"
        Dim createIndexSql = "CREATE NONCLUSTERED INDEX [_dta_index_tblInvoice_6_578101100__K2_K4_K1_3_5_6_7_8_9_10_11_12_13_14_15_16_17_18_19_20_21_22_23_24_25_26_27_28_29_30_31_32_] ON [dbo].[tblInvoice] ( [fldInvoiceContactID] ASC, [fldInvoiceDate] ASC, [fldInvoiceID] ASC ) INCLUDE ( [fldInvoiceNumber], [fldInvoiceReconciled], [fldInvoiceSummaryAmount], [fldInvoiceAmount], [fldInvoiceTypeID], [fldInvoicePrintInvoiceNumber], [fldInvoiceIncludeBillingHeading], [fldInvoiceBillingHeading], [fldInvoiceBillingDesc], [fldInvoiceIncludeBillingClosing], [fldInvoiceBillingClosing], [fldInvoiceToBePrinted], [fldInvoiceCompanyName], [fldInvoiceCompanyAddressLine1], [fldInvoiceCompanyAddressLine2], [fldInvoiceCompanyCity], [fldInvoiceCompanyState], [fldInvoicecompanyZip], [fldInvoiceBillingAddress], [fldInvoiceStatusID], [fldInvoicePrintOnLetterhead], [fldInvoiceTotalLineDescription], [fldinvoiceBalance], [fldInvoiceSelectForPayment], [fldInvoiceDiscountDesc], [fldInvoiceDiscount], [fldInvoiceIncludeExpense], [fldInvoiceShowSubtotal], [fldInvoicePrintAging], [fldInvoicePrintPrevBalancePayment], [fldInvoiceLblPreviousBalanceDesc], [fldInvoiceLblPaymentDesc], [fldInvoiceLblTotalBalanceDueDesc], [fldInvoiceIncludeLine], [fldInvoiceDblUnderline], [fldInvoiceFontType], [fldInvoiceFontSize], [fldInvoiceSupressPennies], [fldInvoiceExpenseOverrideAmount], [fldInvoiceExpenseOverrideDesc], [fldDateSortedHideHours], [fldDateSortedHideStaff], [fldExpenseOverride], [fldInvoiceGLID], [fldInvoiceUseLetterheadGraphic], [fldinvoiceZeroAmountDesc], [fldInvoiceBalanceTotal], [fldInvoiceDefaultPrintHours], [fldInvoiceDefaultPrintRates], [fldInvoiceDefaultPrintColumns], [fldDateSortedHideRate], [fldLetterShowRates], [fldInvoiceUnderlineTotal], [fldInvoiceTotalLineDescriptionExp], [fldInvoiceDefaultLongWorkCodes], [fldInvoiceTypeNewID], [fldInvoiceLevelofDetail], [fldHasLateCharge], [fldLateChargeType], [fldLateChargeInterestRate], [fldLateChargeFlatFee], [fldLateChargeEnable], [fldLateChargeDescription], [fldInvoiceDefaultToBeEmailed], [fldInvoiceDefaultEmailFormat], [fldInvoicePrintTimeCardNotes], [fldInvoiceInlineExpenses], [fldInvoicePrintWorkCodes], [fldInvoiceNetDays], [fldAddedToQB], [fldQBID], [fldQBHide], [fldInvoicePrintAmounts], [fldInvoiceProjectID], [fldQBErrorDescription], [fldInvoiceNowDate], [fldInvoiceHideZeroTimeCards], [fldAudit], [fldApplyAmount], [fldInvoiceIncludeExpenseNotes], [fldInvoicePrintExpense], [fldQBInvoiceClassListID], [fldFinanceChargeAmount], [ShowStaff], [InvoiceAmountComplete], [PaymentCouponLocation], [SalesTaxDescription], [fldInvoiceDefaultPrintStaff], [fldInvoiceDefaultPrintStaffOptions], [PortalID], [PageMargin], [PrintGrandSubtotal], [PrintSecondPageHeader], [AlwaysPrintAmountInTotals], [Note], [SummarizeExpense], [PrintAccountNumber], [GrandSubtotalDesc], [TopMargin], [SalesTax], [ExcludeSalesTax], [TaxRate], [ProFileID], [SalesTaxDescription2], [TaxRate2], [SalesTax2], [FooterSize]) WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, SORT_IN_TEMPDB = OFF, DROP_EXISTING = OFF, ONLINE = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY]"
        ' The drop must come before either ALTER, and the create must come after both, or the type
        ' change is blocked.
        Utility.RunSQL(dropIndexSql)
        Utility.RunSQL("ALTER TABLE tblInvoice ALTER COLUMN TaxRate float")
        Utility.RunSQL("ALTER TABLE tblInvoice ALTER COLUMN TaxRate2 float")
        Utility.RunSQL(createIndexSql)
    End Sub

    ''' <summary>
    ''' Sums fldtimecardtotaltime per project and writes the total into fldProjectActualHours. The
    ''' inner join means a project without timecards keeps its old value instead of getting zero.
    ''' </summary>
    <CustomFunctionAttribute(IsCustomFunction:=True, IsVisible:=True, Description:="Sets project actual hours to total timecards associated to the project")>
    Private Shared Sub FixProjectActualHours()
        Utility.RunSQL("update p set fldProjectActualHours = tcTime from tblProject p inner join (select fldTimeCardProjectID, sum(fldtimecardtotaltime) as tcTime from tblTimeCard group by fldTimeCardProjectID) t on t.fldTimeCardProjectID = p.fldProjectID")
    End Sub

    ''' <summary>
    ''' Sets statusoptionssource to 3 on every company info row, then pushes company defaults into
    ''' every project description. Descriptions whose AssignmentOptionsSource is 1 keep their own
    ''' assignment options. All others receive the company's assignment settings, split across
    ''' MyCompany1 and MyCompany2. Every description then gets source 3, the company's activity-list
    ''' and popup reminder defaults, and is saved.
    ''' </summary>
    Public Shared Sub SetStatusOptionDefaults()
        Utility.RunSQL("update tblmycompanyinfo2 set statusoptionssource = 3")
        Using c As New MyCompany()
        Using PDM As New ProjectDescriptionManager
            For Each PD As ProjectDescription In PDM
                If PD.AssignmentOptionsSource <> 1 Then
                    PD.UseAssignmentGroups = c.MyCompany1.ProjectUseStatusGroups
                    PD.CompleteProjectOnLastAssignment = c.MyCompany2.CompleteProjectOnLastAssignment
                    PD.EnforceAssignmentOrder = c.MyCompany1.ProjectEnforceStatusOrder
                    PD.AllowMultipleAssignments = c.MyCompany1.ProjectAllowMultipleStatuses
                    PD.CreateAssignmentGroups = c.MyCompany1.ProjectCreateStatusGroups
                    PD.AssignToPreviousStaff = c.MyCompany2.AssignToPreviousStaff
                    PD.AutoFillStatusEnd = c.MyCompany2.AutoFillStatusEnd
                    PD.UseProjectDeadlineReminder = c.MyCompany2.UseProjectDeadlineReminder
                    PD.AutoFillStatusBegin = c.MyCompany2.AutoFillStatusBegin
                End If
                PD.AssignmentOptionsSource = 3
                PD.AddProjectToActivityList = c.MyCompany1.DefaultProjectDueDateTaskListOn
                PD.ProjectActivityListValue = c.MyCompany1.DefaultProjectDueDateTaskListValue
                PD.ProjectPopupReminder = c.MyCompany1.ProjectPopup
                PD.ProjectPopupReminderValue = c.MyCompany1.ProjectPopupValue
                PDM.Save(PD)
            Next
        End Using
        End Using
    End Sub
    ''' <summary>
    ''' Runs only while bankinfo is empty, so a second call exits at once. Each company info row
    ''' with an account number becomes a BankInfo record. The ID of the first record saved is then
    ''' written as bankid on every deposit. Example: company 1 has an account and company 2 has
    ''' none, so one record is created and all deposits point to it.
    ''' </summary>
    Public Shared Sub AddBankInfoItems()
        If Utility.nz(Utility.DCount("id", "bankinfo", ""), 0) > 0 Then Exit Sub
        Dim dt As DataTable = Utility.DTable("select fldcompanyid, bankaccountnumber, bankroutingnumber, bankaddress, bankcompanyaddress from tblmycompanyinfo2")
        Dim bankId As Integer = 0
        For Each dr As DataRow In dt.Rows
            ' A DBNull value's ToString is an empty string, so NULL account numbers are skipped
            ' here together with blank ones.
            If dr("bankaccountnumber").ToString().Equals("") Then Continue For
            Using bim As New BankInfoManager(Convert.ToInt32(dr("fldcompanyid")))
                Dim bi As BankInfo = bim.AddNew()
                bi.CompanyID = Convert.ToInt32(dr("fldcompanyid"))
                bi.AccountNumber = dr("bankaccountnumber")
                bi.RoutingNumber = dr("bankroutingnumber")
                bi.CompanyAddress = dr("bankcompanyaddress")
                bi.BankAddress = dr("bankaddress")
                bim.Save(bi)
                ' Reads the ID after Save and keeps only the first record's ID; records for later
                ' companies are saved but not referenced by deposits.
                If bankId = 0 Then
                    bankId = bi.ID
                End If
            End Using
        Next
        If bankId > 0 Then
            ' No WHERE clause, so every deposit row, whatever its company, receives the same bank
            ' ID.
            Utility.RunSQL("update tbldeposit set bankid = " & bankId)
        End If
    End Sub
    ''' <summary>
    ''' Widens both name columns to nvarchar(40).
    ''' </summary>
    Public Shared Sub IncreaseFirstAndLastNameLength()
        Utility.RunSQL("alter table tblcontacts alter column fldfirstname nvarchar(40)")
        Utility.RunSQL("alter table tblcontacts alter column fldlastname nvarchar(40)")
    End Sub

    ''' <summary>
    ''' Fills missing reminder settings on project descriptions from the company defaults. Flags are
    ''' written only where NULL. Values are written where NULL or 0, because isnull maps both to 0.
    ''' Booleans pass through Convert.ToInt16, so True becomes 1 and False becomes 0 in the SQL
    ''' text.
    ''' </summary>
    Public Shared Sub SetProjectDefinitionReminderValues()
        Using c As New MyCompany()
            Utility.RunSQL("update valtblprojectdescriptions set AddProjectToActivityList = " & CInt(Convert.ToInt16(c.MyCompany1.DefaultProjectDueDateTaskListOn)) & " where AddProjectToActivityList is null")
            Utility.RunSQL("update valtblprojectdescriptions set ProjectAddToActivityListValue = " & c.MyCompany1.DefaultProjectDueDateTaskListValue & " where isnull(ProjectAddToActivityListValue, 0) = 0")
            Utility.RunSQL("update valtblprojectdescriptions set ProjectPopupReminders = " & CInt(Convert.ToInt16(c.MyCompany1.ProjectPopup)) & " where ProjectPopupReminders is null")
            Utility.RunSQL("update valtblprojectdescriptions set ProjectPopupReminderValue = " & c.MyCompany1.ProjectPopupValue & " where isnull(ProjectPopupReminderValue, 0) = 0")
        End Using
    End Sub

    Public Shared Sub AddCrexendoTables()
        ' GO is a batch separator, not T-SQL, so the resource script is split on lines that
        ' contain only GO between CRLFs. Example: "A CRLF GO CRLF B" gives batches A and B. A GO
        ' without CRLF on both sides stays inside its batch.
        Dim triggers() As String = My.Resources.CallerIndexTriggers().Split(New String() {Chr(13) & Chr(10) & "GO" & Chr(13) & Chr(10)}, StringSplitOptions.RemoveEmptyEntries)
        For Each trigger As String In triggers
            ' Any batch that throws is swallowed, so one failing trigger does not stop the others
            ' or the index rebuild that follows.
            Try
                RunSQL(trigger)
            Catch
            End Try
        Next
        ContactCallerIndex.RebuildCallerIndex()
    End Sub

    Public Sub DepositPaymentTableFix()
        ' Removes deposit payment rows whose ID is 0.
        RunSQL("delete from tblDepositPayment where fldDepositPaymentID = 0")
    End Sub

    Public Sub RemoveBadLateChargeData()
        ' Removes late charge rows that have InvoiceID 0.
        RunSQL("delete from tblInvoiceLateCharge where InvoiceID = 0")
    End Sub

    Public Sub FixTemplateSpelling()
        ' The CHARINDEX filter limits the rewrite to templates that actually contain the
        ' misspelled phrase; all occurrences in such a body are replaced.
        RunSQL("update tblEmailTemplates set fldEmailBody = REPLACE(fldemailbody, 'Please use the bellow', 'Please use the below') where CHARINDEX('Please use the bellow', fldEmailBody) > 0")
    End Sub

    ''' <summary>
    ''' Drops fldExternalIdentifier from six tables in turn, with no check that the column still
    ''' exists.
    ''' </summary>
    Public Sub DeleteExtIdColumns()
        RunSQL("ALTER TABLE tblTimeCard DROP COLUMN fldExternalIdentifier")
        RunSQL("ALTER TABLE tblProject DROP COLUMN fldExternalIdentifier")
        RunSQL("ALTER TABLE tblProjectStatus DROP COLUMN fldExternalIdentifier")
        RunSQL("ALTER TABLE valTblWorkCodes DROP COLUMN fldExternalIdentifier")
        RunSQL("ALTER TABLE tblSchedule DROP COLUMN fldExternalIdentifier")
        RunSQL("ALTER TABLE tblEmployees DROP COLUMN fldExternalIdentifier")
    End Sub

    ''' <summary>
    ''' Drops fldCreatedByAPI from three contact-related tables, with no existence check.
    ''' </summary>
    Public Sub DeleteCreatedByApiColumns()
        RunSQL("ALTER TABLE tblContacts DROP COLUMN fldCreatedByAPI")
        RunSQL("ALTER TABLE tblAltContacts DROP COLUMN fldCreatedByAPI")
        RunSQL("ALTER TABLE tblFamilyInfo DROP COLUMN fldCreatedByAPI")
    End Sub

    ''' <summary>
    ''' Copies every pair from tblWorkCodeDeptRelationships into tblEmployeeDeptRelationships.
    ''' fldWorkCodeID goes into fldEmployeeID and fldWorkCodeDeptID into fldDepartmentID. Values are
    ''' passed as SQL parameters. Nothing checks for existing rows, so a second run inserts the
    ''' pairs again unless a constraint rejects them.
    ''' </summary>
    Public Sub UpdateEmployeeDeptRelationships()
        Using tblWorkCodeDeptRelDt = DTable("SELECT fldWorkCodeID, fldWorkCodeDeptID FROM tblWorkCodeDeptRelationships")
            If tblWorkCodeDeptRelDt.Rows.Count > 0 Then
                For Each dr As DataRow In tblWorkCodeDeptRelDt.Rows
                    Dim employId = dr("fldWorkCodeID")
                    Dim deptId = dr("fldWorkCodeDeptID")
                    RunSQL("INSERT INTO tblEmployeeDeptRelationships (fldEmployeeID, fldDepartmentID) VALUES (@fldWorkCodeID, @fldWorkCodeDeptID)", New SqlClient.SqlParameter("@fldWorkCodeID", employId), New SqlClient.SqlParameter("@fldWorkCodeDeptID", deptId))
                Next
            End If
        End Using
    End Sub

    Public Sub CreateProfitLossReportIndexes()
        ' Each index is created only when sys.indexes has no index of that name on that table, so
        ' these statements can be rerun.
        RunSQL("IF NOT EXISTS(select * from sys.indexes where name = 'IX_tblTimeCard_ON_Date' and object_id = OBJECT_ID('dbo.tblTimeCard')) BEGIN CREATE NONCLUSTERED INDEX [IX_tblTimeCard_ON_Date] ON dbo.tblTimecard ([fldTimeCardDate]) INCLUDE ([fldtimecardid]) END")
        RunSQL("IF NOT EXISTS(select * from sys.indexes where name = 'IX_tblTimeCardExpense_ON_Billable' and object_id = OBJECT_ID('dbo.tblTimeCardExpense')) BEGIN CREATE NONCLUSTERED INDEX [IX_tblTimeCardExpense_ON_Billable] ON [dbo].[tblTimeCardExpense] ([fldTCExpenseBillable]) INCLUDE ([fldTCExpenseTimeCardID],[fldTCExpenseAmount],[fldTCExpenseCodeID],[fldTCExpenseMarkupAmt]) END")
        RunSQL("IF NOT EXISTS(select * from sys.indexes where name = 'IX_tblInvoice_ON_FinanceChargeAmount' and object_id = OBJECT_ID('dbo.tblInvoice')) BEGIN CREATE NONCLUSTERED INDEX [IX_tblInvoice_ON_FinanceChargeAmount] ON [dbo].[tblInvoice] ([fldFinanceChargeAmount]) INCLUDE ([fldInvoiceID],[fldInvoiceTypeNewID]) END")
    End Sub

    Public Sub UpdateCallsAndNotesDatatypes()
        ' NULLs are set to 0 before each column becomes NOT NULL, because the ALTER fails while
        ' any NULL remains; this order must be kept for both tables.
        RunSQL("update tblNotes set Completed = 0 where Completed is null")
        RunSQL("alter table tblNotes alter column Completed bit NOT NULL")
        RunSQL("update tblCalls set fldCompleted = 0 where fldCompleted is null")
        RunSQL("alter table tblcalls alter column fldCompleted bit NOT NULL")
    End Sub

    ''' <summary>
    ''' Links APXEmployeeIDNotification to an employee. WITH CHECK validates existing rows, so it
    ''' fails if any stored value has no matching employee. Deleting an employee sets the column
    ''' back to NULL.
    ''' </summary>
    Public Sub CreateAPXEmployeeIDForeignKey()
        RunSQL("" &
               "ALTER TABLE tblMyCompanyInfo2  WITH CHECK ADD  CONSTRAINT [FK_tblMyCompanyInfo2_tblEmployees] FOREIGN KEY([APXEmployeeIDNotification]) " &
               "REFERENCES tblEmployees ([fldEmployeeID]) " &
               "ON DELETE SET NULL "
        )
    End Sub

    ''' <summary>
    ''' Ties each AD mapping row to an employee; deleting the employee deletes its mapping rows
    ''' through ON DELETE CASCADE.
    ''' </summary>
    Public Sub CreateADForeignKey()
        RunSQL("
			ALTER TABLE dbo.tblADMapping ADD CONSTRAINT FK_tblADMapping_tblEmployees 
			FOREIGN KEY	( EmployeeID ) 
			REFERENCES dbo.tblEmployees ( fldEmployeeID ) 
			ON DELETE CASCADE
		")
    End Sub


    ''' <summary>
    ''' Aligns project invoices with the project's billing contact in two ordered steps. The first
    ''' step unlinks invoices whose contact is neither the project contact nor that contact's
    ''' billing contact. The second step rewrites the invoices still linked, storing the project
    ''' contact as OriginalInvoiceContactID and setting the billing contact as the invoice contact.
    ''' Example: project contact 10, billing contact 20. An invoice for 30 loses its project, an
    ''' invoice for 10 becomes Original 10 with contact 20, and an invoice for 20 is left alone.
    ''' </summary>
    Public Sub FixProjectInvoicesBillingContactOrphans()
        ' Comparisons with a NULL from the left joins are not true, so invoices whose contacts are
        ' missing are not unlinked here.
        RunSQL("
			update i set i.fldInvoiceProjectID = null 
			from tblinvoice i
			inner join tblProject on fldInvoiceProjectID = fldProjectID
			left join tblContacts projectContact on fldProjectContactID = projectContact.fldContactID
			left join tblContacts invoiceContact on fldInvoiceContactID = invoiceContact.fldContactID
			where 
			invoiceContact.fldContactID <> projectContact.fldContactID 
			and invoiceContact.fldContactID <> projectContact.fldBillingContactID
		")

        RunSQL("
			update i set i.OriginalInvoiceContactID = c.fldContactID, i.fldInvoiceContactID = c.fldBillingContactID
			from tblinvoice i
			inner join tblProject p on fldInvoiceProjectID = fldProjectID
			left join tblContacts c on c.fldContactID = p.fldProjectContactID
			where i.fldInvoiceContactID <> c.fldBillingContactID
		")
    End Sub

    Public Sub FixContactsOrphanedBillingTierMultipliers()
        ' Clears tier IDs that point at a tier absent from valtblBillingTiers; NULL and 0 are left
        ' as they are.
        RunSQL("
			UPDATE tblContacts 
			SET fldBillingTierID = NULL 
			WHERE (tblContacts.fldBillingTierID IS NOT NULL) AND (tblContacts.fldBillingTierID <> 0) 
				AND NOT EXISTS (SELECT fldBillingTierID FROM valtblBillingTiers WHERE valtblBillingTiers.fldBillingTierID = tblContacts.fldBillingTierID)
		")
    End Sub

    ''' <summary>
    ''' For each project that is not completed, sets fldCurrentStatusRepID to the employee of the
    ''' earliest-begun status that is open, assignable and matches the project's current status
    ''' description. Projects whose current status is 0, 1 or NULL are excluded. A NULL employee
    ''' becomes 0. Rows are updated only where the stored rep differs, and a NULL on either side of
    ''' that comparison leaves the row out.
    ''' </summary>
    Public Sub UpdateProjectCurrentStatusRepID()
        RunSQL("
			UPDATE tblProject
			SET fldCurrentStatusRepID = isnull(s.fldStatusEmployeeID,0)
			FROM tblProject p 
				INNER JOIN tblProjectStatusRelation r ON p.fldProjectID = r.fldProjectID 
				INNER JOIN tblProjectStatus s ON r.fldProjectStatusID = s.fldStatusID
			WHERE isnull(p.fldProjectCompleted,0) = 0 
				AND s.fldStatusID IN 
					(
						SELECT TOP 1 tmp_s.fldStatusID 
						FROM tblProjectStatus tmp_s 
						INNER JOIN tblProjectStatusRelation tmp_r ON tmp_r.fldProjectStatusID = tmp_s.fldStatusID 
							AND tmp_r.fldProjectID = p.fldProjectID 
						WHERE isnull(tmp_s.fldStatusCompleted, 0) = 0 
							AND tmp_s.CanAssign = 1 
							AND tmp_s.fldStatusDescriptionID = p.fldProjectCurrentStatusID
							AND isnull(p.fldProjectCurrentStatusID, 0) NOT IN (0, 1)
						ORDER BY tmp_s.fldStatusBeginDate ASC
					) 
				AND p.fldCurrentStatusRepID <> s.fldStatusEmployeeID
		")
    End Sub

    ''' <summary>
    ''' Runs only when Portal2 is enabled for company 0. It selects invoices that have a pay-now
    ''' expiry and a nonzero Portal2ID, reloads each one through InvoiceManager and reads its
    ''' pay-now fields. It then sends them to the portal as an UpdateInvoiceDTO. A new
    ''' Portal2UpdatePayNow is created and authenticated for each invoice before the update is sent.
    ''' </summary>
    Public Sub UpdateAPXPayNowExpirationDatesToFirmportal()
        Using c As New MyCompany(0)
        If c.MyCompany2.Portal2Enabled Then
            Dim list As New List(Of Integer)
            Using dt = DTable("SELECT fldInvoiceID, fldInvoiceContactID FROM tblInvoice WHERE fldPayNowExpiryDate IS NOT NULL AND Portal2ID <> 0")
                If dt.Rows.Count > 0 Then
                    For Each dr As DataRow In dt.Rows
                        Dim invoiceID = CInt(dr("fldInvoiceID"))
                        Dim contactID = CInt(dr("fldInvoiceContactID"))
                        Using im As New InvoiceManager(contactID, invoiceID)
                        Dim _invoice = im.FirstOrDefault
                        Dim portal2InvoiceID = _invoice.Portal2ID
                        Dim Balance = _invoice.Balance
                        Dim InvoiceDate = _invoice.InvoiceDate
                        Dim InvoiceNumber = _invoice.InvoiceNumber
                        Dim InvoiceTotal = _invoice.Amount
                        Dim PayNowToken = _invoice.PayNowToken
                        Dim PayNowExpiryDate = _invoice.PayNowExpiryDate
                        Dim PayNowIsPaid = _invoice.PayNowIsPaid
                        Dim apxPayNowLink = _invoice.APXPayNowLink
                        ' nz maps a missing TaxEntityID to 0, and that value causes the invoice to
                        ' be skipped at the next check.
                        Dim portalTaxEntityID = Utility.nz(Utility.DLookup("TaxEntityID", "tblContacts", "fldContactID = @p0", New SqlClient.SqlParameter("@p0", contactID)), 0)
                        If portalTaxEntityID <> 0 Then
                            If portal2InvoiceID <> 0 Then
                                Dim portalInvoice As New PortalServiceModel.ViewModels.UpdateInvoiceDTO With {
                                    .ID = portal2InvoiceID,
                                    .TaxEntityID = portalTaxEntityID,
                                    .Balance = Balance,
                                    .InvoiceDate = InvoiceDate,
                                    .InvoiceNumber = InvoiceNumber,
                                    .InvoiceTotal = InvoiceTotal,
                                    .PayNowURL = apxPayNowLink,
                                    .PayNowIsPaid = PayNowIsPaid,
                                    .PayNowExpirationDate = PayNowExpiryDate
                                }
                                Dim portalUpdatePayNow As New Portal2UpdatePayNow
                                portalUpdatePayNow.AuthenticateCredentials()
                                portalUpdatePayNow.UpdateInvoice(portalInvoice)
                            End If
                        End If
                        End Using
                    Next
                End If
            End Using
        End If
        End Using
    End Sub
    Public Sub AddEmancipationDay()
        ' The name lookup makes the insert happen only once; a second call finds the holiday and
        ' exits.
        If Convert.ToInt32(Utility.nz(Utility.DLookup("fldholidayid", "valtblholidays", "fldholidayname = 'Emancipation Day'"), 0)) > 0 Then Exit Sub
        ' Writes 4 and 16 into the month and day columns; the other values are stored as they
        ' appear.
        Utility.RunSQL("insert into valTblHolidays (fldHolidayName, fldHolidayMonth, fldHolidayDay, fldHolidayType, fldHolidayShow, fldHolidayCategory) values ('Emancipation Day', 4, 16, 2, 1, 1)")
    End Sub

    Public Sub FixStatusOptionsSource()
        ' The column type is changed first, then every company info row is set to 3.
        Utility.RunSQL("alter table tblmycompanyinfo2 alter column StatusOptionsSource int")
        Utility.RunSQL("update tblmycompanyinfo2 set StatusOptionsSource = 3")
    End Sub

    Public Sub UpdateFormLetterSignatureLength()
        ' Widens the signature column to nvarchar(max).
        Utility.RunSQL("ALTER TABLE tblFormLetters ALTER COLUMN fldFormLetterSignature nvarchar(max)")
    End Sub

    Public Sub UpdateAPXMerchantIDLength()
        ' Widens both merchant ID columns to nvarchar(max).
        Utility.RunSQL("ALTER TABLE tblMyCompanyInfo2 ALTER COLUMN APXMerchantID nvarchar(max)")
        Utility.RunSQL("ALTER TABLE tblMyCompanyInfo2 ALTER COLUMN APXTrustMerchantID nvarchar(max)")
    End Sub

End Class
