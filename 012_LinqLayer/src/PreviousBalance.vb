' Works out, for one invoice, the balance carried forward from the same contact's earlier
' invoices, and the payments and unapplied credits shown against it. Setting CurrentInvoiceID runs
' the whole calculation in a fixed order. First it loads the current invoice's date, contact and
' total, then the contact's earlier invoices: the newest becomes the "first prior" invoice and
' sets the late-fee cutoff EffectivePriorDate, and the rest go into colOtherPriorInvoices.
' Payments are then summed before and after that cutoff, and the previous balance is the prior
' amounts minus the payments made before it. Each step reads fields filled by the steps before it.
Imports System.Data.SqlClient
Imports PortalService.ServiceModel
Imports PortalServiceModel
Imports OTPNotice

Public Class PreviousBalance
    Private ContactID As Integer
    ''' <summary>
    ''' Starts equal to testDate; GetCurrentInvoiceInfo takes that equality to mean no date was
    ''' passed in, and then uses the invoice's own date instead.
    ''' </summary>
    Private CurrentInvoiceDate As Date = #1/1/1900#
    Private testDate As Date = #1/1/1900#
    Private FirstPriorInvoiceDate As Date
    Private EffectiveCurrentDate, _EffectivePriorDate As Date
    Private _CurrentInvoiceID, FirstPriorInvoiceID As Integer
    ''' <summary>
    ''' Holds the IDs of every qualifying prior invoice except the newest, in newest-first order;
    ''' each "Other" query builds its IN list from it.
    ''' </summary>
    Private colOtherPriorInvoices As New Collection

    ''' <summary>
    ''' Payment sums are split at EffectivePriorDate: "Before" sums lower the previous balance,
    ''' while "After" sums and payments to the current invoice make up Payments.
    ''' </summary>
    Private PaymentsToCurrentInvoice, PaymentsToFirstPriorInvoiceBefore, PaymentsToOtherPriorInvoicesBefore As Double
    Private PaymentsToFirstPriorInvoiceAfter, PaymentsToOtherPriorInvoicesAfter As Double
    Private AmountOfCurrentInvoice, AmountOfFirstPriorInvoice, AmountOfFirstPriorInvoiceExcludingLateFee, AmountOfOtherPriorInvoices, AmountOfOtherPriorInvoicesExcludingLateFees As Double
    Private dblPreviousBalance, dblPreviousBalanceExcludingLateFees, Credits As Double
    Private PriorInvoiceExists As Boolean


    ''' <summary>
    ''' Leaves CurrentInvoiceDate at its 1/1/1900 start value, so the invoice's own date is used.
    ''' </summary>
    Public Sub New(ByVal InvoiceID)
        Me.CurrentInvoiceID = InvoiceID
    End Sub

    ''' <summary>
    ''' dtDate replaces the invoice date when choosing prior invoices and working out the late-fee
    ''' cutoff; it must be set before CurrentInvoiceID because the setter runs the calculation at
    ''' once.
    ''' </summary>
    Public Sub New(ByVal InvoiceID As Object, ByVal dtDate As Date)
        CurrentInvoiceDate = dtDate
        Me.CurrentInvoiceID = InvoiceID
    End Sub

    ''' <summary>
    ''' The setter does all the work, so every read-only property returns zeros or empty values
    ''' until an ID has been assigned.
    ''' </summary>
    Public Property CurrentInvoiceID()
        Get
            Return _CurrentInvoiceID
        End Get
        Set(value)
            _CurrentInvoiceID = CInt(value)
            GetCurrentInvoiceInfo()
            GetPriorInvoiceInfo()
            GetPayments()
            ' ContactID must already have been filled by GetCurrentInvoiceInfo, because the
            ' contact's company decides whether unapplied credits count.
            If MyCompany.Cache(GetContactCompanyID(ContactID)).IncludeCredits Then
                Credits = GetCredits()
            Else
                Credits = 0
            End If
            GetPreviousBalance()
            ' Recomputes the same sums GetPayments already stored; GetPreviousBalance uses only
            ' the "Before" sums, so the order here does not change the balance.
            PaymentsToCurrentInvoice = GetInvoicePayments(_CurrentInvoiceID)
            If PriorInvoiceExists Then
                PaymentsToFirstPriorInvoiceAfter = GetPaymentsToFirstPriorInvoiceOnOrAfter(EffectivePriorDate)
            Else
                PaymentsToFirstPriorInvoiceAfter = 0
            End If
            PaymentsToOtherPriorInvoicesAfter = GetPaymentsToOtherPriorInvoicesOnOrAfter(EffectivePriorDate)
        End Set
    End Property

    ''' <summary>
    ''' Negated so that adding it to a balance subtracts the payments. For example, 100 paid on the
    ''' current invoice, 50 on the first prior invoice after the cutoff, nothing on the others and
    ''' 25 of credit gives -175.
    ''' </summary>
    Public ReadOnly Property Payments() As Double
        Get
            Return -PaymentsToCurrentInvoice - PaymentsToFirstPriorInvoiceAfter - PaymentsToOtherPriorInvoicesAfter - Credits
        End Get
    End Property

    ''' <summary>
    ''' Runs fresh queries on every read rather than reading stored fields.
    ''' </summary>
    Public ReadOnly Property PaymentIDs() As String
        Get
            Return CStr(FindPaymentIDs())
        End Get
    End Property

    Public ReadOnly Property PrevBalance() As Double
        Get
            Return dblPreviousBalance
        End Get
    End Property

    Public ReadOnly Property PreviousBalanceExcludingLateFees() As Double
        Get
            Return dblPreviousBalanceExcludingLateFees
        End Get
    End Property

    Public ReadOnly Property CurrentInvoiceAmount() As Double
        Get
            Return AmountOfCurrentInvoice
        End Get
    End Property

    Public Property EffectivePriorDate() As Date
        Get
            Return _EffectivePriorDate
        End Get
        Set(ByVal value As Date)
            _EffectivePriorDate = value
        End Set
    End Property

    ''' <summary>
    ''' Takes the invoice data only when the manager returns exactly one row; otherwise ContactID
    ''' and AmountOfCurrentInvoice keep their earlier values, which are 0 on first use.
    ''' </summary>
    Public Sub GetCurrentInvoiceInfo()

        Using iList As New InvoiceManager(0, _CurrentInvoiceID)
            If iList.Count = 1 Then
                If CurrentInvoiceDate = testDate Then
                    CurrentInvoiceDate = iList(0).InvoiceDate
                End If
                ContactID = iList(0).ContactID
                AmountOfCurrentInvoice = iList(0).Invoice_Total
            End If

            'Should effective current date be invoice date or today's date?
            If CBool(nz(DLookup("fldAgingToday", "tblMyCompanyInfo", "fldCompanyID = " & GetContactCompanyID(ContactID)), False)) Then
                ' When the company's fldAgingToday setting is true, payments and credits are
                ' counted up to today instead of up to the invoice date.
                EffectiveCurrentDate = CDate(ToSQLLongDateFormat(DateTime.Now.Date))
            Else
                EffectiveCurrentDate = CDate(nz(ToSQLLongDateFormat(CurrentInvoiceDate.Date), ToSQLLongDateFormat(DateTime.Now.Date)))
                ' Any date before 1900, such as an unset Date, falls back to today so the later
                ' date filters still have a real upper bound.
                If EffectiveCurrentDate.Year < 1900 Then
                    EffectiveCurrentDate = CDate(ToSQLLongDateFormat(DateTime.Now.Date))
                End If
            End If
        End Using

    End Sub

    ''' <summary>
    ''' Selects the contact's invoices dated earlier than the current one, or on the same date with
    ''' a lower ID, limited to statuses 3, 4 and 5 and a non-negative summary amount. For example,
    ''' with current invoice 50 dated 4/10, invoice 48 dated 4/10 qualifies but invoice 52 on the
    ''' same date does not. Sorting newest first makes the first row the first prior invoice.
    ''' </summary>
    Public Sub GetPriorInvoiceInfo()

        'Get first Prior Invoice Info
        Dim SQL As String
        SQL = "SELECT fldInvoiceID, fldInvoiceStatusID, fldInvoiceDate, fldInvoiceAmount, fldInvoiceDiscount, fldInvoiceNetDays, fldHasLateCharge, fldFinanceChargeAmount" &
            " FROM tblInvoice" &
            " WHERE (((fldInvoiceDate < @CurrentInvoiceDate) And (fldInvoiceID <> @CurrentInvoiceID) And (fldInvoiceContactID = @ContactID))" &
            " Or ((fldInvoiceDate = @CurrentInvoiceDate) And (fldInvoiceID < @CurrentInvoiceID) And (fldInvoiceContactID = @ContactID)))" &
            "  AND fldInvoiceStatusID in (3,4,5) AND fldInvoiceSummaryAmount >= 0" &
            " ORDER BY fldInvoiceDate DESC , fldInvoiceID DESC"
        Dim rowCounter As Integer
        Try
            rowCounter = 0
            Using dt As DataTable = ScalarConnection.DTable(SQL, New SqlParameter("@CurrentInvoiceDate", ToSQLLongDateFormat(CurrentInvoiceDate)), New SqlParameter("@CurrentInvoiceID", _CurrentInvoiceID), New SqlParameter("@ContactID", ContactID))
                For Each dr As DataRow In dt.Rows
                    rowCounter += 1
                    If rowCounter = 1 Then
                        Dim LateFeeIntervalSwitch As Object = nz(DLookup("LateFeeIntervalSwitch", "tblMyCompanyInfo2", "fldCompanyID = " & GetContactCompanyID(ContactID)), 1)
                        Dim LateFeeInterval As Integer
                        ' Switch 1 puts the cutoff at the first prior invoice's date; if no branch
                        ' matches, EffectivePriorDate keeps whatever value it already had.
                        If LateFeeIntervalSwitch = 1 Then 'Previous Invoice
                            EffectivePriorDate = CDate(dr("fldInvoiceDate"))
                        ElseIf LateFeeIntervalSwitch = 2 Then 'Specific Number of Days ago
                            LateFeeInterval = CInt(nz(DLookup("LateFeeInterval", "tblMyCompanyInfo2", "fldCompanyID = " & GetContactCompanyID(ContactID)), 0))
                            ' Switch 2 counts back a set number of days from the current invoice
                            ' date: an interval of 30 with an invoice dated 4/15 gives 3/16.
                            EffectivePriorDate = CurrentInvoiceDate.AddDays(LateFeeInterval * -1)
                        ElseIf LateFeeIntervalSwitch = 3 Then
                            ' Switch 3 uses the first day of the month before the invoice: 3/10
                            ' gives 2/1, and 1/15 gives 12/1 of the year before, because AddMonths
                            ' carries the year.
                            Dim dtTarget1 As Date = New Date(CurrentInvoiceDate.AddMonths(-1).Year, CurrentInvoiceDate.AddMonths(-1).Month, 1)
                            EffectivePriorDate = dtTarget1
                        ElseIf LateFeeIntervalSwitch = 4 Then
                            Dim dtInvoiceDate As Date = CDate(dr("fldInvoiceDate"))
                            ' Switch 4 adds the prior invoice's net days to its date: 4/1 with 30
                            ' net days gives 5/1.
                            EffectivePriorDate = dtInvoiceDate.AddDays(nz(dr("fldInvoiceNetDays"), 0))
                        ElseIf LateFeeIntervalSwitch = 5 Then 'Same Date prior month
                            ' Switch 5 takes its cutoff from GetSameDatePriorMonth applied to the
                            ' current invoice date.
                            EffectivePriorDate = GetSameDatePriorMonth(CurrentInvoiceDate)
                        End If
                        FirstPriorInvoiceDate = CDate(dr("fldInvoiceDate"))
                        FirstPriorInvoiceID = CInt(dr("fldInvoiceID"))
                        ' The full amount adds the discount and the finance charge. For example,
                        ' amount 200, discount -20 and finance charge 15 give 195.
                        AmountOfFirstPriorInvoice = nz(dr("fldInvoiceAmount"), 0) + nz(dr("fldInvoiceDiscount"), 0) + nz(dr("fldFinanceChargeAmount"), 0)

                        Dim Discount As Double
                        'Get AmountOfFirstPriorInvoiceExcludingLateFee
                        Discount = 0
                        If nz(dr("fldInvoiceDiscount"), 0) < 0 Then
                            Discount = dr("fldInvoiceDiscount")
                        End If
                        ' Leaves out the finance charge and keeps the discount only when it is
                        ' negative. The example above gives 180, and amount 200 with discount +10
                        ' gives 200.
                        AmountOfFirstPriorInvoiceExcludingLateFee = nz(dr("fldInvoiceAmount"), 0) + Discount
                    Else
                        ' Only rows after the first are collected; the first prior invoice is
                        ' handled apart from them in every sum.
                        colOtherPriorInvoices.Add(dr("fldInvoiceID"))
                    End If
                Next
                ' Stays false when no earlier invoice qualifies, and the first-prior payment
                ' functions then return 0 without querying.
                PriorInvoiceExists = rowCounter > 0
            End Using
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Must run after GetPriorInvoiceInfo, because every sum here depends on EffectivePriorDate,
    ''' FirstPriorInvoiceID or colOtherPriorInvoices.
    ''' </summary>
    Public Sub GetPayments()
        PaymentsToCurrentInvoice = GetInvoicePayments(_CurrentInvoiceID)
        PaymentsToOtherPriorInvoicesBefore = GetPaymentsToOtherPriorInvoicesBefore(EffectivePriorDate)
        PaymentsToFirstPriorInvoiceBefore = GetPaymentsToFirstPriorInvoiceBefore(EffectivePriorDate)
        PaymentsToFirstPriorInvoiceAfter = GetPaymentsToFirstPriorInvoiceOnOrAfter(EffectivePriorDate)
        PaymentsToOtherPriorInvoicesAfter = GetPaymentsToOtherPriorInvoicesOnOrAfter(EffectivePriorDate)
    End Sub

    Public Sub GetPreviousBalance()
        AmountOfOtherPriorInvoices = GetAmountOfOtherPriorInvoices()
        AmountOfOtherPriorInvoicesExcludingLateFees = GetAmountOfOtherPriorInvoiceExcludingLateFees()
        ' Example: first prior 195, other prior invoices 300, paid before the cutoff 100 and 250
        ' gives a previous balance of 145.
        dblPreviousBalance = AmountOfFirstPriorInvoice + AmountOfOtherPriorInvoices - PaymentsToFirstPriorInvoiceBefore - PaymentsToOtherPriorInvoicesBefore
        dblPreviousBalanceExcludingLateFees = AmountOfFirstPriorInvoiceExcludingLateFee + AmountOfOtherPriorInvoicesExcludingLateFees - PaymentsToFirstPriorInvoiceBefore - PaymentsToOtherPriorInvoicesBefore
    End Sub

    Public Function GetInvoicePayments(ByVal InvoiceID As Integer)
        ' Adds up every payment allocation to the invoice, whatever its date.
        Return CDbl(nz(ScalarConnection.RunScalar("SELECT SUM(fldPIAmount) AS TotalPayments FROM tblPaymentInvoice WHERE fldPIInvoiceID = @InvoiceID", New SqlParameter("@InvoiceID", InvoiceID)), 0))
    End Function

    Public Function GetPaymentsToOtherPriorInvoicesBefore(ByVal dtDate As Date)
        Dim InvoiceIDs As String = ""
        Dim Payments As Double = 0
        Dim Params As New List(Of SqlParameter)
        ' Gives each ID its own parameter (@ID0, @ID1, ...) so the IN list holds only parameter
        ' names; each name is built from Params.Count before the add, so names never repeat.
        For Each InvoiceID In colOtherPriorInvoices
            If InvoiceIDs > "" Then InvoiceIDs = InvoiceIDs & ", "
            InvoiceIDs = InvoiceIDs & "@ID" & Params.Count
            Params.Add(New SqlParameter("@ID" & Params.Count, InvoiceID))
        Next
        ' With no other prior invoices no query runs and the result is 0.
        If InvoiceIDs > "" Then
            Params.Add(New SqlParameter("@dtDate", ToSQLLongDateFormat(dtDate)))
            Params.Add(New SqlParameter("@EffectiveCurrentDate", ToSQLLongDateFormat(EffectiveCurrentDate)))
            ' Counts payments dated before the cutoff and also no later than EffectiveCurrentDate.
            Payments = nz(ScalarConnection.RunScalar("SELECT SUM(fldPIAmount) AS TotalPayments FROM tblPaymentInvoice WHERE fldPIInvoiceID IN (" & InvoiceIDs & ") AND fldPIDate < @dtDate AND fldPIDate <= @EffectiveCurrentDate", Params.ToArray()), 0)
        End If
        Return Payments
    End Function

    Public Function GetPaymentsToFirstPriorInvoiceBefore(ByVal dtDate As Date)
        Dim Payment As Double = 0
        If PriorInvoiceExists Then
            ' Unlike the other-invoice sums, this one has no upper limit at EffectiveCurrentDate.
            Payment = nz(ScalarConnection.RunScalar("SELECT SUM(fldPIAmount) AS TotalPayments FROM tblPaymentInvoice WHERE fldPIInvoiceID = @InvoiceID AND fldPIDate < @dtDate", New SqlParameter("@InvoiceID", FirstPriorInvoiceID), New SqlParameter("@dtDate", ToSQLLongDateFormat(dtDate))), 0)
        End If
        Return Payment
    End Function

    Public Function GetPaymentsToFirstPriorInvoiceOnOrAfter(ByVal dtDate As Date)
        Dim Payment As Double = 0
        If PriorInvoiceExists Then
            Payment = nz(ScalarConnection.RunScalar("SELECT SUM(fldPIAmount) AS TotalPayments FROM tblPaymentInvoice WHERE fldPIInvoiceID = @InvoiceID AND fldPIDate >= @dtDate", New SqlParameter("@InvoiceID", FirstPriorInvoiceID), New SqlParameter("@dtDate", ToSQLLongDateFormat(dtDate))), 0)
        End If
        Return Payment
    End Function

    Public Function GetPaymentsToOtherPriorInvoicesOnOrAfter(ByVal dtDate As Date)
        Dim InvoiceIDs As String = ""
        Dim Payments As Double = 0
        Dim Params As New List(Of SqlParameter)
        For Each InvoiceID In colOtherPriorInvoices
            If InvoiceIDs > "" Then InvoiceIDs = InvoiceIDs & ", "
            InvoiceIDs = InvoiceIDs & "@ID" & Params.Count
            Params.Add(New SqlParameter("@ID" & Params.Count, InvoiceID))
        Next
        If InvoiceIDs > "" Then
            Params.Add(New SqlParameter("@dtDate", ToSQLLongDateFormat(dtDate)))
            Params.Add(New SqlParameter("@EffectiveCurrentDate", ToSQLLongDateFormat(EffectiveCurrentDate)))
            ' Counts payments from the cutoff up to and including EffectiveCurrentDate; this
            ' window sets what Payments and the matching ID list report.
            Payments = nz(ScalarConnection.RunScalar("SELECT SUM(fldPIAmount) AS TotalPayments FROM tblPaymentInvoice WHERE fldPIInvoiceID IN (" & InvoiceIDs & ") AND fldPIDate >= @dtDate AND fldPIDate <= @EffectiveCurrentDate", Params.ToArray()), 0)
        End If
        Return Payments
    End Function

    Public Function GetAmountOfOtherPriorInvoices()
        Dim InvoiceIDs As String = ""
        Dim AmountOfInvoices As Double = 0
        Dim Params As New List(Of SqlParameter)
        For Each InvoiceID In colOtherPriorInvoices
            If InvoiceIDs > "" Then InvoiceIDs = InvoiceIDs & ", "
            InvoiceIDs = InvoiceIDs & "@ID" & Params.Count
            Params.Add(New SqlParameter("@ID" & Params.Count, InvoiceID))
        Next
        If InvoiceIDs > "" Then
            ' Uses the same amount + discount + finance charge total as the first prior invoice,
            ' added up across all the collected IDs in one query.
            AmountOfInvoices = nz(ScalarConnection.RunScalar("SELECT SUM(fldInvoiceAmount + fldInvoiceDiscount + fldFinanceChargeAmount) AS TotalOfInvoices FROM tblInvoice WHERE fldInvoiceID IN (" & InvoiceIDs & ")", Params.ToArray()), 0)
        End If
        Return AmountOfInvoices
    End Function

    Public Function GetAmountOfOtherPriorInvoiceExcludingLateFees()
        Dim InvoiceIDs As String = ""
        Dim AmountOfInvoices As Double = 0
        Dim Params As New List(Of SqlParameter)
        For Each InvoiceID In colOtherPriorInvoices
            If InvoiceIDs > "" Then InvoiceIDs = InvoiceIDs & ", "
            InvoiceIDs = InvoiceIDs & "@ID" & Params.Count
            Params.Add(New SqlParameter("@ID" & Params.Count, InvoiceID))
        Next
        If InvoiceIDs > "" Then
            ' The CASE matches the VB rule used for AmountOfFirstPriorInvoiceExcludingLateFee:
            ' keep the discount only when it is below zero.
            AmountOfInvoices = nz(ScalarConnection.RunScalar("SELECT SUM(fldInvoiceAmount + CASE WHEN (fldInvoiceDiscount < 0) THEN fldInvoiceDiscount ELSE 0 END) AS TotalOfInvoices FROM tblInvoice WHERE fldInvoiceID IN (" & InvoiceIDs & ")", Params.ToArray()), 0)
        End If
        Return AmountOfInvoices
    End Function

    Public Function GetCredits()
        ' Each payment of the contact up to EffectiveCurrentDate adds its amount minus what it has
        ' been applied to invoices; the LEFT JOIN and ISNULL let a payment with no allocations
        ' count in full. For example, 500 with 450 applied adds 50, and an unapplied 80 adds 80.
        Return CDbl(nz(ScalarConnection.RunScalar("SELECT SUM(fldPaymentAmount - ISNULL(Amount,0)) AS CreditAmount FROM tblPayment LEFT JOIN (SELECT fldPIPaymentID, SUM(fldPIAmount) AS Amount FROM tblPaymentInvoice GROUP BY fldPIPaymentID) PIN ON fldPaymentID = fldPIPaymentID WHERE fldPaymentContactID = @ContactID AND fldPaymentDate <= @EffectiveCurrentDate", New SqlParameter("@ContactID", ContactID), New SqlParameter("@EffectiveCurrentDate", ToSQLLongDateFormat(EffectiveCurrentDate))), 0))
    End Function

    ''' <summary>
    ''' Joins the current, first-prior and other-prior ID lists in that order, adding ", " only
    ''' between non-empty parts, so empty lists leave no stray separators. These are the same three
    ''' groups Payments sums, without credits.
    ''' </summary>
    Public Function FindPaymentIDs()
        Dim strPaymentIDs As String = "", strCurrentIDs, strPriorIDs As String
        strCurrentIDs = GetInvoicePaymentIDs(_CurrentInvoiceID)
        strPriorIDs = GetPaymentIDsToFirstPriorInvoiceOnOrAfter(EffectivePriorDate)
        Dim strOtherPriorIDs As String = GetPaymentIDsToOtherPriorInvoicesOnOrAfter(EffectivePriorDate)
        If strPriorIDs > "" And strOtherPriorIDs > "" Then strPriorIDs = strPriorIDs & ", "
        strPriorIDs = strPriorIDs & strOtherPriorIDs
        If strCurrentIDs > "" And strPriorIDs > "" Then strCurrentIDs = strCurrentIDs & ", "
        strPaymentIDs = strCurrentIDs & strPriorIDs
        Return strPaymentIDs

    End Function

    Public Function GetInvoicePaymentIDs(ByVal InvoiceID As Integer) As String
        Dim PaymentIDs As String = ""
        ' Has no date filter, matching GetInvoicePayments.
        Dim SQL As String = "SELECT fldPIPaymentID FROM tblPaymentInvoice WHERE fldPIInvoiceID = @InvoiceID"
        Try
            Using dt As DataTable = ScalarConnection.DTable(SQL, New SqlParameter("@InvoiceID", InvoiceID))
                For Each dr As DataRow In dt.Rows
                    If PaymentIDs > "" Then PaymentIDs = PaymentIDs & ", "
                    PaymentIDs = PaymentIDs & dr("fldPIPaymentID")
                Next
            End Using
        Catch
        End Try
        Return PaymentIDs
    End Function

    Public Function GetPaymentIDsToFirstPriorInvoiceOnOrAfter(ByVal dtDate As Date) As String
        Dim PaymentIDs As String = ""

        ' Uses the same on-or-after filter as GetPaymentsToFirstPriorInvoiceOnOrAfter; with no
        ' prior invoice it returns an empty string.
        If PriorInvoiceExists Then
            Dim SQL As String = "SELECT fldPIPaymentID FROM tblPaymentInvoice WHERE fldPIInvoiceID = @InvoiceID AND fldPIDate >= @dtDate"
            Try
                Using dt As DataTable = ScalarConnection.DTable(SQL, New SqlParameter("@InvoiceID", FirstPriorInvoiceID), New SqlParameter("@dtDate", ToSQLLongDateFormat(dtDate)))
                    For Each dr As DataRow In dt.Rows
                        If PaymentIDs > "" Then PaymentIDs = PaymentIDs & ", "
                        PaymentIDs = PaymentIDs & dr("fldPIPaymentID")
                    Next
                End Using
            Catch
            End Try
        End If
        Return PaymentIDs
    End Function

    Public Function GetPaymentIDsToOtherPriorInvoicesOnOrAfter(ByVal dtDate As Date) As String
        Dim InvoiceIDs As String = ""
        Dim PaymentIDs As String = ""
        Dim Params As New List(Of SqlParameter)
        For Each InvoiceID In colOtherPriorInvoices
            If InvoiceIDs > "" Then InvoiceIDs = InvoiceIDs & ", "
            InvoiceIDs = InvoiceIDs & "@ID" & Params.Count
            Params.Add(New SqlParameter("@ID" & Params.Count, InvoiceID))
        Next
        If InvoiceIDs > "" Then
            ' Uses the same window as GetPaymentsToOtherPriorInvoicesOnOrAfter, so the IDs listed
            ' match the payments summed there.
            Dim SQL As String = "SELECT fldPIPaymentID FROM tblPaymentInvoice WHERE fldPIInvoiceID IN (" & InvoiceIDs & ") AND fldPIDate >= @dtDate AND fldPIDate <= @EffectiveCurrentDate"
            Params.Add(New SqlParameter("@dtDate", ToSQLLongDateFormat(dtDate)))
            Params.Add(New SqlParameter("@EffectiveCurrentDate", ToSQLLongDateFormat(EffectiveCurrentDate)))
            Try
                Using dt As DataTable = ScalarConnection.DTable(SQL, Params.ToArray())
                    For Each dr As DataRow In dt.Rows
                        If PaymentIDs > "" Then PaymentIDs = PaymentIDs & ", "
                        PaymentIDs = PaymentIDs & dr("fldPIPaymentID")
                    Next
                End Using
            Catch
            End Try

        End If
        Return PaymentIDs
    End Function
End Class
