''' <summary>
''' Carries a refund request with an Integer Amount. Here OriginalTransactionId is a String and
''' TransactionHistoryId is an Integer, and nothing checks the values.
''' </summary>
Public Class APXRequestRefundTransaction
    Public Property Amount As Integer
    Public Property ApplicationId As String
    Public Property MatterNames As String
    Public Property MerchantProfileId As Integer
    Public Property OriginalTransactionId As String
    Public Property PayerId As String
    Public Property PaymentMethodId As String
    Public Property TransactionHistoryId As Integer
End Class
