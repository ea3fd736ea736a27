' Exception type with the three standard constructors: none, a message, or a message plus the
' inner exception.
Imports System.ComponentModel.DataAnnotations

Public Class DocumentMoveFailedException
    Inherits Exception
    Public Sub New()
    End Sub
    Public Sub New(ByVal Message As String)
        MyBase.New(Message)
    End Sub
    Public Sub New(ByVal Message As String, ByVal inner As System.Exception)
        MyBase.New(Message, inner)
    End Sub
End Class
