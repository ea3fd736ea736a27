''' <summary>
''' Holds a question ID, a choice ID and a linked questionnaire ID as plain values, with no checks
''' and no database link.
''' </summary>
Public Class QuestionnaireLinkDetails

    ''' <summary>
    ''' All three IDs start at 0, the value QuestionnaireLink treats as unset when it looks up
    ''' display text.
    ''' </summary>
    Public Sub New()
        _onQuestionID = 0
        _onChoiceID = 0
        _linkedQuestionnaireID = 0
    End Sub

    Public Sub New(questionID As Integer, choiceID As Integer, linkedID As Integer)
        _onQuestionID = questionID
        _onChoiceID = choiceID
        _linkedQuestionnaireID = linkedID
    End Sub

    Private _onQuestionID As Integer
    Public Property OnQuestionID As Integer
        Get
            Return _onQuestionID
        End Get
        Set(value As Integer)
            _onQuestionID = value
        End Set
    End Property

    Private _onChoiceID As Integer
    Public Property OnChoiceID As Integer
        Get
            Return _onChoiceID
        End Get
        Set(value As Integer)
            _onChoiceID = value
        End Set
    End Property

    Private _linkedQuestionnaireID As Integer
    Public Property LinkedQuestionnaireID As Integer
        Get
            Return _linkedQuestionnaireID
        End Get
        Set(value As Integer)
            _linkedQuestionnaireID = value
        End Set
    End Property

End Class
