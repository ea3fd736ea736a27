''' <summary>
''' Carries a payment request as plain properties: Amount, MerchantId and MerchantProfileId are
''' Integers, and firm contact, payer, payment method, application and matter names are strings.
''' Unset values stay Nothing or zero, since nothing here validates them.
''' </summary>
Public Class APXRequestProcessPayment
    Public Property Amount As Integer
    Public Property ApplicationId As String
    Public Property FirmAddress1 As String
    Public Property FirmAddress2 As String
    Public Property FirmCity As String
    Public Property FirmName As String
    Public Property FirmPhone As String
    Public Property FirmState As String
    Public Property FirmZIP As String
    Public Property MatterNames As String
    Public Property MerchantId As Integer
    Public Property MerchantProfileId As Integer
    Public Property PayerId As String
    Public Property PaymentMethodId As String
End Class
