' Maintenance routines on DatabaseUpdate, each tagged with the CustomFunction attribute, repair
' invoice, contact, timecard, company-info and AutoText records. They use three styles: manager
' objects (InvoiceManager, AutoTextManager) that are enumerated, edited and saved; a LINQ data
' context whose tracked changes are committed once through SubmitChanges; and single set-based SQL
' statements sent through RunSQL. Longer loops call ReportProgress with the total count and the
' current index. The routines share no state, and each opens and disposes its own manager or
' context.
Imports System.Xml.Linq

Partial Public Class DatabaseUpdate : Implements IDisposable

    ''' <summary>
    ''' Rescales each non-summary invoice's line items proportionally so that line items plus
    ''' expenses equal the invoice amount. Example: line items 30 and 50 (total 80), expenses 20,
    ''' amount 120; 80 + 20 = 100 differs from 120, so mult = (120 - 20) / 80 = 1.25, the items
    ''' become 37.5 and 62.5, and 100 + 20 = 120.
    ''' </summary>
    <CustomFunction(IsCustomFunction:=True,
                          IsVisible:=True, Description:="This ensures that the sum of the line items + Expenses + discount + fin chg = the invoice amount. If the line item amounts dont add up, it will modify their amounts to match")>
    Private Sub UpdateLineItemsToMatchInvoice()

        Using man As New InvoiceManager(InvoiceManager.Optimization_Type.None)
            Dim showMsg As Boolean = True
            ' Counters are Doubles because ReportProgress receives them as the total and the
            ' current position.
            Dim i As Double = 0
            Dim c As Double = man.Count

            For Each inv As Invoice In man
                i += 1

                ' Summary invoices are counted for progress but never examined or changed.
                If inv.InvoiceTypeNew <> InvoiceManager.InvoiceType.Summary_Invoice Then
                    ReportProgress("Validating Previous Invoices....", c, i)

                    DebugPrint("Analyzing invoice #" & inv.InvoiceNumber)

                    Dim totLineItems As Double = 0
                    Dim totLines As Double = inv.InvoiceLineItems.Count
                    Dim expenses As Double = inv.ExpenseMileageAmount

                    For Each lineItem As InvLineItem In inv.InvoiceLineItems
                        totLineItems += lineItem.Amount
                    Next

                    Dim invAmount As Double = inv.Amount
                    Dim discount As Double = inv.Discount

                    ' Each side is rounded to cents before comparing, so floating-point noise
                    ' below a cent does not trigger a rewrite. Invoices whose line items total
                    ' zero are left alone, because no scaling factor can be derived from a zero
                    ' total.
                    If Math.Round(Math.Round(totLineItems, 2) + Math.Round(expenses, 2), 2) <> Math.Round(invAmount, 2) And totLineItems <> CDec(0) Then

                        DebugPrint("Amounts are inconsistent")
                        DebugPrint(inv.InvoiceNumber & " LineItems:" & totLineItems & " Expenses:" & expenses & " InvAmount:" & invAmount)


                        Dim mult As Double = 1
                        If totLineItems <> 0 Then mult = (invAmount - expenses) / totLineItems

                        For Each lineItem As InvLineItem In inv.InvoiceLineItems
                            lineItem.Amount *= mult
                        Next

                        ' The comparison uses totLineItems, the total from before scaling. When it
                        ' differs from SummaryAmount, SummaryAmount is set to the rounded invoice
                        ' amount.
                        If Math.Round(inv.SummaryAmount, 2) <> Math.Round(totLineItems, 2) Then inv.SummaryAmount = Math.Round(invAmount, 2)

                        ' Line items are saved first, then the invoice. Both saves happen inside
                        ' the same loop pass that computed the new amounts.
                        inv.InvoiceLineItems.Save()
                        inv.Save()

                        ' The scaled amounts are summed again only to log the result; nothing here
                        ' feeds back into the data.
                        Dim test As Double = 0

                        For Each lineItem As InvLineItem In inv.InvoiceLineItems
                            test += lineItem.Amount
                        Next

                        DebugPrint("Confirming new amounts match")
                        DebugPrint(inv.InvoiceNumber & " LineItems:" & test & " Expenses:" & expenses & " InvAmount:" & invAmount)


                    End If
                End If




            Next
        End Using

    End Sub

    <CustomFunction(IsCustomFunction:=True,
                          IsVisible:=True, Description:="Updates the projects current status ID to the actual description id previously, it was being erroneously set to the statusid")>
    Private Sub UpdateProjectCurrentStatusID()


        ' The join matches on the value currently stored in fldProjectCurrentStatusID and replaces
        ' it with that status row's fldStatusDescriptionID. A project is updated whenever its
        ' stored value equals some fldStatusID.
        RunSQL("UPDATE tblProject SET fldProjectCurrentStatusID = S.fldStatusDescriptionID " &
                "FROM tblProject P INNER JOIN tblProjectStatus S ON S.fldStatusID = P.fldProjectCurrentStatusID")


    End Sub

    ''' <summary>
    ''' Finds contacts that are missing invoice defaults and fills them from the company settings.
    ''' Most values come from MyCompany1; a few come from MyCompany2. Every edit is tracked by the
    ''' context and written in a single SubmitChanges at the end.
    ''' </summary>
    <CustomFunction(IsCustomFunction:=True,
                          IsVisible:=True, Description:="Updates contacts that have never had their ContactInvoiceSettings set to default. This only happens when importing them using a utility such as Lacerte or QB sync.")>
    Private Sub FixImportedContactInvoiceSettings()

        ' Shows the progress bar at the start, before the count query below runs.
        ReportProgress("Analyzing Contact Defaults....", 1, 0)

        Using company = New MyCompany,
              OT = New PelriNorDataContext(GetSQLConnectionString(120))

            ' A contact is selected when any one of the listed nullable fields has no value.
            Dim qry = From x In OT.tblContacts
                      Where x.fldInvoiceDefaultTypeNew.HasValue = False Or
                      x.fldInvoiceDefaultLevelofDetail.HasValue = False Or
                      x.fldInvoiceTypeSource.HasValue = False Or
                      x.fldInvoiceDefaultLevelofDetail.HasValue = False


            Dim i = 0
            ' Count runs as its own query before the For Each enumerates the same query.
            Dim c = qry.Count

            For Each cont In qry
                i += 1
                DebugPrint($"Fixing Contact Invoice Settings for '{cont.fldCompanyName}'")
                ReportProgress("Analyzing Contact Defaults....", c, i)


                'set defaults
                cont.fldInvoiceDefaultTypeNew = company.MyCompany1.InvoiceDefaultTypeNew
                cont.fldInvoiceDefaultLevelofDetail = company.MyCompany1.InvoiceDefaultLevelofDetail
                cont.fldInvoiceDefaultUseLetterHead = company.MyCompany1.InvoiceDefaultUseLetterHead
                cont.fldInvoiceDefaultUseLetterheadGraphic = company.MyCompany1.InvoiceDefaultUseLetterheadGraphic
                cont.fldPrintInvoiceNumber = company.MyCompany1.PrintInvoiceNumber
                cont.fldInvoiceDefaultToBePrinted = company.MyCompany1.InvoiceDefaultToBePrinted
                cont.fldInvoiceDefaultPrintPrevBalancePayment = company.MyCompany1.InvoiceDefaultPrintPrevBalancePayment
                cont.fldInvoiceDefaultPrintAging = company.MyCompany1.InvoiceDefaultPrintAging
                cont.fldInvoiceDefaultShowSubtotal = company.MyCompany1.InvoiceDefaultShowSubtotal
                cont.fldInvoiceDefaultIncludeExpense = company.MyCompany1.InvoiceDefaultIncludeExpense
                ' The include-expense-notes default and the print-staff default come from
                ' MyCompany2, unlike the surrounding values.
                cont.fldInvoiceDefaultIncludeExpenseNotes = company.MyCompany2.InvoiceDefaultIncludeExpenseNotes
                cont.fldInvoiceInlineExpenses = company.MyCompany1.InvoiceInlineExpenses
                cont.fldInvoicePrintWorkCodes = company.MyCompany1.InvoicePrintWorkCodes
                cont.fldInvoiceDefaultLongWorkCodes = company.MyCompany1.InvoiceDefaultLongWorkCodes
                cont.fldInvoiceDefaultHeaderParagraph = company.MyCompany1.InvoiceDefaultHeaderParagraph
                cont.fldInvoiceDefaultUseClosing = company.MyCompany1.InvoiceDefaultUseClosing
                cont.fldInvoiceDefaultClosingParagraph = company.MyCompany1.InvoiceDefaultClosingParagraph
                cont.fldInvoiceDefaultDiscountDesc = company.MyCompany1.InvoiceDefaultDiscountDesc
                cont.fldInvoiceDefaultTotalLineDesc = company.MyCompany1.InvoiceDefaultTotalLineDesc
                cont.fldInvoiceDefaultTotalLineDescExp = company.MyCompany1.InvoiceDefaultTotalLineDescExp
                cont.fldinvoiceDefaultBalanceDueDesc = company.MyCompany1.invoiceDefaultBalanceDueDesc
                cont.fldInvoiceDefaultPaymentDesc = company.MyCompany1.InvoiceDefaultPaymentDesc
                cont.fldInvoiceDefaultPrevBalanceDesc = company.MyCompany1.InvoiceDefaultPrevBalanceDesc
                cont.fldinvoiceDefaultZeroAmountDesc = company.MyCompany1.invoiceDefaultZeroAmountDesc
                cont.fldInvoiceDefaultPrintHours = company.MyCompany1.InvoiceDefaultPrintHours
                cont.fldInvoiceDefaultPrintRates = company.MyCompany1.InvoiceDefaultPrintRates
                ' The print staff settings are stored on the first related ContactInformations row,
                ' so they are skipped for a contact that has no such row.
                If cont.ContactInformations.Count > 0 Then cont.ContactInformations(0).fldInvoiceDefaultPrintStaff = company.MyCompany2.InvoiceDefaultPrintStaff
                cont.fldInvoicePrintAmounts = company.MyCompany1.InvoicePrintAmounts
                cont.fldInvoiceDefaultPrintColumns = company.MyCompany1.InvoiceDefaultPrintColumns
                cont.fldInvoicePrintTimeCardNotes = company.MyCompany1.InvoicePrintTimeCardNotes
                cont.fldInvoiceDefaultToBeEmailed = company.MyCompany1.InvoiceDefaultToBeEmailed
                cont.fldInvoiceDefaultEmailFormat = company.MyCompany1.InvoiceDefaultEmailFormat
                cont.fldLateChargeEnable = company.MyCompany1.LateChargeEnable
                cont.fldLateChargeDescription = company.MyCompany1.LateChargeDescription
                cont.fldLateChargeType = company.MyCompany1.LateChargeType
                cont.fldLateChargeInterestRate = company.MyCompany1.LateChargeInterestRate
                cont.fldLateChargeFlatFee = company.MyCompany1.LateChargeFlatFee

                ' Set the sources to "From Global"
                cont.fldInvoiceBalanceDueDescSource = CInt(InvoiceSourceType.FromGlobal)
                cont.fldInvoiceBillingAddressSource = CInt(InvoiceSourceType.FromGlobal)
                cont.fldInvoiceClosingSource = CInt(InvoiceSourceType.FromGlobal)
                cont.fldInvoiceDefaultEmailSource = CInt(InvoiceSourceType.FromGlobal)
                cont.fldInvoiceDefaultIncludeExpenseNotesSource = CInt(InvoiceSourceType.FromGlobal)
                cont.fldInvoiceDescSource = CInt(InvoiceSourceType.FromGlobal)
                cont.fldinvoiceDiscountDescSource = CInt(InvoiceSourceType.FromGlobal)
                cont.fldInvoiceHeaderSource = CInt(InvoiceSourceType.FromGlobal)
                cont.fldInvoiceIncludeExpenseSource = CInt(InvoiceSourceType.FromGlobal)
                cont.fldInvoiceInlineExpensesSource = CInt(InvoiceSourceType.FromGlobal)
                cont.fldInvoiceLongWorkCodesSource = CInt(InvoiceSourceType.FromGlobal)
                cont.fldInvoicePaymentDescSource = CInt(InvoiceSourceType.FromGlobal)
                cont.fldInvoicePrevBalanceDescSource = CInt(InvoiceSourceType.FromGlobal)
                cont.fldInvoicePrintAgingSource = CInt(InvoiceSourceType.FromGlobal)
                cont.fldInvoicePrintAmountsSource = CInt(InvoiceSourceType.FromGlobal)
                cont.fldInvoicePrintColumnsSource = CInt(InvoiceSourceType.FromGlobal)
                cont.fldInvoicePrintHoursSource = CInt(InvoiceSourceType.FromGlobal)
                cont.fldInvoicePrintInvoiceNumberSource = CInt(InvoiceSourceType.FromGlobal)
                cont.fldInvoicePrintPrevBalancePaymentSource = CInt(InvoiceSourceType.FromGlobal)
                cont.fldInvoicePrintRatesSource = CInt(InvoiceSourceType.FromGlobal)
                If cont.ContactInformations.Count > 0 Then cont.ContactInformations(0).fldInvoicePrintStaffSource = CInt(InvoiceSourceType.FromGlobal)
                cont.fldInvoicePrintTimeCardNotesSource = CInt(InvoiceSourceType.FromGlobal)
                cont.fldInvoicePrintWorkCodesSource = CInt(InvoiceSourceType.FromGlobal)
                cont.fldInvoiceShowSubtotalSource = CInt(InvoiceSourceType.FromGlobal)
                cont.fldInvoiceToBePrintedSource = CInt(InvoiceSourceType.FromGlobal)
                cont.fldInvoiceTotalLineDescExpSource = CInt(InvoiceSourceType.FromGlobal)
                cont.fldInvoiceTotalLineDescSource = CInt(InvoiceSourceType.FromGlobal)
                ' Once fldInvoiceTypeSource is set, and as long as the copied company defaults are
                ' non-null, the contact no longer matches the query's filter on later runs.
                cont.fldInvoiceTypeSource = CInt(InvoiceSourceType.FromGlobal)
                cont.fldInvoiceUseClosingSource = CInt(InvoiceSourceType.FromGlobal)
                cont.fldInvoiceUseHeaderSource = CInt(InvoiceSourceType.FromGlobal)
                cont.fldInvoiceUseLetterheadGraphicSource = CInt(InvoiceSourceType.FromGlobal)
                cont.fldInvoiceUseLetterheadSource = CInt(InvoiceSourceType.FromGlobal)
                cont.fldInvoiceZeroAmountDescSource = CInt(InvoiceSourceType.FromGlobal)
                cont.fldLateChargeDescriptionSource = CInt(InvoiceSourceType.FromGlobal)
                cont.fldLateChargeEnableSource = CInt(InvoiceSourceType.FromGlobal)
                cont.fldLateChargeTypeSource = CInt(InvoiceSourceType.FromGlobal)

            Next

            ' The status text covers the single SubmitChanges call, which writes every contact
            ' changed in the loop.
            DisplayStatusText("Processing... Please Wait...")

            SubmitChanges(OT)
        End Using
    End Sub


    <CustomFunction(IsCustomFunction:=True,
                          IsVisible:=True, Description:="This routine scans for and fixes timecards that are marked as invoiced, but their invoice no longer exists.")>
    Private Sub FixOrphanedTimeCardInvoiceIDs()

        ' Shows the progress bar at its midpoint, because all the work is one SQL statement.
        ReportProgress("Searching for orphaned records...", 2, 1)

        ' A timecard is reset when its invoice ID is non-null and non-zero but matches no row in
        ' tblInvoice. The IsNull test keeps timecards with a null or zero invoice ID out of the
        ' update.
        RunSQL("UPDATE tblTimeCard SET fldTimeCardInvoiceID = 0, fldTimeCardInvoiceCodeID = 4, fldTimeCardInvoiced = 0 " &
               "WHERE fldTimeCardInvoiceID NOT IN (SELECT fldInvoiceID FROM tblInvoice) AND IsNULL(fldTimeCardInvoiceID , 0) <> 0")

    End Sub

    ''' <summary>
    ''' For Paid In Full invoices that still show a balance, the amount is recomputed from the
    ''' applied payments. Line items are then redistributed so that they plus expenses match the new
    ''' amount.
    ''' </summary>
    <CustomFunction(IsCustomFunction:=True,
                          IsVisible:=True, Description:="This looks for and fixes Paid In Full invoices that have a balance. This was an issue early on when converting invoices to the new system.")>
    Private Sub ExaminePaidInFullInvoices()

        ReportProgress("Validating Status....", 1, 0)

        Using man As New InvoiceManager(InvoiceManager.Optimization_Type.None)
            ' The balance is rounded to cents, so residues below half a cent do not select an
            ' invoice. ToList materializes the matches before any invoice is modified or saved.
            Dim listOfInvoices = (From x In man Where
                                  x.InvoiceStatus = InvoiceManager.InvoiceStatus.Paid_In_Full And
                                  CDbl(Math.Round(x.Balance, 2)) <> CDec(0)).ToList


            Dim i As Integer = 0
            Dim c As Integer = listOfInvoices.Count

            For Each inv In listOfInvoices
                i += 1
                ReportProgress("Validating Status....", c, i)

                ' The amount is rebuilt from payments. Example: payments 500, discount 20, finance
                ' charge 30 give an amount of 450.
                inv.Amount = inv.AppliedPaymentsAmount - inv.Discount - inv.FinanceChargeAmount

                ' Line items are redistributed only when the invoice has timecards, the amount
                ' left after expenses is positive, and line items exist. Otherwise only the new
                ' Amount is set, and it is not saved here.
                If inv.InvoiceTimeCards.Count > 0 AndAlso
                    inv.Amount - inv.ExpenseMileageAmount > 0 AndAlso
                    inv.InvoiceLineItems IsNot Nothing AndAlso
                    inv.InvoiceLineItems.Count > 0 Then

                    Dim totLineAmount As Double = 0
                    Dim correctTotal As Double = inv.Amount - inv.ExpenseMileageAmount
                    Dim mult As Double = 0

                    For Each col As InvLineItem In inv.InvoiceLineItems
                        totLineAmount += col.Amount
                    Next

                    If totLineAmount <> 0 Then
                        ' Proportional case. Example: amount 450, expenses 50, so correctTotal =
                        ' 400; items 100 and 100 give mult = 400 / 200 = 2, and the items become
                        ' 200 and 200. The log shows 200%.
                        mult = correctTotal / totLineAmount
                        DebugPrint($"Adjusting line item amounts for inv #{inv.InvoiceNumber} by {Math.Round(mult * 100, 2)}%")
                        For Each col As InvLineItem In inv.InvoiceLineItems
                            col.Amount *= mult
                        Next
                    Else
                        ' When the line items total zero, the correct total is spread by quantity.
                        ' Example: quantities 1 and 3 with correctTotal 400 give 100 and 300. If
                        ' the quantities sum to zero or less, each item gets an equal share, 200
                        ' apiece.
                        Dim totalQty As Double = 0
                        totalQty = inv.InvoiceLineItems.Sum(Function(j) j.Quantity)
                        DebugPrint($"Adjusting line item amounts using overall quantity for inv #{inv.InvoiceNumber}")
                        For Each col As InvLineItem In inv.InvoiceLineItems
                            If totalQty > 0 Then
                                col.Amount = correctTotal / totalQty * col.Quantity
                            Else
                                col.Amount = correctTotal / inv.InvoiceLineItems.Count
                            End If
                        Next
                    End If

                    inv.InvoiceLineItems.Save()
                    inv.Save()
                End If
            Next
        End Using

        ' Clears the status text once every selected invoice has been handled.
        CloseStatusText()

    End Sub


    ''' <summary>
    ''' Fills every null or empty invoice billing description with the company's summary invoice
    ''' description, in RTF form. All invoices share the same text, and the changes are committed
    ''' once through SubmitChanges.
    ''' </summary>
    <CustomFunction(IsCustomFunction:=True,
                          IsVisible:=True, Description:="Updates all invoices to eliminate the possibility of having a null value in the Billing Description field.")>
    Private Sub UpdateNullBillingDescFields()

        Using OT = New PelriNorDataContext(GetSQLConnectionString(120))

            Dim qry = From x In OT.tblInvoices Where x.fldInvoiceBillingDesc Is Nothing Or x.fldInvoiceBillingDesc = ""
            ' First throws if tblMyCompanyInfos has no rows, so no invoice is touched in that
            ' case.
            Dim defaultText = OT.tblMyCompanyInfos.First.fldQBSummaryInvDescription

            ' The default is converted once, before the loop, and only when it is not already RTF.
            ' Each invoice then receives the same stored text.
            If Not IsTextRTF(defaultText) Then defaultText = ConvertToRTF(defaultText, "", 0)

            Dim i = 0
            Dim c = qry.Count

            For Each inv In qry
                i += 1
                ReportProgress("Billing Descriptions....", c, i)
                DebugPrint("Updating null BillingDesc for invoice #" & inv.fldInvoiceNumber)
                inv.fldInvoiceBillingDesc = defaultText
            Next

            SubmitChanges(OT)

        End Using

    End Sub

    <CustomFunction(IsCustomFunction:=True,
                          IsVisible:=True, Description:="This routine removes the timestamp from the Invoice Date. The timestamp was causing issues inside of many billing reports.")>
    Private Sub UpdateInvoiceDates()

        ' In SQL Server, CONVERT style 101 produces a ten-character date-only string. Storing it
        ' back into the date column sets the time to midnight. The WHERE clause compares the
        ' column with that string, so only rows that carry a time part are rewritten.
        RunSQL("UPDATE tblInvoice SET fldInvoiceDate = CONVERT(varchar(10), fldInvoiceDate, 101) WHERE fldInvoiceDate <> CONVERT(varchar(10), fldInvoiceDate, 101)")

    End Sub

    ''' <summary>
    ''' Writes default subject and body text for the account-password email into company info. It
    ''' does this only where the subject is still null, so text already set is kept.
    ''' </summary>
    <CustomFunction(IsCustomFunction:=True,
                          IsVisible:=True, Description:="Sets the default values for the DropFolder.net messages.")>
    Private Sub UpdateNullDFPasswordData()

        ' The values are placed inside single-quoted SQL literals by String.Format. Any single
        ' quote added to the subject or body would end the literal early and break the statement.
        Dim sql = "UPDATE tblMyCompanyInfo2 SET DFPasswordSubject = '{0}', DFPasswordBody = '{1}' WHERE DFPasswordSubject IS NULL"

        Dim subj = "Your DropFolder.net Account Information"
        ' The double-angle-bracket tokens are stored as literal text. Lines are separated with
        ' CRLF.
        Dim body = "Welcome to DropFolder.net!" & vbCrLf & vbCrLf &
                   "<<MyCompanyName>> has created a DropFolder.net account on your behalf." & vbCrLf &
                   "DropFolder.net makes it easy to send and receive files securely between two parties." & vbCrLf & vbCrLf &
                   "Your user name is your email address (the one this email was sent to)" & vbCrLf &
                   "Your new temporary Password is : <<DFNetPassword>>" & vbCrLf &
                   "Please note that your password is case sensitive." & vbCrLf &
                   "You will be required to change your password on your first login." & vbCrLf & vbCrLf &
                   "To login please visit :" & vbCrLf &
                   "https://www.DropFolder.net"

        RunSQL(String.Format(sql, subj, body))

    End Sub

    <CustomFunction(IsCustomFunction:=True,
                          IsVisible:=True, Description:="When the invoice conversion process is run more than once, the line items on each invoice would be duplicated. This removes those duplicate line items.")>
    Private Sub FixDupLineItems()

        ' Deletes every line item that no timecard references, meaning the LEFT JOIN finds no
        ' timecard row. Expense-type line items are excluded, since they are kept whether or not a
        ' timecard refers to them.
        RunSQL("DELETE L FROM InvoiceLineItems L LEFT JOIN tblTimeCard TC ON L.LineItemID = TC.LineItemID WHERE TC.fldTimeCardID IS NULL AND L.LineItemTypeID <> " & CInt(InvLineItem.LineItemType.Expense))

    End Sub

    ''' <summary>
    ''' Moves amounts stored in the discount field into the finance charge field, then clears the
    ''' discount field.
    ''' </summary>
    <CustomFunction(IsCustomFunction:=True,
                          IsVisible:=True, Description:="This ensures that the finance charge field has been populated, then sets the discount field to 0")>
    Private Sub ExamineLateFees()

        ' Copies the discount into the finance charge only where the finance charge is null or
        ' zero, so existing finance charges are not overwritten.
        RunSQL("UPDATE tblInvoice SET fldFinanceChargeAmount = fldInvoiceDiscount WHERE fldInvoiceDiscount > 0 AND IsNull(fldFinanceChargeAmount,0) = 0")
        ' Must run after the copy above; in the other order, the discount values would be zeroed
        ' before they could be copied. This statement clears every positive discount, including
        ' those whose finance charge was already set.
        RunSQL("UPDATE tblInvoice SET fldInvoiceDiscount = 0 WHERE fldInvoiceDiscount > 0")

    End Sub

    ''' <summary>
    ''' Adds every AutoText default from GetAutotextDefaults whose Type and Key pair is not already
    ''' present. Existing entries are never changed, and all additions are saved once at the end.
    ''' </summary>
    <CustomFunction(IsCustomFunction:=True, IsVisible:=True, Description:="Populates the AutoText table with default values")>
    Private Sub PopulateDefaultAutoTextValues()
        Using man As New AutoTextManager
            Dim xOut As XElement = GetAutotextDefaults()
            ' Each child element must have Type, Key, Value and Description children, and Type
            ' must parse as an integer. Otherwise reading it throws.
            Dim items As IEnumerable(Of XElement) = xOut.Elements()

            Dim i As Integer = 0
            Dim c As Integer = items.Count
            For Each xItem As XElement In items
                i += 1
                ReportProgress("Populating AutoText Defaults....", c, i)

                ' The match requires both the type ID and the key to be equal. The same key under
                ' a different type is therefore treated as new.
                If man.Find(Function(j) j.TypeID = CInt(xItem.Element("Type").Value) And j.Key = xItem.Element("Key").Value) Is Nothing Then
                    Dim ent As AutoTextEntry = man.AddNew
                    ent.Key = xItem.Element("Key").Value
                    ent.Value = xItem.Element("Value").Value
                    ent.Description = xItem.Element("Description").Value
                    ent.TypeID = CType(Integer.Parse(xItem.Element("Type").Value), AutoTextEntry.AutoTextType)
                    ent.EmployeeID = 0
                    ' New entries are created global and enabled.
                    ent.IsGlobal = True
                    ent.Enabled = True
                End If
            Next

            ' A single Save writes all entries added during the loop.
            man.Save()
        End Using
    End Sub

End Class
