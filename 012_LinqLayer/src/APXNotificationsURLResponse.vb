''' <summary>
''' Pairs an integer result code with the returned notifications URL string.
''' </summary>
Public Class APXNotificationsURLResponse
    Public Property code As Integer
    Public Property notificationsUrl As String   'STRING
End Class
