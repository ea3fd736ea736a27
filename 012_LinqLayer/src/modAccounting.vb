''' <summary>
''' Shows a contact's payments and credit memos together as one list of PaymentItems rows, and
''' manages the payment-type lookup table. PaymentItemsManager's constructor loads payments through
''' PaymentManager and credit memos through InvoiceManager, copies each into a PaymentItems, and
''' sorts the combined list newest first. Its Delete removes the underlying payment or credit memo,
''' then revalidates and saves each invoice named in PaidInvoices. PaymentType wraps one
''' valTblPaymentType row and sets HasChanged when most fields are edited. PaymentTypeManager loads
''' those rows from its own data context, inserts new ones and submits changes when a flagged type
''' is saved.
''' </summary>
Public Class PaymentItems
    Implements IDisposable, IComparable(Of PaymentItems)
    ''' <summary>
    ''' Delete uses this to choose the store for the item: PaymentOrDebit rows go through
    ''' PaymentManager and CreditMemo rows through InvoiceManager.
    ''' </summary>
    Public Enum PaymentItemType
        PaymentOrDebit = 1
        CreditMemo = 2
    End Enum
    ''' <summary>
    ''' Holds the payment ID for payment rows, but the invoice number for credit memo rows; Delete
    ''' looks up the invoice ID from that number.
    ''' </summary>
    Private _ID As Integer
    Public Property ID() As Integer
        Get
            Return _ID
        End Get
        Set(ByVal value As Integer)
            _ID = value
        End Set
    End Property

    Private _ItemDate As Date
    Public Property ItemDate() As Date
        Get
            Return _ItemDate
        End Get
        Set(ByVal value As Date)
            _ItemDate = value
        End Set
    End Property

    Private _Amount As Double
    Public Property Amount() As Double
        Get
            Return _Amount
        End Get
        Set(ByVal value As Double)
            _Amount = value
        End Set
    End Property

    Private _Deposited As Boolean
    Public Property Deposited() As Boolean
        Get
            Return _Deposited
        End Get
        Set(ByVal value As Boolean)
            _Deposited = value
        End Set
    End Property

    Private _AppliedAmount As Double
    Public Property AppliedAmount() As Double
        Get
            Return _AppliedAmount
        End Get
        Set(ByVal value As Double)
            _AppliedAmount = value
        End Set
    End Property

    ''' <summary>
    ''' Holds the part of the item not applied to invoices: EffectiveUnappliedAmount for payments,
    ''' and the negated total minus the applied sum for credit memos.
    ''' </summary>
    Private _RetainerAmount As Double
    Public Property RetainerAmount() As Double
        Get
            Return _RetainerAmount
        End Get
        Set(ByVal value As Double)
            _RetainerAmount = value
        End Set
    End Property

    Private _DebitAmount As Double
    Public Property DebitAmount() As Double
        Get
            Return _DebitAmount
        End Get
        Set(ByVal value As Double)
            _DebitAmount = value
        End Set
    End Property

    Private _PaymentTypeDescription As String
    Public Property PaymentTypeDescription() As String
        Get
            Return _PaymentTypeDescription
        End Get
        Set(ByVal value As String)
            _PaymentTypeDescription = value
        End Set
    End Property

    Private _PaymentTypeDesc As String
    Public Property PaymentTypeDesc() As String
        Get
            Return _PaymentTypeDesc
        End Get
        Set(ByVal value As String)
            _PaymentTypeDesc = value
        End Set
    End Property

    ''' <summary>
    ''' Comma-delimited invoice numbers that the item paid; Delete splits this on "," to find the
    ''' invoices to revalidate.
    ''' </summary>
    Private _PaidInvoices As String
    Public Property PaidInvoices() As String
        Get
            Return _PaidInvoices
        End Get
        Set(ByVal value As String)
            _PaidInvoices = value
        End Set
    End Property

    Private _PaymentType As PaymentItemType
    Public Property PaymentType() As PaymentItemType
        Get
            Return _PaymentType
        End Get
        Set(ByVal value As PaymentItemType)
            _PaymentType = value
        End Set
    End Property

    Private _Reference As String
    Public Property Reference() As String
        Get
            Return _Reference
        End Get
        Set(ByVal value As String)
            _Reference = value
        End Set
    End Property

    Private _Notes As String
    Public Property Notes() As String
        Get
            Return _Notes
        End Get
        Set(ByVal value As String)
            _Notes = value
        End Set
    End Property

    Private _SyncedToPortal As Boolean
    Public Property SyncedToPortal() As Boolean
        Get
            Return _SyncedToPortal
        End Get
        Set(ByVal value As Boolean)
            _SyncedToPortal = value
        End Set
    End Property

    Private _SyncedToPortal2 As Boolean
    Public Property SyncedToPortal2() As Boolean
        Get
            Return _SyncedToPortal2
        End Get
        Set(ByVal value As Boolean)
            _SyncedToPortal2 = value
        End Set
    End Property

    Private _IsAPXPayment As Boolean
    Public Property IsAPXPayment() As Boolean
        Get
            Return _IsAPXPayment
        End Get
        Set(ByVal value As Boolean)
            _IsAPXPayment = value
        End Set
    End Property

    Public Function CompareTo(other As PaymentItems) As Integer Implements IComparable(Of PaymentItems).CompareTo

    End Function

    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
        End If
        Me.disposedValue = True
    End Sub


    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code. Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
End Class

Public Class PaymentItemsManager
    Inherits List(Of PaymentItems)
    Implements IDisposable, IManagerObject(Of PaymentItems)
    ''' <summary>
    ''' Ascending date comparer; a Nothing item sorts before any real item, and two Nothing items
    ''' compare equal.
    ''' </summary>
    Public Class OrderByDate
        Implements IComparer(Of PaymentItems)
        Public Function Compare(ByVal x As PaymentItems, ByVal y As PaymentItems) As Integer Implements IComparer(Of PaymentItems).Compare
            If x Is Nothing And y Is Nothing Then
                Return 0
            ElseIf x Is Nothing Then
                Return -1
            ElseIf y Is Nothing Then
                Return 1
            Else
                ' Items with the same date compare as 0, so List.Sort may leave them in any
                ' relative order.
                Return (x.ItemDate).CompareTo(y.ItemDate)
            End If
        End Function
    End Class
    ''' <summary>
    ''' Descending date comparer, built by swapping the operands; a Nothing item sorts after every
    ''' real item.
    ''' </summary>
    Public Class OrderByDateDesc
        Implements IComparer(Of PaymentItems)
        Public Function Compare(ByVal x As PaymentItems, ByVal y As PaymentItems) As Integer Implements IComparer(Of PaymentItems).Compare
            If x Is Nothing And y Is Nothing Then
                Return 0
            ElseIf x Is Nothing Then
                Return 1
            ElseIf y Is Nothing Then
                Return -1
            Else
                Return (y.ItemDate).CompareTo(x.ItemDate)
            End If
        End Function
    End Class
    Dim db As New PelriNorDataContext(Utility.GetSQLConnectionString(120))

    ''' <summary>
    ''' Builds the list in three steps: copy every payment of the contact, copy every credit memo of
    ''' the contact, then sort the whole list by date.
    ''' </summary>
    Public Sub New(ContactID As Integer)
        Dim paymentManager As New PaymentManager(ContactID)
        Dim invoiceManager As New InvoiceManager(ContactID)
        ' Leaves only credit memos in the invoice list, so the second loop never copies an
        ' ordinary invoice.
        invoiceManager.RemoveAll(Function(c) c.IsCreditMemo = False)

        paymentManager.ForEach(Sub(p)
                                   Dim pitm As New PaymentItems
                                   pitm.ID = p.PaymentID
                                   pitm.ItemDate = p.PaymentDate
                                   pitm.Amount = p.Amount
                                   pitm.Deposited = p.Deposited
                                   pitm.AppliedAmount = p.EffectiveAppliedAmount
                                   pitm.RetainerAmount = p.EffectiveUnappliedAmount
                                   If p.IsDebitMemo = False Then pitm.DebitAmount = p.DebitMemoAmount
                                   pitm.PaymentTypeDesc = p.PaymentTypeString
                                   pitm.PaymentTypeDescription = p.PaymentTypeDescription
                                   pitm.PaidInvoices = p.PaidInvoices
                                   pitm.PaymentType = PaymentItems.PaymentItemType.PaymentOrDebit
                                   pitm.Reference = p.CheckCreditCardNumber
                                   pitm.Notes = p.Note
                                   pitm.SyncedToPortal = p.IsSycedToPortal
                                   pitm.SyncedToPortal2 = p.IsSycedToPortal2
                                   ' Flags the row as an APX payment when the payment has a
                                   ' non-empty APXTransactionHistoryID.
                                   pitm.IsAPXPayment = p.APXTransactionHistoryID <> ""
                                   Me.Add(pitm)
                               End Sub)

        invoiceManager.ForEach(Sub(c)
                                   Dim pitm As New PaymentItems
                                   Dim ilist As New List(Of Integer)
                                   ' Collects the distinct invoice numbers this credit memo was
                                   ' applied to. Each link row gives an invoice ID, which is
                                   ' turned into a number with a separate lookup. Contains skips
                                   ' repeats, so an invoice paid in two parts is listed once.
                                   For Each pi As PaymentInvoice In New PaymentInvoiceManager(c.InvoiceID, PaymentInvoiceManager.IDType.CreditMemo, False)
                                       Dim invnum As Integer = Utility.DLookup("fldInvoiceNumber", "tblInvoice", "fldInvoiceID = " & pi.PIInvoiceID)
                                       If Not ilist.Contains(invnum) Then ilist.Add(invnum)
                                   Next
                                   ' Sums every amount applied from this credit memo; nz turns the
                                   ' NULL that SUM returns with no matching rows into 0.
                                   Dim Applied As Double = Utility.nz(Utility.DLookup("SUM(fldPIAmount)", "tblPaymentInvoice", "fldPICreditMemoID = " & c.InvoiceID), 0)
                                   pitm.ID = c.InvoiceNumber
                                   pitm.ItemDate = c.InvoiceDate
                                   ' The credit memo total is negated. For example, a total of
                                   ' -150 with 100 applied gives Amount 150, AppliedAmount 100 and
                                   ' RetainerAmount 50.
                                   pitm.Amount = c.Invoice_Total * -1
                                   pitm.Deposited = False
                                   pitm.AppliedAmount = Applied
                                   pitm.RetainerAmount = c.Invoice_Total * -1 - Applied
                                   ' Credit memos carry fixed type text and are never marked
                                   ' deposited or synced, whatever the memo itself holds.
                                   pitm.PaymentTypeDesc = "C"
                                   pitm.PaymentTypeDescription = "Credit Memo"
                                   pitm.PaidInvoices = Utility.GetDelimitedStringFromIntList(ilist)
                                   pitm.PaymentType = PaymentItems.PaymentItemType.CreditMemo
                                   pitm.Reference = c.InvoiceNumber
                                   pitm.Notes = c.Note
                                   pitm.SyncedToPortal = False
                                   pitm.SyncedToPortal2 = False
                                   Me.Add(pitm)
                               End Sub)
        ' Sorts newest first, so payments and credit memos are interleaved by date and not grouped
        ' by source.
        Me.Sort(New OrderByDateDesc)
    End Sub

    ''' <summary>
    ''' Adds an empty item with all fields at their defaults; PaymentType is 0, which matches
    ''' neither enum member.
    ''' </summary>
    Public Function AddNew() As PaymentItems Implements IManagerObject(Of PaymentItems).AddNew
        Dim ca As New PaymentItems
        Me.Add(ca)
        Return ca
    End Function

    ''' <summary>
    ''' Deletes the stored record behind the item, then revalidates the invoices it had paid. The
    ''' list is only changed after those steps succeed.
    ''' </summary>
    Public Sub Delete(itm As PaymentItems) Implements IManagerObject(Of PaymentItems).Delete
        ' PaidInvoices is parsed before the record is deleted, so the invoice list is in hand for
        ' the revalidation loop below.
        Dim invoicelst As List(Of Integer) = Utility.GetIntListFromDelimitedString(itm.PaidInvoices, ",")
        If itm.PaymentType = PaymentItems.PaymentItemType.PaymentOrDebit Then
            ' Loads the single payment with this ID and deletes it; Item(0) requires the payment
            ' to exist.
            With New PaymentManager(0, itm.ID)
                .Delete(.Item(0))
            End With
        Else
            ' ID holds the credit memo's invoice number, so the invoice ID is looked up from that
            ' number before loading the memo.
            Dim invid As Integer = Utility.DLookup("fldInvoiceID", "tblInvoice", "fldInvoiceNumber = " & itm.ID)
            With New InvoiceManager(0, invid)
                .Delete(.Item(0))
            End With
        End If
        ' Each paid invoice number is mapped back to its invoice ID and reloaded under its own
        ' contact. Its status is then checked again with ValidateStatus and saved.
        For Each inv As Integer In invoicelst
            Dim newinvid As Integer = Utility.DLookup("fldInvoiceID", "tblInvoice", "fldInvoiceNumber = " & inv)
            Using im As New InvoiceManager(Utility.GetInvoiceContactID(newinvid), newinvid)
                For Each i As Invoice In im
                    i.ValidateStatus()
                Next
                im.Save()
            End Using
        Next

        Me.Remove(itm)
    End Sub

    ''' <summary>
    ''' Always throws, so callers cannot persist the combined list through this interface.
    ''' </summary>
    Public Sub Save() Implements IManagerObject(Of PaymentItems).Save
        Throw New NotImplementedException("Payment Item Object Cannot Currently Be Saved")
    End Sub

    ''' <summary>
    ''' Does nothing; edits to a single item are not written anywhere.
    ''' </summary>
    Public Sub Save(itm As PaymentItems) Implements IManagerObject(Of PaymentItems).Save
    End Sub

    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
        End If
        Me.disposedValue = True
    End Sub


    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code. Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
End Class

#Region "Payment Types"
''' <summary>
''' Wraps one valTblPaymentType row. Getters give defaults for NULL columns, and setters write
''' straight into the wrapped row.
''' </summary>
Public Class PaymentType
    Private _HasChanged As Object = False
    Private _valTblPaymentTypeTable As valTblPaymentType

    Public Property PaymentTypeTable As valTblPaymentType
        Get
            Return _valTblPaymentTypeTable
        End Get
        Set(value As valTblPaymentType)
            _valTblPaymentTypeTable = value
        End Set
    End Property

    ''' <summary>
    ''' PaymentTypeManager.Save writes only when this is True. The description, credit-card,
    ''' current, QBListID and QBOId setters set it; the ID setter does not.
    ''' </summary>
    Public Property HasChanged As Boolean
        Get
            Return _HasChanged
        End Get
        Set(ByVal value As Boolean)
            _HasChanged = value
        End Set
    End Property

    Public Property PaymentTypeID As Integer
        Get
            ' A NULL ID reads as 0, and 0 is what Save and Delete treat as not yet stored.
            Return Utility.nz(_valTblPaymentTypeTable.fldPaymentTypeID, 0)
        End Get
        Set(ByVal value As Integer)
            _valTblPaymentTypeTable.fldPaymentTypeID = value
        End Set
    End Property

    Public Property PaymentTypeDesc As String
        Get
            Return Utility.nz(_valTblPaymentTypeTable.fldPaymentTypeDesc, "")
        End Get
        Set(ByVal value As String)
            _valTblPaymentTypeTable.fldPaymentTypeDesc = value
            HasChanged = True
        End Set
    End Property

    Public Property PaymentCreditCard As Boolean
        Get
            ' A NULL column becomes 0, which converts to False for the Boolean property.
            Return Utility.nz(_valTblPaymentTypeTable.fldPaymentCreditCard, 0)
        End Get
        Set(ByVal value As Boolean)
            _valTblPaymentTypeTable.fldPaymentCreditCard = value
            HasChanged = True
        End Set
    End Property

    Public Property Current As Boolean
        Get
            Return Utility.nz(_valTblPaymentTypeTable.fldCurrent, 0)
        End Get
        Set(ByVal value As Boolean)
            _valTblPaymentTypeTable.fldCurrent = value
            HasChanged = True
        End Set
    End Property

    ''' <summary>
    ''' Loads every payment through a new PaymentManager and reports whether any uses this type ID;
    ''' the manager is disposed before returning.
    ''' </summary>
    Public ReadOnly Property HasData As Boolean
        Get
            Dim payman As New PaymentManager
            Dim pmts = From x In payman Where x.PaymentTypeID = PaymentTypeID
            Dim res As Boolean = True
            If pmts.Count = 0 Then res = False
            payman.Dispose()
            Return res
        End Get
    End Property

    Public Property QBListID As String
        Get
            Return Utility.nz(_valTblPaymentTypeTable.QBListID, "")
        End Get
        Set(value As String)
            _valTblPaymentTypeTable.QBListID = value
            Me.HasChanged = True
        End Set
    End Property

    Public Property QBOId As String
        Get
            Return Utility.nz(_valTblPaymentTypeTable.QBOId, String.Empty)
        End Get
        Set(value As String)
            _valTblPaymentTypeTable.QBOId = value
            Me.HasChanged = True
        End Set
    End Property

    ''' <summary>
    ''' A new blank row is marked changed, so the first Save inserts it because its ID is still 0.
    ''' </summary>
    Public Sub New()
        PaymentTypeTable = New valTblPaymentType
        HasChanged = True
    End Sub

    ''' <summary>
    ''' An existing row starts with HasChanged False, so Save skips it until a flagged setter is
    ''' called.
    ''' </summary>
    Public Sub New(ByVal pt As valTblPaymentType)
        PaymentTypeTable = pt
    End Sub

End Class

Public Class PaymentTypeManager
    Inherits List(Of PaymentType)
    Implements IDisposable, IManagerObject(Of PaymentType)
    ''' <summary>
    ''' The manager's own data context loads the rows, so later edits and deletes on those rows are
    ''' tracked by this same context.
    ''' </summary>
    Dim db As New PelriNorDataContext(Utility.GetSQLConnectionString(120))
    Private disposedValue As Boolean = False        ' To detect redundant calls

    Public Sub New()
        For Each pt As valTblPaymentType In From x In db.valTblPaymentTypes
            Add(New PaymentType(pt))
        Next
    End Sub

    ''' <summary>
    ''' Passing False loads every payment type; passing True keeps only rows whose fldCurrent is
    ''' set.
    ''' </summary>
    Public Sub New(ByVal Current As Boolean)
        For Each pt As valTblPaymentType In From x In db.valTblPaymentTypes
            If Not Current OrElse pt.fldCurrent Then Add(New PaymentType(pt))
        Next
    End Sub

    Public Sub New(ByVal Desc As String)
        ' Matches the description without regard to case, and only among current payment types, so
        ' a non-current type with that name is not returned.
        For Each pt As valTblPaymentType In From x In db.valTblPaymentTypes Where x.fldPaymentTypeDesc.ToLower = Desc.ToLower And x.fldCurrent
            Add(New PaymentType(pt))
        Next
    End Sub

    Public Function AddNew() As PaymentType Implements IManagerObject(Of PaymentType).AddNew
        Dim pt As New PaymentType
        Add(pt)
        Return pt
    End Function

    ''' <summary>
    ''' Unchanged types are skipped. A changed type with ID 0 is queued for insert first; then the
    ''' context's pending changes are submitted through Utility.SubmitChanges.
    ''' </summary>
    Public Sub Save(pt As PaymentType) Implements IManagerObject(Of PaymentType).Save
        If pt.HasChanged Then
            If pt.PaymentTypeID = 0 Then
                db.valTblPaymentTypes.InsertOnSubmit(pt.PaymentTypeTable)
            End If
            Utility.SubmitChanges(db)
        End If
    End Sub

    ''' <summary>
    ''' Saves each type in turn, so a list of n changed types submits n times.
    ''' </summary>
    Public Sub Save() Implements IManagerObject(Of PaymentType).Save
        For Each pt In Me
            Save(pt)
        Next
    End Sub

    ''' <summary>
    ''' Only a type with a non-zero ID is deleted from the table; an unsaved type is just dropped
    ''' from the list.
    ''' </summary>
    Public Sub Delete(pt As PaymentType) Implements IManagerObject(Of PaymentType).Delete
        If pt.PaymentTypeID <> 0 Then
            db.valTblPaymentTypes.DeleteOnSubmit(pt.PaymentTypeTable)
            Utility.SubmitChanges(db)
        End If
        Me.Remove(pt)
    End Sub

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
        End If
        Me.disposedValue = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

End Class

#End Region
