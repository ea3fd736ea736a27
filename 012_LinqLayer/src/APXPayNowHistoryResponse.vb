''' <summary>
''' Extends APXResponseBase with one Item that carries the history status and its event list.
''' </summary>
Public Class APXPayNowHistoryResponse
    Inherits APXResponseBase
    Public Property Item As APXPayNowHistoryItem
End Class
