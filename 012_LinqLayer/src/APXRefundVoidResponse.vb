''' <summary>
''' Pairs an integer result code with a transaction identifier string.
''' </summary>
Public Class APXRefundVoidResponse

    Public Property code As Int32
    Public Property transactionID As String

End Class
