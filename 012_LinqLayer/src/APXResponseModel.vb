''' <summary>
''' Adds a single string Item to whatever APXResponseBase already carries.
''' </summary>
Public Class APXResponseModel : Inherits APXResponseBase
    Public Property Item As String
End Class
