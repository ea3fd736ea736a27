' Keeps an in-memory list of RetainerRequest wrappers over rows of tblRetainerRequests, all
' handled through one LINQ to SQL data context that the manager owns. The constructors fill the
' list with all rows, one ID or one PayNowToken. Save and Delete write changes through the same
' context, and LoadQuery merges query results into the list by ID. RetainerRequestCreatePayment
' turns a PayNow status response into a saved payment and marks the matching loaded request as
' paid. Dispose releases the context.
Imports System.Linq.Expressions
Imports System.Data.Linq
Imports APXLabs.API.Controller

Public Class RetainerRequestManager
    Inherits List(Of RetainerRequest)
    Implements IDisposable
    Implements IManagerObject(Of RetainerRequest)
#Region " Fields"
    Private Loader As Func(Of List(Of RetainerRequest))
    ''' <summary>
    ''' Every query and submit goes through this one context, so a wrapper must be saved or deleted
    ''' through the manager that loaded it.
    ''' </summary>
    Private db As New PelriNorDataContext(GetSQLConnectionString())

#End Region
#Region " Constructoars "
    Public Sub New()
        ' Only the parameterless constructor sets Loader, and it runs once there.
        Loader = Function()
                     Dim list As New List(Of RetainerRequest)
                     For Each itm In db.tblRetainerRequests
                         list.Add(New RetainerRequest(itm))

                     Next
                     Return list
                 End Function

        ' Load all items in database.
        AddRange(Loader())

    End Sub
    ''' <summary>
    ''' The list ends up with at most one item, or is empty when the ID is unknown.
    ''' </summary>
    Public Sub New(ID As Integer)
        ' Load only Specific ID into manager
        AddRange((From x In db.tblRetainerRequests Where x.ID = ID Select New RetainerRequest(x)))
    End Sub

    ''' <summary>
    ''' Every row with this token is loaded, and an unmatched token leaves the list empty.
    ''' </summary>
    Public Sub New(payNowToken As String)
        ' Load only Specific PayNowToken into manager
        AddRange((From x In db.tblRetainerRequests Where x.PayNowToken = payNowToken Select New RetainerRequest(x)))
    End Sub
#End Region
#Region "Public Methods"
    Public Function AddNew() As RetainerRequest Implements IManagerObject(Of RetainerRequest).AddNew
        Dim itm As New RetainerRequest()
        Add(itm)
        Return itm
    End Function

    Public Sub Delete(itm As RetainerRequest) Implements IManagerObject(Of RetainerRequest).Delete
        ' ID 0 means the row was never inserted, so only the list entry is removed.
        If itm.ID <> 0 Then
            db.tblRetainerRequests.DeleteOnSubmit(itm.RetainerRequestTable)
            SubmitChanges(db)
        End If
        Me.Remove(itm)
    End Sub

    Public Sub Save(itm As RetainerRequest) Implements IManagerObject(Of RetainerRequest).Save
        ' New rows (ID 0) are queued for insert. Existing rows are already tracked by the context,
        ' so SubmitChanges alone writes their edits.
        If itm.ID = 0 Then
            db.tblRetainerRequests.InsertOnSubmit(itm.RetainerRequestTable)
        End If
        SubmitChanges(db)
        itm.HasChanged = False
    End Sub

    Public Sub Save() Implements IManagerObject(Of RetainerRequest).Save

        ' Only items flagged HasChanged are written, and each one is submitted separately.
        For Each itm In Me
            If itm.HasChanged Then
                Save(itm)
            End If
        Next
    End Sub

    Public Function LoadQuery(query As Expression(Of Func(Of PelriNorDataContext, IQueryable(Of tblRetainerRequest))), Optional applyAfterCompile As Func(Of IQueryable(Of tblRetainerRequest), IQueryable(Of tblRetainerRequest)) = Nothing, Optional options As DataLoadOptions = Nothing) As IList(Of RetainerRequest)
        Dim result As New List(Of RetainerRequest)
        ' Set Default values
        If applyAfterCompile Is Nothing Then
            ' The default is the identity function, so the compiled results are used unchanged.
            applyAfterCompile = Function(x) x
        End If

        Try
            ' LINQ to SQL rejects LoadOptions once the context has run a query. That error is
            ' logged, and the query still runs with the existing options.
            If options IsNot Nothing Then db.LoadOptions = options
        Catch ex As Exception
            HandleExceptionXML(ex)
        End Try

        ' Run Query
        Dim compiled = CompiledQuery.Compile(query)
        For Each itm In applyAfterCompile(compiled(db))
            ' A row already in the list reuses its wrapper. For example, with ID 5 loaded and a
            ' query returning 5 and 7, only 7 is added, and the result is [existing 5, new 7].
            If Not (Me.Any(Function(x) x.ID = itm.ID)) Then
                Dim newItm = New RetainerRequest(itm)
                Add(newItm)
                result.Add(newItm)
            Else
                result.Add(Me.FirstOrDefault(Function(x) x.ID = itm.ID))
            End If
        Next

        Return result
    End Function

    Public Function RetainerRequestCreatePayment(payNowPayment As APXPayNowStatusResponse, contactID As Integer) As Integer
        Utility.LogTrace(Me, "RetainerRequestCreatePayment called.")
        ' A supplied payment date is converted to local time and then cut to its date. Without
        ' one, today's date is used.
        Dim paymentDate = If(payNowPayment.paymentDate.HasValue, payNowPayment.paymentDate.Value.ToLocalTime.Date, DateTime.Now.Date)
        Dim mgr = New PaymentManager(Load_Type.LoadNone)
        Dim pmnt = mgr.AddNew
        pmnt.ContactID = contactID
        ' Check surcharge transfer value. If true, set amount manually so check trust balance works accordingly.
        If payNowPayment.transferSurcharge AndAlso Decimal.Parse(payNowPayment.surchargeFee) > 0 Then
            pmnt.Note = $"Surcharge applied: Total ${payNowPayment.amount}"
            pmnt.Amount = CDbl(payNowPayment.originalAmount)
        Else
            pmnt.Amount = CDbl(payNowPayment.amount)
        End If
        pmnt.surchargeFee = CDbl(payNowPayment.surchargeFee)
        pmnt.PaymentDate = paymentDate
        pmnt.APXTransactionHistoryID = payNowPayment.transactionId
        pmnt.APXMerchantProfileID = payNowPayment.merchantId
        pmnt.APXVoidable = True
        pmnt.APXVoidableLastCheck = Date.Now
        pmnt.IsPayNow = True
        pmnt.PaymentTypeID = GetPaymentTypeFromTransactionID(payNowPayment.transactionId)
        pmnt.CheckCreditCardNumber = payNowPayment.confirmationNumber
        ' The payment is saved first so that PaymentID exists before it is copied onto the
        ' request.
        mgr.Save(pmnt)

        ' Set Transaction as synced. It should already be synced but just in case. 
        Using apx = New APXPayments
            Dim merchantId As String = MyCompany.Cache.MyCompany2.APXMerchantID
            apx.SetTransactionSyncedFlag(payNowPayment.transactionId, merchantId)
        End Using

        ' Update RR
        Dim rr = (From req In Me Where req.PayNowToken = payNowPayment.payNowTokenId).FirstOrDefault
        rr.PayNowIsPaid = True
        rr.PaymentID = pmnt.PaymentID
        rr.PayNowPaymentDate = paymentDate
        ' This is written through the manager's shared context, apart from the PaymentManager
        ' save.
        Save(rr)

        Utility.LogObjectTrace(Me, $"Created new payment with the following properties: {Newtonsoft.Json.JsonConvert.SerializeObject(pmnt)}")
        Return pmnt.PaymentID
    End Function
#End Region

#Region "IDisposable Support"
    ' To detect redundant calls
    Private disposedValue As Boolean

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing AndAlso db IsNot Nothing Then
                db.Dispose()
            End If
        End If
        ' The flag is set even when disposing is False, so later calls do nothing.
        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region
End Class
