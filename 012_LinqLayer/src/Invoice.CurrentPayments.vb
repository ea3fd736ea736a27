' Computes the payments and credits counted against an invoice's contact through dtDate and
' returns them as a negative number. GetCurrentPayments picks a payment-date filter and a
' credit-memo filter from the company's BalanceToday and IncludeCredits settings. It then adds
' four sums from one data context: payment applications via GetPaymentAmount, and credit memo
' applications, each for the contact's other invoices and for this invoice. When retainers are
' included it also adds unapplied payments and credit memo amounts from the payment and invoice
' managers.
Imports System.Linq.Expressions

Partial Public Class Invoice
    Inherits ManagedDTO
    Implements IComparable(Of Invoice)
    Implements IQbRefItem

    Public Function GetCurrentPayments(Optional AppliedRetainerOnly As Boolean = False) As Double
        Dim dblPayments As Double = 0
        ' Upper end of the window for later applications: today under balanceToday, else the
        ' invoice date.
        Dim dtDateFrom As Date = If(balanceToday, DateTime.Now.Date, InvoiceDate)
        Dim includeCredits As Boolean = MyCompany.Cache(GetContactCompanyID(ContactID)).MyCompany.IncludeCredits

        ' includeRetainer records the IncludeCredits value the cached _CurrentPayments and
        ' _PreviousBalance were built under; when it is unset or the setting changes, both caches
        ' are cleared.
        If includeRetainer Is Nothing OrElse Not (includeRetainer = includeCredits) Then
            includeRetainer = includeCredits
            _CurrentPayments = Nothing
            _PreviousBalance = Nothing
        End If

        ' With credits excluded there is no retainer to report, so zero is returned before any
        ' connection is opened.
        If Not includeRetainer AndAlso AppliedRetainerOnly Then Return 0
        Using db As New PelriNorDataContext(GetSQLConnectionString(120))
            Dim txnDatePredicate As Expression(Of Func(Of tblPayment, Boolean)) = Nothing
            Dim txnDatePredicate1 As Expression(Of Func(Of tblInvoice, Boolean)) = Nothing

            ' Only the applied-retainer case limits payments by date; otherwise txnDatePredicate
            ' stays Nothing and every payment qualifies.
            If AppliedRetainerOnly Then
                txnDatePredicate = Function(x) x.fldPaymentDate <= dtDate
            End If

            ' Credit memos dated on or before dtDate are joined here; otherwise later memos are
            ' joined when retainers are included, and all memos when they are not.
            If AppliedRetainerOnly OrElse MyCompany.Cache(GetContactCompanyID(ContactID)).Company.BalanceToday Then
                txnDatePredicate1 = Function(x) x.fldInvoiceDate <= dtDate
            Else
                If includeRetainer Then
                    txnDatePredicate1 = Function(x) x.fldInvoiceDate > dtDate
                Else
                    txnDatePredicate1 = Function(x) True
                End If
            End If

            ' Under BalanceToday this invoice is excluded, leaving its own applications to the
            ' undated sum further down.
            If MyCompany.Cache(GetContactCompanyID(ContactID)).Company.BalanceToday Then
                dblPayments += GetPaymentAmount(db, dtDate, dtDateFrom, Function(x) x.fldInvoiceContactID = ContactID AndAlso x.fldInvoiceDate <= dtDate AndAlso x.fldInvoiceID <> InvoiceID, txnDatePredicate)
            Else
                dblPayments += GetPaymentAmount(db, dtDate, dtDateFrom, Function(x) x.fldInvoiceContactID = ContactID AndAlso x.fldInvoiceDate <= dtDate, txnDatePredicate)
            End If

            ' Credit memo applications to the contact's other invoices, dated after dtDate and on
            ' or before dtDateFrom, whose memo is dated no later than dtDateFrom.
            Dim pms = From p In db.tblPaymentInvoices
                Join i In db.tblInvoices On p.fldPIInvoiceID Equals i.fldInvoiceID
                Join cm In db.tblInvoices.Where(txnDatePredicate1) On p.fldPICreditMemoID Equals cm.fldInvoiceID
                Where p.fldPIDate > dtDate And p.fldPIDate <= dtDateFrom And i.fldInvoiceContactID = ContactID And i.fldInvoiceDate <= dtDate And cm.fldInvoiceDate <= dtDateFrom And i.fldInvoiceID <> InvoiceID

            ' Null and non-positive amounts are skipped, as in GetPaymentAmount.
            For Each pm In pms
                If nz(pm.p.fldPIAmount, 0) > 0 Then
                    dblPayments += pm.p.fldPIAmount
                End If
            Next

            ' This invoice's own payment applications: any date under BalanceToday, otherwise only
            ' those after dtDate when retainers are included, or all of them when not.
            If MyCompany.Cache(GetContactCompanyID(ContactID)).Company.BalanceToday Then
                dblPayments += GetPaymentAmount(db, Nothing, Nothing, Function(x) x.fldInvoiceID = InvoiceID, txnDatePredicate)
            Else
                dblPayments += GetPaymentAmount(db, If(includeRetainer, dtDate, Nothing), Nothing, Function(x) x.fldInvoiceID = InvoiceID, txnDatePredicate)
            End If

            ' Credit memo applications to this invoice, limited only by txnDatePredicate1 on the
            ' memo's date.
            Dim pmsInvoice = From p In db.tblPaymentInvoices
                Join i In db.tblInvoices On p.fldPIInvoiceID Equals i.fldInvoiceID
                Join cm In db.tblInvoices.Where(txnDatePredicate1) On p.fldPICreditMemoID Equals cm.fldInvoiceID
                Where i.fldInvoiceID = InvoiceID

            For Each pm In pmsInvoice
                If nz(pm.p.fldPIAmount, 0) > 0 Then
                    dblPayments += pm.p.fldPIAmount
                End If
            Next
        End Using

        If includeRetainer AndAlso Not AppliedRetainerOnly Then
            dblPayments += New PaymentManager(ContactID, dtDate.Value, dtDateFrom).Sum(Function(x) x.EffectiveUnappliedAmount)
            Dim invManager As New InvoiceManager(ContactID, dtDate.Value.AddDays(1), dtDateFrom)
            ' Credit memo totals from the day after dtDate to dtDateFrom are sign-flipped, less
            ' what GetAppliedCreditMemos reports for the contact and window.
            dblPayments += invManager.Where(Function(c) c.IsCreditMemo).ToList.Sum(Function(c) c.Invoice_Total) * -1 - invManager.GetAppliedCreditMemos(ContactID, dtDate.Value, dtDateFrom)
        End If

        ' Negated so the result can be added to a balance, e.g. applications of 100 and 50 return
        ' -150.
        Return dblPayments * -1
    End Function

    ''' <summary>
    ''' Sum of the payment applications (tblPaymentInvoices rows that belong to a payment) to the
    ''' invoices invoicePredicate selects: with fromDate only those dated after it, with toDate only
    ''' those dated on or before it (the same window as the credit memo sums in GetCurrentPayments),
    ''' with paymentPredicate only those of the payments it selects. Null and non-positive amounts
    ''' are skipped.
    ''' </summary>
    Private Function GetPaymentAmount(db As PelriNorDataContext, fromDate As Date?, toDate As Date?,
                                      invoicePredicate As Expression(Of Func(Of tblInvoice, Boolean)),
                                      paymentPredicate As Expression(Of Func(Of tblPayment, Boolean))) As Double
        Dim payments As IQueryable(Of tblPayment) = db.tblPayments
        ' Without a predicate every payment can match, but the join still needs a matching payment
        ' row.
        If paymentPredicate IsNot Nothing Then payments = payments.Where(paymentPredicate)
        Dim applications = From p In db.tblPaymentInvoices
                           Join i In db.tblInvoices.Where(invoicePredicate) On p.fldPIInvoiceID Equals i.fldInvoiceID
                           Join pay In payments On p.fldPIPaymentID Equals pay.fldPaymentID
                           Select p
        ' Each bound is applied only when given, so passing Nothing for both sums applications of
        ' any date.
        If fromDate.HasValue Then applications = applications.Where(Function(p) p.fldPIDate > fromDate.Value)
        If toDate.HasValue Then applications = applications.Where(Function(p) p.fldPIDate <= toDate.Value)
        Dim total As Double = 0
        ' Only the amount column is read.
        For Each appliedAmount In applications.Select(Function(p) p.fldPIAmount)
            If nz(appliedAmount, 0) > 0 Then total += appliedAmount.Value
        Next
        Return total
    End Function

End Class
