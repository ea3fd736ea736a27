''' <summary>
''' Builds a payment request around one nested payment item. Both constructors create their child
''' objects, so a new request can be filled in field by field without null checks.
''' </summary>
Public Class APXProcessPaymentRequest
    Public Sub New()
        payment = New PaymentRequestItem()
    End Sub

    Public Property payment As PaymentRequestItem

    Public Class PaymentRequestItem
        ''' <summary>
        ''' Because entityInfo is created here, payment.entityInfo is never Nothing right after
        ''' construction.
        ''' </summary>
        Public Sub New()
            entityInfo = New APXEntityInfoData()
        End Sub
        Public Property amount As Double
        Public Property paymentMethodId As String
        Public Property externalId As String
        Public Property isTrustTransaction As Boolean
        Public Property token As String
        Public Property transferSurcharge As Boolean
        Public Property entityInfo As APXEntityInfoData
    End Class
End Class
