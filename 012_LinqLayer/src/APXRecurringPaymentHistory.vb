''' <summary>
''' Plain property bag for one transaction: its id, date, amount and status.
''' </summary>
Public Class APXRecurringPaymentHistory
    Public Property TransactionHistoryId As String
    Public Property PaymentDate As Date
    Public Property Amount As Double
    Public Property Status As String
End Class
