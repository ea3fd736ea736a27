''' <summary>
''' Pairs a questionnaire ID with its title.
''' </summary>
Public Class QuestionReferencee
    Public Property QuestionnaireID As Integer
    Public Property QuestionnaireTitle As String
End Class
