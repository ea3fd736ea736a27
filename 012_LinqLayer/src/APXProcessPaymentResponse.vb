''' <summary>
''' Holds an integer code and one nested transaction record; the record carries amount and surcharge
''' fee as strings, not numbers, alongside migration and surcharge transfer flags.
''' </summary>
Public Class APXProcessPaymentResponse

    Public Property code As Int32
    Public Property transaction As TransactionItem

    Public Class TransactionItem
        Public Property transactionId As String
        Public Property payment As String
        Public Property status As String
        Public Property amount As String
        Public Property paymentMethodId As String
        Public Property invoiceId As String
        Public Property isMigrated As Boolean
        Public Property confirmationNumber As String
        Public Property transferSurcharge As Boolean
        Public Property surchargeFee As String
    End Class

End Class
