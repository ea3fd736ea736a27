''' <summary>
''' Pairs an integer result code with a returned payment method URL.
''' </summary>
Public Class APXPaymentMethodUrlResponse
    Public Property Code As Integer
    Public Property PaymentMethodUrl As String
End Class
