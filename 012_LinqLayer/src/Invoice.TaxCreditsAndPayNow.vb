' Extends Invoice with derived amounts for balances, credit memos and sales tax, plus print,
' portal and pay-now settings kept in the InvoiceTable row. Most getters read an InvoiceTable
' column and fall back to a default through Nz when it is empty. Most setters write only when the
' value differs or the column is still empty, so a first assignment stores the default explicitly.
' Tax rates are looked up from the contact's tax region the first time they are needed and then
' kept on the row. The taxable time, expense and discount properties build the base those rates
' apply to. A type change resets the level of detail, and a level change rebuilds the line items.
Imports System.Math

Partial Public Class Invoice
    Inherits ManagedDTO
    Implements IComparable(Of Invoice)
    Implements IQbRefItem


#Region "Properties"

    Public ReadOnly Property AccountNumber() As String
        Get
            ' Reads the contact's stored account number, using "999999" when there is none, and
            ' appends " - " and the company name, e.g. "A100 - " & CompanyName.
            Return Nz(DLookup("fldAccountNumber", "tblContacts", "fldContactID = " & ContactID), "999999") & " - " & CompanyName
        End Get
    End Property

    ''' <summary>
    ''' The property name is used as the accumulator, so the total starts at 0 on each read and is
    ''' rebuilt from the current items every time.
    ''' </summary>
    Public ReadOnly Property ExpenseMileageAmount() As Double
        Get
            ' An ExpenseOverride of 2 replaces the itemised total with the fixed override amount;
            ' otherwise only billable expense items (amount plus markup) and billable mileage
            ' items are added.
            If ExpenseOverride = 2 Then
                ExpenseMileageAmount = ExpenseOverrideAmount
            Else
                For Each expItem In ExpenseItems
                    If expItem.Billable Then
                        ExpenseMileageAmount += CDbl(expItem.Amount) + expItem.MarkupAmount
                    End If
                Next
                For Each mileItem In MileageItems
                    If mileItem.Billable Then
                        ExpenseMileageAmount += mileItem.Amount
                    End If
                Next
            End If
            ' Uses Math.Round's default midpoint handling, unlike the AwayFromZero rounding used
            ' for the tax columns below. Example: expense 100 with markup 10 plus mileage 25.50
            ' gives 135.50.
            ExpenseMileageAmount = Round(ExpenseMileageAmount, 2)
        End Get
    End Property

#Region " Totals "


    ''' <summary>
    ''' returns Total Balance Due
    ''' </summary>
    ''' <value></value>
    Public ReadOnly Property BalanceDueNow() As Double
        Get
            ' Starts from the invoice total, e.g. Invoice_Total 500 with 200 in applied payments
            ' gives 300 when the previous balance is not printed.
            BalanceDueNow = Invoice_Total
            ' When the previous balance and payments are printed, they are added to the total
            ' instead of subtracting this invoice's applied payments.
            If Me.PrintPreviousBalancePayment Then
                BalanceDueNow += PreviousBalance
                BalanceDueNow += PaymentsString
            Else
                BalanceDueNow -= AppliedPaymentsAmount
            End If
        End Get
    End Property

#Region "Credits"

    ''' <summary>
    ''' Either a negative summary amount or an explicit Credit_Memo type marks a credit memo, so a
    ''' regular invoice type with a negative total still counts as one.
    ''' </summary>
    Public ReadOnly Property IsCreditMemo() As Boolean
        Get
            Return Me.SummaryAmount < 0 OrElse Me.InvoiceTypeNew = InvoiceManager.InvoiceType.Credit_Memo
        End Get
    End Property

    ''' <summary>
    ''' actual amount of the credit memo
    ''' </summary>
    ''' <value></value>
    Public ReadOnly Property RemainingCredit() As Double
        Get
            'for an actual Credit Memo (not a Credit Entry in A/R Batch Manager)
            Dim totalAppliedToCM As Double = Nz(DLookup("SUM(fldPIAmount)", "tblPaymentInvoice", "fldPICreditMemoID = " & Me.InvoiceID), 0)
            ' The credit memo's own total is used, so the credit is not counted twice (which would
            ' raise the invoice's amount due by the credit memo total).
            Return Abs(Me.Invoice_Total) - totalAppliedToCM
        End Get
    End Property

    ''' <summary>
    ''' Absolute Amount of the credit memo. Always positive
    ''' </summary>
    ''' <value></value>
    Public ReadOnly Property CreditAmount() As Double
        Get
            Return Abs(Me.Invoice_Total)
        End Get
    End Property
#End Region

#Region "Sales Tax"
    'There should be some form of caching here - we were retrieving the sum of legacy tax line items every time the 
    'line item tax or discount value changed.
    Public Property PrimarySalesTaxAmount() As Double
        Get
            If LegacyTaxRequired Then
                ' The legacy amount is summed once and kept in _PrimarySalesTaxAmount; later reads
                ' reuse it without rebuilding the sales tax line item list.
                If Not _PrimarySalesTaxAmount.HasValue Then
                    _PrimarySalesTaxAmount = Round(New ExpenseLineItemManager(Me, ExpenseLineItemManager.ItemType.SalesTax).Sum(Function(x) CDbl(x.Amount) + x.MarkupAmount), 2)
                End If
                Return _PrimarySalesTaxAmount.Value
            Else
                ' Non-legacy invoices read the stored SalesTax column, treating an empty value as
                ' 0.
                Return Math.Round(Nz(InvoiceTable.SalesTax, 0), 2, MidpointRounding.AwayFromZero)
            End If
        End Get
        Set(ByVal value As Double)
            ' Rounding first keeps the comparison with the current amount at cents, so a tiny
            ' difference does not count as a change.
            value = Math.Round(value, 2, MidpointRounding.AwayFromZero)
            ' Once SalesTax has a value, LegacyTaxRequired turns false, so later reads come from
            ' the column and not from the cached legacy sum.
            If Not InvoiceTable.SalesTax.HasValue OrElse Not value = PrimarySalesTaxAmount Then
                If Me.IsCreditMemo Then
                    ' For credit memos the two taxes together may not fall below SummaryAmount.
                    ' Example: SummaryAmount -100, secondary -5, value -120 gives a total of -125,
                    ' which is below -100, so value becomes -100 - (-5) = -95.
                    If value + Me.SecondarySalesTaxAmount < SummaryAmount Then value = SummaryAmount - Me.SecondarySalesTaxAmount
                End If
                InvoiceTable.SalesTax = value
                ' Only regular invoices run ValidateAmount after a tax change; credit memos rely
                ' on the clamp above.
                If Not Me.IsCreditMemo Then ValidateAmount()
            End If
        End Set
    End Property

    Public Property SecondarySalesTaxAmount() As Double
        Get
            ' When the contact's region has no secondary tax, the amount reads as 0 whatever
            ' SalesTax2 holds.
            If UseSecondaryTax Then
                Return Math.Round(Nz(InvoiceTable.SalesTax2, 0), 2, MidpointRounding.AwayFromZero)
            Else
                Return 0
            End If
        End Get
        Set(ByVal value As Double)
            value = Math.Round(value, 2, MidpointRounding.AwayFromZero)
            If Not InvoiceTable.SalesTax2.HasValue OrElse Not value = SecondarySalesTaxAmount Then
                If Me.IsCreditMemo Then
                    ' Same clamp as the primary tax, with the roles swapped: the primary tax is
                    ' held fixed and the secondary absorbs the limit.
                    If Me.PrimarySalesTaxAmount + value < Me.SummaryAmount Then value = SummaryAmount - Me.PrimarySalesTaxAmount
                End If
                InvoiceTable.SalesTax2 = value
                If Not Me.IsCreditMemo Then ValidateAmount()
            End If
        End Set
    End Property

    Public ReadOnly Property UseSecondaryTax() As Boolean
        Get
            ' Two lookups are needed: first the contact's tax region, then that region's flag. A
            ' contact without a region looks up region 0, and a missing flag gives False.
            Return Nz(DLookup("fldUseSecondaryTax", "valtblTaxRegions", "fldRegionID = " & Nz(DLookup("TaxRegionID", "ContactInformation", "ContactID = " & ContactID), 0)), False)
        End Get
    End Property

    ''' <summary>
    ''' Returns whether or not invoice is a legacy invoice
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    Public ReadOnly Property LegacyTaxRequired() As Boolean
        Get
            ' Legacy means no stored SalesTax on an invoice that is Final (printed) or later. Tax then
            ' comes from sales tax expense line items, not from the column.
            Return Not InvoiceTable.SalesTax.HasValue AndAlso Not Me.InvoiceStatus < InvoiceManager.InvoiceStatus.Final
        End Get
    End Property


    Public Property SalesTaxDescription() As String
        Get
            Return Nz(InvoiceTable.SalesTaxDescription, "")
        End Get
        Set(ByVal value As String)
            ' Empty stored values read as "", so assigning "" to an empty column writes nothing.
            If Not SalesTaxDescription = value Then InvoiceTable.SalesTaxDescription = value
        End Set
    End Property

    Public Property SalesTaxDescription2() As String
        Get
            Return Nz(InvoiceTable.SalesTaxDescription2, "")
        End Get
        Set(ByVal value As String)
            If Not SalesTaxDescription2 = value Then InvoiceTable.SalesTaxDescription2 = value
        End Set
    End Property

    ''' <summary>
    ''' Returns or sets whether tax is applied to the invoice
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    Public Property ExcludeSalesTax() As Boolean
        Get
            Return Nz(InvoiceTable.ExcludeSalesTax, False)
        End Get
        Set(ByVal value As Boolean)
            ' Writes when the value changes or the column is still empty, then reruns
            ' ValidateSalesTax so the tax amounts follow the new setting.
            If Not value = ExcludeSalesTax OrElse Not InvoiceTable.ExcludeSalesTax.HasValue Then
                InvoiceTable.ExcludeSalesTax = value
                ValidateSalesTax()
            End If

        End Set
    End Property


    ''' <summary>
    ''' Returns the combined tax rate
    ''' </summary>
    Private ReadOnly Property CombinedTaxRate() As Double
        Get
            ' Example: a primary rate of 0.06 and a secondary rate of 0.015 combine to 0.075;
            ' either part is 0 when excluded or switched off.
            Return TaxRate + TaxRate2
        End Get
    End Property

    ''' <summary>
    ''' Retrieves the primary tax rate
    ''' </summary>
    Private ReadOnly Property TaxRate() As Double
        Get
            ' A credit memo with no primary tax amount gets a zero rate, so no tax is computed on
            ' its lines.
            If Me.ExcludeSalesTax OrElse (Me.IsCreditMemo AndAlso PrimarySalesTaxAmount = 0) Then  'ExcludeSalesTax is used to indicate use of a fixed amount for a legacy credit memo, so we can just leave the rate at zero
                Return 0
            Else
                ' The region rate is stored on the invoice the first time it is read, rounded to 6
                ' decimals. After that the stored rate is used, and later changes to the region do
                ' not reach this invoice.
                If Not InvoiceTable.TaxRate.HasValue Then
                    InvoiceTable.TaxRate = Math.Round(Nz(DLookup("fldPrimarySalesTax", "valtblTaxRegions", "fldRegionID = " & Nz(DLookup("TaxRegionID", "ContactInformation", "ContactID = " & ContactID), 0)), 0.0), 6)
                End If
                Return InvoiceTable.TaxRate
            End If
        End Get
    End Property


    ''' <summary>
    ''' Retrieves the secondary tax rate, 0 if turned off
    ''' </summary>
    Private ReadOnly Property TaxRate2() As Double
        Get
            If Me.ExcludeSalesTax OrElse (Me.IsCreditMemo AndAlso SecondarySalesTaxAmount = 0) Then  'ExcludeSalesTax is used to indicate use of a fixed amount for a legacy credit memo, so we can just leave the rate at zero
                Return 0
            Else
                If Not InvoiceTable.TaxRate2.HasValue Then
                    ' When secondary tax is off for the region, 0.0 is stored, so the region is
                    ' not queried again on later reads.
                    InvoiceTable.TaxRate2 = If(UseSecondaryTax, Math.Round(Nz(DLookup("fldSecondarySalesTax", "valtblTaxRegions", "fldRegionID = " & Nz(DLookup("TaxRegionID", "ContactInformation", "ContactID = " & ContactID), 0)), 0.0), 6), 0.0)
                End If
                Return InvoiceTable.TaxRate2
            End If
        End Get

    End Property

    ''' <summary>
    ''' Determines whether tax is applied to total time before or after the discount
    '''     Tax applies before discount if FALSE
    ''' </summary>
    Private ReadOnly Property TaxBeforeDiscount() As Boolean
        Get
            ' Reads the company setting from a cache keyed by the contact's company ID. When it is
            ' True, TaxableDiscount returns 0, so the discount does not reduce the taxable base.
            Return MyCompany.Cache(GetContactCompanyID(ContactID)).MyCompany2.ApplySalesTaxBeforeDiscount
        End Get
    End Property

    ''' <summary>
    ''' Finds the total invoice time that is taxable
    ''' </summary>
    Private ReadOnly Property TaxableTime() As Double
        Get
            Dim timeTotal As Double = 0
            ' Line items without time cards are counted in full with no taxable filter; time cards
            ' are counted only when taxable and already attached to a line item (LineItemID > 0).
            timeTotal += Me.InvoiceLineItems.Where(Function(x) Not x.HasTimeCards).Sum(Function(x) x.Amount)
            timeTotal += Me.InvoiceTimeCards.Where(Function(x) x.IsTaxable AndAlso x.LineItemID > 0).Sum(Function(x) x.BillableAmountPlusOverRide)
            Return Round(timeTotal, 2)
        End Get
    End Property

    ''' <summary>
    ''' Finds the total invoice expense that is taxable
    ''' </summary>
    ''' <value></value>
    Private ReadOnly Property TaxableExpense() As Double
        Get
            ' The override amount is returned as is, without the cent rounding applied to the
            ' itemised total.
            If Me.ExpenseOverride = 2 Then Return Me.ExpenseOverrideAmount
            Dim expenseTotal As Double = 0
            expenseTotal += Me.ExpenseItems.Where(Function(x) x.Billable AndAlso x.IsTaxable).Sum(Function(x) CDbl(x.Amount) + x.MarkupAmount)
            expenseTotal += Me.MileageItems.Where(Function(x) x.Billable AndAlso x.IsTaxable).Sum(Function(x) x.Amount)
            Return Round(expenseTotal, 2)
        End Get
    End Property

    ''' <summary>
    ''' Finds the taxable discount value
    ''' </summary>
    Private ReadOnly Property TaxableDiscount() As Double
        Get
            ' No discount enters the taxable base when the company applies tax before the
            ' discount.
            If TaxBeforeDiscount Then Return 0

            'Taxable discount value should never push taxable value amount below zero, but can be zero
            If Discount < (TaxableTime + TaxableExpense) * -1 Then
                ' Discount is compared as a negative amount. Example: taxable time 80 and taxable
                ' expense 20 with Discount -150 gives -100, since -150 < -100; Discount -30 is
                ' returned unchanged.
                Return (TaxableTime + TaxableExpense) * -1
            Else
                Return Discount
            End If
        End Get
    End Property

#End Region

#End Region

    Public Property SelectedForRefund As Boolean
    Public Property AmountToRefund As Double
    Public Property DefaultPrintStaffOptions As Integer
        Get
            Return Nz(Me.InvoiceTable.fldInvoiceDefaultPrintStaffOptions, 0)
        End Get
        Set(ByVal value As Integer)
            ' This pattern recurs in the settings below: writing when the column is empty stores
            ' the default explicitly even if the value equals what the getter already returned.
            If DefaultPrintStaffOptions <> value OrElse Not InvoiceTable.fldInvoiceDefaultPrintStaffOptions.HasValue Then
                Me.InvoiceTable.fldInvoiceDefaultPrintStaffOptions = value
            End If
        End Set
    End Property

    Public Property PortalID() As Integer
        Get
            Return Nz(Me.InvoiceTable.PortalID, 0)
        End Get
        Set(ByVal value As Integer)
            ' Unlike most setters here, this one also flags the invoice as changed, and any
            ' assignment writes while the stored ID is still 0.
            If Me.PortalID = 0 OrElse Me.PortalID <> value Then
                Me.InvoiceTable.PortalID = value
                Me.HasChanged = True
            End If
        End Set
    End Property
    Public Property Portal2ID() As Integer
        Get
            Return Nz(Me.InvoiceTable.Portal2ID, 0)
        End Get
        Set(ByVal value As Integer)
            If Me.Portal2ID = 0 OrElse Me.Portal2ID <> value Then
                Me.InvoiceTable.Portal2ID = value
                Me.HasChanged = True
            End If
        End Set
    End Property

    ''' <summary>
    ''' A nonzero portal ID is taken as proof of a sync; 0 covers both an empty column and an
    ''' unsynced invoice.
    ''' </summary>
    Public ReadOnly Property SyncedToPortal() As Boolean
        Get
            Return Me.PortalID <> 0
        End Get
    End Property
    Public ReadOnly Property SyncedToPortal2() As Boolean
        Get
            Return Me.Portal2ID <> 0
        End Get
    End Property
    Public Property PageMargin() As InvoiceManager.PageMargin
        Get
            ' An empty column reads as a half margin; the value is stored only once set.
            Return Nz(Me.InvoiceTable.PageMargin, InvoiceManager.PageMargin.Half)
        End Get
        Set(ByVal value As InvoiceManager.PageMargin)
            If Me.PageMargin <> value OrElse Not Me.InvoiceTable.PageMargin.HasValue Then
                Me.InvoiceTable.PageMargin = value
            End If

        End Set
    End Property
    Public Property FooterSize() As InvoiceManager.FooterSize
        Get
            Return Nz(Me.InvoiceTable.FooterSize, InvoiceManager.FooterSize.OneInch)
        End Get
        Set(ByVal value As InvoiceManager.FooterSize)
            If Me.InvoiceTable.FooterSize <> value OrElse Not Me.InvoiceTable.FooterSize.HasValue Then
                Me.InvoiceTable.FooterSize = value
            End If

        End Set
    End Property
    Public Property PrintGrandSubtotal() As Boolean
        Get
            Return Nz(Me.InvoiceTable.PrintGrandSubtotal, False)
        End Get
        Set(ByVal value As Boolean)
            If Me.PrintGrandSubtotal <> value OrElse Not Me.InvoiceTable.PrintGrandSubtotal.HasValue Then
                Me.InvoiceTable.PrintGrandSubtotal = value
            End If
        End Set
    End Property
    Public Property PrintSecondPageHeader() As Boolean
        Get
            Return Nz(Me.InvoiceTable.PrintSecondPageHeader, False)
        End Get
        Set(ByVal value As Boolean)
            If Me.PrintSecondPageHeader <> value OrElse Not Me.InvoiceTable.PrintSecondPageHeader.HasValue Then
                Me.InvoiceTable.PrintSecondPageHeader = value
            End If
        End Set
    End Property
    Public Property AlwaysPrintAmountInTotals() As Boolean
        Get
            Return Nz(Me.InvoiceTable.AlwaysPrintAmountInTotals, False)
        End Get
        Set(ByVal value As Boolean)
            If Me.AlwaysPrintAmountInTotals <> value OrElse Not Me.InvoiceTable.AlwaysPrintAmountInTotals.HasValue Then
                Me.InvoiceTable.AlwaysPrintAmountInTotals = value
            End If
        End Set
    End Property
    Public Property Note() As String
        Get
            Return Nz(Me.InvoiceTable.Note, "")
        End Get
        Set(ByVal value As String)
            If Not Me.Note = value Then
                Me.InvoiceTable.Note = value
            End If
        End Set
    End Property

    Public Property SummarizeExpense() As Boolean
        Get
            Return Nz(Me.InvoiceTable.SummarizeExpense, False)
        End Get
        Set(ByVal value As Boolean)
            If Me.SummarizeExpense <> value OrElse Not Me.InvoiceTable.SummarizeExpense.HasValue Then
                Me.InvoiceTable.SummarizeExpense = value
            End If
        End Set
    End Property

    Public Property PrintAccountNumber() As Boolean
        Get
            Return Nz(Me.InvoiceTable.PrintAccountNumber, False)
        End Get
        Set(ByVal value As Boolean)
            If Me.PrintAccountNumber <> value OrElse Not Me.InvoiceTable.PrintAccountNumber.HasValue Then
                Me.InvoiceTable.PrintAccountNumber = value
            End If
        End Set
    End Property
    Public Property ProFileID() As String
        Get
            Return Nz(Me._InvoiceTable.ProFileID, "")
        End Get
        Set(ByVal value As String)
            Me._InvoiceTable.ProFileID = value
        End Set
    End Property
    Public ReadOnly Property InvoiceDateChanged() As Boolean
        Get
            If Me.InvoiceID = 0 Then Return False
            ' Compares the date saved in tblInvoice with the in-memory InvoiceDate; an unsaved
            ' invoice (ID 0) always reports False, and a missing row compares NullDate.
            Return Nz(DLookup("fldInvoiceDate", "tblInvoice", "fldInvoiceID = " & Me.InvoiceID), NullDate) <> InvoiceDate
        End Get
    End Property
    Public Property GrandSubtotalDesc() As String
        Get
            Return Nz(Me.InvoiceTable.GrandSubtotalDesc, "")
        End Get
        Set(ByVal value As String)
            If Not Me.GrandSubtotalDesc = value Then
                Me.InvoiceTable.GrandSubtotalDesc = value
            End If
        End Set
    End Property
    Public Property TopMargin() As Integer
        Get
            ' An empty column reads as 2880 + 720 = 3600.
            Return Nz(Me.InvoiceTable.TopMargin, 2880 + 720)
        End Get
        Set(ByVal value As Integer)
            If Me.TopMargin <> value OrElse Not Me.InvoiceTable.TopMargin.HasValue Then
                Me.InvoiceTable.TopMargin = value
            End If
        End Set
    End Property

    Public ReadOnly Property NeedsConversion() As Boolean
        Get
            ' True for a saved invoice that has time cards but no rows yet in InvoiceLineItems.
            Return Me.InvoiceID <> 0 AndAlso
                    Me.InvoiceTimeCards.Count > 0 AndAlso
                    Nz(DCount("LineItemID", "InvoiceLineItems", "InvoiceID=" & Me.InvoiceID), 0) = 0
        End Get
    End Property

    Public ReadOnly Property HasPayments() As Boolean
        Get
            ' Treats a missing collection the same as an empty one.
            If InvoiceTable.tblPaymentInvoices Is Nothing Then
                Return False
            End If
            If InvoiceTable.tblPaymentInvoices.Count = 0 Then
                Return False
            End If
            Return True
        End Get
    End Property

#Region "IQBRef Implimentation"

    Public Property FullName() As String
        Get
            ' The invoice number is the name; the setter discards whatever is assigned.
            Return InvoiceNumber.ToString
        End Get
        Set(ByVal value As String)
        End Set
    End Property

    Public ReadOnly Property RefString() As String Implements IQbRefItem.RefString
        Get
            ' Joins the name and ListID with "~", e.g. invoice 1042 gives "1042~" followed by the
            ' ListID.
            Return Me.FullName & "~" & Me.ListID
        End Get
    End Property

#End Region

#Region "PayNow Properties"
    Public Property PayNowToken() As String
        Get
            Return Nz(Me.InvoiceTable.fldPayNowToken, "")
        End Get
        Set(ByVal value As String)
            If Not Me.PayNowToken = value Then
                Me.InvoiceTable.fldPayNowToken = value
            End If
        End Set
    End Property

    Public Property PayNowExpiryDate() As Date
        Get
            Return Nz(Me.InvoiceTable.fldPayNowExpiryDate, NullDate)
        End Get
        Set(ByVal value As Date)
            ' NullDate is stored as an empty column, and the getter maps an empty column back to
            ' NullDate, so the two round-trip.
            If value = NullDate Then
                Me.InvoiceTable.fldPayNowExpiryDate = Nothing
            Else
                Me.InvoiceTable.fldPayNowExpiryDate = value
            End If
        End Set
    End Property

    Public Property PayNowIsPaid() As Boolean
        Get
            Return Nz(Me.InvoiceTable.fldPayNowIsPaid, False)
        End Get
        Set(ByVal value As Boolean)
            Me.InvoiceTable.fldPayNowIsPaid = value
        End Set
    End Property

    Public ReadOnly Property PayNowStatus() As InvoiceManager.PayNowStatus?
        Get
            ' The checks run in order, so an invoice that is paid and also past its expiry date
            ' reports Paid. Status is Nothing when none apply, e.g. no token and no expiry.
            If Me.PayNowIsPaid Then
                Return InvoiceManager.PayNowStatus.Paid
            ElseIf Me.PayNowIsCanceled Then
                Return InvoiceManager.PayNowStatus.Canceled
            ElseIf Me.PayNowExpiryDate <> NullDate AndAlso Me.PayNowExpiryDate < Date.Now Then
                Return InvoiceManager.PayNowStatus.Expired
            ElseIf Not String.IsNullOrEmpty(Me.PayNowToken) Then
                Return InvoiceManager.PayNowStatus.Active
            End If
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property InvoiceLocked As Boolean
        Get
            ' Locking depends only on the invoice date, checked against the WIP and invoice lock
            ' date.
            Return Utility.IsDateLockedForWIPAndInvoice(Me.InvoiceDate, False)
        End Get
    End Property

    Public Property PayNowMerchantProfileID() As String
        Get
            Return Nz(Me.InvoiceTable.fldPayNowMerchantProfileID, "")
        End Get
        Set(ByVal value As String)
            If Me.PayNowMerchantProfileID <> value Then
                Me.InvoiceTable.fldPayNowMerchantProfileID = value
            End If
        End Set
    End Property

    Public Property APXPayNowLink As String
        Get
            Return Nz(Me.InvoiceTable.PayNowLink, String.Empty)
        End Get
        Set(value As String)
            Me.InvoiceTable.PayNowLink = value
        End Set
    End Property

    Public Property PayNowIsCanceled() As Boolean
        Get
            Return Nz(Me.InvoiceTable.PayNowIsCanceled, False)
        End Get
        Set(ByVal value As Boolean)
            Me.InvoiceTable.PayNowIsCanceled = value
            ' Canceling also flags the invoice as changed, which the other pay-now setters do not.
            Me.HasChanged = True
        End Set
    End Property
    Public Property PayNowLastSent() As Date
        Get
            Return Nz(Me.InvoiceTable.PayNowLastSent, NullDate)
        End Get
        Set(ByVal value As Date)
            Me.InvoiceTable.PayNowLastSent = value
        End Set
    End Property

    Public Property PayNowIssueDate() As Date
        Get
            Return Nz(Me.InvoiceTable.PayNowIssueDate, NullDate)
        End Get
        Set(value As Date)
            Me.InvoiceTable.PayNowIssueDate = value
        End Set
    End Property

    Public Property PayNowSurchargeApplied() As Boolean?
        Get
            Return Nz(Me.InvoiceTable.PayNowSurchargeApplied, False)
        End Get
        Set(value As Boolean?)
            Me.InvoiceTable.PayNowSurchargeApplied = value
        End Set
    End Property

    Public ReadOnly Property PaymentDate As Date?
        Get
            Dim returnDate As Date? = Nothing
            ' Takes the date of the last payment-invoice row, or Nothing when there are no rows.
            If InvoiceTable.tblPaymentInvoices.Count > 0 Then
                returnDate = Nz(InvoiceTable.tblPaymentInvoices.LastOrDefault.fldPIDate, Nothing)
            End If
            Return returnDate
        End Get
    End Property

    Public ReadOnly Property SurchargeFee As Double
        Get
            Dim returnSurcharge As Double = 0
            If InvoiceTable.tblPaymentInvoices.Count > 0 Then
                ' Looks up the surcharge on the payment of the first payment-invoice row; with no
                ' rows the fee is 0.
                returnSurcharge = Nz(DLookup("surchargeFee", "tblPayment", $"fldPaymentID = {InvoiceTable.tblPaymentInvoices.FirstOrDefault.fldPIPaymentID}"), 0)
            End If
            Return returnSurcharge
        End Get
    End Property
#End Region

#End Region

    ''' <summary>
    ''' Any change in level of detail rebuilds the line items from scratch.
    ''' </summary>
    Private Sub OnLevelOfDetailChanged(ByVal oldLevel As InvoiceManager.InvoiceDetailLevel, ByVal newLevel As InvoiceManager.InvoiceDetailLevel) Handles Me.LevelOfDetailChanged
        Me.ReCreateLineItems()
    End Sub

    ''' <summary>
    ''' If the invoice type is changed, make sure the level of detail reflects the change if it is
    ''' not set by the user
    ''' </summary>
    Private Sub OnInvoiceTypeChanged(ByVal oldType As InvoiceManager.InvoiceType, ByVal newType As InvoiceManager.InvoiceType) Handles Me.InvoiceTypeChanged
        ' The level is captured first so the code can tell afterwards whether the type change
        ' actually moved it.
        Dim oldLevel As InvoiceManager.InvoiceDetailLevel = Me.LevelOfDetail
        Select Case newType
            ' Legal invoices default to partial detail, and Custom and any type not listed default
            ' to summary detail; the other listed types keep their current level.
            Case InvoiceManager.InvoiceType.Legal_Invoice : Me.LevelOfDetail = InvoiceManager.InvoiceDetailLevel.Partial_Detail
            Case InvoiceManager.InvoiceType.Custom_Invoice : Me.LevelOfDetail = InvoiceManager.InvoiceDetailLevel.Summary_Detail
            Case InvoiceManager.InvoiceType.WorkCode_Invoice 'do nothing at this time
            Case InvoiceManager.InvoiceType.Department_Invoice 'do nothing at this time
            Case InvoiceManager.InvoiceType.Group_Invoice 'do nothing at this time
            Case InvoiceManager.InvoiceType.Date_Invoice 'do nothing at this time
            Case InvoiceManager.InvoiceType.Staff_Invoice 'do nothing at this time
            Case InvoiceManager.InvoiceType.Project_Invoice 'do nothing at this time
            Case Else : Me.LevelOfDetail = InvoiceManager.InvoiceDetailLevel.Summary_Detail
        End Select
        ' When the level stays the same, the line items are rebuilt here; a changed level is
        ' handled by the LevelOfDetailChanged handler above.
        If Me.LevelOfDetail = oldLevel Then
            Me.ReCreateLineItems()
        End If
    End Sub

End Class
