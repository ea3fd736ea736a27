''' <summary>
''' Holds one payment's status, history id and receipt email JSON, all kept as unparsed strings.
''' </summary>
Public Class PaymentStatusItemResponse
    Public Property Status As String
    Public Property TransactionHistoryId As String
    Public Property ReceiptEmailJson As String
End Class
