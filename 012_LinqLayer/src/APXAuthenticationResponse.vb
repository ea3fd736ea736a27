' Holds an integer result code and a token string from an authentication reply.
Imports OTAudit
Imports RestSharp


Public Class APXAuthenticationResponse

    Public Property code As Int32
    Public Property token As String

End Class
