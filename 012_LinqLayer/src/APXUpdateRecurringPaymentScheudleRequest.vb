''' <summary>
''' Carries a payment method ID, an email address and an application ID.
''' </summary>
Public Class APXUpdateRecurringPaymentScheudleRequest
    Public Property PaymentMethodID As String
    Public Property EmailAddress As String
    Public Property ApplicationId As String
End Class
