''' <summary>
''' Plain data classes: a response that inherits the shared base and carries one item pairing a
''' request result with a transaction, plus a merchant account name and id.
''' </summary>
Public Class APXProPayResponse
    Inherits APXResponseBase
    Public Property Item As APXProPayItem
End Class
Public Class APXProPayItem
    Public Property RequestResult As APXRequestResult
    Public Property Transaction As APXTransaction
End Class
Public Class APXMerchantAccount
    Public Property AccountName As String
    Public Property MerchantId As String
End Class
