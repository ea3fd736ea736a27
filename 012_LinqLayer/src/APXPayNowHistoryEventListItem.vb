''' <summary>
''' Holds one history event's type, status, message and timestamp; the brackets let the DateTime
''' property share its type's name.
''' </summary>
Public Class APXPayNowHistoryEventListItem
    Public Property EventType As String
    Public Property EventStatus As String
    Public Property EventMessage As String
    Public Property [DateTime] As DateTime
End Class
