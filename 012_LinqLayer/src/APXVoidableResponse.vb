''' <summary>
''' Extends APXResponseBase with a single Item of type APXTransactionStatus.
''' </summary>
Public Class APXVoidableResponse
    Inherits APXResponseBase
    Public Property Item As APXTransactionStatus
End Class
