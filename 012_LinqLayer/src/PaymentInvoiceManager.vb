Imports PortalServiceModel

Public Class PaymentInvoiceManager
    Inherits List(Of PaymentInvoice)
    Implements IManagerObject(Of PaymentInvoice), IDisposable

#Region " Local Declarations "

    Private db As New PelriNorDataContext(Utility.GetSQLConnectionString(120))

#End Region

#Region " New & Load "

    Public Sub New()
        ' Loads every row in the table.
        For Each tbl In (From x In db.tblPaymentInvoices Select x)
            Me.Add(New PaymentInvoice(tbl))
        Next
    End Sub

    ''' <summary>
    ''' Only for changes loading
    ''' </summary>
    ''' <param name="loadType"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal loadType As Load_Type)
        Dim options As New Data.Linq.DataLoadOptions

    End Sub

    Public Sub New(ByVal loadPortal2Applications As Boolean)
        ' Loads only rows that have a portal ID.
        For Each tbl In (From x In db.tblPaymentInvoices Where x.Portal2ID <> 0)
            Me.Add(New PaymentInvoice(tbl))
        Next
    End Sub

    ' Load PaymentInvoice Manager Using InvoiceID Or PaymentID
    '
    Public Enum IDType As Integer
        PaymentID = 0
        InvoiceID = 1
        CreditMemo = 2
        DebitMemo = 3
    End Enum
    Public Sub New(ByVal SearchID As Integer, Optional ByVal id As IDType = IDType.PaymentID, Optional IncludeDebitItems As Boolean = False)

        db = New PelriNorDataContext(Utility.GetSQLConnectionString(120))

        Dim query As IQueryable(Of tblPaymentInvoice)
        Select Case id
            Case IDType.InvoiceID
                query = From x In db.tblPaymentInvoices Where x.fldPIInvoiceID = SearchID
            Case IDType.PaymentID
                'BugFix: Add in Null Condition only return PaymentInvoice records - not including refunds (neg credits)The rest are generated as new plus Portal2 Updated
                '        Remember this is the Search by ID
                If IncludeDebitItems Then
                    query = From x In db.tblPaymentInvoices Where x.fldPIPaymentID = SearchID And x.fldPICreditMemoID Is Nothing
                Else
                    ' A payment search never returns credit memo rows, and debit memo rows only
                    ' when IncludeDebitItems is set; a DebitMemoID of 0 or Nothing counts as no
                    ' debit memo.
                    query = From x In db.tblPaymentInvoices Where x.fldPIPaymentID = SearchID And x.fldPICreditMemoID Is Nothing And (x.fldDebitMemoID = 0 Or x.fldDebitMemoID.HasValue = False)
                End If
            Case IDType.CreditMemo
                query = From x In db.tblPaymentInvoices Where x.fldPICreditMemoID = SearchID
            Case Else
                query = From x In db.tblPaymentInvoices Where x.fldDebitMemoID = SearchID
        End Select

        For Each tbl In query
            Me.Add(New PaymentInvoice(tbl))
        Next


    End Sub

    Public Sub New(ByVal SearchIDs As List(Of Integer), ByVal IdType As IDType, Optional IncludeDebitItems As Boolean = False)

        db = New PelriNorDataContext(Utility.GetSQLConnectionString(120))

        Dim query As IQueryable(Of tblPaymentInvoice)
        Select Case IdType
            Case IDType.InvoiceID
                query = From PaymentInvoice In db.tblPaymentInvoices Where SearchIDs.Contains(CInt(PaymentInvoice.fldPIInvoiceID))
            Case IDType.PaymentID
                If IncludeDebitItems Then
                    query = From PaymentInvoice In db.tblPaymentInvoices Where SearchIDs.Contains(CInt(PaymentInvoice.fldPIPaymentID)) And PaymentInvoice.fldPICreditMemoID Is Nothing
                Else
                    ' Same filter as the single-ID search, applied to every ID in the list.
                    query = From PaymentInvoice In db.tblPaymentInvoices Where SearchIDs.Contains(CInt(PaymentInvoice.fldPIPaymentID)) And PaymentInvoice.fldPICreditMemoID Is Nothing And (PaymentInvoice.fldDebitMemoID = 0 Or PaymentInvoice.fldDebitMemoID.HasValue = False)
                End If
            Case IDType.CreditMemo
                query = From PaymentInvoice In db.tblPaymentInvoices Where SearchIDs.Contains(CInt(PaymentInvoice.fldPICreditMemoID))
            Case Else
                query = From PaymentInvoice In db.tblPaymentInvoices Where SearchIDs.Contains(CInt(PaymentInvoice.fldDebitMemoID))
        End Select

        For Each tbl In query
            Me.Add(New PaymentInvoice(tbl))
        Next

    End Sub

    ' Load PaymentInvoice Manager Using PaymentID And InvoiceID
    '
    Public Enum PaymentTypeID As Integer
        Payment = 0
        CreditMemo = 1
        DebitMemo = 2
    End Enum
    Public Sub New(ByVal AppliedToID As Integer, ByVal AppliedID As Integer, ByVal TypeID As PaymentTypeID)

        db = New PelriNorDataContext(Utility.GetSQLConnectionString(120))
        Dim query As IQueryable(Of tblPaymentInvoice)
        ' Zero is PaymentTypeID.Payment: match on invoice and payment.
        If TypeID = 0 Then
            query = From x In db.tblPaymentInvoices Where x.fldPIInvoiceID = AppliedToID And x.fldPIPaymentID = AppliedID
            For Each tbl In query
                Me.Add(New PaymentInvoice(tbl))
            Next
        ElseIf TypeID = PaymentTypeID.CreditMemo Then
            'Load only PaymentInvoices for this Credit or Debit (negative Credit)
            query = From x In db.tblPaymentInvoices Where x.fldPIInvoiceID = AppliedToID And x.fldPICreditMemoID = AppliedID
            For Each tbl In query
                Me.Add(New PaymentInvoice(tbl))
            Next
        Else
            'Load only PaymentInvoices for this Debit
            query = From x In db.tblPaymentInvoices Where x.fldPIPaymentID = AppliedToID And x.fldDebitMemoID = AppliedID
            For Each tbl In query
                Me.Add(New PaymentInvoice(tbl))
            Next
        End If
    End Sub

#End Region

#Region " Public Function & Methods "

    Public Function AddNew() As PaymentInvoice Implements IManagerObject(Of PaymentInvoice).AddNew
        Dim itm As New PaymentInvoice
        Me.Add(itm)
        Return itm
    End Function

    Public Sub Save() Implements IManagerObject(Of PaymentInvoice).Save
        For Each itm In Me
            ' Only changed items are saved; each save submits and recalculates on its own.
            If itm.HasChanged Then
                Save(itm)
            End If
        Next
    End Sub

    Sub Save(ByVal itm As PaymentInvoice) Implements IManagerObject(Of PaymentInvoice).Save
        If itm.HasChanged Then
            If itm.PaymentInvoiceID = 0 Then
                ' A zero key marks a new row, so it is inserted; an existing row is tracked by the
                ' context and is saved by the submit alone.
                db.tblPaymentInvoices.InsertOnSubmit(itm.PaymentInvoiceTable)
            End If
            itm.CreateOrUpdateToPortal2()

            ' Submit before recalculating, because the status queries below read from the database
            ' and must see this row.
            Utility.SubmitChanges(db)

            'Force Recalculation for any affected Invoices
            UpdateInvoiceStatus(itm.PIInvoiceID, itm.PIPaymentID)
        End If
    End Sub


    Public Sub Delete(ByVal itm As PaymentInvoice) Implements IManagerObject(Of PaymentInvoice).Delete
        'save any effected Invoice ids before delete to update Invoice Status
        Dim InvoiceID As Integer = itm.PIInvoiceID
        Dim PaymentID As Integer = itm.PIPaymentID

        itm.DeleteFromPortal2()
        ' Only rows that already have a database key are deleted from the table; an unsaved item
        ' is still removed from the portal and from this list.
        If itm.PaymentInvoiceID > 0 Then
            db.tblPaymentInvoices.DeleteOnSubmit(itm.PaymentInvoiceTable)
            Utility.SubmitChanges(db)
        End If

        Me.Remove(itm)

        'Force Recalculation for any affected Invoices
        UpdateInvoiceStatus(InvoiceID, PaymentID)

        Utility.SubmitChanges(db)
    End Sub

    Sub Delete()
        For itm As Integer = 0 To Me.Count - 1
            ' Delete removes the item from this list, so index 0 is always the next item; the loop
            ' count is fixed before the first removal, and the list ends up empty.
            Delete(Item(0))
        Next
    End Sub

    ''' <summary>
    ''' Forces the recalculation of Invoice Status on this compound key InvoiceID and PaymentID
    ''' </summary>
    ''' <param name="invoiceID">If non zero (Unknown) perform a batch update of all Invoices to fix for this one PaymentID</param>
    ''' <param name="paymentID">If non zero (Unknown) perform a batch update of all Invoices to fix for this one PaymentID</param>
    ''' <remarks>fldPICreditMemoID Zero condition is checked so only true "Payments" no Credit Memos are included</remarks>
    Private Sub UpdateInvoiceStatus(ByVal invoiceID As Integer, ByVal paymentID As Integer)

        ' A known invoice is recalculated alone; otherwise every invoice linked to the payment is
        ' recalculated.
        If invoiceID <> 0 Then
            For Each tbl In (From x In db.tblInvoices Where x.fldInvoiceID = invoiceID)
                Dim Invoice As New Invoice(tbl)
                Invoice.ValidateStatus()
                Invoice.UpdateToPortal2()
            Next
        Else
            'PaymentID Has Changed (Missing) resync all Invoices with this Deleted PaymentID)
            For Each tbl In (From x In db.tblPaymentInvoices Join y In db.tblInvoices On x.fldPIInvoiceID Equals y.fldInvoiceID Where x.fldPIPaymentID = paymentID Select y)
                Dim Invoice As New Invoice(tbl)
                Invoice.ValidateStatus()
                Invoice.UpdateToPortal2()
            Next

        End If

        Utility.SubmitChanges(db)

    End Sub

    Public Function LoadQuery(query As Linq.Expressions.Expression(Of Func(Of PelriNorDataContext, IQueryable(Of tblPaymentInvoice))),
                       Optional applyAfterCompile As Func(Of IQueryable(Of tblPaymentInvoice), IQueryable(Of tblPaymentInvoice)) = Nothing,
                       Optional options As Data.Linq.DataLoadOptions = Nothing) As IList(Of PaymentInvoice)

        'this expects a fully formed query
        'with select and option return type
        Dim returnList As New List(Of PaymentInvoice)

        'build the load options within the manager. There is an apply after in order to think further ahead
        'if there is a need for the manager to "apply after" it will need to be converted to expression(of  ,) and
        'manager object changed. This will make it so the code that invokes this function doesn't need to change!
        If applyAfterCompile Is Nothing Then
            ' With no post-step given, the compiled query's results are used unchanged.
            applyAfterCompile = Function(x) x
        End If

        'if we switch the deferred loading just incase.
        If db.DeferredLoadingEnabled Then
            ' Related rows are not lazy-loaded from here on; anything needed must come from the
            ' load options.
            db.DeferredLoadingEnabled = False
        End If

        'yes, I am inside a deferred.. but not everyone wants to always make another function
        'to load something specific and this allows code to work easily. I still need to loadoptions first
        'before compile. BAM. done.
        Try
            ' LINQ to SQL throws if load options are set after the context has run a query, so a
            ' failure is logged and the current options are kept.
            If options IsNot Nothing Then
                db.LoadOptions = options
            End If
        Catch ex As Exception
            Utility.HandleExceptionXML(ex)
        End Try

        ''compile the query
        Dim compQuery = Data.Linq.CompiledQuery.Compile(query)
        For Each tbl In applyAfterCompile(compQuery(db))
            ' A row already held in this list is not wrapped again; the existing instance goes
            ' into the returned list, so both lists share one object per PaymentInvoiceID.
            If Not Me.Any(Function(x) x.PaymentInvoiceID = tbl.fldPaymentInvoiceID) Then
                Dim tempRec As New PaymentInvoice(tbl)
                Me.Add(tempRec)
                returnList.Add(tempRec)
            Else
                returnList.Add(Me.FirstOrDefault(Function(x) x.PaymentInvoiceID = tbl.fldPaymentInvoiceID))
            End If
        Next

        Return returnList

    End Function

#End Region

#Region " IDisposable Support "

  Private disposedValue As Boolean ' To detect redundant calls
  Protected Overridable Sub Dispose(disposing As Boolean)

    If Not Me.disposedValue Then

      If disposing Then

        For Each x In Me
          x.Dispose()
        Next
        ' Clearing after disposal keeps disposed items out of the list.
        Me.Clear()
      End If
    End If

    ' Set even when disposing is False, so a later call does nothing.
    Me.disposedValue = True

  End Sub

  Public Sub Dispose() Implements IDisposable.Dispose
    ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
    Dispose(True)
    GC.SuppressFinalize(Me)
  End Sub

#End Region

End Class
