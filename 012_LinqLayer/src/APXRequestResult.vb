' Holds a result code, message and value, all three as strings.
Imports System.Xml.Serialization

Public Class APXRequestResult
    Public Property ResultCode() As String
    Public Property ResultMessage() As String
    Public Property ResultValue() As String
End Class
