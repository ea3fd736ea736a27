' Creates invoices in bulk from time cards that are not yet invoiced, and saves, deletes and
' totals invoices for this partial InvoiceManager. Bulk creation first rebuilds this employee's
' rows in a shared staging table of billing contacts, optionally split by project, using SQL. It
' then loads each staged contact's uninvoiced time cards, narrows them in memory with the caller's
' filters, and passes what remains to CreateNewInvoice before saving. Save submits the LINQ data
' context, fills in summary descriptions and invoice numbers, raises Added or Modified, and runs
' follow-up SQL. Delete detaches payments, time cards, line items and late charges before it
' removes the invoice row.
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports LinqLayer.Enumerations
Imports OTS.ScheduleExtract
Imports System.Data.Linq
Imports System.Data.Linq.SqlClient
Imports System.Runtime.CompilerServices

Imports RestSharp
Imports OTP.Invoices
Imports System.ComponentModel.Design
Partial Public Class InvoiceManager
    Inherits IRefreshableList(Of Invoice)
    Implements IDisposable



    ''' <summary>
    ''' InvoiceCount is ByRef and goes up by one for each invoice created, so a nonzero starting
    ''' value is added to, and the same total is returned. startDate and endDate are Objects, where
    ''' Nothing means no bound and any other value must convert with CDate. Billable, contact and
    ''' date filters apply twice: in the staging SQL and again to each contact's time cards.
    ''' </summary>
    Public Function CreateInvoicesForUnassociatedTimeCards(ByVal billable As Boolean, ByRef InvoiceCount As Integer, ByVal InvoiceDate As Date, ByVal InitialStatus As Integer, ByVal allContacts As Boolean, Optional ByVal ProjectID As Integer = 0, Optional ByVal EmployeeID As Integer = 0, Optional ByVal WorkCodeID As Integer = 0, Optional ByVal startDate As Object = Nothing, Optional ByVal endDate As Object = Nothing, Optional ByVal billContactID As Integer = 0, Optional ByVal SelectedTimeCards As List(Of Integer) = Nothing, Optional ByVal SelectedTimeCardID As Integer = 0, Optional ByVal ContactIDs As List(Of Integer) = Nothing, Optional cb As InvoiceManager.MassInvoiceProgressReportedHandler = Nothing)


        Utility.DisplayStatusText("Compiling Time Cards...")

        ' When the current employee's company enables splitting, each billing contact gets one
        ' invoice per project. A missing setting counts as False.
        Dim splitProjects As Boolean = Utility.nz(Utility.DLookup("fldInvoiceSplitProjects", "tblMyCompanyInfo", "fldCompanyID = " & GetEmployeeCompanyID(GetEmployeeID)), False)
        BuildCompaniesToInvoiceTable(billable, splitProjects, billContactID, startDate, endDate)
        If splitProjects Then
            ' Makes staged rows without a project hold 0 instead of Null, so the per-row project
            ' test below can compare with 0.
            Utility.RunSQL("UPDATE tblCompaniesToInvoice SET fldProjectID = 0 WHERE fldProjectID Is Null;")
        End If

        Dim employeeID2 = LinqLayer.Utility.GetEmployeeID
        ' Staging rows are keyed by employee ID, so other users' rows in the same table are
        ' ignored here and are never deleted by the rebuild.
        Dim company = From c In db.tblCompaniesToInvoices Where c.fldEmployeeID = employeeID2
        ' This count covers all staged rows before the ContactIDs filter. It is the denominator
        ' for progress reporting.
        Dim cCount = company.Count

        Dim ComapniesToInvoice As List(Of tblCompaniesToInvoice) = New List(Of tblCompaniesToInvoice)

        If ContactIDs IsNot Nothing AndAlso ContactIDs.Count > 0 Then
            For Each c In company

                If ContactIDs.Distinct.Contains(c.fldBillingContactID) Then ComapniesToInvoice.Add(c)
            Next
        Else
            ComapniesToInvoice = company.ToList

        End If

        Dim invoiceIndex = 0
        For Each ct In ComapniesToInvoice
            ' For example, 3 invoices made out of 12 staged rows gives 0.25, shown as "25.00%".
            ' The index rises only when an invoice is actually created.
            Dim pcnt As Double = invoiceIndex / cCount
            If cb Is Nothing Then
                Utility.DisplayStatusText("Creating Invoices... " & pcnt.ToString("##0.00%") & " Complete")
            Else
                ' The delegate is invoked asynchronously with the total and the current index. The
                ' completion callback is empty.
                cb.BeginInvoke(cCount, invoiceIndex, Sub()


                                                     End Sub, Nothing)
            End If

            ' Defaults come from the billing contact's company, falling back to type 1 and full
            ' detail when no value is stored.
            Dim dfltType As InvoiceType = Utility.nz(Utility.DLookup("fldInvoiceDefaultTypeNew", "tblMyCompanyInfo", "fldCompanyID = " & GetContactCompanyID(ct.fldBillingContactID)), 1)
            Dim dfltDetailLevel As InvoiceDetailLevel = Utility.nz(Utility.DLookup("fldInvoiceDefaultLevelOfDetail", "tblMyCompanyInfo", "fldCompanyID = " & GetContactCompanyID(ct.fldBillingContactID)), InvoiceDetailLevel.Full_Detail)
            ' A source value of 2 makes the contact's own defaults win. Any value missing on the
            ' contact keeps the company default.
            If Utility.nz(Utility.DLookup("fldInvoiceTypeSource", "tblContacts", "fldContactID = " & ct.fldBillingContactID), 1) = 2 Then
                dfltType = Utility.nz(Utility.DLookup("fldInvoiceDefaultTypeNew", "tblContacts", "fldContactID = " & ct.fldBillingContactID), dfltType)
                dfltDetailLevel = Utility.nz(Utility.DLookup("fldInvoiceDefaultLevelofDetail", "tblContacts", "fldContactID = " & ct.fldBillingContactID), dfltDetailLevel)
            End If

            ' Loads the billing contact's not-invoiced time cards. A null contact ID becomes 0.
            Dim TCM As New TimeCardManager(ct.fldBillingContactID.GetValueOrDefault, TimeCardManager.InvoicedType.Not_Invoiced)


            ' Each ID filter applies only when its value is positive, so the default 0 means no
            ' filtering.
            If ProjectID > 0 Then
                TCM.RemoveAll(Function(tc) tc.ProjectID <> ProjectID)
            End If

            If EmployeeID > 0 Then
                TCM.RemoveAll(Function(tc) tc.EmployeeID <> EmployeeID)
            End If

            If WorkCodeID > 0 Then
                TCM.RemoveAll(Function(tc) tc.WorkCodeID <> WorkCodeID)
            End If

            If startDate IsNot Nothing Then
                Dim sDate = CDate(startDate)
                ' The date bounds are inclusive, matching the >= and <= used in the staging SQL.
                TCM.RemoveAll(Function(tc) tc.TimeCardDate < sDate)
            End If

            If endDate IsNot Nothing Then
                Dim eDate = CDate(endDate)
                TCM.RemoveAll(Function(tc) tc.TimeCardDate > eDate)
            End If


            If billable = True Then

                ' Or evaluates both sides. A card survives only if its code matches and its
                ' Billable flag is True. The non-billable branch also requires the flag, as the
                ' SQL does with fldTimeCardBillable=1.
                TCM.RemoveAll(Function(tc) tc.InvoiceCodeID <> OTInvoiceCode.Billable Or tc.Billable = False)

            Else
                TCM.RemoveAll(Function(tc) tc.InvoiceCodeID <> OTInvoiceCode.Non_Billable Or tc.Billable = False)
            End If

            If splitProjects = True Then

                ' With splitting, each staged row keeps only the cards for its own project. A row
                ' with project 0 keeps the cards that have no project.
                If Utility.nz(ct.fldProjectID, 0) = 0 Then

                    TCM.RemoveAll(Function(tc) tc.ProjectID <> 0)
                Else
                    TCM.RemoveAll(Function(tc) tc.ProjectID <> ct.fldProjectID)
                End If
            End If

            'select specified time cards only

            If SelectedTimeCards IsNot Nothing Then
                ' An empty but non-Nothing list removes every card, so no invoice is made for this
                ' contact. Nothing means no restriction.
                TCM.RemoveAll(Function(tc) SelectedTimeCards.Contains(tc.Identity) = False)
            End If

            If SelectedTimeCardID > 0 Then
                TCM.RemoveAll(Function(tc) tc.Identity <> SelectedTimeCardID)
            End If


            ' Staged rows with no cards left are skipped silently and do not advance invoiceIndex.
            If TCM.Count = 0 Then

            Else
                Dim dbInv As Invoice

                If splitProjects Then
                    ' The project ID is passed only when splitting; otherwise 0 is passed.
                    dbInv = CreateNewInvoice(ct.fldBillingContactID, True, TCM, Utility.nz(ct.fldProjectID, 0), InitialStatus, , dfltType, dfltDetailLevel)
                Else
                    dbInv = CreateNewInvoice(ct.fldBillingContactID, True, TCM, 0, InitialStatus, , dfltType, dfltDetailLevel)
                End If

                dbInv.InvoiceDate = InvoiceDate
                dbInv.InvoiceNowDate = Date.Now
                ' The first Save inserts the row and gives the invoice its ID and, where needed,
                ' its number. The date set above is saved with it.
                Save(dbInv)



                Dim invID = dbInv.InvoiceID

                InvoiceCount += 1

                ' If no time cards ended up attached, the invoice becomes a summary invoice. The
                ' second Save then takes the summary branch, which rewrites the first line item's
                ' description.
                If dbInv.InvoiceTimeCards.Count = 0 Then
                    dbInv.InvoiceTypeNew = InvoiceType.Summary_Invoice
                End If
                Save(dbInv)
                invoiceIndex += 1
            End If
        Next
        ' The status text is closed even when progress went to the callback.
        Utility.CloseStatusText()
        Return InvoiceCount
    End Function


    ''' <summary>
    ''' Exits without a change unless the project exists, its description enables auto-add, and it
    ''' has expense templates. Otherwise it adds a zero-hour billable time card for the current
    ''' employee, holding one expense item per template. timeCardManager is ByRef, so a Nothing
    ''' argument is replaced by a new manager that the caller receives.
    ''' </summary>
    Private Sub CreateProjectExpenseTimeCard(projectID As Integer, ByRef timeCardManager As TimeCardManager, InvoiceAmount As Double?)
        If projectID = 0 Then Exit Sub
        Dim pm As New ProjectManager(projectID, Utility.IDType.ProjectID)
        If pm.Count = 0 Then Exit Sub
        Dim pdm As New ProjectDescriptionManager(pm(0).DescriptionID)
        If pdm.Count = 0 OrElse pdm(0).AutoAddExpenseItems = False OrElse pdm(0).ProjectExpenses.Count = 0 Then Exit Sub
        If timeCardManager Is Nothing Then
            ' The manager is constructed with -1 and then cleared, so it starts with no cards.
            timeCardManager = New TimeCardManager(-1)
            timeCardManager.Clear()
        End If
        Dim tCard = timeCardManager.AddNew
        tCard.ContactID = pm(0).ContactID
        tCard.EmployeeID = OTMy.MyNamespace.EmployeeID
        tCard.TimeCardDate = Date.Now
        tCard.TotalTime = 0
        tCard.ProjectID = projectID
        ' The project's own work code wins unless it is 0, in which case the description's default
        ' work code is used.
        tCard.WorkCodeID = Utility.nz(If(pm(0).WorkCodeID = 0, Nothing, CObj(pm(0).WorkCodeID)), pdm(0).DefaultWorkCodeID)
        tCard.Billable = True
        tCard.Note = pdm(0).ExpenseTimeCardNote
        timeCardManager.Save(tCard)
        tCard.ExpenseItems = New ExpenseLineItemManager(tCard)
        For Each pex In pdm(0).ProjectExpenses
            Dim ex = tCard.ExpenseItems.AddExpense(tCard)
            ex.ExpenseCodeID = pex.ExpenseCodeID
            ex.Description = pex.ExpenseNote
            ex.Amount = 0
            If pex.UseFixedAmount Then ex.Amount = pex.ExpenseFixedAmount
            ' Fixed and percentage parts add together. For example, a fixed 50 plus 10 percent of
            ' 1,200 gives 50 + 120 = 170. A template with neither flag yields 0, and a Nothing
            ' InvoiceAmount counts as 0.
            If pex.UsePercentage Then ex.Amount += InvoiceAmount.GetValueOrDefault * (pex.ExpensePercentVariable / 100)
            ex.Billable = True
        Next
        tCard.ExpenseItems.Save()
        timeCardManager.Save(tCard)

    End Sub


    ''' <summary>
    ''' Same steps as the project version, but the templates, contact, work code and note come from
    ''' the flat-rate invoice, and no project is set on the card.
    ''' </summary>
    Public Sub CreateFlatRateExpenseTimeCard(FlatRateInvoice As InvoiceFlatRate, ByRef timeCardManager As TimeCardManager, InvoiceAmount As Double?)

        If FlatRateInvoice.AutoAddExpenseItems = False OrElse FlatRateInvoice.FlatRateExpenses.Count = 0 Then Exit Sub
        If timeCardManager Is Nothing Then
            timeCardManager = New TimeCardManager(-1)
            timeCardManager.Clear()
        End If
        Dim tCard = timeCardManager.AddNew
        tCard.ContactID = FlatRateInvoice.ContactID
        tCard.EmployeeID = OTMy.MyNamespace.EmployeeID
        tCard.TimeCardDate = Date.Now
        tCard.TotalTime = 0
        tCard.WorkCodeID = FlatRateInvoice.ExpenseItemsWorkCodeID
        tCard.Billable = True
        tCard.Note = FlatRateInvoice.ExpenseTimeCardNote
        timeCardManager.Save(tCard)
        tCard.ExpenseItems = New ExpenseLineItemManager(tCard)
        For Each pex In FlatRateInvoice.FlatRateExpenses
            Dim ex = tCard.ExpenseItems.AddExpense(tCard)
            ex.ExpenseCodeID = pex.ExpenseCodeID
            ex.Description = pex.ExpenseNote
            ex.Amount = 0
            If pex.UseFixedAmount Then ex.Amount = pex.ExpenseFixedAmount
            If pex.UsePercentage Then ex.Amount += InvoiceAmount.GetValueOrDefault * (pex.ExpensePercentVariable / 100)
            ex.Billable = True
        Next
        tCard.ExpenseItems.Save()
        timeCardManager.Save(tCard)

    End Sub
#Region "Overides"

    ''' <summary>
    ''' Clears this employee's staging rows, then inserts one row per billing contact, or per
    ''' contact and project when splitting. Only contacts with uninvoiced, billable-flagged time
    ''' cards are included. All values are concatenated into the SQL text.
    ''' </summary>
    Private Sub BuildCompaniesToInvoiceTable(ByVal Billable As Boolean, ByVal splitProjects As Boolean, ByVal billContactID As Integer, Optional ByVal startDate As Object = Nothing, Optional ByVal endDate As Object = Nothing)
        Dim companySQL As String = "INSERT INTO tblCompaniesToInvoice (fldBillingContactID, fldEmployeeID, fldProjectID) "

        Dim defaultSelectSQL As String
        Dim defaultWhereSQL As String
        Dim defaultGroupBySQL As String
        Dim EmployeeID = GetEmployeeID()

        If Billable = True Then
            ' Invoice codes 1 and 4 here correspond to the Billable and Non_Billable checks the
            ' caller applies in memory. IsNull(...,0) = 0 selects cards not yet on an invoice.
            defaultWhereSQL = "WHERE tblTimeCard.fldTimeCardInvoiceCodeID = 1 AND tblTimeCard.fldTimeCardBillable=1 AND IsNull(tblTimeCard.fldTimeCardInvoiceID,0) = 0 "
        Else
            defaultWhereSQL = "WHERE tblTimeCard.fldTimeCardInvoiceCodeID = 4 AND tblTimeCard.fldTimeCardBillable=1 AND IsNull(tblTimeCard.fldTimeCardInvoiceID,0) = 0  "
        End If

        If splitProjects = True Then
            ' The employee ID is written as a literal column value. GROUP BY reduces the time
            ' cards to one row per contact and project pair.
            defaultSelectSQL = "SELECT tblContacts.fldBillingContactID, " & EmployeeID & ", isnull( tblTimeCard.fldTimeCardProjectID, 0 ) AS fldProjectID FROM tblTimeCard INNER JOIN tblContacts ON tblTimeCard.fldTimeCardContactID = tblContacts.fldContactID "
            defaultGroupBySQL = "GROUP BY tblContacts.fldBillingContactID, isnull( tblTimeCard.fldTimeCardProjectID, 0 )"
        Else
            defaultSelectSQL = "SELECT tblContacts.fldBillingContactID, " & EmployeeID & ",  0 FROM tblTimeCard INNER JOIN tblContacts ON tblTimeCard.fldTimeCardContactID = tblContacts.fldContactID "
            defaultGroupBySQL = "GROUP BY tblContacts.fldBillingContactID"
        End If

        If billContactID > 0 Then
            defaultWhereSQL = defaultWhereSQL & " AND tblContacts.fldBillingContactID = " & billContactID & " "

        End If
        If startDate IsNot Nothing Then
            Dim sDate = CDate(startDate)
            ' Dates are written as invariant yyyyMMdd literals, so the string reads the same
            ' whatever the server's language settings.
            defaultWhereSQL = defaultWhereSQL & " AND fldTimeCardDate >= '" & sDate.ToString("yyyyMMdd", System.Globalization.CultureInfo.InvariantCulture) & "' "
        End If
        If endDate IsNot Nothing Then
            Dim eDate = CDate(endDate)
            defaultWhereSQL = defaultWhereSQL & " AND fldTimeCardDate <= '" & eDate.ToString("yyyyMMdd", System.Globalization.CultureInfo.InvariantCulture) & "' "
        End If

        Dim sql As String = companySQL & defaultSelectSQL & defaultWhereSQL & defaultGroupBySQL

        ' Deleting before inserting keeps a rerun from adding duplicate rows for the same
        ' employee.
        Utility.RunSQL("DELETE FROM tblCompaniesToInvoice WHERE fldEmployeeID = " & EmployeeID)
        Utility.RunSQL(sql)

    End Sub

    Public Overrides Sub Save()
        For Each inv In Me
            Save(inv)
        Next

    End Sub


    ''' <summary>
    ''' New invoices (ID 0) are queued for insert before the submit, and the flag set here later
    ''' triggers SQL that copies the contact into OriginalInvoiceContactID. InvoiceDateChanged is
    ''' captured before any submit and used at the end. Added is raised only when a number is
    ''' assigned; every other save raises Modified, even for a new invoice that already has a
    ''' number.
    ''' </summary>
    Public Overrides Sub Save(ByVal inv As Invoice)
        'submit the database transactions

        Dim invIDZero As Boolean = False
        Dim invDateChanged As Boolean = inv.InvoiceDateChanged
        If inv.InvoiceID = 0 Then

            db.tblInvoices.InsertOnSubmit(inv.InvoiceTable)

            invIDZero = True
        End If
        Utility.SubmitChanges(db)
        If inv.InvoiceTypeNew = InvoiceType.Summary_Invoice Then
            Using ili As New InvLineItemManager(inv)
                If ili.Count > 0 Then
                    ' For a summary invoice, the line item matching the first line's identity gets
                    ' the invoice's billing description.
                    Dim summaryLineItem = ili.Get(inv.InvoiceLineItems(0).Identity)
                    If summaryLineItem IsNot Nothing Then
                        summaryLineItem.Description = inv.BillingDesc
                        ili.Save(summaryLineItem)
                    End If
                End If
            End Using
        End If
        If inv.NeedsNumber Then
            Dim inrm As New InvoiceNumberRangeManager(inv.ContactCompanyID)
            ' The number comes from the range kept for the invoice's contact company. It is
            ' assigned only after the row exists, then submitted.
            inv.InvoiceNumber = inrm.NextInvoiceNumber
            Utility.SubmitChanges(db)
            RaiseAdded(inv)

        Else
            RaiseModified(inv)

        End If

        Dim itot = inv.Invoice_Total
        Utility.SubmitChanges(db)


        If invIDZero = True Then Utility.RunSQL("update tblInvoice set OriginalInvoiceContactID = fldInvoiceContactID where fldInvoiceID = " & inv.InvoiceID)
        If invDateChanged = True Then Utility.UpdatePIDate()
        ' The portal update runs last, after every database change has been submitted.
        If inv.UpdatePortal2Invoice Then inv.UpdateToPortal2()
    End Sub
    ''' <summary>
    ''' Invoices with ID 0 are only taken off the list. For saved ones, Deleted is raised first.
    ''' Then payment links are queued for deletion, time cards are unlinked by zeroing their
    ''' InvoiceID and saved, and the first progress-bill record is deleted. Line items, late charges
    ''' and archived lines are removed next, and one final submit deletes the invoice row.
    ''' </summary>
    Public Overrides Sub Delete(Inv As Invoice)
        Dim InvID = Inv.InvoiceID

        'remove this invoice from the list
        If Inv.InvoiceID > 0 Then
            RaiseDeleted(Inv)

            'delete payment invoice records
            Dim pi = From x In db.tblPaymentInvoices Where x.fldPIInvoiceID = InvID Or x.fldPICreditMemoID = InvID
            If pi.Count > 0 Then
                Dim piIDs As New List(Of Integer)

                db.tblPaymentInvoices.DeleteAllOnSubmit(pi)
            End If

            'remove timecard lines from this invoice
            For Each tc In Inv.InvoiceTimeCards
                tc.InvoiceID = 0
            Next
            Dim pim As New ProgressBillInvoiceManager(InvID, ProgressBillInvoiceManager.ID_Type.InvoiceID)
            ' Only the first progress-bill record for the invoice is deleted.
            If pim IsNot Nothing AndAlso pim.Count > 0 Then
                pim.Delete(pim(0))
            End If
            Inv.InvoiceTimeCards.Save()
            Inv.InvoiceLineItems.DeleteAll()
            Inv.LateCharges.DeleteAll()
            ScalarConnection.RunSql("delete from InvoiceLineItemsArchive where InvoiceID = " & Inv.InvoiceID)
            db.tblInvoices.DeleteOnSubmit(Inv.InvoiceTable)
            Utility.SubmitChanges(db)
        End If
        Me.Remove(Inv)



    End Sub

    Public Function GetBillToContactID(ContactID As Integer) As Integer

        Return Utility.GetBillingContactID(ContactID)

    End Function


    ''' <summary>
    ''' Loads invoices only when the contact is its own billing contact. For example, a contact
    ''' billed through a different contact clears the list instead.
    ''' </summary>
    Public Sub GetBillingGroupInvoices(ContactID As Integer, Paid As Boolean)


        Dim BillingGroupID As Integer = Utility.GetBillingContactID(ContactID)
        If BillingGroupID = ContactID Then

            Load(BillingGroupID, Paid)

        Else
            Clear()
        End If
    End Sub

    ''' <summary>
    ''' Same rule as the overload above, loading unpaid invoices with the given status filter.
    ''' </summary>
    Public Sub GetBillingGroupInvoices(ContactID As Integer, StatusFilter As Integer)


        Dim BillingGroupID As Integer = Utility.GetBillingContactID(ContactID)
        If BillingGroupID = ContactID Then

            Load(BillingGroupID, False, StatusFilter)

        Else
            Clear()
        End If
    End Sub


    Public Function CalculateInvoiceAmountByDate(dtDate As Date, ContactID As Integer, Optional ByVal InvoiceID As Integer = 0) As Double

        ' Sums amount, discount and finance charge for statuses 3, 4 and 5, dated on or before
        ' dtDate and billed to the contact. nz returns 0 when SUM yields Null because no rows
        ' match.
        Return Utility.nz(Utility.DLookup("SUM(fldInvoiceAmount + fldInvoiceDiscount + fldFinanceChargeAmount)", "tblInvoice", "( fldInvoiceStatusID = 3 OR fldInvoiceStatusID = 4 OR fldInvoiceStatusID = 5 ) AND fldInvoiceDate <= '" & dtDate.ToString("yyyy-MM-dd'T'HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture) & "' AND fldInvoiceContactID = " & ContactID), 0)
    End Function

    Public Function CalculatePaymentsByDate(dtDate As Date, contactID As Integer) As Double
        ' Sums the amounts applied from the contact's payments dated on or before dtDate, matching
        ' on the payment's contact rather than the invoice's. Returns 0 when there are none.
        Return Utility.nz(
            Utility.DLookup("SUM(pi.fldPIAmount)",
                            "tblPayment p join tblPaymentInvoice pi ON p.fldPaymentID = pi.fldPIPaymentID ",
                            "p.fldPaymentContactID = " & contactID & " AND p.fldPaymentDate <= '" & dtDate.ToString("yyyy-MM-dd'T'HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture) & "'"), 0)
    End Function

#End Region

End Class
