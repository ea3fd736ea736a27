' Loads payment rows from the shared LINQ to SQL context db into a list of Payment wrappers, saves
' them back, and works out per-contact totals and QuickBooks export rows. Each constructor runs
' one query, wraps every tblPayment row in a Payment, appends it and subscribes its SaveRequested
' event to this manager's Save, so a payment asks the manager that loaded it to persist it. Save
' submits the context first, then runs follow-up SQL, writes invoice links and raises Added or
' Modified events, in that order. The shared QB export functions skip db and read DataTables from
' raw SQL. Nested comparers give ascending and descending orders, with Nothing first when
' ascending and last when descending.
Imports LinqLayer.Utility
Imports LinqLayer.OTMy
Public Class PaymentManager
    Inherits IRefreshableList(Of Payment)

    ''' <summary>
    ''' Fills the list through LoadAll, which limits it to the current company unless the user is a
    ''' super admin or super user.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        LoadAll()
    End Sub

    ''' <summary>
    ''' Only Load_Type.LoadAll loads rows; any other value leaves the list empty.
    ''' </summary>
    Public Sub New(loadType As Load_Type)
        MyBase.New()
        Select Case loadType
            Case Load_Type.LoadAll
                LoadAll()
            Case Else

        End Select
    End Sub

    Public Sub New(ContactID As Integer)
        MyBase.New()
        ' The query orders by date, but the closing Sort with SortByAmount then reorders the list
        ' by ascending Amount.
        Dim pmts = From x In db.tblPayments Where x.fldPaymentContactID = ContactID Order By (x.fldPaymentDate)
        For Each pmt As tblPayment In pmts
            Dim payment As New Payment(pmt)
            Me.Add(payment)
            ' After this subscription, a payment's save request runs this manager's Save; every
            ' row-loading loop below repeats the pattern.
            AddHandler payment.SaveRequested, AddressOf Save
        Next
        Me.Sort(New SortByAmount)
    End Sub


    Public Sub New(ContactID As Integer, PaymentID As Integer)
        MyBase.New()
        ' Only PaymentID takes part in the filter here; the rows are then reordered by Amount.
        Dim pmts = From x In db.tblPayments Where x.fldPaymentID = PaymentID
        For Each pmt As tblPayment In pmts
            Dim payment As New Payment(pmt)
            Me.Add(payment)
            AddHandler payment.SaveRequested, AddressOf Save
        Next
        Me.Sort(New SortByAmount)
    End Sub

    ''' <summary>
    ''' Deposited False: the payments that no deposit holds yet (a deposit's available payments);
    ''' True: the payments that some deposit holds.
    ''' </summary>
    Public Sub New(Deposited As Boolean)
        MyBase.New()
        ' Any over tblDepositPayments tells whether at least one link row points at this payment,
        ' and comparing that Boolean with Deposited picks one side or the other. If() turns a null
        ' link payment ID into 0, so a null link never matches a payment.
        Dim pmts = From x In db.tblPayments Where db.tblDepositPayments.Any(Function(y) If(y.fldDPPaymentID, 0) = x.fldPaymentID) = Deposited Order By (x.fldPaymentDate)
        For Each pmt As tblPayment In pmts
            Dim payment As New Payment(pmt)
            Me.Add(payment)
            AddHandler payment.SaveRequested, AddressOf Save
        Next
    End Sub

    Public Sub New(Deposited As Boolean, DepositID As Integer)
        MyBase.New()

        ' With an inner join, a payment appears once for each link row of DepositID, and the
        ' anonymous result exposes it as pay.x. No Order By or Sort is applied, so rows keep the
        ' order the database returns.
        Dim pmts = From x In db.tblPayments Join y In db.tblDepositPayments On x.fldPaymentID Equals y.fldDPPaymentID Where y.fldDPDepositID = DepositID
        For Each pay In pmts
            Dim payment As New Payment(pay.x)
            Me.Add(payment)
            AddHandler payment.SaveRequested, AddressOf Save
        Next
    End Sub

    Public Sub New(ContactID As Integer, BeginDate As Date, EndDate As Date)
        MyBase.New()
        ' The window is open at BeginDate and closed at EndDate: a payment dated exactly at
        ' BeginDate is left out, and one dated exactly at EndDate is kept. Both bounds compare
        ' full date-and-time values.
        Dim pmts = From x In db.tblPayments Where x.fldPaymentContactID = ContactID And x.fldPaymentDate > BeginDate And x.fldPaymentDate <= EndDate Order By (x.fldPaymentDate)
        For Each pmt As tblPayment In pmts
            Dim payment As New Payment(pmt)
            Me.Add(payment)
            AddHandler payment.SaveRequested, AddressOf Save
        Next
        Me.Sort(New SortByAmount)
    End Sub

    Public Sub New(id As Integer, idType As enIdType)
        MyBase.New()
        ' Each branch assigns pmts. The InvoiceID branch needs Select x to turn the joined pairs
        ' back into tblPayment rows.
        Dim pmts As IOrderedQueryable(Of tblPayment)
        Select Case idType
            Case enIdType.ContactID
                pmts = From x In db.tblPayments Where x.fldPaymentContactID = id Order By (x.fldPaymentDate)
            Case enIdType.InvoiceID
                ' Finds payments linked to the invoice through tblPaymentInvoices. A payment with
                ' more than one link row for the same invoice appears once per row.
                pmts = From x In db.tblPayments Join y In db.tblPaymentInvoices On x.fldPaymentID Equals y.fldPIPaymentID Where y.fldPIInvoiceID = id Order By (x.fldPaymentDate) Select x
            Case enIdType.APXTransactionHistoryID
                ' This branch does not use id: it returns every payment that has no payment type
                ' and a set APXTransactionHistoryID.
                pmts = From x In db.tblPayments Where x.fldPaymentTypeID Is Nothing AndAlso x.APXTransactionHistoryID IsNot Nothing
            Case Else
                ' PaymentID, and any value not listed above, matches by payment ID.
                pmts = From x In db.tblPayments Where x.fldPaymentID = id Order By (x.fldPaymentDate)

        End Select
        For Each pmt As tblPayment In pmts
            Dim payment As New Payment(pmt)
            Me.Add(payment)
            AddHandler payment.SaveRequested, AddressOf Save
        Next
        ' Whichever branch ran, the list ends up ordered by Amount.
        Me.Sort(New SortByAmount)
    End Sub

    Public Sub New(PaymentIds As List(Of Integer))
        MyBase.New()
        ' Contains becomes an SQL IN list, so an empty PaymentIds gives an empty manager.
        Dim pmts = From x In db.tblPayments Where PaymentIds.Contains(x.fldPaymentID) Order By (x.fldPaymentDate)
        For Each pmt As tblPayment In pmts
            Dim payment As New Payment(pmt)
            Me.Add(payment)
            AddHandler payment.SaveRequested, AddressOf Save
        Next
    End Sub

    ''' <summary>
    ''' Neither Boolean parameter is read. They only give this overload a signature that differs
    ''' from the others.
    ''' </summary>
    Public Sub New(byPortal2LinkIDs As Boolean, nop As Boolean)
        MyBase.New()
        ' Keeps payments whose Portal2LinkIDs column holds text and skips null and empty values.
        Dim pmts = From x In db.tblPayments Where x.Portal2LinkIDs <> Nothing And x.Portal2LinkIDs <> String.Empty
        For Each pmt As tblPayment In pmts
            Dim payment As New Payment(pmt)
            Me.Add(payment)
            AddHandler payment.SaveRequested, AddressOf Save
        Next
    End Sub

    Private Sub LoadAll()
        ' Super admins and super users get every payment. Everyone else gets only payments whose
        ' contact belongs to CompanyID. In that branch the inner join on tblContacts also drops
        ' payments with no matching contact.
        If SuperAdmin Or SuperUser Then
            Dim pmts = From x In db.tblPayments Order By (x.fldPaymentDate)
            For Each pmt As tblPayment In pmts
                Dim payment As New Payment(pmt)
                Me.Add(payment)
                AddHandler payment.SaveRequested, AddressOf Save
            Next
        Else
            Dim pmts = From x In db.tblPayments Join c In db.tblContacts On x.fldPaymentContactID Equals c.fldContactID Where c.fldCompanyID = CompanyID Order By (x.fldPaymentDate)
            For Each pay In pmts
                Dim payment As New Payment(pay.x)
                Me.Add(payment)
                AddHandler payment.SaveRequested, AddressOf Save
            Next
        End If

    End Sub

    ''' <summary>
    ''' Creates an unsaved Payment and appends it. Nothing reaches the database until Save sees its
    ''' zero PaymentID and queues an insert.
    ''' </summary>
    Public Overrides Function AddNew() As Payment
        Dim pmt As New Payment
        Me.Add(pmt)
        Return pmt
    End Function

    ''' <summary>
    ''' Saves the items one at a time, so each runs its own SubmitChanges and raises its own events.
    ''' If one fails partway through, the items before it are already committed.
    ''' </summary>
    Public Overrides Sub Save()
        For Each pmt As Payment In Me
            Save(pmt)
        Next
    End Sub

    Public Overrides Sub Save(pmt As Payment)
        Dim dateChanged = pmt.PaymentDateChanged
        Dim isInsert As Boolean = False

        ' Comparing an Integer PaymentID with Nothing tests for 0, which marks a payment that has
        ' never been stored. Only then is its row queued for insert.
        If pmt.PaymentID = Nothing Then
            db.tblPayments.InsertOnSubmit(pmt.PaymentTable)
            isInsert = True
        End If

        ' SubmitChanges has to run before the steps below, because they use the PaymentID that
        ' exists only once the row is stored.
        Utility.SubmitChanges(db)

        If isInsert Then
            ' Copies the contact the payment was first stored with into OriginalPaymentContactID.
            ' It runs only on insert, so later contact changes leave that column as it was.
            RunSQL("update tblPayment set OriginalPaymentContactID = fldPaymentContactID where fldPaymentID = " & pmt.PaymentID)
        End If

        If dateChanged Then
            ' When the payment date changed, Utility.UpdatePIDate runs, but only after the payment
            ' row is committed.
            Utility.UpdatePIDate()
        End If

        ' Pending invoice applications are written only after the payment exists. Each one is
        ' added to a PaymentInvoiceManager scoped to this payment if it isn't already there,
        ' stamped with the payment's ID and saved. The Using block disposes the manager when the
        ' loop ends.
        If pmt.ApplyToOnSaved.Count > 0 Then
            Using pimgr As New PaymentInvoiceManager(pmt.PaymentID, PaymentInvoiceManager.IDType.PaymentID, False)
                For Each inv In pmt.ApplyToOnSaved
                    If pimgr.Contains(inv) = False Then
                        pimgr.Add(inv)
                    End If
                    inv.PIPaymentID = pmt.PaymentID
                    pimgr.Save(inv)
                Next
            End Using

        End If

        ' Events fire only after everything is written: Saved on the payment first, then Added for
        ' an insert or Modified for an update.
        pmt.RaiseSavedEvent()
        If isInsert Then
            RaiseAdded(pmt)
        Else
            RaiseModified(pmt)
        End If
    End Sub

    Public Sub Refresh(ByRef pmt As Payment)
        ' OverwriteCurrentValues reloads the tracked row from the database and discards any
        ' unsaved in-memory edits.
        db.Refresh(Data.Linq.RefreshMode.OverwriteCurrentValues, pmt.PaymentTable)
    End Sub

    Public Overrides Sub Delete(pmt As Payment)
        ' Deleted is raised before the delete is submitted, so handlers still see the payment in
        ' the list and in the database. If SubmitChanges throws, Remove is never reached and the
        ' item stays in the list.
        MyBase.RaiseDeleted(pmt)
        db.tblPayments.DeleteOnSubmit(pmt.PaymentTable)
        Utility.SubmitChanges(db)
        Me.Remove(pmt)
    End Sub

    Public Function GetAppliedPayments(ContactID As Integer) As Double
        Dim payments As Double = 0
        ' Sums fldPIAmount over link rows for this contact's payments and skips rows that carry a
        ' debit memo ID. If() treats a null memo ID as 0, so those rows are counted. Distinct
        ' removes identical payment/link pairs, and Nz turns a null amount into 0.
        Dim pi = From x In db.tblPaymentInvoices Join y In db.tblPayments On x.fldPIPaymentID Equals y.fldPaymentID Where y.fldPaymentContactID = ContactID And If(x.fldDebitMemoID, 0) = 0 Distinct
        For Each entry In pi
            payments += Nz(entry.x.fldPIAmount, 0)
        Next

        Return payments
    End Function

    Public Function GetAppliedDebitMemos(ContactID As Integer) As Double
        Dim dbMemo As Double = 0

        ' This join is on fldDebitMemoID, so it sums applications made by this contact's debit
        ' memo rows rather than by its payments.
        Dim appliedMemos = From x In db.tblPaymentInvoices Join y In db.tblPayments On x.fldDebitMemoID Equals y.fldPaymentID Where y.fldPaymentContactID = ContactID Distinct
        For Each entry In appliedMemos
            dbMemo += Nz(entry.x.fldPIAmount, 0)
        Next

        Dim amtDelta As Double = 0
        ' The result is the memo total minus the unapplied positive payments, floored at 0.
        ' Example: 150 in applied memos and 500 paid with 400 applied give retainers of 100 and a
        ' result of 50. With only 300 applied, retainers are 200, and the result is 0 instead of
        ' -50.
        amtDelta = dbMemo - (GetPaymentRetainers(ContactID))

        Return If(amtDelta >= 0, amtDelta, 0)
    End Function

    ''' <summary>
    ''' Adds up UnappliedAmount over the payments already in this list. It runs no query, so the
    ''' result depends on which constructor filled the list.
    ''' </summary>
    Public Function GetUnappledAmount() As Double
        Dim amt As Double = 0
        For Each pay In Me
            amt += pay.UnappliedAmount
        Next
        Return amt
    End Function

    Public Function GetPayments(ContactID As Integer) As Double
        Dim payments As Double = 0
        ' Only amounts above 0 count. Negative amounts are summed by GetDebitMemos, and 0 is
        ' counted by neither.
        Dim pi = From x In db.tblPayments Where x.fldPaymentContactID = ContactID And x.fldPaymentAmount > 0
        For Each entry In pi
            payments += Nz(entry.fldPaymentAmount, 0)
        Next
        Return payments
    End Function

    Public Function GetPaymentRetainers(ContactID As Integer) As Double
        ' Gives the contact's unapplied positive payments: for example, 500 paid and 400 applied
        ' give 100. Each call runs two queries.
        Return GetPayments(ContactID) - GetAppliedPayments(ContactID)
    End Function

    Public Function GetDebitMemos(ContactID As Integer) As Double
        Dim dMemos As Double = 0
        ' Counts negative amounts only, so the total is 0 or below.
        Dim pi = From x In db.tblPayments Where x.fldPaymentContactID = ContactID And x.fldPaymentAmount < 0
        For Each entry In pi
            dMemos += Nz(entry.fldPaymentAmount, 0)
        Next
        Return dMemos
    End Function

    Public Overrides Sub RefreshItem(itemID As Integer)
        ' A loaded item that matches itemID is refreshed in place. Otherwise the row is fetched
        ' and appended, and nothing happens if no row has that ID.
        Dim pmt As Payment = Me.FirstOrDefault(itemID)
        If pmt Is Nothing Then
            Dim tbl = (From x In db.tblPayments Where x.fldPaymentID = itemID).FirstOrDefault
            If Not tbl Is Nothing Then
                Me.Add(New Payment(tbl))
            End If
        Else
            RefreshItem(pmt)
        End If
    End Sub

    Public Overrides Sub RefreshItem(itm As Payment)
        ' OverwriteCurrentValues replaces the tracked row's in-memory values with the database
        ' values, dropping unsaved edits.
        db.Refresh(Data.Linq.RefreshMode.OverwriteCurrentValues, itm.PaymentTable)
    End Sub

    ''' <summary>
    ''' A flat row for the QuickBooks export list, filled by GetPaymentsForQBExport. That function
    ''' gives the amount only as the formatted PaymentAmountString and leaves Payment, Memo,
    ''' AutoApply and ExportException unset.
    ''' </summary>
    Public Class LimitedPaymentObject
        Public Property RefNumber As Integer
        Public Property PaymentDate As Date
        Public Property CompanyName As String
        Public Property PaymentMethod As String
        Public Shadows Property PaymentAmount As Boolean
        Public Property PaymentQBID As String
        Public Property Syncd As Boolean
        Public Property PaymentSelected As Boolean
        Public Property PaymentAmountString As String
        Public Property QBHide As Boolean

        Public Property Payment As Payment
        Public Property Memo As Invoice
        Public Property AutoApply As Boolean
        Public Property ExportException As Exception
    End Class

    Public Overloads Function LoadQuery(query As Expressions.Expression(Of Func(Of PelriNorDataContext, IQueryable(Of tblPayment))),
                               Optional applyAfterCompile As Func(Of IQueryable(Of tblPayment), IQueryable(Of tblPayment)) = Nothing,
                               Optional options As Data.Linq.DataLoadOptions = Nothing) As IList(Of Payment)

        Dim retVal As New List(Of Payment)
        ' A missing post-filter becomes the identity function, so the compiled query's result is
        ' used as it is.
        If applyAfterCompile Is Nothing Then applyAfterCompile = Function(x) x
        Try
            ' LINQ to SQL refuses new LoadOptions once the context has returned query results.
            ' That exception goes to HandleExceptionXML, and loading carries on with the existing
            ' options.
            If options IsNot Nothing Then db.LoadOptions = options
        Catch ex As Exception
            Utility.HandleExceptionXML(ex)
        End Try


        ' The expression is compiled on every call and then run against db. applyAfterCompile can
        ' add further operators on top of that result before it is enumerated.
        Dim compiledQuery = Data.Linq.CompiledQuery.Compile(query)

        For Each pay In applyAfterCompile(compiledQuery(db))
            ' Rows whose ID the list already holds are reused instead of being wrapped again,
            ' while retVal returns exactly this query's rows in query order.
            If Not ContainsKey(pay.fldPaymentID) Then
                Dim lpmt As New Payment(pay)
                Me.Add(lpmt)
                retVal.Add(lpmt)
            Else
                retVal.Add(Me.FirstOrDefault(pay.fldPaymentID))
            End If
        Next

        Return retVal
    End Function

    Public Shared Function GetPaymentsForQBExport(synced As Boolean, hidden As Boolean) As List(Of PaymentManager.LimitedPaymentObject)
        Dim retVal As List(Of PaymentManager.LimitedPaymentObject) = New List(Of PaymentManager.LimitedPaymentObject)()
        Dim dtb As DataTable = New DataTable()
        ' When synced is True, only payments with an empty or null fldQBID are read; otherwise
        ' every payment is. Both queries keep amounts above 0 and sort by date, and the left join
        ' keeps payments that have no type, giving them an empty method string.
        If synced Then
            dtb = Utility.nz(Utility.DTable("SELECT p.fldPaymentID, p.fldPaymentDate, c.fldCompanyName, pt.fldPaymentTypeDesc, p.fldPaymentAmount, p.fldQBID, p.fldQBhide FROM tblPayment p INNER JOIN tblContacts c on p.fldPaymentContactID = c.fldContactID LEFT JOIN valTblPaymentType pt on p.fldPaymentTypeID = pt.fldPaymentTypeID WHERE ISNULL(p.fldQBID,'') = '' AND ISNULL(p.fldPaymentAmount,0) > 0 ORDER BY p.fldPaymentDate"), Nothing)
        Else
            dtb = Utility.nz(Utility.DTable("SELECT p.fldPaymentID, p.fldPaymentDate, c.fldCompanyName, pt.fldPaymentTypeDesc, p.fldPaymentAmount, p.fldQBID, p.fldQBHide FROM tblPayment p INNER JOIN tblContacts c on p.fldPaymentContactID = c.fldContactID LEFT JOIN valTblPaymentType pt on p.fldPaymentTypeID = pt.fldPaymentTypeID WHERE ISNULL(p.fldPaymentAmount,0) > 0 ORDER BY p.fldPaymentDate"), Nothing)
        End If

        For Each dr As DataRow In dtb.Rows
            ' Each field goes through nz, so null columns become 0, an empty string or
            ' Date.MinValue instead of failing the conversion.
            Dim intPaymentId As Integer = Utility.nz(dr("fldPaymentID"), 0)
            Dim dtePaymentDate As Date = Utility.nz(dr("fldPaymentDate"), Date.MinValue)
            Dim strCompanyName As String = Utility.nz(dr("fldCompanyName"), "")
            Dim strPaymentMethod As String = Utility.nz(dr("fldPaymentTypeDesc"), "")
            Dim dblPaymentAmount As Double = Utility.nz(dr("fldPaymentAmount"), 0R)
            ' Formats the amount as currency with two decimals, using the current culture.
            Dim strPaymentAmount As String = dblPaymentAmount.ToString("c2")
            Dim strPaymentQBID As String = Utility.nz(dr("fldQBID"), "")
            ' The fallback of 0 converts to False, so a null hide flag reads as not hidden.
            Dim bolQBHide As Boolean = Utility.nz(dr("fldQBHide"), 0)
            Dim bolSyncd As Boolean
            ' A non-empty QBID marks the row as synced; nz has already turned null into an empty
            ' string.
            If strPaymentQBID <> "" Or strPaymentQBID <> Nothing Then
                bolSyncd = True
            Else
                bolSyncd = False
            End If

            retVal.Add(New PaymentManager.LimitedPaymentObject() With {
                       .RefNumber = intPaymentId,
                       .PaymentDate = dtePaymentDate,
                       .CompanyName = strCompanyName,
                       .PaymentMethod = strPaymentMethod,
                       .PaymentAmountString = strPaymentAmount,
                       .Syncd = bolSyncd,
                       .PaymentSelected = False,
                       .PaymentQBID = strPaymentQBID,
                       .QBHide = bolQBHide
                       })
        Next

        Return retVal
    End Function

    Public Shared Function GetPaymentsForQBOExport() As List(Of PaymentQBO)
        Dim retVal As List(Of PaymentQBO) = New List(Of PaymentQBO)()
        ' Every payment above 0 is read, whether synced or not. DataRow column lookup ignores
        ' case, so "QBOId" finds the selected QboId column.
        Dim dtb As DataTable = Utility.nz(Utility.DTable("SELECT p.fldPaymentID, p.fldPaymentDate, p.fldQBHide, c.fldCompanyName, pt.fldPaymentTypeDesc, p.fldPaymentAmount, p.QboId, p.QboSyncToken, p.QBOHide FROM tblPayment p INNER JOIN tblContacts c on p.fldPaymentContactID = c.fldContactID LEFT JOIN valTblPaymentType pt on p.fldPaymentTypeID = pt.fldPaymentTypeID WHERE ISNULL(p.fldPaymentAmount,0) > 0 ORDER BY p.fldPaymentDate"), Nothing)

        For Each dr As DataRow In dtb.Rows
            Dim intPaymentId As Integer = Utility.nz(dr("fldPaymentID"), 0)
            Dim dblPaymentAmount As Double = Utility.nz(dr("fldPaymentAmount"), 0R)
            Dim dtePaymentDate As Date = Utility.nz(dr("fldPaymentDate"), Date.MinValue)
            Dim strPaymentQBID As String = Utility.nz(dr("QBOId"), "")
            Dim strQBOSyncToken As String = Utility.nz(dr("QBOSyncToken"), "")
            Dim strCompanyName As String = Utility.nz(dr("fldCompanyName"), "")
            Dim bolQboHide As Boolean = Utility.nz(dr("QBOHide"), False)

            Dim pmt As New PaymentQBO() With {
            .PaymentID = intPaymentId,
            .Amount = dblPaymentAmount,
            .PaymentDate = dtePaymentDate,
            .QBOID = strPaymentQBID,
            .QBOSyncToken = strQBOSyncToken,
            .CompanyName = strCompanyName,
            .HiddenPayment = bolQboHide
            }

            retVal.Add(pmt)
        Next

        Return retVal
    End Function

    Public Shared Function GetCreditMemosForQBOExport() As List(Of PaymentQBO)
        Dim retVal As List(Of PaymentQBO) = New List(Of PaymentQBO)()
        ' Credit memos come from tblInvoice rather than tblPayment, filtered by invoice type, a
        ' negative summary amount and invoice status. Each is packed into a PaymentQBO, with the
        ' invoice ID as PaymentID and the invoice amount as Amount.
        Dim dtb As DataTable = Utility.nz(Utility.DTable("SELECT i.fldInvoiceID, c.fldCompanyName, i.fldInvoiceDate, i.fldInvoiceAmount, i.QBOId, i.QBOSyncToken, i.QBOHide FROM tblInvoice i INNER JOIN tblContacts c ON c.fldContactID = i.fldInvoiceContactID WHERE (fldInvoiceTypeNewID = 10 OR fldInvoiceSummaryAmount < 0 ) AND fldInvoiceStatusID NOT IN (1,2)"), Nothing)

        For Each dr As DataRow In dtb.Rows
            Dim intPaymentId As Integer = Utility.nz(dr("fldInvoiceID"), 0)
            Dim strCompanyName As String = Utility.nz(dr("fldCompanyName"), "")
            Dim dtePaymentDate As Date = Utility.nz(dr("fldInvoiceDate"), Date.MinValue)
            Dim dblPaymentAmount As Double = Utility.nz(dr("fldInvoiceAmount"), 0R)
            Dim strPaymentQBID As String = Utility.nz(dr("QBOId"), "")
            Dim strQBOSyncToken As String = Utility.nz(dr("QBOSyncToken"), "")
            Dim blnHide As Boolean = Utility.nz(dr("QBOHide"), False)

            Dim pmt As New PaymentQBO() With {
            .PaymentID = intPaymentId,
            .Amount = dblPaymentAmount,
            .PaymentDate = dtePaymentDate,
            .QBOID = strPaymentQBID,
            .QBOSyncToken = strQBOSyncToken,
            .CompanyName = strCompanyName,
            .HiddenPayment = blnHide
            }

            retVal.Add(pmt)
        Next

        Return retVal
    End Function

    Public Class SortByPaymentID : Implements IComparer(Of Payment)
        ''' <summary>
        ''' Sorts ascending by PaymentID. Nothing sorts before any payment, and two Nothing values
        ''' compare as equal.
        ''' </summary>
        Public Function Compare(ByVal x As Payment, ByVal y As Payment) As Integer Implements IComparer(Of Payment).Compare
            If x Is Nothing Then
                If y Is Nothing Then Return 0 Else Return -1
            ElseIf y Is Nothing Then
                Return 1
            Else
                Return x.PaymentID.CompareTo(y.PaymentID)
            End If
        End Function
    End Class

    Public Class SortByPaymentIDDesc : Implements IComparer(Of Payment)
        ''' <summary>
        ''' Each Desc comparer negates the ascending result and flips the Nothing rule, so Nothing
        ''' ends up last. The same pattern repeats for every key below.
        ''' </summary>
        Public Function Compare(ByVal x As Payment, ByVal y As Payment) As Integer Implements IComparer(Of Payment).Compare
            If x Is Nothing Then
                If y Is Nothing Then Return 0 Else Return 1
            ElseIf y Is Nothing Then
                Return -1
            Else
                Return x.PaymentID.CompareTo(y.PaymentID) * -1
            End If
        End Function
    End Class


    Public Class SortByDate : Implements IComparer(Of Payment)
        Public Function Compare(ByVal x As Payment, ByVal y As Payment) As Integer Implements IComparer(Of Payment).Compare
            If x Is Nothing Then
                If y Is Nothing Then Return 0 Else Return -1
            ElseIf y Is Nothing Then
                Return 1
            Else
                Return x.PaymentDate.CompareTo(y.PaymentDate)
            End If
        End Function
    End Class

    Public Class SortByDateDesc : Implements IComparer(Of Payment)
        Public Function Compare(ByVal x As Payment, ByVal y As Payment) As Integer Implements IComparer(Of Payment).Compare
            If x Is Nothing Then
                If y Is Nothing Then Return 0 Else Return 1
            ElseIf y Is Nothing Then
                Return -1
            Else
                Return x.PaymentDate.CompareTo(y.PaymentDate) * -1
            End If
        End Function
    End Class

    Public Class SortByAmount : Implements IComparer(Of Payment)
        ''' <summary>
        ''' The constructors use this comparer to order the lists they load; equal amounts compare
        ''' as 0.
        ''' </summary>
        Public Function Compare(ByVal x As Payment, ByVal y As Payment) As Integer Implements IComparer(Of Payment).Compare
            If x Is Nothing Then
                If y Is Nothing Then Return 0 Else Return -1
            ElseIf y Is Nothing Then
                Return 1
            Else
                Return x.Amount.CompareTo(y.Amount)
            End If
        End Function
    End Class

    Public Class SortByAmountDesc : Implements IComparer(Of Payment)
        Public Function Compare(ByVal x As Payment, ByVal y As Payment) As Integer Implements IComparer(Of Payment).Compare
            If x Is Nothing Then
                If y Is Nothing Then Return 0 Else Return 1
            ElseIf y Is Nothing Then
                Return -1
            Else
                Return x.Amount.CompareTo(y.Amount) * -1
            End If
        End Function
    End Class


    'All Payments Screen sorting classes
    Public Class SortByDeposited : Implements IComparer(Of Payment)
        Public Function Compare(ByVal x As Payment, ByVal y As Payment) As Integer Implements IComparer(Of Payment).Compare
            If x Is Nothing Then
                If y Is Nothing Then Return 0 Else Return -1
            ElseIf y Is Nothing Then
                Return 1
            Else
                Return x.Deposited.CompareTo(y.Deposited)
            End If
        End Function
    End Class

    Public Class SortByDepositedDesc : Implements IComparer(Of Payment)
        Public Function Compare(ByVal x As Payment, ByVal y As Payment) As Integer Implements IComparer(Of Payment).Compare
            If x Is Nothing Then
                If y Is Nothing Then Return 0 Else Return 1
            ElseIf y Is Nothing Then
                Return -1
            Else
                Return x.Deposited.CompareTo(y.Deposited) * -1
            End If
        End Function
    End Class

    Public Class SortByAppliedAmount : Implements IComparer(Of Payment)
        Public Function Compare(ByVal x As Payment, ByVal y As Payment) As Integer Implements IComparer(Of Payment).Compare
            If x Is Nothing Then
                If y Is Nothing Then Return 0 Else Return -1
            ElseIf y Is Nothing Then
                Return 1
            Else
                Return x.AppliedAmount.CompareTo(y.AppliedAmount)
            End If
        End Function
    End Class

    Public Class SortByAppliedAmountDesc : Implements IComparer(Of Payment)
        Public Function Compare(ByVal x As Payment, ByVal y As Payment) As Integer Implements IComparer(Of Payment).Compare
            If x Is Nothing Then
                If y Is Nothing Then Return 0 Else Return 1
            ElseIf y Is Nothing Then
                Return -1
            Else
                Return x.AppliedAmount.CompareTo(y.AppliedAmount) * -1
            End If
        End Function
    End Class

    Public Class SortByRetainerAmount : Implements IComparer(Of Payment)
        Public Function Compare(ByVal x As Payment, ByVal y As Payment) As Integer Implements IComparer(Of Payment).Compare
            If x Is Nothing Then
                If y Is Nothing Then Return 0 Else Return -1
            ElseIf y Is Nothing Then
                Return 1
            Else
                ' Retainer order uses UnappliedAmount, the same value that GetUnappledAmount adds
                ' up.
                Return x.UnappliedAmount.CompareTo(y.UnappliedAmount)
            End If
        End Function
    End Class

    Public Class SortByRetainerAmountDesc : Implements IComparer(Of Payment)
        Public Function Compare(ByVal x As Payment, ByVal y As Payment) As Integer Implements IComparer(Of Payment).Compare
            If x Is Nothing Then
                If y Is Nothing Then Return 0 Else Return 1
            ElseIf y Is Nothing Then
                Return -1
            Else
                Return x.UnappliedAmount.CompareTo(y.UnappliedAmount) * -1
            End If
        End Function
    End Class

    Public Class SortByType : Implements IComparer(Of Payment)
        Public Function Compare(ByVal x As Payment, ByVal y As Payment) As Integer Implements IComparer(Of Payment).Compare
            If x Is Nothing Then
                If y Is Nothing Then Return 0 Else Return -1
            ElseIf y Is Nothing Then
                Return 1
            Else
                ' String CompareTo is culture-sensitive, so this order follows the current
                ' culture's rules.
                Return x.PaymentTypeString.CompareTo(y.PaymentTypeString)
            End If
        End Function
    End Class

    Public Class SortByTypeDesc : Implements IComparer(Of Payment)
        Public Function Compare(ByVal x As Payment, ByVal y As Payment) As Integer Implements IComparer(Of Payment).Compare
            If x Is Nothing Then
                If y Is Nothing Then Return 0 Else Return 1
            ElseIf y Is Nothing Then
                Return -1
            Else
                Return x.PaymentTypeString.CompareTo(y.PaymentTypeString) * -1
            End If
        End Function
    End Class

    Public Class SortByInvoices : Implements IComparer(Of Payment)
        Public Function Compare(ByVal x As Payment, ByVal y As Payment) As Integer Implements IComparer(Of Payment).Compare
            If x Is Nothing Then
                If y Is Nothing Then Return 0 Else Return -1
            ElseIf y Is Nothing Then
                Return 1
            Else
                Return x.PaidInvoices.CompareTo(y.PaidInvoices)
            End If
        End Function
    End Class

    Public Class SortByInvoicesDesc : Implements IComparer(Of Payment)
        Public Function Compare(ByVal x As Payment, ByVal y As Payment) As Integer Implements IComparer(Of Payment).Compare
            If x Is Nothing Then
                If y Is Nothing Then Return 0 Else Return 1
            ElseIf y Is Nothing Then
                Return -1
            Else
                Return x.PaidInvoices.CompareTo(y.PaidInvoices) * -1
            End If
        End Function
    End Class

    Public Class SortByTypeDescription : Implements IComparer(Of Payment)
        Public Function Compare(ByVal x As Payment, ByVal y As Payment) As Integer Implements IComparer(Of Payment).Compare
            If x Is Nothing Then
                If y Is Nothing Then Return 0 Else Return -1
            ElseIf y Is Nothing Then
                Return 1
            Else
                ' Compares PaymentTypeDescription rather than the PaymentTypeString used by
                ' SortByType.
                Return x.PaymentTypeDescription.CompareTo(y.PaymentTypeDescription)
            End If
        End Function
    End Class

    Public Class SortByTypeDescriptionDesc : Implements IComparer(Of Payment)
        Public Function Compare(ByVal x As Payment, ByVal y As Payment) As Integer Implements IComparer(Of Payment).Compare
            If x Is Nothing Then
                If y Is Nothing Then Return 0 Else Return 1
            ElseIf y Is Nothing Then
                Return -1
            Else
                Return x.PaymentTypeDescription.CompareTo(y.PaymentTypeDescription) * -1
            End If
        End Function
    End Class

    ''' <summary>
    ''' Chooses the filter in the (id, idType) constructor. PaymentID has no case of its own there
    ''' and falls to the default branch, which matches by payment ID.
    ''' </summary>
    Public Enum enIdType As Integer
        ContactID = 0
        PaymentID = 1
        InvoiceID = 2
        APXTransactionHistoryID = 3
    End Enum

End Class
