''' <summary>
''' Pairs an integer result code with a list of APXPaymentMethods entries.
''' </summary>
Public Class APXPaymentMethodsResponse
    Public Property code As Integer
    Public Property paymentMethods As List(Of APXPaymentMethods)
End Class
