' Extends Invoice with its stored settings, its cached line-item collections and its derived money
' figures. Most settings wrap a nullable field on InvoiceTable: reads fall back to a default
' through Utility.nz, and writes happen only when the value changes or the field is still null.
' Time cards, line items, expenses and mileage are each loaded on first access and kept in a
' backing field. Assigning time cards releases the old set, stamps the new set, saves both and
' then rebuilds the expense, mileage and line items. Payment and balance figures are cached and
' recomputed when company settings or the balance effective date change.
Imports Microsoft.VisualBasic
Imports System
Imports System.Collections.Generic
Imports System.Linq
Imports System.Xml.Serialization
Imports System.Reflection


Partial Public Class Invoice
    Inherits ManagedDTO
    Implements IComparable(Of Invoice)
    Implements IQbRefItem

#Region " Properties "

    ''' <summary>
    ''' The setter's order matters. First the old cards are released, then the invoice is made to
    ''' have an ID, then the new cards are stamped and saved, and only then are dependent items
    ''' rebuilt.
    ''' </summary>
    Public Property InvoiceTimeCards As TimeCardManager
        Set
            'reset existing timecards to not invoiced
            If _TimeCards IsNot Nothing AndAlso Me.InvoiceID > 0 Then
                For Each tc As TimeCard In _TimeCards
                    tc.InvoiceID = 0
                    tc.Invoiced = False
                Next
                _TimeCards.Save()
            End If
            _TimeCards = Value
            ' An unsaved invoice raises SaveRequested so that handlers can persist it and give it
            ' an InvoiceID before the new cards are stamped with that ID below.
            If Me.InvoiceID = 0 Then RaiseEvent SaveRequested(Me)
            'set the invoiced timecards
            For Each tc As TimeCard In Me.InvoiceTimeCards
                tc.InvoiceID = Me.InvoiceID
                tc.Invoiced = True
            Next
            Me.InvoiceTimeCards.Save()
            ' Expense and mileage items are refreshed before the line items are rebuilt, so the
            ' rebuilt line items can draw on the current items.
            RefreshExpenseMileageItems()
            UpdateOrAddLineItems()
        End Set
        Get
            If _TimeCards Is Nothing Then
                ' The manager is created lazily for this invoice and then reused on every later
                ' read.
                _TimeCards = New TimeCardManager(Me)
            End If
            Return _TimeCards
        End Get
    End Property

#Region "QBO"
    Public Property AddedToQB As Boolean
        Set(value As Boolean)
            ' Writes happen when the value differs or the field is still null. This means
            ' assigning the default (False) still stores a real value instead of leaving the
            ' column null. The same pattern is used by the other settings below.
            If AddedToQB <> value OrElse Not InvoiceTable.fldAddedToQB.HasValue Then
                InvoiceTable.fldAddedToQB = value
            End If
        End Set
        Get
            Return Utility.nz(InvoiceTable.fldAddedToQB, False)
        End Get
    End Property
    Public Property ListID As String
        Get
            ' Returns an empty string both when there is no table row and when the field is null.
            If InvoiceTable IsNot Nothing Then Return Utility.nz(InvoiceTable.fldQBID, "")
            Return ""
        End Get
        Set(value As String)
            ' In VB, a Nothing string compares equal to "" with <>. The null check is therefore
            ' what lets "" be written over a null field.
            If ListID <> value OrElse InvoiceTable.fldQBID Is Nothing Then
                InvoiceTable.fldQBID = value
            End If
        End Set
    End Property
    Public Property QBHide As Boolean
        Set(value As Boolean)
            If QBHide <> value OrElse Not InvoiceTable.fldQBHide.HasValue Then
                InvoiceTable.fldQBHide = value
            End If
        End Set
        Get
            Return Utility.nz(InvoiceTable.fldQBHide, False)
        End Get
    End Property
    Public Property QBOId As String
        Get
            ' Like ListID, this returns String.Empty when the row or the field is missing.
            If InvoiceTable IsNot Nothing Then Return Utility.nz(InvoiceTable.QBOId, String.Empty)
            Return String.Empty
        End Get
        Set(value As String)
            If QBOId <> value OrElse InvoiceTable.QBOId Is Nothing Then
                InvoiceTable.QBOId = value
            End If
        End Set
    End Property
    Public Property QBOSyncToken As String
        Get
            If InvoiceTable IsNot Nothing Then Return Utility.nz(InvoiceTable.QBOSyncToken, String.Empty)
            Return String.Empty
        End Get
        Set(value As String)
            If QBOSyncToken <> value OrElse InvoiceTable.QBOSyncToken Is Nothing Then
                InvoiceTable.QBOSyncToken = value
            End If
        End Set
    End Property
#End Region


    Public Property PrintAmounts As Boolean
        Set(value As Boolean)
            If PrintAmounts <> value OrElse Not InvoiceTable.fldInvoicePrintAmounts.HasValue Then
                InvoiceTable.fldInvoicePrintAmounts = value
            End If
        End Set
        Get
            Return Utility.nz(InvoiceTable.fldInvoicePrintAmounts, False)
        End Get
    End Property
    ''' <summary>
    ''' Besides storing the ID, a changed ProjectID copies the first matching project's DisplayAs
    ''' into Note. Note is left untouched when no project is found.
    ''' </summary>
    Public Property ProjectID As Integer
        Set(value As Integer)
            If ProjectID <> value OrElse Not InvoiceTable.fldInvoiceProjectID.HasValue Then
                InvoiceTable.fldInvoiceProjectID = value
                Dim pm As New ProjectManager(value, CByte(1))
                If pm IsNot Nothing AndAlso pm.Count > 0 Then
                    Note = pm(0).DisplayAs
                End If
            End If
        End Set
        Get
            Return Utility.nz(InvoiceTable.fldInvoiceProjectID, 0)
        End Get
    End Property
    Public Property InvoiceNowDate As Date
        Set(value As Date)
            If InvoiceNowDate <> value OrElse Not InvoiceTable.fldInvoiceNowDate.HasValue Then
                InvoiceTable.fldInvoiceNowDate = value
            End If
        End Set
        Get
            ' A null field reads as Utility.NullDate rather than raising an error.
            Return Utility.nz(InvoiceTable.fldInvoiceNowDate, Utility.NullDate)
        End Get
    End Property
    Public Property HideZeroTimeCards As Boolean
        Set(value As Boolean)
            If HideZeroTimeCards <> value OrElse Not InvoiceTable.fldInvoiceHideZeroTimeCards.HasValue Then
                InvoiceTable.fldInvoiceHideZeroTimeCards = value
            End If
        End Set
        Get
            Return Utility.nz(InvoiceTable.fldInvoiceHideZeroTimeCards, False)
        End Get
    End Property
    Public Property ApplyAmount As Double
        Set(value As Double)
            If ApplyAmount <> value OrElse Not InvoiceTable.fldApplyAmount.HasValue Then
                InvoiceTable.fldApplyAmount = value
            End If
        End Set
        Get
            Return Utility.nz(InvoiceTable.fldApplyAmount, 0)
        End Get
    End Property
    Public Property IncludeExpenseNotes As Boolean
        Set(value As Boolean)
            If IncludeExpenseNotes <> value OrElse Not InvoiceTable.fldInvoiceIncludeExpenseNotes.HasValue Then
                InvoiceTable.fldInvoiceIncludeExpenseNotes = value
            End If
        End Set
        Get
            Return Utility.nz(InvoiceTable.fldInvoiceIncludeExpenseNotes, False)
        End Get
    End Property
    Public Property PrintExpense As Boolean
        Set(value As Boolean)
            If PrintExpense <> value OrElse Not InvoiceTable.fldInvoicePrintExpense.HasValue Then
                InvoiceTable.fldInvoicePrintExpense = value
            End If
        End Set
        Get
            Return Utility.nz(InvoiceTable.fldInvoicePrintExpense, False)
        End Get
    End Property

    Public Property PaymentCouponLocation As Integer
        Set(value As Integer)
            If PaymentCouponLocation <> value OrElse Not InvoiceTable.PaymentCouponLocation.HasValue Then
                InvoiceTable.PaymentCouponLocation = value
            End If
        End Set
        Get
            Return Utility.nz(InvoiceTable.PaymentCouponLocation, 0)
        End Get
    End Property

    ''' <summary>
    ''' For an unsaved invoice (ID 0), each read returns a new empty manager built with -1. That
    ''' manager is never cached, so items added to it are not kept.
    ''' </summary>
    Public ReadOnly Property InvoiceLineItems As InvLineItemManager
        Get
            If _LineItems Is Nothing Then
                If Me.InvoiceID = 0 Then
                    'If this is a new invoice and not yet saved, return an empty collection
                    Return New InvLineItemManager(-1)
                Else
                    ' A saved invoice loads its items once. The archive is cleared so it will be
                    ' rebuilt to match the new collection.
                    _LineItems = New InvLineItemManager(Me)
                    _LineItemsArchive = Nothing ' reset the archive collection
                End If
            End If
            ' An empty collection is filled by UpdateOrAddLineItems. This is repeated on every
            ' read for as long as the collection stays empty.
            If _LineItems.Count = 0 Then UpdateOrAddLineItems()  ' populate the invoice line items
            Return _LineItems
        End Get
    End Property

    Public ReadOnly Property InvoiceLineItemsArchive As InvLineItemArchiveManager
        Get
            If _LineItemsArchive Is Nothing Then
                ' The archive is keyed by the InvoiceID, type and level of detail current at first
                ' access. It stays cached until InvoiceLineItems reloads.
                _LineItemsArchive = New InvLineItemArchiveManager(Me.InvoiceID, Me.InvoiceTypeNew, Me.LevelOfDetail)
            End If
            Return _LineItemsArchive
        End Get
    End Property

    ''' <summary>
    ''' The expense items that will be part of the invoice.
    ''' </summary>
    Public ReadOnly Property ExpenseItems As LinqLayer.ExpenseLineItemManager
        Get
            If _expenseItems Is Nothing Then

                ' Expenses are loaded once, for this invoice and the Expenses item type.
                _expenseItems = New ExpenseLineItemManager(Me, ExpenseLineItemManager.ItemType.Expenses)
            End If

            Return _expenseItems
        End Get
    End Property
    ''' <summary>
    ''' The expense items total .
    ''' </summary>
    Public ReadOnly Property ExpenseItemsTotal As Double
        Get
            ' Only billable items count, and each adds its amount plus its markup. For example,
            ' billable items of 100+15 and 40+0 plus a non-billable item of 50 give 155.
            Return ExpenseItems _
                   .Where(Function(x) x.Billable) _
                   .Sum(Function(x) x.Amount + x.MarkupAmount)
        End Get
    End Property
    ''' <summary>
    ''' The mileage items that will be part of the invoice .
    ''' </summary>
    Public ReadOnly Property MileageItems As MileageLineItemManager
        Get
            If _mileageItems Is Nothing Then
                ' Mileage is loaded by the InvoiceID current at first access. Nothing here resets
                ' the backing field afterward.
                _mileageItems = New MileageLineItemManager(Me.InvoiceID, MileageLineItemManager.ItemIDType.Invoice)

            End If

            Return _mileageItems
        End Get
    End Property
    Public ReadOnly Property MileageItemsTotal As Double
        Get
            ' Every mileage item is summed. There is no billable filter, unlike the expense total.
            Return Me.MileageItems.Sum(Function(x) x.Amount)
        End Get
    End Property
    <Obsolete("Use ExpenseMileageAmount instead.")>
    Public ReadOnly Property ExpenseMileageItemsTotal As Double
        Get
            ' This is an obsolete alias that simply forwards to ExpenseMileageAmount.
            Return ExpenseMileageAmount
        End Get
    End Property

    Public ReadOnly Property Invoice_Total As Double
        Get
            ' Adds Amount, Discount and finance charge, then rounds to 2 places using the default
            ' banker's rounding. For example, 100 + (-10) + 2.5 gives 92.5.
            Return Math.Round(Amount + Discount + FinanceChargeAmount, 2)
        End Get
    End Property

    Public ReadOnly Property Invoice_StatusDesc As String
        Get
            Dim status As String = ""
            If InvoiceStatusID > 0 Then
                ' The status text is looked up in the database on each read. It is empty when the
                ' ID is 0 or no row matches.
                status = Utility.nz(Utility.DLookup("fldInvoiceStatusDesc", "valTblInvoiceStatus", "fldInvoiceStatusID = " & InvoiceStatusID), "")
            End If
            Return status
        End Get
    End Property
    Public Property DiscountString As String
        Get
            Return Discount.ToString("c2")
        End Get
        Set(value As String)
            ' Keeps only digits and dots before parsing, so "$1,234.50" becomes "1234.50", which
            ' parses to 1234.5. A minus sign is dropped as well.
            Dim numberDisplay As String = ""
            Dim validValues As String = "0123456789."
            For Each c As Char In value
                If validValues.Contains(c) Then numberDisplay &= c
            Next
            Try
                ' Discount is passed ByRef, so VB copies the result back into it. An unparsable
                ' string such as "1.2.3" sets Discount to 0.
                Double.TryParse(numberDisplay, Discount)
            Catch ex As Exception

            End Try
        End Set
    End Property
    <Obsolete("Use FinanceChargeAmount instead.")>
    Public Property FinanceCharge As Double
        Set(value As Double)
            ' This is an obsolete alias. Reads and writes go straight to FinanceChargeAmount.
            FinanceChargeAmount = value
        End Set
        Get
            Return FinanceChargeAmount
        End Get
    End Property
    Public ReadOnly Property TotalString As String
        Get
            Return Invoice_Total.ToString("c2")
        End Get
    End Property
    Public ReadOnly Property BalanceString As String
        Get
            Return Balance.ToString("c2")
        End Get
    End Property
    Public ReadOnly Property BalanceTotalString As String
        Get
            Return BalanceTotal.ToString("c2")
        End Get
    End Property
    ''' <summary>
    ''' Returns a cached payments figure, despite the name and its Double type. The cache is checked
    ''' against three keys: the company's BalanceToday flag, its IncludeCredits flag and the balance
    ''' effective date. Any mismatch clears the cache so it is recomputed.
    ''' </summary>
    Public ReadOnly Property PaymentsString As Double
        Get
            If _CurrentPayments IsNot Nothing Then

                'Validate the saved CurrentPayments information.
                Dim isTodayBalance As Boolean = MyCompany.Cache(Utility.GetContactCompanyID(ContactID)).MyCompany2.BalanceToday
                ' balanceToday is a nullable key. Comparing it with the company flag detects a
                ' changed setting since the last computation.
                If balanceToday <> isTodayBalance Then
                    ' Invalid balanceToday. Reset.
                    balanceToday = isTodayBalance
                    _CurrentPayments = Nothing
                End If
                Dim includeCredits As Boolean = MyCompany.Cache(Utility.GetContactCompanyID(ContactID)).MyCompany1.IncludeCredits
                If includeRetainer <> includeCredits Then
                    ' Invalid includeRetainer. Reset.
                    includeRetainer = includeCredits
                    ' A change to IncludeCredits also clears the previous balance, so both cached
                    ' figures stay based on the same setting.
                    _CurrentPayments = Nothing
                    _PreviousBalance = Nothing
                End If
                Dim balanceEffectiveDate As DateTime = GetPreviousBalanceEffectiveDate()
                If dtDate <> balanceEffectiveDate Then
                    ' Invalid invoiceDate. Reset.
                    dtDate = balanceEffectiveDate
                    _CurrentPayments = Nothing
                End If
            End If

            ' filling the properties.
            If _CurrentPayments Is Nothing Then

                'Add the properties if missing.
                If dtDate Is Nothing Then dtDate = GetPreviousBalanceEffectiveDate()
                ' The cache keys are filled in before computing, so the next read has something to
                ' compare against.
                If balanceToday Is Nothing Then balanceToday = MyCompany.Cache(Utility.GetContactCompanyID(ContactID)).MyCompany2.BalanceToday

                ' calculate the property value.
                _CurrentPayments = GetCurrentPayments(False)
            End If
            Return _CurrentPayments
        End Get
    End Property

    ''' <summary>
    ''' Caches the previous balance under the same IncludeCredits and effective-date keys used for
    ''' payments. A change to either key forces GetPreviousBalance to run again.
    ''' </summary>
    Public ReadOnly Property PreviousBalance As Double
        Get
            Dim includeCredits As Boolean = MyCompany.Cache(Utility.GetContactCompanyID(ContactID)).MyCompany1.IncludeCredits
            If includeRetainer <> includeCredits Then
                ' Invalid includeRetainer. Reset.
                includeRetainer = includeCredits
                _CurrentPayments = Nothing
                _PreviousBalance = Nothing
            End If
            Dim balanceEffectiveDate As DateTime = Nothing
            If _PreviousBalance IsNot Nothing Then
                balanceEffectiveDate = GetPreviousBalanceEffectiveDate()
                If dtDate <> balanceEffectiveDate Then
                    ' Invalid invoiceDate. Reset.
                    dtDate = balanceEffectiveDate
                    _PreviousBalance = Nothing
                End If
            End If

            If _PreviousBalance Is Nothing Then
                balanceEffectiveDate = GetPreviousBalanceEffectiveDate()
                ' dtDate is brought up to date before computing, so later reads compare against
                ' the date this value was built for.
                If dtDate Is Nothing OrElse dtDate <> balanceEffectiveDate Then
                    'Add the property if missing.
                    dtDate = balanceEffectiveDate
                End If
                _PreviousBalance = GetPreviousBalance()
            End If
            Return _PreviousBalance
        End Get
    End Property
    ''' <summary>
    ''' Sums this invoice's payment applications. Applications whose payment has debit memos are
    ''' scaled down, because their stored amount can overstate what the invoice received.
    ''' </summary>
    Public ReadOnly Property AppliedPaymentsAmount As Double
        Get
            If Me.InvoiceTable.tblPaymentInvoices Is Nothing Then Return 0
            If Me.InvoiceTable.tblPaymentInvoices.Count = 0 Then Return 0

            ' Sum the applied payment amounts.
            Dim appliedAmount As Double = 0
            ' The data context is opened only when the first debit-memo payment is met. It is then
            ' shared across the loop and disposed after it.
            Dim sqlDb As PelriNorDataContext = Nothing
            For Each paymentInvoice In Me.InvoiceTable.tblPaymentInvoices

                appliedAmount += paymentInvoice.fldPIAmount

                ' if payment have Debit Memo , 
                ' fldPIAmount property can not be trusted.
                ' Need to find the percent that the invoice paid .

                If Payment.HasDebitMemo(paymentInvoice.fldPIPaymentID.GetValueOrDefault()) Then
                    If sqlDb Is Nothing Then
                        sqlDb = New PelriNorDataContext(Utility.GetSQLConnectionString(120))
                    End If
                    ' First raises an error if the payment row is missing.
                    Dim pmnt = (From x In sqlDb.tblPayments
                    Where x.fldPaymentID = paymentInvoice.fldPIPaymentID).First

                    ' Check how much invoices applied with.
                    If pmnt.fldPaymentAmount <> 0D Then

                        ' Total of applied payment , by debit memos .
                        Dim totPaymentInvoicesDebit = (From x In sqlDb.tblPaymentInvoices
                                Where If(x.fldPIPaymentID, 0) = paymentInvoice.fldPIPaymentID _
                                        And If(x.fldDebitMemoID, 0) <> 0
                                Select x).Sum(Function(x) x.fldPIAmount)

                        ' Worked example: a payment of 1000 has non-debit-memo applications
                        ' totalling 300, so amnt is 700. Its debit-memo applications total 900
                        ' (totAmnt). With this invoice's row at 150, amountPer = 300 and invPer =
                        ' 0.5. totPer = 200, so toAdd = 100, and the invoice counts 50 instead of
                        ' 150.
                        Dim totAmnt As Double = Convert.ToDouble(totPaymentInvoicesDebit.Value)
                        ' Payment amount , not included the applications without debit memos.
                        Dim amnt As Double = Convert.ToDouble((pmnt.fldPaymentAmount - pmnt.tblPaymentInvoices.Where(Function(x) x.fldDebitMemoID.GetValueOrDefault() = 0).Sum(Function(x) x.fldPIAmount)).Value)

                        ' When the debit-memo total does not exceed the remainder, the row's
                        ' amount is used unchanged.
                        If (totAmnt > amnt) Then

                            ' Calculate the percent of payment that current invoice paid.

                            Dim amountPer = (pmnt.fldPaymentAmount - amnt)

                            Dim invPer = ((paymentInvoice.fldPIAmount) / (amountPer)) ' How much invoice paid from payment.

                            Dim totPer = (totAmnt - amnt)

                            Dim toAdd = (invPer * totPer) ' Invoice value in payment.

                            appliedAmount = appliedAmount - toAdd

                        End If ' end if totAmnt > amnt

                    End If ' end if pmnt.fldPaymentAmount <> 0

                End If ' end if fldPIPaymentID.HasDebitMemo. 

            Next
            If sqlDb IsNot Nothing Then sqlDb.Dispose()
            ' The result is rounded to 2 places away from zero, so 10.005 becomes 10.01 rather
            ' than the even 10.00.
            Return Math.Round(appliedAmount, 2, MidpointRounding.AwayFromZero)
        End Get
    End Property
    Public ReadOnly Property AppliedCreditMemos As Double
        Get
            If Me.InvoiceTable.tblPaymentInvoices Is Nothing Then Return 0
            If Me.InvoiceTable.tblPaymentInvoices.Count = 0 Then Return 0

            ' Only applications with a non-zero credit memo ID are summed, with a null ID counting
            ' as 0. The total is rounded away from zero.
            Return Math.Round(Convert.ToDouble(Me.InvoiceTable.tblPaymentInvoices.Where(Function(x) Utility.nz(x.fldPICreditMemoID, 0) <> 0).Sum(Function(x) x.fldPIAmount).Value), 2, MidpointRounding.AwayFromZero)
        End Get
    End Property
    Public ReadOnly Property PaidBy As List(Of String)
        Get
            Dim paidByMe As New List(Of String)
            If Me.InvoiceTable.tblPaymentInvoices Is Nothing Then Return paidByMe
            If Me.InvoiceTable.tblPaymentInvoices.Count = 0 Then Return paidByMe
            ' Each application that has a payment ID adds one entry, so a payment applied twice
            ' appears twice in the list.
            For Each pi As tblPaymentInvoice In Me.InvoiceTable.tblPaymentInvoices
                If pi.fldPIPaymentID.HasValue Then
                    Dim paymentID As Integer = pi.fldPIPaymentID
                    Dim paymentMgr As New PaymentManager(Me.ContactID, paymentID)
                    ' A PaymentManager is built per application, which means one database load for
                    ' each entry.
                    paidByMe.Add(paymentMgr(0).CheckCreditCardNumber)
                End If
            Next
            Return paidByMe
        End Get
    End Property

    Public ReadOnly Property ProjectDescID As Integer
        Get
            If Me.ProjectID = 0 Then Return 0
            ' Returns 0 when there is no project or the project is not found. Otherwise it returns
            ' the first match's DescriptionID.
            Dim pMngr As New ProjectManager(Me.ProjectID, CByte(1))
            If pMngr Is Nothing OrElse pMngr.Count = 0 Then Return 0
            Return pMngr(0).DescriptionID
        End Get
    End Property
    Public ReadOnly Property AcctMgrID As Integer
        Get
            ' This is looked up from ContactID on every read and is not cached here.
            Return DataStoreRepository.GetAccountManager(Me.ContactID)
        End Get
    End Property
    Public ReadOnly Property BillingMgrID As Integer
        Get
            Return DataStoreRepository.GetBillingManager(Me.ContactID)
        End Get
    End Property

    Public ReadOnly Property BillingEmailAddresses As List(Of String)
        Get
            ' The value comes from the contact object and is not stored on the invoice.
            Return Me.ContactObject.BillingEmailAddresses
        End Get
    End Property


#End Region

End Class
