''' <summary>
''' Builds a registration request around one nested merchant record, which the constructor creates
''' so callers can assign its fields directly. The record carries firm address and contact details
''' plus a separately named contact person.
''' </summary>
Public Class APXSaveRegistrationRequest
    Public Sub New()
        merchant = New APXMerchant()
    End Sub

    Public Property merchant As APXMerchant

    Public Class APXMerchant
        Public Property firmName As String
        Public Property applicationId As String
        Public Property applicationCustomerId As String
        Public Property firmAddress1 As String
        Public Property firmAddress2 As String
        Public Property email As String
        Public Property website As String
        Public Property city As String
        Public Property state As String
        Public Property zip As String
        Public Property phone As String
        ''' <summary>
        ''' EIN is an Integer, unlike the string fields around it, so leading zeros or separators
        ''' are not kept.
        ''' </summary>
        Public Property EIN As Integer
        Public Property contactFirstName As String
        Public Property contactLastName As String
        Public Property contactRole As String
        Public Property contactPhone As String
        Public Property contactEmail As String
    End Class
End Class
