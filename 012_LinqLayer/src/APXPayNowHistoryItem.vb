''' <summary>
''' Pairs a status string with a list of history events; the list is Nothing until something assigns
''' it.
''' </summary>
Public Class APXPayNowHistoryItem
    Public Property PayNowHistoryEventList As List(Of APXPayNowHistoryEventListItem)
    Public Property Status As String
End Class
