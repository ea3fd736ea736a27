''' <summary>
''' Holds a single string PayNowTokenId, which is Nothing until assigned.
''' </summary>
Public Class PayNowItemResponse
    Public Property PayNowTokenId As String
End Class
