''' <summary>
''' Pairs a question's numeric ID with its display text and holds nothing else.
''' </summary>
Public Class ChoiceReferencee
    Public Property [QuestionID] As Integer
    Public Property [QuestionDisplay] As String
End Class
