''' <summary>
''' Pairs an integer code with one nested payload in two reply shapes: a transaction status carrying
''' void and refund flags, a status, an amount and a surcharge fee, both as strings; and a payment
''' method whose values hold card type, bank account type and expiration text beside an
''' isBankAccount flag.
''' </summary>
Public Class APXTransactionStatusResponse

    Public Property code As Int32
    Public Property response As APXTransactionStatus

End Class

Public Class APXPaymentMethodResponse
    Public Property code As Int32
    Public Property paymentMethod As APXPaymentMethodDataValues
End Class

Public Class APXPaymentMethodDataValues
    Public Property dataValues As APXPaymentMethod
    Public Property isBankAccount As Boolean
End Class


Public Class APXPaymentMethod
    Public Property creditCardType As String
    Public Property bankAccountType As String
    Public Property expiration As String
End Class


Public Class APXTransactionStatus
    Public Property IsVoidable As Boolean
    Public Property IsRefundable As Boolean
    Public Property status As String
    Public Property paymentMethodId As String
    Public Property amount As String
    Public Property isTrustTransaction As Boolean
    Public Property comfirmationNumber As String
    Public Property transferSurcharge As Boolean
    Public Property surchargeFee As String
End Class
