' This file contains portions of the Invoice class
Partial Public Class Invoice
    Inherits ManagedDTO
    Implements IComparable(Of Invoice)
    Implements IQbRefItem

#Region "Methods"
    Public Function GetPreviousBalance() As Double
        Dim aging As New Aging(Me.ContactID, Me.dtDate, Me.InvoiceID)
        ' AgingTotal is read before the aging object is disposed.
        Dim value As Double = aging.AgingTotal
        aging.Dispose()
        Return value

    End Function
    Public Sub ValidateSummaryAmount()
        ' Sum all the line items.
        Me.SummaryAmount = Me.InvoiceLineItems.Sum(Function(x) x.Amount)

    End Sub
    Public Sub ValidateAmount()
        ' Add the summary, expense and mileage amounts.
        Me.Amount = Me.SummaryAmount + Me.ExpenseMileageAmount + Me.PrimarySalesTaxAmount + Me.SecondarySalesTaxAmount

    End Sub
    Public Sub ValidateStatus()
        ' If the invoice is saved as final but not paid and the amount turns to 0 then the invoice should be written off.

        If Me.Invoice_Total <> 0 Then
            If Me.Invoice_Total = Me.AppliedPaymentsAmount Then
                ' A non-credit-memo invoice settled entirely by credit memos counts as written
                ' off, not paid.
                If Me.AppliedPaymentsAmount = Me.AppliedCreditMemos AndAlso Not Me.IsCreditMemo Then 'invoice balance = credit memo
                    Me.InvoiceStatus = InvoiceManager.InvoiceStatus.Written_Off
                Else
                    Me.InvoiceStatus = InvoiceManager.InvoiceStatus.Paid_In_Full
                End If
            ElseIf Me.AppliedPaymentsAmount <> 0 Then
                Me.InvoiceStatus = InvoiceManager.InvoiceStatus.Partial_Paid
            ElseIf Me.InvoiceStatus <> InvoiceManager.InvoiceStatus.In_Process AndAlso Me.InvoiceStatus <> InvoiceManager.InvoiceStatus.Review Then
                Me.InvoiceStatus = InvoiceManager.InvoiceStatus.Final

            End If
        Else

            ' A zero total with a nonzero amount on a Final invoice means the amount was
            ' cancelled, so the invoice is written off. A Written_Off invoice whose amount
            ' returns to zero goes back to Final.
            If Me.InvoiceStatus = InvoiceManager.InvoiceStatus.Final AndAlso Me.Amount <> 0 Then
                Me.InvoiceStatus = InvoiceManager.InvoiceStatus.Written_Off
            ElseIf Me.InvoiceStatus = InvoiceManager.InvoiceStatus.Written_Off AndAlso Me.Amount = 0 Then
                Me.InvoiceStatus = InvoiceManager.InvoiceStatus.Final
            End If

        End If

    End Sub

    Public Sub ValidateLineItems()
        ' If there are not associated time cards then the summary amount is the amount for the first line item.

        If Me.InvoiceTimeCards.Count = 0 AndAlso Me.InvoiceTypeNew <> InvoiceManager.InvoiceType.Custom_Invoice Then
            ' Without time cards, the first line item carries the whole summary amount on a
            ' non-custom invoice. Other line items are left unchanged.
            Me.InvoiceLineItems(0).Amount = Me.SummaryAmount

        Else
            For Each lineItem In Me.InvoiceLineItems

                ' Associations are refreshed first so the sums use the current time cards.
                lineItem.RefreshAssociatedTimeCards()
                ' Line items with no associated time cards keep their amount and quantity.
                If lineItem.AssociatedTimeCards.Count > 0 Then
                    lineItem.Amount = lineItem.AssociatedTimeCards.Sum(Function(x) x.BillableAmountPlusOverRide)
                    lineItem.Quantity = lineItem.AssociatedTimeCards.Sum(Function(x) x.BillableTimeWithMarkups)
                End If

            Next
        End If

        ' The order matters: the saved line items feed the summary, and the summary and
        ' taxable values feed the tax.
        Me.InvoiceLineItems.Save()
        ValidateSummaryAmount()
        ValidateSalesTax()
        RaiseEvent RefreshRequired()
    End Sub

    ''' <summary>
    ''' When LegacyTaxRequired is set, both tax amounts are left as they are.
    ''' </summary>
    Public Sub ValidateSalesTax()
        ' Validate the sales tax.
        ' Calculate the primary tax
        If Not Me.LegacyTaxRequired Then
            If Me.TaxRate <> 0 Then
                ' Calculate tax on the Taxable columns.
                Me.PrimarySalesTaxAmount = Math.Round(Math.Round(Me.TaxableTime + Me.TaxableExpense + TaxableDiscount, 2) * Me.TaxRate, 2, MidpointRounding.AwayFromZero)
            Else
                ' Make sure tax is not owed but does not exceed 0.
                If Not Me.IsCreditMemo Then
                    ' Credit memos keep their existing tax when the rate is zero.
                    Me.PrimarySalesTaxAmount = 0.0
                End If
            End If
            ' Calculate secondary tax.

            If Me.TaxRate2 <> 0 Then
                ' Calculate tax on the Taxable columns.
                Me.SecondarySalesTaxAmount = Math.Round(Math.Round(Me.TaxableTime + Me.TaxableExpense + TaxableDiscount, 2) * Me.TaxRate2, 2, MidpointRounding.AwayFromZero)
            Else
                ' Make sure tax is not owed but does not exceed 0.
                If Not Me.IsCreditMemo Then
                    Me.SecondarySalesTaxAmount = 0.0
                End If
            End If

        End If
    End Sub

    Public Sub ValidateBalance()
        If Not Me.IsCreditMemo Then
            If Me.Invoice_Total < Me.AppliedPaymentsAmount Then
                ' If the total falls below the payments, a negative discount is reset to the
                ' largest one that still covers them. Otherwise the finance charge is raised
                ' to close the gap.
                If Me.Discount < 0 Then
                    Dim MaxDiscount = Me.FindMaxDiscount()
                    Me.errorStack.Add("Discount was changed to " & MaxDiscount.ToString("c2") & ".")
                    Me.Discount = MaxDiscount
                Else
                    ' Example: payments 500, amount 480, discount 0 gives a finance charge of
                    ' 20.
                    Dim maxFinanceCharge = Me.AppliedPaymentsAmount - Me.Amount - Me.Discount
                    Me.errorStack.Add("Finance Charge was changed to " & maxFinanceCharge.ToString("c2") & ".")
                    Me.FinanceChargeAmount = maxFinanceCharge
                End If
            Else
                ' BalanceTotal and SendErrors run only in this branch. Messages from the
                ' branch above stay in errorStack.
                Me.BalanceTotal = Me.Invoice_Total - Me.AppliedPaymentsAmount

                ' A written-off invoice whose amount returned to zero is re-evaluated, which
                ' sets it back to Final.
                If (Me.InvoiceStatus = InvoiceManager.InvoiceStatus.Written_Off AndAlso Me.Amount = 0) Then
                    ValidateStatus()
                End If

                ' Let the user know if their error is the result of applied payments.
                If errorStack.Count > 0 Then
                    If (Me.AppliedPaymentsAmount > 0) Then
                        ' Inserted at index 0 so this explanation comes before any earlier
                        ' messages.
                        Me.errorStack.Insert(0, "Invoice cannot be less than the " & Me.AppliedPaymentsAmount.ToString("c2") & " of payments applied to it.")
                    Else
                        Me.errorStack.Insert(0, "Invoice cannot be negative. Use a credit memo instead.")
                    End If
                End If

                SendErrors()

            End If
        End If

    End Sub
    Public Sub UpdateToPortal2()

        RaiseEvent UpdateInvoiceToPortal2(Me)
    End Sub

    Private Function FindMaxDiscount() As Double
        ' Finance charge and applied payments are calculated for the invoice.
        ' Find the highest discount based on the matching amounts.
        Dim maxDiscount As Double

        If CombinedTaxRate <> 0.0 Then
            Dim temp = Me.AppliedPaymentsAmount - Me.FinanceChargeAmount - Me.SummaryAmount - ExpenseMileageAmount

            ' Calculate amount for time and expenses.
            Dim timeAndExpense As Double = Me.TaxableTime + Me.TaxableExpense

            ' With tax before discount the tax is fixed on time and expense alone, so the
            ' discount is the remaining gap less that tax.
            If Me.TaxBeforeDiscount Then
                ' Subtract the sales tax.
                maxDiscount = temp - Math.Round(timeAndExpense * CombinedTaxRate, 2, MidpointRounding.AwayFromZero)

            Else

                ' Start calculating the discount based on two formulas.

                ' Get the starting discount which should be very close to the actual discount.
                Dim discount As Double = (temp - timeAndExpense * CombinedTaxRate) / (1 + CombinedTaxRate)
                ' The discount above solves total = payments when tax falls on time, expense
                ' and discount together. Example: rate 0.10, summary 1000 all taxable, no
                ' expense or finance charge, payments 880 gives (-120 - 100) / 1.1 = -200, and
                ' 1000 - 200 + 80 = 880. This lambda reads discount when it is called, not
                ' when it is defined.
                Dim startingTaxOnDiscount = Function() CombinedTaxRate * discount

                ' Calculate taxOnDiscount to make sure it still matches.
                discount += CombinedTaxRate * discount - CombinedTaxRate * startingTaxOnDiscount()

                ' Round discount, but not the taxOnDiscount.
                discount = Math.Round(discount, 2, MidpointRounding.AwayFromZero)

                ' Calculate the invoice total for the current discount.
                Dim currentTotal = Function() Me.FinanceChargeAmount + Me.SummaryAmount + Me.ExpenseMileageAmount + discount + Math.Round((timeAndExpense + discount) * CombinedTaxRate, 2, MidpointRounding.AwayFromZero)

                ' Start adjusting the price based on the difference between the amount and the total.
                ' We are doing it in both directions to prevent infinte loops. If the prics goes up 
                ' or down too far we assume the formula went in the wrong direction.
                Do Until currentTotal() >= Me.AppliedPaymentsAmount OrElse discount >= 0
                    ' Tax is rounded to cents, so an exact match may not exist. Step up a cent
                    ' at a time until the total reaches the payments or the discount reaches
                    ' zero.
                    discount = discount + 0.01
                Loop

                ' Then step back down until the total no longer exceeds the payments.
                ' currentTotal is re-evaluated with each new discount.
                Do While currentTotal() > Me.AppliedPaymentsAmount
                    discount = discount - 0.01
                Loop

                maxDiscount = discount
            End If
        Else
            ' Without tax the discount is the gap between payments and the amount plus finance
            ' charge.
            maxDiscount = Me.AppliedPaymentsAmount - Me.Amount - Me.FinanceChargeAmount
        End If

        Return maxDiscount
    End Function

    ''' <summary>
    ''' The total here comes from the passed time cards rather than the saved ones. Line items
    ''' without time cards are added at their stored amounts. A positive result is the amount
    ''' still owed after payments.
    ''' </summary>
    Public Function PreviewBalance(ByVal tc As List(Of TimeCard)) As Double
        ' The balance is not calculated until after the time cards are changed.  
        ' The system assumes the time cards will be saved before the balance is checked.  
        ' This will enable the user to change time card and calculate the balance before they are saved.

        ' Calculate time amount.
        Dim timeAmount As Double = tc.Sum(Function(x) x.BillableAmountPlusOverRide) + Me.InvoiceLineItems.Where(Function(x) Not x.HasTimeCards).Sum(Function(x) x.Amount)

        ' Calculate expense amount.
        Dim expenseAmount As Double
        ' An ExpenseOverride of 2 uses the override amount, and any other value sums the
        ' cards.
        If Me.ExpenseOverride <> 2 Then
            expenseAmount = tc.Sum(Function(x) x.ExpenseMileageAmount)
        Else
            expenseAmount = Me.ExpenseOverrideAmount
        End If

        ' Calculate tax amount.
        Dim taxAmount As Double = 0.0
        If Me.CombinedTaxRate <> 0.0 Then
            ' Calculate amount for time and expenses.
            Dim timeAndExpense As Double = tc.Where(Function(x) x.IsTaxable).Sum(Function(x) x.BillableAmountPlusOverRide)
            If Me.ExpenseOverride = 2 Then
                ' Add Expense override to taxable amount.
                timeAndExpense += Me.ExpenseOverrideAmount
            Else
                ' Add Expense items to expense amount.
                timeAndExpense += tc.Sum(Function(x) x.ExpenseItems.Where(Function(y) y.Billable AndAlso y.IsTaxable).Sum(Function(y) Convert.ToDouble(y.Amount) + y.MarkupAmount))
                timeAndExpense += tc.Sum(Function(x) x.MileageItems.Where(Function(y) y.Billable AndAlso y.IsTaxable).Sum(Function(y) y.Amount))
            End If
            timeAndExpense += Me.TaxableDiscount

            timeAndExpense = Math.Round(timeAndExpense, 2)
            ' One rounding at the combined rate is used, unlike ValidateSalesTax.
            taxAmount = Math.Round(timeAndExpense * Me.CombinedTaxRate, 2, MidpointRounding.AwayFromZero)

        End If

        ' Calculate the amount owed based on the applied payments and finance charge.
        Return timeAmount + expenseAmount + taxAmount + Me.Discount + Me.FinanceChargeAmount - Me.AppliedPaymentsAmount

    End Function

    Public Function PreviewBalance(ByVal e As ExpenseLineItemManager, ByVal m As MileageLineItemManager)
        ' The balance is not calculated until after the expenses or mileage are changed.  
        ' The system assumes the expenses and mileage will be saved before the balance is checked.  
        ' This enables the user to add expenses and mileage and see the new balance before they are saved.
        Dim expenseAmount As Double
        ' Calculate expense amount.
        If Me.ExpenseOverride <> 2 Then
            ' An ExpenseOverride of 2 uses the override amount, and any other value sums
            ' billable items.
            expenseAmount = e.Where(Function(x) x.Billable).Sum(Function(x) Convert.ToDouble(x.Amount) + x.MarkupAmount) + m.Where(Function(x) x.Billable).Sum(Function(x) x.Amount)
        Else
            expenseAmount = Me.ExpenseOverrideAmount
        End If

        ' Calculate tax amount.
        Dim taxAmount As Double = 0.0
        If Me.CombinedTaxRate <> 0.0 Then
            ' Calculate amount for time and expenses.
            Dim timeAndExpense As Double = Me.TaxableTime
            If Me.ExpenseOverride = 2 Then
                ' Add Expense override to taxable amount.
                timeAndExpense += Me.ExpenseOverrideAmount
            Else
                ' Add Expense items to expense amount.
                timeAndExpense += e.Where(Function(x) x.Billable AndAlso x.IsTaxable).Sum(Function(x) Convert.ToDouble(x.Amount) + x.MarkupAmount)
                timeAndExpense += m.Where(Function(x) x.Billable AndAlso x.IsTaxable).Sum(Function(x) x.Amount)
            End If
            timeAndExpense += Me.TaxableDiscount

            timeAndExpense = Math.Round(timeAndExpense, 2)
            taxAmount = Math.Round(timeAndExpense * Me.CombinedTaxRate, 2, MidpointRounding.AwayFromZero)

        End If

        ' Calculate the amount owed based on the applied payments and finance charge.
        Return Me.SummaryAmount + expenseAmount + taxAmount + Me.Discount + Me.FinanceChargeAmount - Me.AppliedPaymentsAmount

    End Function

    ' Time Cards On Invoice
    Public Sub BeginUpdateTimeCards()

        ' Save all time cards before the edits.
        Me.RefreshTimeCards()
        _TimeCardsBeforeEdit = Me.InvoiceTimeCards.ToList

    End Sub

    Public Sub EndUpdateTimeCards()

        ' Nothing happens unless BeginUpdateTimeCards took a snapshot first.
        If _TimeCardsBeforeEdit IsNot Nothing Then
            ' Refresh all time cards.
            Me.RefreshTimeCards()

            ' Get the dictionary for the before and after time cards
            Dim b = _TimeCardsBeforeEdit.ToDictionary(Function(x) x.TimeCardID, Function(x) x.BillableAmountPlusOverRide)
            Dim a = Me.InvoiceTimeCards.ToDictionary(Function(x) x.TimeCardID, Function(x) x.BillableAmountPlusOverRide)

            ' Check for a new invoice.
            If Me.InvoiceTimeCards.Count = 0 AndAlso Not {1, 9, 10}.Contains(CInt(nz(Me.InvoiceTable.fldInvoiceTypeNewID, LinqLayer.InvoiceManager.InvoiceType.Summary_Invoice))) Then
                ' When no time cards remain and the stored type is not one of the listed IDs,
                ' the invoice becomes a summary invoice. A null type counts as summary.
                Me.InvoiceTypeNew = LinqLayer.InvoiceManager.InvoiceType.Summary_Invoice
            End If

            ' Get the diff of time card ids in the before and after list of time cards.
            ' Create new line items for new time cards.
            Dim timecardDiff As New List(Of Integer)

            ' Check combobox invoice type, unless it's a custom invoice.
            If Me.InvoiceTypeNew <> LinqLayer.InvoiceManager.InvoiceType.Custom_Invoice Then
                ' Compare the members of the list before the edit with the list after the edit.
                ' Compare before and after lists
                timecardDiff = Me.GetTimeCardDiff(_TimeCardsBeforeEdit, Me.InvoiceTimeCards)
            End If

            ' Check for a change in the billable amount.
            Dim NeedsValidate As Boolean = False

            ' Amounts are compared only when no card was added, removed or moved. The totals
            ' are checked first, then each card.
            If timecardDiff.Count = 0 Then
                If b.Sum(Function(x) x.Value) <> a.Sum(Function(x) x.Value) Then
                    NeedsValidate = True
                Else
                    For Each tc In a
                        If Not b.ContainsKey(tc.Key) OrElse tc.Value <> b(tc.Key) Then NeedsValidate = True
                        If NeedsValidate Then Exit For
                    Next
                End If
            End If

            If timecardDiff.Count > 0 Then
                ' Assign the new time cards to an existing or new line item.
                Me.CreateLineItems(Me.InvoiceTypeNew, Me.LevelOfDetail, timecardDiff.ToArray)

                ' When every time card was removed, the summary amount is cleared.
                If b.Count > 0 AndAlso a.Count = 0 Then
                    Me.SummaryAmount = 0.0
                End If
            ElseIf NeedsValidate Then
                ' Amount-only changes rebuild the existing line items without creating new
                ' ones.
                Me.ValidateLineItems()

            End If

            ValidateAmount()
            ' Clearing the snapshot makes a second EndUpdateTimeCards call do nothing until
            ' BeginUpdateTimeCards runs again.
            _TimeCardsBeforeEdit = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Returns removed IDs first, then added ones and ones whose work code, project, employee
    ''' or date changed. A change in amount alone is not counted. EndUpdateTimeCards checks
    ''' amounts separately. Duplicate TimeCardIDs make ToDictionary throw.
    ''' </summary>
    Public Function GetTimeCardDiff(ByVal before As List(Of TimeCard), ByVal after As List(Of TimeCard)) As List(Of Integer)
        Dim diff As New List(Of Integer)
        Dim b = before.Select(Function(x) New With {x.TimeCardID, x.WorkCodeID, x.ProjectID, x.EmployeeID, x.TimeCardDate, .Amount = x.BillableAmountPlusOverRide}).ToDictionary(Function(x) x.TimeCardID)
        Dim a = after.Select(Function(x) New With {x.TimeCardID, x.WorkCodeID, x.ProjectID, x.EmployeeID, x.TimeCardDate, .Amount = x.BillableAmountPlusOverRide}).ToDictionary(Function(x) x.TimeCardID)
        ' Determine time cards that were removed
        For Each tc In b
            ' Add removed timecards to the diff list.
            If Not a.ContainsKey(tc.Key) Then diff.Add(tc.Key)
        Next

        ' Determine time cards that were added or edited.
        For Each tc In a
            If Not b.ContainsKey(tc.Key) Then
                ' Add new time cards to the diff list.
                diff.Add(tc.Key)
            ElseIf _
                tc.Value.WorkCodeID <> b(tc.Key).WorkCodeID OrElse
                tc.Value.ProjectID <> b(tc.Key).ProjectID OrElse
                tc.Value.EmployeeID <> b(tc.Key).EmployeeID OrElse
                tc.Value.TimeCardDate <> b(tc.Key).TimeCardDate Then

                ' Add edited time cards, if the work code, project, employee or date changed, to the diff list.
                diff.Add(tc.Key)
            End If
        Next

        Return diff
    End Function

    Public Sub UpdateExpenses()
        ' Called when mileage and/or expenses are edited.
        Me.RefreshExpenseMileageItems()
        ' Tax runs before Amount because Amount includes both taxes.
        Me.ValidateSalesTax()
        Me.ValidateAmount()

    End Sub
    Public Sub CalculateLateFee()
        ' The flat-fee flag is read after the recalculation so it matches the new charge.
        FinanceChargeAmount = LateCharges.ReCalculateInvoicesLateCharges(Me.InvoiceDate)
        Me.FinanceChargeIsFlatFee = LateCharges.IsFlatFeeCalculated
        LateCharges.Save()

        ' Only a positive charge counts as a late charge.
        HasLateCharge = FinanceChargeAmount > 0.0
    End Sub
#End Region

End Class
