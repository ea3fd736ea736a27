''' <summary>
''' Carries a void request with no amount. Unlike the refund request, OriginalTransactionId is an
''' Integer and TransactionHistoryId is a String.
''' </summary>
Public Class APXRequestVoidTransaction
    Public Property ApplicationId As String
    Public Property MatterNames As String
    Public Property MerchantProfileId As Integer
    Public Property OriginalTransactionId As Integer
    Public Property PayerId As String
    Public Property PaymentMethodId As String
    Public Property TransactionHistoryId As String
End Class
