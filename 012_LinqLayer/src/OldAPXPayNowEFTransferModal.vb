''' <summary>
''' Holds three reply shapes: a status item with a history ID and receipt email JSON kept as raw
''' text, a base-derived response listing such items, and a token ID.
''' </summary>
Public Class OldPaymentStatusItemResponse
    Public Property Status As String
    Public Property TransactionHistoryId As String
    Public Property ReceiptEmailJson As String
End Class

Public Class OldAPXPayNowPaymentStatusResponse
    Inherits APXResponseBase
    Public Property Item As List(Of OldPaymentStatusItemResponse)
End Class

Public Class OldPayNowItemResponse
    Public Property PayNowTokenId As String
End Class
