''' <summary>
''' The e-mail part of a pay-now payment request; the request creates it empty.
''' </summary>
Public Class APXEmailData
End Class

''' <summary>
''' The billing part of a pay-now payment request; the request creates it empty.
''' </summary>
Public Class APXBillingInformation
End Class

''' <summary>
''' A document uploaded to a pay-now request: sent as the form fields FileName and PayNowToken
''' with the file read from FilePath.
''' </summary>
Public Class APXPayNowDocumentUpload
    Public Property FileName As String
    Public Property FilePath As String
    Public Property PayNowToken As String
End Class
