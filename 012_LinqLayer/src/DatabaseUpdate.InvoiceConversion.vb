' Data conversion and repair routines for the DatabaseUpdate class. They move data into newer
' structures: staff budget fields into budget rows, single-document reviews into relationship
' rows, and invoice discounts into finance charges. They also rebuild reference data such as the
' Reports table and line-item group header names. The longer routines walk a manager or query,
' report progress as the current index against a total taken before the loop, and then save. Most
' check for existing data or overwrite it, so a second run adds no duplicate rows. A shared
' progress form is held for the class and released through CloseProgressForm.
Imports RestSharp
Imports Newtonsoft.Json
Imports System.Data.SqlClient
Imports System.ComponentModel
Imports System.Web
Imports NLog
Imports LinqLayer.ProjectManager

Partial Public Class DatabaseUpdate
    Implements IDisposable

#Region " Progress Form Stuff "
    ''' <summary>
    ''' Shared, so every DatabaseUpdate instance sees the same progress form; it is Nothing before a
    ''' form is set and after CloseProgressForm runs.
    ''' </summary>
    Private Shared status As ProgressForm


    ''' <summary>
    ''' Closes and disposes the shared form, then clears the field so a later call finds Nothing and
    ''' does nothing. The IsDisposed test covers a form that was already disposed elsewhere, which
    ''' would make Close fail.
    ''' </summary>
    Friend Shared Sub CloseProgressForm()
        If Not status Is Nothing AndAlso Not status.IsDisposed Then
            status.Close()
            status.Dispose()
            status = Nothing
        End If
    End Sub


#End Region

    ''' <summary>
    ''' Copies each staff assignment's budget figures into a new budget row for the same project and
    ''' employee. It skips assignments whose figures sum to zero and pairs that already have a row.
    ''' All new rows collect in one BudgetInfoManager and are written by a single Save after the
    ''' loop.
    ''' </summary>
    <CustomFunction(IsCustomFunction:=True,
     IsVisible:=True,
     Description:="Updates the Project budget system from the old access version to the new .NET version")>
    Private Sub UpdateProjectBudgets()
        Dim tlpa As ProjectAssignStaffManager = New ProjectAssignStaffManager
        Dim bim As BudgetInfoManager = New BudgetInfoManager(0)

        Dim i As Integer = 0
        ' The total is read once before the loop, so progress runs from 1 to Count; with 120
        ' assignments the last report is 120 of 120.
        Dim Count As Integer = tlpa.Count
        For Each pas As ProjectAssignStaff In tlpa
            i = i + 1
            ReportProgress("Updating Project Budgets...", Count, i)
            ' The test uses the sum of the three values. A row with 8 hours and zero cost and
            ' retail is copied, but a row where all three are zero is skipped. A staff member who
            ' already has a budget row for the project (an earlier run) is skipped too.
            If pas.StaffBudgetHours + pas.StaffBudgetDollars + pas.EstimateRetailDollars > 0 AndAlso Utility.DCount("ProjectBudgetID", "ProjectBudget", "ProjectID = @p0 AND EmployeeID = @p1", New SqlParameter("@p0", pas.ProjectID), New SqlParameter("@p1", pas.EmployeeID)) = 0 Then
                ' The existence test reads the database, and the new rows are written only by the
                ' Save after the loop. So the count sees rows from earlier runs, not rows added
                ' earlier in this same loop.
                Dim bi As BudgetInfo
                Utility.DebugPrint("Updating Budget for ProjectID " & pas.ProjectID)
                bi = bim.AddNew()
                ' Field mapping, by example: an assignment with 10 budget hours, 500 budget
                ' dollars and 750 estimated retail dollars gives Hours 10, Cost 500 and Dollars
                ' 750.
                bi.EmployeeID = pas.EmployeeID
                bi.ProjectID = pas.ProjectID
                bi.Hours = pas.StaffBudgetHours
                bi.Cost = pas.StaffBudgetDollars
                bi.Dollars = pas.EstimateRetailDollars
            End If
        Next

        ' One save for every row added above. If the loop throws first, nothing from this run is
        ' stored.
        bim.Save()
        Utility.CloseStatusText()

    End Sub



    ''' <summary>
    ''' Changes no field itself. Expenses are loaded with GetAllExpenses and written back with
    ''' ForceSave, and the mileage manager is saved as constructed. Any repair of null values
    ''' therefore happens inside those managers' load and save paths.
    ''' </summary>
    <CustomFunction(IsCustomFunction:=True,
     IsVisible:=True,
     Description:="Updates Expense and Mileage Line Items to repair any null records.")>
    Private Sub FixNullExpenseMileageItems()
        Dim mManager As MileageLineItemManager = New MileageLineItemManager()
        Dim eManager = New ExpenseLineItemManager
        eManager.GetAllExpenses()
        eManager.ForceSave()
        mManager.Save()
        eManager.Dispose()
        mManager.Dispose()
    End Sub

    ''' <summary>
    ''' Marked Obsolete with the error flag set, so any direct call is a compile error, and its
    ''' CustomFunction flags mark it neither custom nor visible. It converts each invoice through an
    ''' InvoiceConverter built from its ID.
    ''' </summary>
    <CustomFunction(IsCustomFunction:=False, IsVisible:=False), Obsolete("This Method is Obsolete. See replacement in PelriNor Project", True)>
    Private Sub ConvertInvoices()
        ' The Using block disposes the invoice manager when the loop ends, including when a
        ' conversion throws.
        Using iManager As InvoiceManager = New InvoiceManager(InvoiceManager.Optimization_Type.None)
            For Each i As Invoice In iManager
                ' Only invoices with no line items that are not summary invoices are converted. A
                ' non-summary invoice with zero items is processed, while one with any items, or
                ' any summary invoice, is left as is.
                If i.InvoiceLineItems.Count = 0 And i.InvoiceTypeNew <> InvoiceManager.InvoiceType.Summary_Invoice Then
                    Utility.DisplayStatusText("Authenticating Invoice : " & i.InvoiceNumber, "PelriNor")
                    ' A new converter is made per invoice, saved and disposed before the next
                    ' invoice is read.
                    Dim ic As New InvoiceConverter(i.InvoiceID)
                    ic.SaveToDatabase()
                    ic.Dispose()
                End If
            Next
        End Using
    End Sub

    ''' <summary>
    ''' Rebuilds the Reports table from a fixed list. Every existing row is deleted first, so
    ''' running it again gives the same contents rather than duplicates.
    ''' </summary>
    <CustomFunction(IsCustomFunction:=True,
     IsVisible:=True,
     Description:="Populates the reports table with all the available reports")>
    Private Sub PopulateReportsTable()
        ' IDENTITY_INSERT is switched on so the rows keep these exact ReportID values, and it is
        ' switched off at the end because SQL Server allows it on for only one table per session.
        ' IDs absent from the list, such as 18, 33, 41, 57 and 79, are not created.
        Dim s As String = "DELETE FROM Reports;SET IDENTITY_INSERT [dbo].[Reports] ON " &
                          "INSERT [dbo].[Reports] ([ReportID], [ReportName], [LevelOfDetail], [ReportType], [ReportCategory]) VALUES (1, N'A/R Aging Summary', 0, 0, 1) " &
                          "INSERT [dbo].[Reports] ([ReportID], [ReportName], [LevelOfDetail], [ReportType], [ReportCategory]) VALUES (2, N'A/R Aging Partial', 1, 0, 1) " &
                          "INSERT [dbo].[Reports] ([ReportID], [ReportName], [LevelOfDetail], [ReportType], [ReportCategory]) VALUES (3, N'A/R Realization Summary', 0, 0, 1) " &
                          "INSERT [dbo].[Reports] ([ReportID], [ReportName], [LevelOfDetail], [ReportType], [ReportCategory]) VALUES (4, N'A/R Realization Partial', 1, 0, 1) " &
                          "INSERT [dbo].[Reports] ([ReportID], [ReportName], [LevelOfDetail], [ReportType], [ReportCategory]) VALUES (5, N'A/R Reconciliation Summary', 0, 0, 1) " &
                          "INSERT [dbo].[Reports] ([ReportID], [ReportName], [LevelOfDetail], [ReportType], [ReportCategory]) VALUES (6, N'A/R Reconciliation Partial', 1, 0, 1) " &
                          "INSERT [dbo].[Reports] ([ReportID], [ReportName], [LevelOfDetail], [ReportType], [ReportCategory]) VALUES (7, N'A/R Reconciliation Full', 2, 0, 1) " &
                          "INSERT [dbo].[Reports] ([ReportID], [ReportName], [LevelOfDetail], [ReportType], [ReportCategory]) VALUES (8, N'Billing History Summary', 0, 0, 2) " &
                          "INSERT [dbo].[Reports] ([ReportID], [ReportName], [LevelOfDetail], [ReportType], [ReportCategory]) VALUES (9, N'Billing History Partial', 1, 0, 2) " &
                          "INSERT [dbo].[Reports] ([ReportID], [ReportName], [LevelOfDetail], [ReportType], [ReportCategory]) VALUES (10, N'Billing History Full', 2, 0, 2) " &
                          "INSERT [dbo].[Reports] ([ReportID], [ReportName], [LevelOfDetail], [ReportType], [ReportCategory]) VALUES (11, N'Billing Utilization Summary', 0, 0, 2) " &
                          "INSERT [dbo].[Reports] ([ReportID], [ReportName], [LevelOfDetail], [ReportType], [ReportCategory]) VALUES (12, N'Billing Utilization Partial', 1, 0, 2) " &
                          "INSERT [dbo].[Reports] ([ReportID], [ReportName], [LevelOfDetail], [ReportType], [ReportCategory]) VALUES (13, N'Billing Utilization Full', 2, 0, 2) " &
                          "INSERT [dbo].[Reports] ([ReportID], [ReportName], [LevelOfDetail], [ReportType], [ReportCategory]) VALUES (14, N'Billing Statement Summary', 0, 0, 2) " &
                          "INSERT [dbo].[Reports] ([ReportID], [ReportName], [LevelOfDetail], [ReportType], [ReportCategory]) VALUES (15, N'Billing Statement Full', 2, 0, 2) " &
                          "INSERT [dbo].[Reports] ([ReportID], [ReportName], [LevelOfDetail], [ReportType], [ReportCategory]) VALUES (16, N'Commissions Partial', 1, 0, 2) " &
                          "INSERT [dbo].[Reports] ([ReportID], [ReportName], [LevelOfDetail], [ReportType], [ReportCategory]) VALUES (17, N'WIP Summary', 0, 0, 3) " &
                          "INSERT [dbo].[Reports] ([ReportID], [ReportName], [LevelOfDetail], [ReportType], [ReportCategory]) VALUES (19, N'WIP Full', 2, 0, 3) " &
                          "INSERT [dbo].[Reports] ([ReportID], [ReportName], [LevelOfDetail], [ReportType], [ReportCategory]) VALUES (20, N'WIP Reconciliation Summary', 0, 0, 3) " &
                          "INSERT [dbo].[Reports] ([ReportID], [ReportName], [LevelOfDetail], [ReportType], [ReportCategory]) VALUES (21, N'WIP Reconciliation Partial', 1, 0, 3) " &
                          "INSERT [dbo].[Reports] ([ReportID], [ReportName], [LevelOfDetail], [ReportType], [ReportCategory]) VALUES (22, N'WIP Reconciliation Full', 2, 0, 3) " &
                          "INSERT [dbo].[Reports] ([ReportID], [ReportName], [LevelOfDetail], [ReportType], [ReportCategory]) VALUES (23, N'Time Card Audit', 1, 0, 4) " &
                          "INSERT [dbo].[Reports] ([ReportID], [ReportName], [LevelOfDetail], [ReportType], [ReportCategory]) VALUES (24, N'Time Utilization Summary', 0, 0, 4) " &
                          "INSERT [dbo].[Reports] ([ReportID], [ReportName], [LevelOfDetail], [ReportType], [ReportCategory]) VALUES (25, N'Time Utilization Partial', 1, 0, 4) " &
                          "INSERT [dbo].[Reports] ([ReportID], [ReportName], [LevelOfDetail], [ReportType], [ReportCategory]) VALUES (26, N'Time Utilization Full', 2, 0, 4) " &
                          "INSERT [dbo].[Reports] ([ReportID], [ReportName], [LevelOfDetail], [ReportType], [ReportCategory]) VALUES (27, N'Hours YTD Summary', 0, 0, 4) " &
                          "INSERT [dbo].[Reports] ([ReportID], [ReportName], [LevelOfDetail], [ReportType], [ReportCategory]) VALUES (28, N'Hours YTD Partial', 1, 0, 4) " &
                          "INSERT [dbo].[Reports] ([ReportID], [ReportName], [LevelOfDetail], [ReportType], [ReportCategory]) VALUES (29, N'Production Summary', 0, 0, 4) " &
                          "INSERT [dbo].[Reports] ([ReportID], [ReportName], [LevelOfDetail], [ReportType], [ReportCategory]) VALUES (30, N'Invoice Reconciliation Summary', 0, 0, 5) " &
                          "INSERT [dbo].[Reports] ([ReportID], [ReportName], [LevelOfDetail], [ReportType], [ReportCategory]) VALUES (31, N'Invoice Reconciliation Partial', 1, 0, 5) " &
                          "INSERT [dbo].[Reports] ([ReportID], [ReportName], [LevelOfDetail], [ReportType], [ReportCategory]) VALUES (32, N'Invoice Reconciliation Full', 2, 0, 5) " &
                          "INSERT [dbo].[Reports] ([ReportID], [ReportName], [LevelOfDetail], [ReportType], [ReportCategory]) VALUES (34, N'Finance Charges Summary', 0, 0, 5) " &
                          "INSERT [dbo].[Reports] ([ReportID], [ReportName], [LevelOfDetail], [ReportType], [ReportCategory]) VALUES (35, N'Finance Charges Partial', 1, 0, 5) " &
                          "INSERT [dbo].[Reports] ([ReportID], [ReportName], [LevelOfDetail], [ReportType], [ReportCategory]) VALUES (36, N'Sales Tax Billed', 0, 0, 5) " &
                          "INSERT [dbo].[Reports] ([ReportID], [ReportName], [LevelOfDetail], [ReportType], [ReportCategory]) VALUES (37, N'Receipts Reconciliation', 1, 0, 6) " &
                          "INSERT [dbo].[Reports] ([ReportID], [ReportName], [LevelOfDetail], [ReportType], [ReportCategory]) VALUES (38, N'Deposit History Summary', 0, 0, 6) " &
                          "INSERT [dbo].[Reports] ([ReportID], [ReportName], [LevelOfDetail], [ReportType], [ReportCategory]) VALUES (39, N'Deposit History Partial', 1, 0, 6) " &
                          "INSERT [dbo].[Reports] ([ReportID], [ReportName], [LevelOfDetail], [ReportType], [ReportCategory]) VALUES (40, N'Deposit History Full', 2, 0, 6) " &
                          "INSERT [dbo].[Reports] ([ReportID], [ReportName], [LevelOfDetail], [ReportType], [ReportCategory]) VALUES (42, N'Address Book', 0, 1, 0) " &
                          "INSERT [dbo].[Reports] ([ReportID], [ReportName], [LevelOfDetail], [ReportType], [ReportCategory]) VALUES (43, N'Birthday List', 0, 1, 0) " &
                          "INSERT [dbo].[Reports] ([ReportID], [ReportName], [LevelOfDetail], [ReportType], [ReportCategory]) VALUES (44, N'Contact Activity', 0, 1, 0) " &
                          "INSERT [dbo].[Reports] ([ReportID], [ReportName], [LevelOfDetail], [ReportType], [ReportCategory]) VALUES (45, N'Contact List', 0, 1, 0) " &
                          "INSERT [dbo].[Reports] ([ReportID], [ReportName], [LevelOfDetail], [ReportType], [ReportCategory]) VALUES (46, N'Full Contact Report', 0, 1, 0) " &
                          "INSERT [dbo].[Reports] ([ReportID], [ReportName], [LevelOfDetail], [ReportType], [ReportCategory]) VALUES (47, N'Phone Listing', 0, 1, 0) " &
                          "INSERT [dbo].[Reports] ([ReportID], [ReportName], [LevelOfDetail], [ReportType], [ReportCategory]) VALUES (48, N'Rolodex Cards', 0, 1, 0) " &
                          "INSERT [dbo].[Reports] ([ReportID], [ReportName], [LevelOfDetail], [ReportType], [ReportCategory]) VALUES (49, N'Custom Field Reports', 0, 1, 0) " &
                          "INSERT [dbo].[Reports] ([ReportID], [ReportName], [LevelOfDetail], [ReportType], [ReportCategory]) VALUES (50, N'Due Date Detail', 1, 2, 0) " &
                          "INSERT [dbo].[Reports] ([ReportID], [ReportName], [LevelOfDetail], [ReportType], [ReportCategory]) VALUES (51, N'Status', 1, 2, 0) " &
                          "INSERT [dbo].[Reports] ([ReportID], [ReportName], [LevelOfDetail], [ReportType], [ReportCategory]) VALUES (52, N'Delivery', 1, 2, 0) " &
                          "INSERT [dbo].[Reports] ([ReportID], [ReportName], [LevelOfDetail], [ReportType], [ReportCategory]) VALUES (53, N'Log', 1, 2, 0) " &
                          "INSERT [dbo].[Reports] ([ReportID], [ReportName], [LevelOfDetail], [ReportType], [ReportCategory]) VALUES (54, N'History Summary', 0, 2, 0) " &
                          "INSERT [dbo].[Reports] ([ReportID], [ReportName], [LevelOfDetail], [ReportType], [ReportCategory]) VALUES (55, N'History Detail', 1, 2, 0) " &
                          "INSERT [dbo].[Reports] ([ReportID], [ReportName], [LevelOfDetail], [ReportType], [ReportCategory]) VALUES (56, N'History Full Detail', 2, 2, 0) " &
                          "INSERT [dbo].[Reports] ([ReportID], [ReportName], [LevelOfDetail], [ReportType], [ReportCategory]) VALUES (58, N'Budget Summary', 0, 2, 0) " &
                          "INSERT [dbo].[Reports] ([ReportID], [ReportName], [LevelOfDetail], [ReportType], [ReportCategory]) VALUES (59, N'Budget Detail', 1, 2, 0) " &
                          "INSERT [dbo].[Reports] ([ReportID], [ReportName], [LevelOfDetail], [ReportType], [ReportCategory]) VALUES (60, N'Budget Full Detail', 2, 2, 0) " &
                          "INSERT [dbo].[Reports] ([ReportID], [ReportName], [LevelOfDetail], [ReportType], [ReportCategory]) VALUES (61, N'Daily Calendar', 0, 3, 0) " &
                          "INSERT [dbo].[Reports] ([ReportID], [ReportName], [LevelOfDetail], [ReportType], [ReportCategory]) VALUES (62, N'Weekly Calendar', 0, 3, 0) " &
                          "INSERT [dbo].[Reports] ([ReportID], [ReportName], [LevelOfDetail], [ReportType], [ReportCategory]) VALUES (63, N'Monthly Calendar', 0, 3, 0) " &
                          "INSERT [dbo].[Reports] ([ReportID], [ReportName], [LevelOfDetail], [ReportType], [ReportCategory]) VALUES (64, N'Scheduled Events', 0, 3, 0) " &
                          "INSERT [dbo].[Reports] ([ReportID], [ReportName], [LevelOfDetail], [ReportType], [ReportCategory]) VALUES (65, N'Schedule Summary', 0, 3, 0) " &
                          "INSERT [dbo].[Reports] ([ReportID], [ReportName], [LevelOfDetail], [ReportType], [ReportCategory]) VALUES (66, N'Sign-In Ledger', 0, 3, 0) " &
                          "INSERT [dbo].[Reports] ([ReportID], [ReportName], [LevelOfDetail], [ReportType], [ReportCategory]) VALUES (67, N'Activity List', 0, 4, 0) " &
                          "INSERT [dbo].[Reports] ([ReportID], [ReportName], [LevelOfDetail], [ReportType], [ReportCategory]) VALUES (68, N'Staff Activity', 0, 4, 0) " &
                          "INSERT [dbo].[Reports] ([ReportID], [ReportName], [LevelOfDetail], [ReportType], [ReportCategory]) VALUES (69, N'Phone Messages', 0, 4, 0) " &
                          "INSERT [dbo].[Reports] ([ReportID], [ReportName], [LevelOfDetail], [ReportType], [ReportCategory]) VALUES (70, N'Scheduled Appointments', 0, 4, 0) " &
                          "INSERT [dbo].[Reports] ([ReportID], [ReportName], [LevelOfDetail], [ReportType], [ReportCategory]) VALUES (71, N'Time Sheets', 0, 4, 0) " &
                          "INSERT [dbo].[Reports] ([ReportID], [ReportName], [LevelOfDetail], [ReportType], [ReportCategory]) VALUES (72, N'Bill To Contacts (Billed To Contacts)', 0, 1, 0) " &
                          "INSERT [dbo].[Reports] ([ReportID], [ReportName], [LevelOfDetail], [ReportType], [ReportCategory]) VALUES (73, N'Bill To Contacts (All Contacts)', 0, 1, 0) " &
                          "INSERT [dbo].[Reports] ([ReportID], [ReportName], [LevelOfDetail], [ReportType], [ReportCategory]) VALUES (74, N'Missing Project', 0, 2, 0) " &
                          "INSERT [dbo].[Reports] ([ReportID], [ReportName], [LevelOfDetail], [ReportType], [ReportCategory]) VALUES (75, N'Mileage', 0, 4, 0) " &
                          "INSERT [dbo].[Reports] ([ReportID], [ReportName], [LevelOfDetail], [ReportType], [ReportCategory]) VALUES (76, N'Expense Partial', 1, 0, 0) " &
                          "INSERT [dbo].[Reports] ([ReportID], [ReportName], [LevelOfDetail], [ReportType], [ReportCategory]) VALUES (77, N'Expense Full', 2, 0, 0) " &
                          "INSERT [dbo].[Reports] ([ReportID], [ReportName], [LevelOfDetail], [ReportType], [ReportCategory]) VALUES (78, N'Hidden Contacts', 0, 1, 0) " &
                          "INSERT [dbo].[Reports] ([ReportID], [ReportName], [LevelOfDetail], [ReportType], [ReportCategory]) VALUES (80, N'Profession', 0, 1, 0) " &
                          "INSERT [dbo].[Reports] ([ReportID], [ReportName], [LevelOfDetail], [ReportType], [ReportCategory]) VALUES (81, N'WIP Aged', 0, 0, 3) " &
                          "INSERT [dbo].[Reports] ([ReportID], [ReportName], [LevelOfDetail], [ReportType], [ReportCategory]) VALUES (82, N'Due Date Full Detail', 2, 2, 0) " &
                          "INSERT [dbo].[Reports] ([ReportID], [ReportName], [LevelOfDetail], [ReportType], [ReportCategory]) VALUES (83, N'Expense Reconciliation', 1, 0, 0) " &
                          "INSERT [dbo].[Reports] ([ReportID], [ReportName], [LevelOfDetail], [ReportType], [ReportCategory]) VALUES (84, N'PTO Analysis', 0, 0, 4) " &
                          "INSERT [dbo].[Reports] ([ReportID], [ReportName], [LevelOfDetail], [ReportType], [ReportCategory]) VALUES (85, N'Custom Field Percentage/Listing', 0, 1, 0) SET IDENTITY_INSERT [dbo].[Reports] OFF"
        ' The delete, the identity switches and every insert go to the server as one batch in a
        ' single call.
        Utility.RunSQL(s)
    End Sub

    ''' <summary>
    ''' Creates a relationship row linking each document review to its document, so reviews can use
    ''' the multi-document structure. It runs only when the InvoicesConverted flag in the company
    ''' info row with fldCompanyID 0 reads as False.
    ''' </summary>
    <CustomFunction(IsCustomFunction:=True,
     IsVisible:=True,
     Description:="Converts the document reviews into the new format that allows for multi documents per review")>
    Private Sub ConvertDocumentReviews()
        ' Utility.nz turns a null lookup result into False, so a missing value lets the conversion
        ' run.
        Dim bb As Boolean = CBool(Utility.nz(Utility.DLookup("InvoicesConverted", "tblMyCompanyInfo2", "fldCompanyID = 0"), False))
        If bb = False Then
            WriteToUpdateLog("Beginning Document Review Conversion")
            Dim DReviewRelationshipManager As New DocReviewRelationshipManager()
            Dim DReviewManager As New DocumentReviewManager
            Dim i As Integer = 0
            Dim count As Integer = DReviewManager.Count
            For Each dr As DocumentReview In DReviewManager
                i = i + 1
                ReportProgress("Converting Document Reviews....", count, i)
                ' Reviews with a DocumentID of zero or less get no link. Reviews that already have
                ' a relationship are skipped, so repeated runs do not add duplicate links.
                If dr.DocumentID > 0 AndAlso Not dr.RelationshipExists Then
                    Dim rr As DocReviewRelationship = DReviewRelationshipManager.AddNew()
                    rr.DocumentID = dr.DocumentID
                    rr.ReviewID = dr.DocumentReviewID
                    ' Each relationship is saved as soon as it is made. If a later review fails,
                    ' the links already saved stay in the database.
                    DReviewRelationshipManager.Save(rr)
                End If
            Next
            ' The logged number is every review examined, not the number linked. With 50 reviews,
            ' of which 10 have DocumentID 0, the log still says 50.
            WriteToUpdateLog("Converting " & count & " Document Reviews Complete")
        End If

    End Sub


    ''' <summary>
    ''' Copies late fees held in the discount column into the finance charge column. The discount
    ''' column itself is not changed.
    ''' </summary>
    <CustomFunction(IsCustomFunction:=True,
     IsVisible:=True,
     Description:="Pull the Late Fees out of the discount field and add them into their own finance charge field")>
    Private Sub UpdateInvoiceLateFees()
        ' Only rows with a positive discount and a null or zero finance charge change. Discount 25
        ' with a null charge becomes a charge of 25, and discount 25 with a charge of 10 stays as
        ' is. After one run those rows have a nonzero charge, so running it again changes nothing.
        Utility.RunSQL("UPDATE tblInvoice SET fldFinanceChargeAmount = fldInvoiceDiscount WHERE fldInvoiceDiscount > 0 AND IsNull(fldFinanceChargeAmount,0) = 0")
    End Sub

    ''' <summary>
    ''' Recomputes GroupHeaderName for every line item of every invoice, using a rule chosen by the
    ''' invoice's type ID. Each case overwrites every item, so the result does not depend on the old
    ''' value. Afterwards any header still null is set to an empty string.
    ''' </summary>
    <CustomFunction(IsCustomFunction:=True,
     IsVisible:=True,
     Description:="Added to update the group header names because early line items were being created without the header name being set")>
    Private Sub UpdateLineItemGroupHeaderName()
        ' The data context is disposed by the Using block when the loop ends. The 120 is passed
        ' through to GetSQLConnectionString unchanged.
        Using db As PelriNorDataContext = New PelriNorDataContext(Utility.GetSQLConnectionString(120))
            Dim query = From x In db.tblInvoices
            Dim i As Integer = 0
            ' Count runs its own query before the loop enumerates the invoices, and that total
            ' drives the progress reports.
            Dim Count As Integer = query.Count()
            For Each invoice In query
                i = i + 1
                ReportProgress("Validating Line Item Group Names....", Count, i)
                ' Errors are caught per invoice, so one failing invoice is logged and skipped
                ' while the rest are still processed.
                Try
                    ' The line items are loaded by invoice ID through their own manager, separate
                    ' from the data context used for the invoice query.
                    Dim lManager As New InvLineItemManager(invoice.fldInvoiceID)
                    Select Case invoice.fldInvoiceTypeNewID
                        Case 9   'funds disbursal invoice
                            For Each li As InvLineItem In lManager
                                li.GroupHeaderName = ""
                            Next
                            Exit Select
                        Case 5   'disbursements invoice
                            For Each li As InvLineItem In lManager
                                ' ToShortDateString uses the current culture's short date pattern,
                                ' so the stored header text depends on the machine's regional
                                ' settings.
                                li.GroupHeaderName = li.ServiceDate.ToShortDateString()
                            Next
                            Exit Select
                        Case 3   'work in progress invoice
                            For Each li As InvLineItem In lManager
                                ' On work-in-progress invoices GroupByID is looked up as an
                                ' employee department, while time-detail invoices below read the
                                ' same field as a work-code group.
                                li.GroupHeaderName = Utility.GetEmployeeDeptDesc(li.GroupByID)
                            Next
                            Exit Select
                        Case 4 'time-detail invoice
                            For Each li In lManager
                                li.GroupHeaderName = Utility.GetWorkCodeGroupDesc(li.GroupByID)
                            Next
                            Exit Select
                        Case 7   'expense invoice
                            For Each li As InvLineItem In lManager
                                li.GroupHeaderName = ""
                            Next
                            Exit Select
                        Case 8   'target project invoice
                            For Each li In lManager
                                li.GroupHeaderName = Utility.GetProjectDescription(li.ProjectID)
                            Next
                            Exit Select
                        Case 6  'target staff invoice
                            For Each li In lManager
                                li.GroupHeaderName = Utility.GetStaffFullName(li.EmployeeID)
                            Next
                            Exit Select
                        Case 1 'detailed invoice
                            For Each li As InvLineItem In lManager
                                li.GroupHeaderName = ""
                            Next
                            Exit Select
                        Case 2  'summary invoice
                            For Each li As InvLineItem In lManager
                                ' A null long-work-codes flag is treated as False, so such
                                ' invoices get the short work-code description.
                                If CBool(Utility.nz(invoice.fldInvoiceDefaultLongWorkCodes, False)) Then
                                    li.GroupHeaderName = Utility.GetWorkCodeLongDescription(li.WorkCodeID)
                                Else
                                    li.GroupHeaderName = Utility.GetWorkCodeDescription(li.WorkCodeID)
                                End If
                            Next
                            Exit Select
                        ' Type IDs not listed above, such as 0 or 10, get an empty header, the
                        ' same as the detailed, expense and funds disbursal cases.
                        Case Else
                            For Each li As InvLineItem In lManager
                                li.GroupHeaderName = ""
                            Next
                            Exit Select
                    End Select
                    ' Saved once per invoice after all its items are set. An exception before this
                    ' line leaves that invoice's items unsaved.
                    lManager.Save()

                Catch ex As Exception
                    ' Only the message is logged, with the invoice ID, and the loop moves on to
                    ' the next invoice.
                    WriteToUpdateLog("Error in {UpdateLineItemGroupHeaderName} : Unable to update line items for invoice " & invoice.fldInvoiceID & " : " & ex.Message)
                End Try
            Next
        End Using
        ' Runs after the loop, so line items whose invoice failed above, or that had no header
        ' set, end with an empty string rather than null.
        Utility.RunSQL("UPDATE InvoiceLineItems SET GroupHeaderName = '' WHERE GroupHeaderName Is Null")
    End Sub

End Class
