''' <summary>
''' Pairs an integer result code with the returned boarding URL string.
''' </summary>
Public Class APXRegistrationUrlResponse
    Public Property code As Integer
    Public Property boardingUrl As String       'STRING
End Class
