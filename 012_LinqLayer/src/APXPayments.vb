Imports RestSharp

''' <summary>
''' APX calls about the merchant's payments: the transactions not yet taken into the books, and
''' marking one as taken.
''' </summary>
Public Class APXPayments
    Inherits APXRestApiBase
    Implements IDisposable

    Public Function GetUnsyncedTransactions(merchantId As String) As APXGetMerchantUnsyncedTransactionsResponse
        Return Me.ProcessAPIRequest(Of APXGetMerchantUnsyncedTransactionsResponse)($"/get_unsynced_transactions?merchantId={Uri.EscapeDataString(merchantId)}", Method.GET, Nothing)
    End Function

    Public Function SetTransactionSyncedFlag(transactionId As String, merchantId As String) As APXSetTransactionSyncedFlagResponse
        Return Me.ProcessAPIRequest(Of APXSetTransactionSyncedFlagResponse)("/set_transaction_synced_flag", Method.POST, New With {.transactionId = transactionId, .merchantId = merchantId})
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
    End Sub
End Class
