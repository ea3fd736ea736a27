' Keeps an in-memory list of payment records loaded through one LINQ to SQL data context that
' lives as long as the manager. Constructors fill the list from the payments table, either all
' rows or filtered by payment method or payer, and LoadQuery adds more without duplicating IDs.
' Edits go back through Save, which inserts new rows and submits changes, and Delete, which
' removes them. Dispose closes the context, so the manager must not be used after it.
Imports System.Data.Linq
Imports System.Linq.Expressions
Imports Utilities
Public Class APXPaymentInfoManager
    Inherits List(Of APXPaymentInfo)
    Implements IDisposable, IManagerObject(Of APXPaymentInfo)

    ''' <summary>
    ''' Reads db when it is called, not when it is created; field initializers have run by the time
    ''' the constructor calls it, so db is set. It materializes every row of the table.
    ''' </summary>
    Private Loader As Func(Of List(Of APXPaymentInfo)) = _
            Function()
                Dim Value As New List(Of APXPaymentInfo)
                For Each itm In db.tblAPXPayments
                    Value.Add(New APXPaymentInfo(itm))
                Next
                Return Value
            End Function

    Dim db As New PelriNorDataContext(GetSQLConnectionString(120))
    Public Sub New()
        MyBase.New()
        AddRange(Loader())
    End Sub
    Public Sub New(PaymentMethodID As Guid)
        MyBase.New()
        ' The column holds text, so the Guid is matched in its default hyphenated ToString form.
        Dim PaymentMethodIDText As String = PaymentMethodID.ToString()
        For Each itm In db.tblAPXPayments.Where(Function(x) x.PaymentMethodID = PaymentMethodIDText)
            Me.Add(New APXPaymentInfo(itm))
        Next
    End Sub
    ''' <summary>
    ''' The Boolean gives this overload a signature distinct from New(PayerId, Optional ...), which
    ''' also accepts a single String.
    ''' </summary>
    Public Sub New(PaymentMethodID As String, isPaymentMethodID As Boolean)
        MyBase.New()
        For Each itm In db.tblAPXPayments.Where(Function(x) x.PaymentMethodID = PaymentMethodID)
            Me.Add(New APXPaymentInfo(itm))
        Next
    End Sub
    Public Sub New(PayerId As String, Optional PaymentMethodID As String = Nothing)
        MyBase.New()
        ' With no payment method, every row of the payer is loaded; with one, only rows matching
        ' both.
        For Each itm In db.tblAPXPayments.Where(Function(x) x.PayerID = PayerId AndAlso (PaymentMethodID Is Nothing OrElse PaymentMethodID = x.PaymentMethodID))
            Me.Add(New APXPaymentInfo(itm))
        Next
    End Sub
    Public Function AddNew() As APXPaymentInfo Implements IManagerObject(Of APXPaymentInfo).AddNew
        Dim itm As New APXPaymentInfo
        Me.Add(itm)
        Return itm
    End Function
    Public Sub Delete(itm As APXPaymentInfo) Implements IManagerObject(Of APXPaymentInfo).Delete
        ' In Visual Basic, Nothing = "" is True, so items with no PaymentMethodID skip the
        ' database delete. The item still leaves the list.
        ' Items never inserted (ID 0) also skip it.
        If Not itm.PaymentMethodID = "" AndAlso itm.ID <> 0 Then
            db.tblAPXPayments.DeleteOnSubmit(itm.APXPaymentInfoTable)
            SubmitChanges(db)
        End If
        Me.Remove(itm)
    End Sub
    Public Sub Save(itm As APXPaymentInfo) Implements IManagerObject(Of APXPaymentInfo).Save
        ' ID 0 marks an unsaved item and queues an insert; rows loaded from this context are
        ' tracked, so their edits go out on submit.
        If itm.ID = 0 Then db.tblAPXPayments.InsertOnSubmit(itm.APXPaymentInfoTable)
        SubmitChanges(db)
        itm.HasChanged = False
    End Sub

    Public Sub Save() Implements IManagerObject(Of APXPaymentInfo).Save
        For Each itm In Me
            If itm.HasChanged Then
                Save(itm)
            End If
        Next
    End Sub
    Function LoadQuery(ByVal query As Expression(Of Func(Of PelriNorDataContext, IQueryable(Of tblAPXPayment))),
                    Optional applyAfterCompile As Func(Of IQueryable(Of tblAPXPayment),
                    IQueryable(Of tblAPXPayment)) = Nothing,
                    Optional options As DataLoadOptions = Nothing
                    ) As IList(Of APXPaymentInfo)
        Dim returnValues As New List(Of APXPaymentInfo)
        If applyAfterCompile Is Nothing Then applyAfterCompile =
            Function(x) x
        Try
            ' A DataContext refuses new load options once it has run a query; that failure is
            ' logged and loading continues with the old options.
            If Not options Is Nothing Then db.LoadOptions = options
        Catch ex As Exception
            HandleExceptionXML(ex)
        End Try
        With db
            Dim itmQuery = CompiledQuery.Compile(query)
            For Each itm In applyAfterCompile(itmQuery(db))
                ' Rows whose ID is already in the list return the existing object, so each ID has
                ' one instance and unsaved edits survive. For a list {5} and a query {5, 7}, 7 is
                ' added and the result is [existing 5, new 7].
                If Not Me.Any(Function(x) x.ID = itm.ID) Then
                    Dim itm1 = New APXPaymentInfo(itm)
                    Me.Add(itm1)
                    returnValues.Add(itm1)
                Else
                    returnValues.Add(Me.FirstOrDefault(Function(x) x.ID = itm.ID))
                End If
            Next
        End With
        Return returnValues
    End Function
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                db.Dispose()
            End If
        End If
        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#Region " IDisposable Support "
    Private disposedValue As Boolean ' To detect redundant calls


#End Region
End Class
