''' <summary>
''' Extends APXResponseBase with an Item list of per-payment status entries, which is Nothing until
''' assigned.
''' </summary>
Public Class APXPayNowPaymentStatusResponse
    Inherits APXResponseBase
    Public Property Item As List(Of PaymentStatusItemResponse)
End Class
