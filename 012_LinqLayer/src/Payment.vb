' Wraps one tblPayment row as a payment object. Most properties read a nullable column through nz
' with a default, and write back only when the value differs. The applied, unapplied and
' debit-memo figures are recomputed on every read by querying payment-invoice rows through
' PaymentInvoiceManager, DLookup or DCount, so they reflect stored data rather than unsaved
' applications. Contact and payment-type objects are loaded lazily and cached until their ID
' changes. Save only raises SaveRequested for an outside handler; code in the same assembly
' reports completion through RaiseSavedEvent, which fires the custom Saved event.
Imports LinqLayer.Utility
Imports System.Web.UI.WebControls
Imports System.ComponentModel
Imports System.Linq.Expressions
Imports System.Web
Imports System.Data.Linq
Public Class Payment
    Inherits ManagedDTO
    Implements IComparable(Of Payment)
    Implements IQbRefItem


    ''' <summary>
    ''' Raised by Save; the class itself never writes to the database, so persistence happens only
    ''' if a handler is attached.
    ''' </summary>
    Public Event SaveRequested(ByVal pmt As Payment)

    Public Sub New()
        MyBase.New
        ' A blank row lets every getter return its default on a new object instead of failing on a
        ' missing row.
        PaymentTable = New tblPayment
    End Sub

    Public Sub New(ByVal pmt As tblPayment)
        MyBase.New()
        ' Adopts the given row as the backing store for all field properties.
        PaymentTable = pmt
    End Sub
    ''' <summary>
    ''' Gives the ManagedDTO base the row as Object; the setter casts, so any value that is not a
    ''' tblPayment throws InvalidCastException.
    ''' </summary>
    <Newtonsoft.Json.JsonIgnore>
    Public Overrides Property DataSource As Object
        Get
            Return PaymentTable
        End Get
        Set(ByVal Value As Object)
            PaymentTable = CType(Value, tblPayment)
        End Set
    End Property
    <Newtonsoft.Json.JsonIgnore>
    Public Property PaymentTable As tblPayment
    ''' <summary>
    ''' Reports PaymentID, which is 0 for a row that has never been saved.
    ''' </summary>
    Public Overrides ReadOnly Property Identity As Integer
        Get
            Return PaymentID
        End Get
    End Property


#Region "Fields"
    ''' <summary>
    ''' PK
    ''' </summary>
    Public Property PaymentID() As Integer
        Get
            ' A null key column reads as 0; several lookups below treat 0 as "not yet saved" and
            ' skip their queries.
            Return CInt(nz(PaymentTable.fldPaymentID, 0))
        End Get
        Set(ByVal value As Integer)
            PaymentTable.fldPaymentID = value
        End Set
    End Property

    Public Property ContactID As Integer
        Get
            Return CInt(nz(PaymentTable.fldPaymentContactID, 0))
        End Get
        Set(ByVal value As Integer)
            ' Changing the contact first deletes every payment-invoice application of this
            ' payment, so none stays attached across the change; setting the same contact does
            ' nothing.
            If ContactID <> value Then
                Using pmgr As New PaymentInvoiceManager(PaymentID, PaymentInvoiceManager.IDType.PaymentID, False)
                    For Each pi As PaymentInvoice In pmgr.ToList()
                        pmgr.Delete(pi)
                    Next
                End Using
                PaymentTable.fldPaymentContactID = New Nullable(Of Integer)(value)
                ' Clears the cache so the next ContactObject read loads the new contact.
                _contactObject = Nothing
            End If


        End Set
    End Property
    <Newtonsoft.Json.JsonIgnore>
    Public ReadOnly Property ContactObject As Contact
        Get
            ' Loads on first read only; if no contact is found the cache stays Nothing and every
            ' later read queries again.
            If _contactObject Is Nothing Then
                _contactObject = (New ContactManager(ContactID, ContactManager.ID_Type.ContactID, -1)).FirstOrDefault
            End If
            Return _contactObject
        End Get
    End Property


    Public ReadOnly Property ContactCompanyID As Integer
        Get
            ' Not cached: each read calls the utility again for the current ContactID.
            Return Utility.GetContactCompanyID(ContactID)
        End Get
    End Property

    Public Property Amount() As Double
        Get
            ' The column is Decimal but is exposed as Double, so values pass through a
            ' Decimal/Double conversion in both directions.
            Return CDbl(nz(PaymentTable.fldPaymentAmount, 0.0))
        End Get
        Set(ByVal value As Double)
            ' The same compare-before-write pattern is used by most setters below, which leaves
            ' the row untouched when the value is unchanged.
            If Amount <> value Then
                PaymentTable.fldPaymentAmount = New Nullable(Of Decimal)(CDec(value))
            End If
        End Set
    End Property


    Public Property CheckCreditCardNumber As String
        Get
            Return CStr(nz(PaymentTable.fldPaymentCheckCreditCardNumber, ""))
        End Get
        Set(ByVal value As String)
            If CheckCreditCardNumber <> value Then PaymentTable.fldPaymentCheckCreditCardNumber = value
        End Set
    End Property

    Public Property PaymentTypeID As Integer
        Get
            Return CInt(nz(PaymentTable.fldPaymentTypeID, 0))
        End Get
        Set(ByVal value As Integer)
            If PaymentTypeID <> value Then
                PaymentTable.fldPaymentTypeID = value
                _paymentObject = Nothing
            End If
        End Set
    End Property

    Public Property PaymentDate As Date
        Get
            ' A null date reads as NullDate rather than throwing.
            Return nz(PaymentTable.fldPaymentDate, NullDate)
        End Get
        Set(ByVal value As Date)
            If PaymentDate <> value Then PaymentTable.fldPaymentDate = New Nullable(Of DateTime)(value)
        End Set
    End Property


    Public Property Note As String
        Get
            Return CStr(nz(PaymentTable.fldPaymentNote, ""))
        End Get
        Set(ByVal value As String)
            If Note <> value Then PaymentTable.fldPaymentNote = value
        End Set
    End Property

    Public Property Deposited As Boolean
        Get
            ' An unsaved payment cannot have deposit rows, so it reports False without querying.
            If PaymentID = 0 Then Return False
            ' Derived from tblDepositPayment rows that reference this payment, not from the row's
            ' own deposited column; the setter compares against this looked-up value before
            ' writing fldPaymentDeposited.
            Return nz(DLookup("COUNT(fldDepositPaymentID)", "tblDepositPayment", "fldDPPaymentID = " & PaymentID), 0) > 0
        End Get
        Set(ByVal value As Boolean)
            If Deposited <> value Then PaymentTable.fldPaymentDeposited = value
        End Set
    End Property

    Public Property ProjectID As Integer
        Get
            Return CInt(nz(PaymentTable.fldPaymentProjectID, 0))
        End Get
        Set(ByVal value As Integer)
            If ProjectID <> value Then PaymentTable.fldPaymentProjectID = value
        End Set
    End Property

    Public Property Credit As Boolean
        Get
            Return CBool(nz(PaymentTable.fldPaymentCredit, False))
        End Get
        Set(ByVal value As Boolean)
            If Credit <> value Then PaymentTable.fldPaymentCredit = value
        End Set
    End Property

    Public Property Retainer As Boolean
        Get
            Return CBool(nz(PaymentTable.fldPaymentRetainer, False))
        End Get
        Set(ByVal value As Boolean)
            If Retainer <> value Then PaymentTable.fldPaymentRetainer = value
        End Set
    End Property

    ''' <summary>
    ''' Gets/sets PaymentTable.fldAddedToQB
    ''' </summary>
    Public Property AddedToQB As Boolean
        Get
            Return CBool(nz(PaymentTable.fldAddedToQB, False))
        End Get
        Set(value As Boolean)
            If AddedToQB <> value Then PaymentTable.fldAddedToQB = value
        End Set
    End Property
    ''' <summary>
    ''' Gets/Sets Payment.fldQBID
    ''' </summary>
    Public Property ListID As String
        Get
            ' ListID is stored in the fldQBID column.
            Return CStr(nz(PaymentTable.fldQBID, ""))
        End Get
        Set(value As String)
            If ListID <> value Then PaymentTable.fldQBID = value
        End Set
    End Property

    Public Property QBHide As Boolean
        Get
            Return CBool(nz(PaymentTable.fldQBHide, False))
        End Get
        Set(value As Boolean)
            If QBHide <> value Then PaymentTable.fldQBHide = value
        End Set
    End Property

    Public Property QBErrorDescription As String
        Get
            Return CStr(nz(PaymentTable.fldQBErrorDescription, ""))
        End Get
        Set(value As String)
            If QBErrorDescription <> value Then PaymentTable.fldQBErrorDescription = value
        End Set
    End Property

    Public Property QBOId As String
        Get
            Return CStr(nz(PaymentTable.QBOId, String.Empty))
        End Get
        Set(ByVal value As String)
            If QBOId <> value Then
                PaymentTable.QBOId = value
            End If
        End Set
    End Property

    Public Property QBOSyncToken As String
        Get
            Return CStr(nz(PaymentTable.QBOSyncToken, String.Empty))
        End Get
        Set(ByVal value As String)
            If QBOSyncToken <> value Then
                PaymentTable.QBOSyncToken = value
            End If
        End Set
    End Property

    Public Property Audit As String
        Get
            Return CStr(nz(PaymentTable.fldAudit, ""))
        End Get
        Set(ByVal value As String)
            If Audit <> value Then PaymentTable.fldAudit = value
        End Set
    End Property
#End Region

#Region "Read_only properties"
    ''' <summary>
    ''' Returns the TOTAL amount applied to this Payment by PaymentInvoices.
    ''' </summary>
    Public ReadOnly Property AppliedAmount As Double
        Get
            Dim applied As Double = 0
            ' An unsaved payment has no application rows, so it reports 0 without querying.
            If PaymentID > 0 Then
                If IsDebitMemo Then
                    Using pim As New PaymentInvoiceManager(PaymentID, PaymentInvoiceManager.IDType.DebitMemo, False)
                        ' For a debit memo the rows are found by debit-memo ID and their sum is
                        ' negated, so rows summing to -75 report 75.
                        applied = CDbl(pim.Sum(Function(p) p.PIAmount) * -1D)
                    End Using
                Else
                    Using pim As New PaymentInvoiceManager(PaymentID, PaymentInvoiceManager.IDType.PaymentID, False)
                        ' For a normal payment, sums PIAmount over every application row of this
                        ' payment.
                        applied = CDbl(pim.Sum(Function(p) p.PIAmount))
                    End Using
                End If

            End If
            Return applied
        End Get
    End Property

    Public ReadOnly Property UnappliedAmount As Double
        Get
            ' Amount 100 with 60 applied gives 40.
            Return Amount - AppliedAmount
        End Get
    End Property

    ''' <summary>
    ''' For a normal payment, removes from the applied total whatever part of the debit-memo total
    ''' the unapplied amount cannot cover; debit memos return AppliedAmount unchanged.
    ''' </summary>
    Public ReadOnly Property EffectiveAppliedAmount As Double
        Get
            Dim ret As Double = AppliedAmount
            If IsDebitMemo = False Then
                ' Example: Amount 100, applied 80 gives unapplied 20; with DebitMemoAmount 30 the
                ' excess is 10, so the result is 70. With DebitMemoAmount 15 nothing is removed.
                If DebitMemoAmount > UnappliedAmount Then
                    ret = ret - (DebitMemoAmount - UnappliedAmount)
                End If
            End If
            Return ret
        End Get
    End Property

    ''' <summary>
    ''' For a normal payment, the unapplied amount after debit memos, never below 0; debit memos
    ''' return UnappliedAmount unchanged.
    ''' </summary>
    Public ReadOnly Property EffectiveUnappliedAmount As Double
        Get
            Dim ret As Double = UnappliedAmount
            If IsDebitMemo = False Then
                ' Example: unapplied 20 minus debit memos 30 gives -10, which is floored to 0;
                ' with debit memos 5 it gives 15.
                ret = ret - DebitMemoAmount
                If ret < 0 Then
                    ret = 0
                End If
            End If
            Return ret
        End Get
    End Property

    Public ReadOnly Property DebitMemoAmount As Double
        Get
            ' Sums this payment's application rows that carry a nonzero debit-memo ID; with no
            ' such rows SUM is null and nz turns it into 0.
            Return CDbl(nz(DLookup("SUM( ISNULL( fldPIAmount, 0 ) )", "tblPaymentInvoice", "ISNULL( fldDebitMemoID , 0 ) <> 0 AND fldPIPaymentID = " & PaymentID), 0))
        End Get
    End Property

    Public ReadOnly Property Balance As Double
        Get
            ' Unsaved payments and debit memos report the full Amount; otherwise Amount 100 with
            ' debit memos 30 gives 70.
            If PaymentID = 0 OrElse IsDebitMemo Then Return Amount
            Return Amount - DebitMemoAmount
        End Get
    End Property


    Public ReadOnly Property PaymentTypeDescription As String
        Get
            ' Zero or negative IDs return the fixed text without querying valtblPaymentType.
            If PaymentTypeID > 0 Then
                Return CStr(nz(DLookup("fldPaymentTypeDesc", "valtblPaymentType", "fldPaymentTypeID = " & PaymentTypeID), ""))
            Else
                Return "None Assigned"
            End If
        End Get
    End Property
    ''' <summary>
    ''' Empty if PaymentTypeId is 0 i.e. not defined
    ''' </summary>
    Public ReadOnly Property PaymentTypeQBListID As String
        Get
            If PaymentTypeID > 0 Then
                Return CStr(nz(DLookup("QBListID", "valtblPaymentType", "fldPaymentTypeID = " & PaymentTypeID), ""))
            Else
                Return String.Empty
            End If
        End Get
    End Property

    ''' <summary>
    ''' Looks the type up by its description text, not by ID, so with no type assigned it searches
    ''' for "None Assigned"; the PaymentTypeID setter clears the cache.
    ''' </summary>
    Public ReadOnly Property PaymentTypeObject As PaymentType
        Get
            If _paymentObject Is Nothing Then
                _paymentObject = (New PaymentTypeManager(PaymentTypeDescription)).FirstOrDefault
            End If
            Return _paymentObject
        End Get
    End Property


    ''' <summary>
    ''' Classifies the payment: Credit with Retainer gives "R", Credit alone "C", otherwise a
    ''' negative Amount gives "D" and anything else "P".
    ''' </summary>
    Public ReadOnly Property PaymentTypeString As String
        Get
            Dim s As String = ""
            ' Credit is tested first, so a credit with Amount -20 is "C", while a non-credit with
            ' Amount -20 is "D".
            If Credit Then
                If Retainer Then
                    s = "R"
                Else
                    s = "C"
                End If
            Else
                If Amount < 0 Then
                    s = "D"
                Else
                    s = "P"
                End If
            End If
            Return s
        End Get
    End Property

    Public ReadOnly Property IsDebitMemo As Boolean
        Get
            ' Depends only on the Credit flag and the sign of Amount, so editing Amount can switch
            ' AppliedAmount, PaidInvoices and Balance onto the debit-memo path.
            Return (PaymentTypeString = "D")
        End Get
    End Property

    Public ReadOnly Property PaidInvoices() As String
        Get
            Dim s As String = ""

            If IsDebitMemo = False Then
                ' Walks the row's loaded applications rather than querying, so applications added
                ' to the row but not yet saved are included.
                For Each pi As tblPaymentInvoice In PaymentTable.tblPaymentInvoices
                    ' Skips zero-amount applications and those with no invoice; a null amount
                    ' makes the comparison Nothing, which GetValueOrDefault turns into False, so
                    ' null-amount applications are kept. Invoice numbers already in the list are
                    ' skipped, so invoice 101 applied twice appears once.
                    If (pi.fldPIAmount = 0).GetValueOrDefault() = False AndAlso pi.tblInvoice IsNot Nothing AndAlso s.Split({", "}, StringSplitOptions.None).Contains(pi.tblInvoice.fldInvoiceNumber.ToString) = False Then
                        If s <> "" Then s &= ", "
                        s &= pi.tblInvoice.fldInvoiceNumber.ToString
                    End If
                Next
            Else
                ' For a debit memo, lists the PIPaymentID of each row found by debit-memo ID,
                ' which gives payment IDs rather than invoice numbers, with no deduplication.
                Using pmgr As New PaymentInvoiceManager(PaymentID, PaymentInvoiceManager.IDType.DebitMemo, False)
                    For Each pi As PaymentInvoice In pmgr
                        If s <> "" Then s &= ", "
                        s &= pi.PIPaymentID.ToString
                    Next
                End Using
            End If

            Return s
        End Get
    End Property

#End Region

#Region " card form entry related empty fields "
    '' These are used by the payment form. set when Paid in full.
    Public Property auth_code As String
        Get
            ' The card-entry fields below follow the same nz read and compare-before-write
            ' pattern.
            Return CStr(nz(PaymentTable.auth_code, ""))
        End Get
        Set(ByVal value As String)
            If auth_code <> value Then PaymentTable.auth_code = value
        End Set
    End Property

    Public Property auth_response As String
        Get
            Return CStr(nz(PaymentTable.auth_response, ""))
        End Get
        Set(ByVal value As String)
            If auth_response <> value Then PaymentTable.auth_response = value
        End Set
    End Property

    Public Property avs_code As String
        Get
            Return CStr(nz(PaymentTable.avs_code, ""))
        End Get
        Set(ByVal value As String)
            If avs_code <> value Then PaymentTable.avs_code = value
        End Set
    End Property

    Public Property auth_error As String
        Get
            ' auth_error is stored in the column named error.
            Return CStr(nz(PaymentTable.error, ""))
        End Get
        Set(ByVal value As String)
            If auth_error <> value Then PaymentTable.error = value
        End Set
    End Property

    Public Property Last4 As String
        Get
            Return CStr(nz(PaymentTable.Last4, ""))
        End Get
        Set(ByVal value As String)

            ' Values longer than four characters keep only their last four, so "123456789" is
            ' stored as "6789"; shorter values are stored as given.
            Dim s As String = value
            If value.Length > 4 Then
                s = ""
                For Each c In value.Reverse.Take(4).Reverse
                    s = s & c
                Next
            End If
            If Last4 <> s Then
                PaymentTable.Last4 = s
            End If
        End Set
    End Property

    Public Property order_id As String
        Get
            Return CStr(nz(PaymentTable.order_id, ""))
        End Get
        Set(ByVal value As String)
            If order_id <> value Then PaymentTable.order_id = value
        End Set
    End Property

    Public Property FullName As String
        Get
            ' FullName is stored in the reference_number column.
            Return CStr(nz(PaymentTable.reference_number, ""))
        End Get
        Set(ByVal value As String)
            If FullName <> value Then PaymentTable.reference_number = value
        End Set
    End Property

    Public Property ReturnedCheck As Boolean
        Get
            ' _PaymentTable is the backing field of the auto-property PaymentTable, so it refers
            ' to the same row.
            Return CBool(nz(_PaymentTable.ReturnedCheck, False))
        End Get
        Set(ByVal value As Boolean)
            If ReturnedCheck <> value Then _PaymentTable.ReturnedCheck = value
        End Set
    End Property

    Public Property Refund As Boolean
        Get
            ' Refund lives only in _Refund, not in the row, so it is lost when the object is
            ' rebuilt from a row.
            Return _Refund
        End Get
        Set(ByVal value As Boolean)
            If Refund <> value Then _Refund = value
        End Set
    End Property


#End Region

#Region "APX Migration fields"
    ''' <summary>
    ''' Supports payment data migrated from APX
    ''' </summary>
    Public Property APXTransactionHistoryID As String
        Get
            Return CStr(nz(_PaymentTable.APXTransactionHistoryID, ""))
        End Get
        Set(ByVal value As String)
            If APXTransactionHistoryID <> value Then _PaymentTable.APXTransactionHistoryID = value
        End Set
    End Property

    Public Property APXVoidable As Boolean
        Get
            Return CBool(nz(_PaymentTable.APXVoidable, False))
        End Get
        Set(ByVal value As Boolean)
            If APXVoidable <> value Then _PaymentTable.APXVoidable = value
        End Set
    End Property

    Public Property APXVoidableLastCheck As Date
        Get
            Return nz(_PaymentTable.APXVoidableLastCheck, NullDate)
        End Get
        Set(ByVal value As Date)
            If APXVoidableLastCheck <> value Then
                _PaymentTable.APXVoidableLastCheck = New Nullable(Of DateTime)(value)
            End If
        End Set
    End Property

    Public Property APXPaymentMethodID As String
        Get
            Return CStr(nz(_PaymentTable.APXPaymentMethodID, ""))
        End Get
        Set(ByVal value As String)
            If APXPaymentMethodID <> value Then _PaymentTable.APXPaymentMethodID = value
        End Set
    End Property

    Public Property APXMerchantProfileID As String
        Get
            Return CStr(nz(_PaymentTable.APXMerchantProfileID, ""))
        End Get
        Set(ByVal value As String)
            If APXMerchantProfileID <> value Then _PaymentTable.APXMerchantProfileID = value
        End Set
    End Property

    Public Property IsPayNow As Boolean
        Get
            ' The setter writes every time, without the usual compare.
            Return CBool(nz(_PaymentTable.isPayNow, False))
        End Get
        Set(value As Boolean)
            _PaymentTable.isPayNow = value
        End Set
    End Property

    Public ReadOnly Property IsSycedToPortal As Boolean
        Get
            ' True when at least one of this payment's application rows has a nonzero PortalID;
            ' CBool turns any positive count into True.
            Return CBool(nz(DCount("fldPaymentInvoiceID", "tblPaymentInvoice", "PortalID <> 0 and fldPIPaymentID = " & PaymentID), 0))
        End Get
    End Property

    Public ReadOnly Property IsSycedToPortal2 As Boolean
        Get
            ' Same test as IsSycedToPortal, but against Portal2ID.
            Return CBool(nz(DCount("fldPaymentInvoiceID", "tblPaymentInvoice", "Portal2ID <> 0 and fldPIPaymentID = " & PaymentID), 0))
        End Get
    End Property

    Public ReadOnly Property PortalLinkIDs As Integer()
        Get
            ' The column holds a comma-separated list of integers; null or empty gives an empty
            ' array, and a piece that is not an integer makes Integer.Parse throw.
            Dim str As String = CStr(nz(_PaymentTable.PortalLinkIDs, ""))
            If str <> "" Then
                Dim a = str.Split(","c)
                Return a.Select(Function(x) Integer.Parse(x)).ToArray
            End If
            Return {}
        End Get
    End Property

    Public Sub AddPortalLinkID(ByVal id As Integer)
        Dim l = PortalLinkIDs.ToList
        l.Add(id)
        ' Deduplicates and sorts before rejoining, so "3,7" plus 5 becomes "3,5,7", and adding 7
        ' again produces the same string.
        Dim new_id_str = String.Join(",", l.Distinct.OrderBy(Function(x) x))
        ' Only a real change sets HasChanged; VB string comparison treats a null column as empty,
        ' so the first ID added to a null column counts as a change.
        If _PaymentTable.PortalLinkIDs <> new_id_str Then
            _PaymentTable.PortalLinkIDs = new_id_str
            HasChanged = True
        End If
    End Sub

    Public ReadOnly Property Portal2LinkIDs As Integer()
        Get
            ' Same comma-separated format and parsing rules as PortalLinkIDs, for the
            ' Portal2LinkIDs column.
            Dim str As String = CStr(nz(_PaymentTable.Portal2LinkIDs, ""))
            If str <> "" Then
                Dim a = str.Split(","c)
                Return a.Select(Function(x) Integer.Parse(x)).ToArray
            End If
            Return {}
        End Get
    End Property

    Public Sub AddPortal2LinkID(ByVal id As Integer)
        Dim l = Portal2LinkIDs.ToList
        l.Add(id)
        ' Same merge as AddPortalLinkID: dedupe, sort ascending and rejoin, marking HasChanged
        ' only when the stored text differs.
        Dim new_id_str = String.Join(",", l.Distinct.OrderBy(Function(x) x))
        If _PaymentTable.Portal2LinkIDs <> new_id_str Then
            _PaymentTable.Portal2LinkIDs = new_id_str
            HasChanged = True
        End If
    End Sub

    ''' <summary>
    ''' returns true if PaymentDate has been changed. saves a query.
    ''' </summary>
    Public ReadOnly Property PaymentDateChanged As Boolean
        Get
            ' An unsaved payment has no stored date to compare, so it reports False.
            If PaymentID = 0 Then Return False
            ' Compares the stored date with the in-memory one, so it turns True as soon as
            ' PaymentDate is edited, before any save.
            Return nz(DLookup("fldPaymentDate", "tblPayment", "fldPaymentID = " & PaymentID), NullDate) <> PaymentDate
        End Get
    End Property

    Private _applyonsave As New List(Of PaymentInvoice)
    ''' <summary>
    ''' Allows application of this payment to an invoice that itself is not yet saved and has no ID. It is applied on payment save.
    ''' Supports csv entry of uncorrected payments via parsing an scv file. When applied to invoice, appropriate invoice amounts will
    ''' be updated to reflect this payment (if not payment is not currently additionally applied to invoice elsewhere of course)
    ''' </summary>
    Public ReadOnly Property ApplyToOnSaved As List(Of PaymentInvoice)
        Get
            ' Returns the object's own list, so callers add pending applications to it directly;
            ' nothing in this class clears it.
            Return _applyonsave
        End Get
    End Property

    Public Property APXScheduleIdentifier As String
        Get
            ' Unlike the other getters there is no nz here, so a null column comes back as
            ' Nothing.
            Return _PaymentTable.APXScheduleIdentifier
        End Get
        Set(value As String)
            _PaymentTable.APXScheduleIdentifier = value
            ' Flags a change on every set, even when the value is the same.
            HasChanged = True
        End Set
    End Property

#End Region

    Public ReadOnly Property IsOldAPXPayment As Boolean
        Get
            ' True only when the identifier parses as an Integer: "12345" gives True, while "abc"
            ' or blank gives False; the parsed value is discarded.
            If String.IsNullOrWhiteSpace(APXTransactionHistoryID) Then
                Return False
            Else
                Dim dummy As Integer = 0
                Return Integer.TryParse(APXTransactionHistoryID, dummy)
            End If
        End Get
    End Property

    Public Property surchargeFee As Double
        Get
            Return CDbl(nz(PaymentTable.surchargeFee, 0.0))
        End Get
        Set(value As Double)
            ' Stored as Decimal on every set, without the usual compare.
            Dim v As Decimal = CDec(value)
            PaymentTable.surchargeFee = v
        End Set
    End Property

    Public Sub Save()
        ' With no SaveRequested handler attached this does nothing.
        RaiseEvent SaveRequested(Me)
    End Sub

#Region "Statics"
    Public Shared Function HasDebitMemo(ByVal pID As Integer) As Boolean
        ' Counts application rows of the given payment that carry a positive debit-memo ID; it
        ' takes an ID, so it works without loading a Payment.
        Return nz(DCount("fldDebitMemoID", "tblPaymentInvoice", String.Format("fldPIPaymentID = {0} AND IsNull(fldDebitMemoID,0) > 0", pID)), 0) > 0
    End Function


    ''' <summary>
    ''' Get the debit memos for this payment.
    ''' </summary>
    ''' <param name="pID">The payment ID =  PaymentInvoice.fldPIPaymentID</param>
    Public Shared Function GetDebitMemos(ByVal pID As Integer) As List(Of DebitMemo)
        Dim lst As New List(Of DebitMemo)
        Try
            'debit memos are recorded in tblInvoice with fldInvoiceNumber increasing in neg value from 0. Theyre tied to RelatedInvID <> 0
            'then in tblPaymentInvoice they are just a regular fldPIInvID
            Using ctx As New PelriNorDataContext(GetSQLConnectionString(120))
                Dim qry = From x In ctx.tblPaymentInvoices Where x.fldPIPaymentID = pID

                For Each Tbl In qry
                    ' Only rows with a positive debit-memo ID produce a memo, each loaded
                    ' separately through DebitMemo.GetMemo.
                    If nz(Tbl.fldDebitMemoID, 0) > 0 Then lst.Add(DebitMemo.GetMemo(Tbl.fldDebitMemoID.Value))
                Next
            End Using
        Catch ex As Exception
            ' Any failure is swallowed after printing, so the caller gets whatever memos were
            ' gathered before it, possibly an empty list.
            Utility.DebugPrint(ex.Message)
        End Try

        Return lst
    End Function
#End Region

#Region "IComparable"
    Public Function CompareTo(ByVal other As Payment) As Integer Implements System.IComparable(Of Payment).CompareTo
        ' A null comparand sorts before this payment; otherwise payments order by ID, so unsaved
        ' ones (ID 0) come before saved ones.
        If other Is Nothing Then Return 1
        Return Me.PaymentID.CompareTo(other.PaymentID)
    End Function


#End Region

    ''' <summary>
    ''' Friend, so only code in this assembly can announce that a save finished.
    ''' </summary>
    Friend Sub RaiseSavedEvent()
        RaiseEvent Saved(Me)
    End Sub
    Private _savedDelegate As SavedEventHandler
    Public Delegate Sub SavedEventHandler(ByVal pmt As Payment)
    Public Custom Event Saved As SavedEventHandler
        AddHandler(ByVal value As SavedEventHandler)
            ' Handlers are combined into one multicast delegate held in _savedDelegate.
            _savedDelegate = CType([Delegate].Combine(_savedDelegate, value), SavedEventHandler)
        End AddHandler
        RemoveHandler(ByVal value As SavedEventHandler)
            ' RemoveAll removes every registration of the handler, not just the last one added.
            _savedDelegate = CType([Delegate].RemoveAll(_savedDelegate, value), SavedEventHandler)
        End RemoveHandler
        RaiseEvent(ByVal pmt As Payment)
            ' With no subscribers the delegate is Nothing, so raising is skipped rather than
            ' throwing.
            If _savedDelegate IsNot Nothing Then
                _savedDelegate.Invoke(pmt)
            End If
        End RaiseEvent
    End Event
    Private _Refund As Boolean = False
    Private _contactObject As Contact
    Private _paymentObject As PaymentType

    Public ReadOnly Property RefString As String Implements IQbRefItem.RefString
        Get

        End Get
    End Property

#Region "overrides"

    Public Overrides Function ToString() As String Implements IQbRefItem.ToString

        ' Satisfies both the Object override and IQbRefItem by returning the base class text.
        Return MyBase.ToString()

    End Function

#End Region

#Region "IDisposable Support"
    Protected Overrides Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then

                ' Drops the row reference only when called from Dispose; disposedValue is set
                ' either way, so later calls do nothing.
                PaymentTable = Nothing
            End If
        End If
        Me.disposedValue = True
    End Sub
#End Region
End Class
