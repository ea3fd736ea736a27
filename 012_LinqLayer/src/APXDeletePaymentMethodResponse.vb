''' <summary>
''' Holds the result code and payment method identifier after a deletion.
''' </summary>
Public Class APXDeletePaymentMethodResponse
    Public Property Code As Integer
    Public Property PaymentMethodId As String
End Class
