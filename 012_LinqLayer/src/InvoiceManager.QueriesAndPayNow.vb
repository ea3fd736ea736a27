' Loads invoices through compiled LINQ to SQL queries into this manager's own keyed collection,
' records PayNow card payments, and builds lightweight LimitedInvoiceObject lists from raw SQL for
' QuickBooks sync screens. LoadQuery shares the data context `db` with the rest of the class, and
' Dispose releases that context, so no query can run after disposal. The two PayNow methods follow
' the same sequence: save a Payment first so its PaymentID can be read, then link it to the
' invoice through a PaymentInvoice row and mark the invoice paid. The Shared list builders bypass
' LINQ, read DataTable rows via DTable or DRow, and copy selected columns into
' LimitedInvoiceObject instances.
Imports System.Data.SqlClient
Imports otp.schd.InterfaceProgress
Imports LinqLayer.otpRecurring
Imports System.Data.Linq
Imports Newtonsoft.Json

Partial Public Class InvoiceManager
    Inherits IRefreshableList(Of Invoice)
    Implements IDisposable

    ''' <summary>
    ''' Runs the query against `db` and returns one Invoice per result row in query order. Rows
    ''' whose fldInvoiceID is already held by this manager reuse the held instance instead of
    ''' creating a new one, so callers share objects across loads. If the query returns the same ID
    ''' twice, the same instance appears twice in the result.
    ''' </summary>
    Public Function LoadQuery(
             ByVal query As System.Linq.Expressions.Expression(Of Func(Of PelriNorDataContext, IQueryable(Of tblInvoice))),
            Optional applyAfterCompile As Func(Of IQueryable(Of tblInvoice), IQueryable(Of tblInvoice)) = Nothing,
            Optional options As DataLoadOptions = Nothing) As IList(Of Invoice)

        Dim ol As New List(Of Invoice)
        If applyAfterCompile Is Nothing Then applyAfterCompile = Function(x) x

        ' With deferred loading off, related entities are filled only through LoadOptions. The
        ' setting is left off on `db` after this call returns.
        If db.DeferredLoadingEnabled Then
            db.DeferredLoadingEnabled = False
        End If

        ' LINQ to SQL refuses new LoadOptions once the context has already returned query results.
        ' That exception is passed to HandleExceptionXML, and loading continues with the options
        ' already in place.
        Try
            If options IsNot Nothing Then

                db.LoadOptions = options
            End If

        Catch ex As Exception
            HandleExceptionXML(ex)
        End Try

        ' The expression is compiled on every call, and the resulting delegate is invoked once
        ' against `db`.
        Dim DbCompiledQuery = System.Data.Linq.CompiledQuery.Compile(query)

        For Each r In applyAfterCompile(DbCompiledQuery.Invoke(db))
            ' The manager is keyed by invoice ID. A new Invoice is wrapped and added only when
            ' that ID is not yet held.
            If Not ContainsKey(r.fldInvoiceID) Then
                Dim t As New Invoice(r)
                Add(t)
                ol.Add(t)
            Else
                ol.Add(FirstOrDefault(r.fldInvoiceID))
            End If
        Next

        Return ol
    End Function

    ''' <summary>
    ''' Records an APX PayNow payment and, when possible, applies it to an invoice. It returns
    ''' (PaymentInvoiceID, PaymentID). The first item is 0 when no link was made because `inv` is
    ''' Nothing or already marked paid. The Payment is saved and the APX transaction is flagged
    ''' synced in every case.
    ''' </summary>
    Public Function PayNowCreatePayment(inv As Invoice, ByVal payNowPayment As APXPayNowStatusResponse, contactID As Integer) As ValueTuple(Of Integer, Integer)
        LogTrace(Me, "PayNowCreatePayment called.")

        ' The APX timestamp is shifted to local time before the date part is taken. A late-evening
        ' UTC time can therefore land on the previous local day. Without a timestamp, today's date
        ' is used.
        Dim paymentDate = If(payNowPayment.paymentDate.HasValue, payNowPayment.paymentDate.Value.ToLocalTime().Date, Date.Now.Date)

        Dim pmMgr As New PaymentManager(Load_Type.LoadNone)
        Dim np = pmMgr.AddNew
        np.ContactID = contactID
        ' AndAlso ensures surchargeFee is only parsed when transferSurcharge is set, and a
        ' non-numeric fee then throws. Worked example: amount 103, originalAmount 100, fee 3 gives
        ' Amount 100 and the note "Surcharge applied: Total $103".
        If (payNowPayment.transferSurcharge AndAlso decimal.Parse(payNowPayment.surchargeFee) > 0) Then
            np.Note = String.Format("Surcharge applied: Total ${0}", payNowPayment.amount)
            np.Amount = CDbl(payNowPayment.originalAmount)
        Else
            np.Amount = CDbl(payNowPayment.amount)
        End If
        ' The fee is stored whether or not the surcharge branch was taken.
        np.surchargeFee = payNowPayment.surchargeFee
        np.PaymentDate = paymentDate
        np.APXTransactionHistoryID = payNowPayment.transactionId
        np.APXMerchantProfileID = payNowPayment.merchantId
        np.APXVoidable = True
        np.APXVoidableLastCheck = DateTime.Now
        np.IsPayNow = True
        np.PaymentTypeID = GetPaymentTypeFromTransactionID(payNowPayment.transactionId)
        np.CheckCreditCardNumber = payNowPayment.confirmationNumber
        pmMgr.Save(np)

        Using APXPayments As New APXPayments
            ' Index 0 of MyCompany.Cache must exist, or this line throws after the payment has
            ' already been saved.
            Dim MerchantId = MyCompany.Cache(0).MyCompany2.APXMerchantID
            APXPayments.SetTransactionSyncedFlag(payNowPayment.transactionId, MerchantId)
        End Using
        LogObjectTrace(Me, $"Created new payment with the following properties: {JsonConvert.SerializeObject(np)}")

        ' This guard keeps a second status check for the same invoice from creating a second
        ' PaymentInvoice link. The Payment above is still created on every call.
        If inv IsNot Nothing AndAlso Not inv.PayNowIsPaid Then
            LogTrace(Me, "Setting PayNowIsPaid to true and saving the invoice.")
            inv.PayNowIsPaid = True
            ' The invoice is saved before the link row is created. If the link save fails, the
            ' invoice stays marked paid.
            inv.Save()

            Dim pimgr As New PaymentInvoiceManager(Load_Type.LoadNone)
            Dim npi As PaymentInvoice = pimgr.AddNew
            npi.PIInvoiceID = inv.InvoiceID
            npi.PIDate = paymentDate
            npi.PIPaymentID = np.PaymentID
            ' The link amount copies the recorded payment amount, which is the pre-surcharge
            ' amount when a surcharge applied.
            npi.PIAmount = New Decimal(np.Amount)
            pimgr.Save(npi)
            LogObjectTrace(Me, $"Created new payment invoice with the following properties: {JsonConvert.SerializeObject(npi)}")

            Return New ValueTuple(Of Integer, Integer)(npi.PaymentInvoiceID, npi.PIPaymentID)
        Else
            Return New ValueTuple(Of Integer, Integer)(0, np.PaymentID)
        End If

    End Function


    ''' <summary>
    ''' Older PayNow path. The date comes from the history events, the contact and merchant profile
    ''' come from the invoice, and the amount and payment type are parsed from the receipt JSON.
    ''' Unlike the newer method, it always links and marks the invoice paid, so `inv` must not be
    ''' Nothing. It also creates the link before saving the invoice.
    ''' </summary>
    Public Function OldPayNowCreatePayment(inv As Invoice, ByVal payNowPayment As OldPaymentStatusItemResponse, payNowHistory As OldAPXPayNowHistoryResponse) As ValueTuple(Of Integer, Integer)
        LogTrace(Me, "OldPayNowCreatePayment called.")

        ' Both event strings are compared exactly, including case. If no successful Payment event
        ' exists, the date falls back to today.
        Dim payeventPayment As OldAPXPayNowHistoryEventListItem = payNowHistory.Item.PayNowHistoryEventList.FirstOrDefault(Function(x) x.EventType = "Payment" AndAlso x.EventStatus = "Success")
        Dim paymentDate As DateTime = If(
                                        payeventPayment IsNot Nothing,
                                        payeventPayment.DateTime.ToLocalTime().Date,
                                        DateTime.Now.Date)

        Dim pmMgr As New PaymentManager(Load_Type.LoadNone)
        Dim np As Payment = pmMgr.AddNew
        np.ContactID = inv.ContactID
        ' Amount is parsed from the receipt text, not taken from a typed field.
        np.Amount = OldGetAmountFromJson(payNowPayment.ReceiptEmailJson)
        np.PaymentDate = paymentDate
        np.APXTransactionHistoryID = payNowPayment.TransactionHistoryId
        np.APXMerchantProfileID = inv.PayNowMerchantProfileID
        np.APXVoidable = True
        np.APXVoidableLastCheck = DateTime.Now
        np.IsPayNow = True
        np.PaymentTypeID = OldGetPayNowPaymentTypeIDfromJson(payNowPayment.ReceiptEmailJson)
        pmMgr.Save(np)
        LogObjectTrace(Me, $"Created new payment with the following properties: {JsonConvert.SerializeObject(np)}")

        Dim pimgr As New PaymentInvoiceManager(Load_Type.LoadNone)
        Dim npi As PaymentInvoice = pimgr.AddNew
        npi.PIInvoiceID = inv.InvoiceID
        npi.PIDate = paymentDate
        npi.PIPaymentID = np.PaymentID
        npi.PIAmount = New Decimal(np.Amount)
        pimgr.Save(npi)
        LogObjectTrace(Me, $"Created new payment invoice with the following properties: {JsonConvert.SerializeObject(npi)}")

        LogTrace(Me, "Setting PayNowIsPaid to true and saving the invoice.")
        inv.PayNowIsPaid = True
        inv.Save()

        Return New ValueTuple(Of Integer, Integer)(npi.PaymentInvoiceID, npi.PIPaymentID)
    End Function

    ''' <summary>
    ''' AMOUNT holds cents, and VB's `/` divides as floating point. For example, "12345" becomes
    ''' 12345 / 100 = 123.45. A missing field yields an empty string, and Convert.ToInt32 throws
    ''' FormatException on it.
    ''' </summary>
    Private Function OldGetAmountFromJson(json As String) As Double
        Return Convert.ToInt32(OldGetValueFromJson(json, "AMOUNT")) / 100
    End Function

    ''' <summary>
    ''' Looks up the payment type by the name parsed from JSON. It returns that ID only when exactly
    ''' one type matches, and returns 0 for none or several.
    ''' </summary>
    Private Function OldGetPayNowPaymentTypeIDfromJson(json As String) As Integer
        Dim PayNowPaymentType As String = OldGetValueFromJson(json, "PAYMENTMETHODTYPE")
        Dim ptID As Integer = 0
        Using ptmgr As New PaymentTypeManager(PayNowPaymentType)
            If ptmgr.Count = 1 Then
                ptID = ptmgr.FirstOrDefault.PaymentTypeID
            End If
        End Using

        Return ptID
    End Function

    ''' <summary>
    ''' Scans comma-separated segments for the first one whose uppercase text contains the field
    ''' name anywhere, in key or value. It returns the text after that segment's first colon, with
    ''' backslashes and double quotes removed. For example, \"AMOUNT\":\"12345\" gives 12345. A
    ''' value containing a comma or colon is cut at it, a matching segment without a colon throws,
    ''' and no match returns an empty string.
    ''' </summary>
    Private Function OldGetValueFromJson(json As String, ByVal fieldName As String) As String
        Dim returnValue As String = String.Empty

        Dim splits = json.Split(","c)
        For Each itm In splits
            If (itm.ToUpper.Contains(fieldName.ToUpper)) Then
                returnValue = itm.Split(":"c)(1).Replace("\", "").Replace(Chr(34), "").ToString.Trim
                Exit For
            End If
        Next

        Return returnValue
    End Function

    Partial Public Class LimitedInvoiceObject
        ''' <summary>
        ''' Backing fields for per-invoice display and sync values. Each list builder below fills
        ''' only some of them and leaves the rest at their defaults.
        ''' </summary>
        Private _InvoiceContactName As String
        Private _LimitedHiddenInvoice As Boolean
        Private _LimitedHiddenQBOInvoice As Boolean
        Private _LimitedInvoiceID As Integer
        Private _LimitedInvoiceSelected As Boolean
        Private _LimitedInvoiceAddedToQB As Boolean
        Private _LimitedInvoiceAmount As Double
        Private _LimitedInvoiceAmountString As String
        Private _LimitedInvoiceQBListId As String
        Private _InvoiceException As Exception
        Private _QBOId As String
        Private _QBId As String
        Private _setQBOId As String
        Private _QBOSyncToken As String
        Private _QBOHide As Boolean

    End Class

    ''' <summary>
    ''' Two-phase load. The first query collects IDs of invoices with no QuickBooks ID, not hidden,
    ''' not type 10, with a nonzero total and a status other than 1 or 2. Each ID then gets its own
    ''' query joined to the invoice's contact.
    ''' </summary>
    Public Shared Function GetLimitedInvoices() As List(Of LimitedInvoiceObject)
        Dim invoicesList As New List(Of Integer)
        Dim LimitedInvoices As New List(Of LimitedInvoiceObject)

        Dim dt As DataTable = nz(DTable("SELECT fldInvoiceID FROM tblInvoice WHERE (fldQBID IS NULL OR fldQBID = '') AND fldQBHide = 0 AND fldInvoiceTypeNewID <> 10 AND (fldInvoiceAmount + fldInvoiceDiscount + fldFinanceChargeAmount) <> 0 AND fldInvoiceStatusID NOT IN (1,2)"), Nothing)
        For Each r As DataRow In dt.Rows
            Dim invoiceID = r.Item("fldInvoiceID")
            invoicesList.Add(CInt(invoiceID))
        Next

        For Each i In invoicesList
            ' The INNER JOIN returns no row for an invoice without a matching contact. The check
            ' below then skips that invoice.
            Dim dr As DataRow = DRow($"SELECT fldInvoiceID, fldCompanyName, fldInvoiceDate, fldInvoiceNumber, (fldInvoiceAmount + fldInvoiceDiscount + fldFinanceChargeAmount) as Amount, fldQBID, ISNULL(QBOHide, 0) AS QBOHide FROM tblInvoice i INNER JOIN tblContacts c on c.fldContactID = i.fldInvoiceContactID WHERE fldInvoiceID = {i}")
            If dr IsNot Nothing Then
                Dim invoiceNumberLong As Double = CDbl(dr("fldInvoiceNumber"))
                ' The format string is fixed and not culture-based. For example, a total of 1000 +
                ' 0 + 234.5 becomes "$1,234.50".
                Dim invoiceAmount As String = CDbl(dr("Amount")).ToString("$#,##0.00")
                Dim invoiceDate As Date = CDate(dr("fldinvoiceDate"))
                Dim clientName As String = CStr(dr("fldCompanyName"))
                Dim invoiceID As Integer = CInt(dr("fldInvoiceID"))
                Dim hiddenQBO As Boolean = CBool(dr("QBOHide"))

                ' Only QBOHide is copied here. The fldQBHide flag used by the ID filter is not
                ' stored on the object.
                LimitedInvoices.Add(New LimitedInvoiceObject With {.InvoiceContactName = clientName, .LimitedInvoiceNumber = invoiceNumberLong, .LimitedInvoiceAmountString = invoiceAmount, .LimitedInvoiceDate = invoiceDate, .LimitedInvoiceID = invoiceID, .LimitedInvoiceSelected = False, .LimitedHiddenQBOInvoice = hiddenQBO})
            End If
        Next

        Return LimitedInvoices
    End Function

    ''' <summary>
    ''' Restricted to invoices dated in the server's current calendar year. Each flag left False
    ''' appends a filter. For example, ShowSyncd False with ShowHidden True adds only the
    ''' empty-fldQBID condition.
    ''' </summary>
    Public Shared Function GetSpecificInvoices(ShowSyncd As Boolean, ShowHidden As Boolean) As List(Of LimitedInvoiceObject)
        Dim invoiceIDList As New List(Of Integer)
        Dim LimitedInvoices As New List(Of LimitedInvoiceObject)
        Dim dt As DataTable = Nothing
        Dim invoiceHidden As Boolean = False

        Dim sqlcommandstringbasic As String = "SELECT fldInvoiceID, fldCompanyName, fldInvoiceDate, fldInvoiceNumber, (fldInvoiceAmount + fldInvoiceDiscount + fldFinanceChargeAmount) as Amount, ISNULL(fldQBID, '') as Syncd, ISNULL(fldQBHide, 0) AS Hidden FROM tblInvoice i INNER JOIN tblContacts c ON c.fldContactID = i.fldInvoiceContactID WHERE fldInvoiceTypeNewID <> 10 AND (fldInvoiceAmount + fldInvoiceDiscount + fldFinanceChargeAmount) <> 0 AND fldInvoiceStatusID NOT IN (1,2) AND Year(fldInvoiceDate) = Year(getdate())"

        Dim sqlcommandstringPlusSyncOrHiddenslist As String = $""
        If Not ShowSyncd Then
            sqlcommandstringPlusSyncOrHiddenslist = sqlcommandstringPlusSyncOrHiddenslist & $" AND ISNULL(fldQBID, '') = ''"
        End If
        If Not ShowHidden Then
            sqlcommandstringPlusSyncOrHiddenslist = sqlcommandstringPlusSyncOrHiddenslist & $" AND ISNULL(fldQBHide, 0) = 0"
        End If

        dt = nz(DTable(sqlcommandstringbasic & sqlcommandstringPlusSyncOrHiddenslist), Nothing)
        If dt IsNot Nothing Then

            For Each r As DataRow In dt.Rows
                Dim invoiceNumberLong As Double = CDbl(r("fldInvoiceNumber"))
                Dim invoiceamountnumber As Double = CDbl(r("Amount"))
                ' "c2" uses the current culture's currency format, unlike the fixed "$" pattern in
                ' GetLimitedInvoices.
                Dim invoiceAmount As String = invoiceamountnumber.ToString("c2")
                Dim invoiceDate As Date = CDate(r("fldinvoiceDate"))
                Dim clientName As String = CStr(r("fldCompanyName"))
                Dim invoiceID As Integer = CInt(r("fldInvoiceID"))
                invoiceHidden = CBool(r("Hidden"))
                LimitedInvoices.Add(New LimitedInvoiceObject() With {.InvoiceContactName = clientName, .LimitedInvoiceNumber = invoiceNumberLong, .LimitedInvoiceAmountString = invoiceAmount, .LimitedInvoiceDate = invoiceDate, .LimitedHiddenInvoice = invoiceHidden, .LimitedInvoiceID = invoiceID, .LimitedInvoiceSelected = False})
            Next
        End If
        Return LimitedInvoices
    End Function

    ''' <summary>
    ''' Runs one query per ID in iL and keeps the order of iL. IDs that fail the type, total or
    ''' status filters produce no entry, so the result can be shorter than the input. Duplicate IDs
    ''' produce duplicate entries.
    ''' </summary>
    Public Shared Function GetSelectedInvoices(iL As List(Of Integer)) As List(Of LimitedInvoiceObject)
        Dim LimitedInvoices As New List(Of LimitedInvoiceObject)
        Dim dt As DataTable = Nothing
        Dim invoiceD As Integer

        For Each x In iL
            invoiceD = x
            Dim sqlcommandstringbasic As String = $"SELECT fldInvoiceID, fldCompanyName, fldInvoiceDate, fldInvoiceNumber, (fldInvoiceAmount + fldInvoiceDiscount + fldFinanceChargeAmount) as Amount, ISNULL(fldQBID, '') as Syncd, ISNULL(fldQBHide, 0) AS Hidden, ISNULL(QBOHide, 0) AS QBOHidden FROM tblInvoice i INNER JOIN tblContacts c ON c.fldContactID = i.fldInvoiceContactID WHERE fldInvoiceTypeNewID <> 10 AND (fldInvoiceAmount + fldInvoiceDiscount + fldFinanceChargeAmount) <> 0 AND fldInvoiceStatusID NOT IN (1,2) AND fldInvoiceID = {invoiceD}"

            dt = nz(DTable(sqlcommandstringbasic), Nothing)

            If dt IsNot Nothing Then
                For Each r As DataRow In dt.Rows
                    ' Each column falls back through nz to a default: 0, "", or (for the date)
                    ' CDate(Nothing), which is Date.MinValue.
                    Dim rInvNumb As Double = CDbl(nz(r("fldInvoiceNumber"), 0))
                    Dim rAmount As Double = CDbl(nz(r("Amount"), 0.00))
                    Dim rAmountString As String = CStr(nz(rAmount.ToString("c2"), "$0.00"))
                    Dim rInvDate As Date = CDate(nz(r("fldinvoiceDate"), CDate(Nothing)))
                    Dim rClient As String = CStr(nz(r("fldCompanyName"), ""))
                    Dim rInvID As Integer = CInt(nz(r("fldInvoiceID"), 0))
                    Dim rSyncd As String = CStr(nz(r("Syncd"), ""))
                    LimitedInvoices.Add(New LimitedInvoiceObject() With {.InvoiceContactName = rClient, .LimitedInvoiceNumber = rInvNumb, .LimitedInvoiceAmountString = rAmountString, .LimitedInvoiceDate = rInvDate, .LimitedInvoiceID = rInvID, .LimitedInvoiceSelected = False})
                Next
            End If

        Next


        Return LimitedInvoices
    End Function

    ''' <summary>
    ''' Single query over all years that includes synced and hidden invoices. Syncd is 0 when
    ''' fldQBID is null or empty and 1 otherwise. Ordering puts unsynced rows first, then hidden
    ''' ones first within each group. This is the only builder that sets the numeric amount and both
    ''' QuickBooks IDs.
    ''' </summary>
    Public Shared Function GetInvoicesFast() As List(Of LimitedInvoiceObject)
        Dim LimitedInvoices As New List(Of LimitedInvoiceObject)
        Dim dt As DataTable = Nothing


        Dim sqlcommandstringbasic = $"SELECT fldInvoiceDate, fldCompanyName, fldInvoiceNumber, (fldInvoiceAmount + fldInvoiceDiscount + fldFinanceChargeAmount) as Amount, fldInvoiceID, 
(CASE ISNULL(fldQBID, '') WHEN '' THEN 0 ELSE 1 END) ""Syncd"", ISNULL(fldQBHide, 0) AS Hidden, ISNULL(QBOHide, 0) AS QBOHidden, fldQBID, QBOId FROM tblInvoice i INNER JOIN tblContacts c ON c.fldContactID = i.fldInvoiceContactID 
WHERE fldInvoiceTypeNewID <> 10 AND (fldInvoiceAmount + fldInvoiceDiscount + fldFinanceChargeAmount) <> 0 AND fldInvoiceStatusID NOT IN (1,2) ORDER BY Syncd, Hidden DESC"

        dt = nz(DTable(sqlcommandstringbasic), Nothing)

        If dt IsNot Nothing Then

            For Each r As DataRow In dt.Rows
                ' The invoice number is converted to Int32 here, while the other builders keep it
                ' as Double.
                Dim invoiceNumberLong As Int32 = CInt(nz(r("fldInvoiceNumber"), 0))
                Dim invoiceDate As Date = CDate(nz(r("fldinvoiceDate"), CDate(Nothing)))
                Dim clientName As String = CStr(nz(r("fldCompanyName"), ""))
                Dim invoiceID As Integer = CInt(nz(r("fldInvoiceID"), 0))
                Dim invoiceAmount As Double = CDbl(nz(r("Amount"), 0.00))
                Dim rAmountString As String = CStr(nz(invoiceAmount.ToString("c2"), "$0.00"))

                Dim rQBOId As String = CStr(nz(r("QBOId"), Nothing))
                Dim rQBId As String = CStr(nz(r("fldQBID"), Nothing))

                ' Rows whose invoice number is 0 or less, including a null number defaulted to 0,
                ' are left out.
                If invoiceNumberLong > 0 Then
                    LimitedInvoices.Add(New LimitedInvoiceObject() With {.InvoiceContactName = clientName, .LimitedInvoiceNumber = invoiceNumberLong, .LimitedInvoiceDate = invoiceDate, .LimitedInvoiceID = invoiceID, .LimitedInvoiceAmount = invoiceAmount, .LimitedInvoiceAmountString = rAmountString, .LimitedHiddenInvoice = CBool(nz(r("Hidden"), 0)), .LimitedHiddenQBOInvoice = CBool(nz(r("QBOHidden"), 0)), .QBId = rQBId, .QBOId = rQBOId})
                End If
            Next
        End If

        Return LimitedInvoices
    End Function


    ''' <summary>
    ''' Treats type 10 or a negative summary amount as a credit memo. The displayed amount is
    ''' fldInvoiceAmount alone, not the three-column total used for invoices. There is no year
    ''' limit.
    ''' </summary>
    Public Shared Function GetCreditMemos(ShowSyncd As Boolean, ShowHidden As Boolean) As List(Of LimitedInvoiceObject)
        Dim invoiceIDList As New List(Of Integer)
        Dim LimitedCreditMemos As New List(Of LimitedInvoiceObject)
        Dim dt As DataTable = Nothing
        Dim invoiceHidden As Boolean = False

        Dim sqlcommandstringbasic As String = "SELECT fldInvoiceID, fldCompanyName, fldInvoiceDate, fldInvoiceAmount, fldInvoiceNumber, ISNULL(fldQBHide, 0) AS Hidden FROM tblInvoice i INNER JOIN tblContacts c ON c.fldContactID = i.fldInvoiceContactID WHERE (fldInvoiceTypeNewID = 10 OR fldInvoiceSummaryAmount < 0 ) AND fldInvoiceStatusID NOT IN (1,2)"
        Dim sqlcommandstringPlusSyncOrHiddenslist As String = $""
        If Not ShowSyncd Then
            sqlcommandstringPlusSyncOrHiddenslist = sqlcommandstringPlusSyncOrHiddenslist + $" AND ISNULL(fldQBID, '') = ''"
        End If
        If Not ShowHidden Then
            sqlcommandstringPlusSyncOrHiddenslist = sqlcommandstringPlusSyncOrHiddenslist + $" AND ISNULL(fldQBHide, 0) = 0"
        End If

        dt = nz(DTable(sqlcommandstringbasic & sqlcommandstringPlusSyncOrHiddenslist), Nothing)
        If dt IsNot Nothing Then

            For Each r As DataRow In dt.Rows
                Dim CreditMemoNumber As Double = CDbl(nz(r("fldInvoiceNumber"), 0))
                Dim invoiceDate As Date = CDate(nz(r("fldinvoiceDate"), CDate(Nothing)))
                Dim clientName As String = CStr(nz(r("fldCompanyName"), ""))
                Dim invoiceID As Integer = CInt(nz(r("fldInvoiceID"), 0))
                Dim invoiceamountnumber = CDbl(nz(r("fldInvoiceAmount"), 0.00))
                Dim invoiceAmount As String = CStr(nz(invoiceamountnumber.ToString("c2"), "$0.00"))
                invoiceHidden = CBool(r("Hidden"))
                LimitedCreditMemos.Add(New LimitedInvoiceObject() With {.LimitedInvoiceAmountString = invoiceAmount, .InvoiceContactName = clientName, .LimitedInvoiceNumber = CreditMemoNumber, .LimitedInvoiceDate = invoiceDate, .LimitedHiddenInvoice = invoiceHidden, .LimitedInvoiceID = invoiceID, .LimitedInvoiceSelected = False})
            Next
        End If
        Return LimitedCreditMemos
    End Function

    ''' <summary>
    ''' Returns only the invoice number and QuickBooks list ID for every non-type-10 invoice,
    ''' regardless of status, amount or hidden flags. A null fldQBID becomes an empty string.
    ''' </summary>
    Public Shared Function GetRefNumbsOfAllInvoices() As List(Of LimitedInvoiceObject)
        Dim JustRefNumbs As New List(Of LimitedInvoiceObject)

        Dim sqlcommandstringbasic As String = $"SELECT fldInvoiceNumber,fldQBID FROM tblInvoice WHERE fldInvoiceTypeNewID <> 10"
        Dim dt As DataTable = Nothing
        dt = nz(DTable(sqlcommandstringbasic), Nothing)
        If dt IsNot Nothing Then
            For Each r As DataRow In dt.Rows
                Dim invoiceNumber As Double = CDbl(nz(r("fldInvoiceNumber"), 0))
                Dim qbinvoiceListID As String = CStr(nz(r("fldQBID"), ""))
                Dim RefNumb As New LimitedInvoiceObject() With {.LimitedInvoiceNumber = invoiceNumber, .LimitedInvoiceQBListId = qbinvoiceListID}
                JustRefNumbs.Add(RefNumb)
            Next
        End If
        Return JustRefNumbs
    End Function


#Region "Dispose"
    ''' <summary>
    ''' Cleared only by Dispose.
    ''' </summary>
    Private _listeners As List(Of [Delegate])
    ''' <summary>
    ''' Drops the listener list, disposes `db` so LoadQuery can no longer run, then lets the base
    ''' class release its own resources. Finalization is suppressed afterwards.
    ''' </summary>
    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        If _listeners IsNot Nothing Then
            _listeners = Nothing
        End If

        If db IsNot Nothing Then
            db.Dispose()
        End If

        MyBase.Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region

End Class
