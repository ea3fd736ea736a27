''' <summary>
''' Carries the fields of a payment request, with nested email, billing and entity objects, plus a
''' separate error shape holding a status code, error text and stack trace.
''' </summary>
Public Class APXPayNowPaymentRequest
    Public Property adminEmail As String
    Public Property payerId As String
    ''' <summary>
    ''' Amount is a Double, so decimal cents may not be stored exactly.
    ''' </summary>
    Public Property amount As Double
    Public Property applicationId As String
    Public Property currencyCode As String
    Public Property customerId As String
    Public Property hasDocumentURL As Boolean
    Public Property firmLogoURL As String
    Public Property externalId As String
    Public Property merchantId As String
    Public Property notificationURL As String
    Public Property paymentMethodId As String
    Public Property headerTitle As String
    Public Property invoiceId As String
    ''' <summary>
    ''' DateTime is a value type, so an unset expiryDate is DateTime.MinValue, not Nothing.
    ''' </summary>
    Public Property expiryDate As DateTime
    Public Property isTrustTransaction As Boolean
    Public Property emailData As APXEmailData
    Public Property billingInformation As APXBillingInformation
    Public Property entityInfo As APXEntityInfoData
    Public Property transferSurcharge As Boolean

    ''' <summary>
    ''' Creating the three nested objects here lets callers set their members straight after New,
    ''' without first assigning them.
    ''' </summary>
    Public Sub New()
        emailData = New APXEmailData
        billingInformation = New APXBillingInformation()
        entityInfo = New APXEntityInfoData()
    End Sub
End Class

Public Class APXErrorResponseModel
    Public Property status As Int32
    ''' <summary>
    ''' Error is a Visual Basic keyword, so the brackets keep the property named error.
    ''' </summary>
    Public Property [error] As String
    Public Property stack As String
End Class
