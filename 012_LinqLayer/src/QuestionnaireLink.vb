''' <summary>
''' Wraps one LinkedQuestionnaire row holding a questionnaire ID, a question ID, an answer choice ID
''' and a linked questionnaire ID. Each ID property reads through to the row and caches the value in
''' its backing field. Its setter writes to the row and sets HasChanged only when the value actually
''' differs. The title and display properties fetch text on demand through the questionnaire,
''' question and choice managers, and reuse the cached text unless it is empty or HasChanged is set.
''' </summary>
Public Class QuestionnaireLink
    Inherits ManagedDTO
    Private _dataSource As LinkedQuestionnaire

    ''' <summary>
    ''' Because _dataSource is set here, the DataSource setter ignores any later value.
    ''' </summary>
    Public Sub New()
        'New instance.
        _dataSource = New LinkedQuestionnaire
    End Sub

    Public Sub New(linked As LinkedQuestionnaire)
        _dataSource = linked
    End Sub
    Overrides Property DataSource As Object
        Get
            Return _dataSource
        End Get
        Set(value As Object)
            ' Only the first assignment sticks; once a row is held, later values are ignored until
            ' Dispose clears it.
            If _dataSource Is Nothing Then
                _dataSource = value
            End If
        End Set
    End Property

    Public ReadOnly Property QLink As LinkedQuestionnaire
        Get
            Return _dataSource
        End Get
    End Property

    Public Overrides ReadOnly Property Identity As Integer
        Get
            Return ObjectID
        End Get
    End Property

    Public ReadOnly Property ID As Integer
        Get
            Return ObjectID
        End Get
    End Property
    
    Private _questionnaireID As Integer
    Public Property QuestionnaireID As Integer
        Get
            ' With no row held, the last cached value is returned and the setter below does
            ' nothing.
            If QLink IsNot Nothing Then
                _questionnaireID = QLink.QuestionnaireID
            End If
            Return _questionnaireID
        End Get
        Set(value As Integer)
            ' Writing the value already held leaves HasChanged untouched; for example, setting 7
            ' when the row holds 7 does nothing.
            If QLink IsNot Nothing AndAlso Not QLink.QuestionnaireID = value Then
                QLink.QuestionnaireID = value
                Me.HasChanged = True
            End If
        End Set
    End Property

    Private _questionnaireTitle As String
    Public ReadOnly Property QuestionnaireTitle
        Get
            ' Reading QuestionnaireID below first refreshes _questionnaireID from the row, so the
            ' lookup uses the current ID.
            Dim _Value = _questionnaireTitle
            If QuestionnaireID > 0 Then
                ' While HasChanged is set, every read queries the manager again instead of using
                ' the cache.
                If String.IsNullOrEmpty(_Value) OrElse HasChanged Then
                    Using _qMgr As New QuestionnaireManager(_questionnaireID)
                        ' An ID with no matching questionnaire yields an empty title rather than
                        ' an error.
                        _Value = If(_qMgr.Count = 0, "", _qMgr.Item(0).Title)
                    End Using
                End If
            ElseIf _questionnaireID = 0 Then
                ' A zero ID clears the text, while a negative ID keeps whatever was cached.
                _Value = ""
            End If
            If Not _questionnaireTitle = _Value Then
                _questionnaireTitle = _Value
            End If
            Return _Value
        End Get
    End Property

    Private _linkedQuestionnaireID As Integer
    Public Property LinkedQuestionnaireID As Integer
        Get
            If QLink IsNot Nothing Then
                _linkedQuestionnaireID = QLink.LinkedQuestionnaireID
            End If
            Return _linkedQuestionnaireID
        End Get
        Set(value As Integer)
            If QLink IsNot Nothing AndAlso Not QLink.LinkedQuestionnaireID = value Then
                QLink.LinkedQuestionnaireID = value
                Me.HasChanged = True
            End If
        End Set
    End Property

    Private _linkedQuestionnaireTitle As String
    Public ReadOnly Property LinkedQuestionnaireTitle As String
        Get
            Dim _Value = _linkedQuestionnaireTitle
            ' Follows the same lookup and caching steps as QuestionnaireTitle, keyed on the linked
            ' questionnaire ID.
            If LinkedQuestionnaireID > 0 Then
                If String.IsNullOrEmpty(_Value) OrElse HasChanged Then
                    Using _qMgr As New QuestionnaireManager(_linkedQuestionnaireID)
                        _Value = If(_qMgr.Count = 0, "", _qMgr.Item(0).Title)
                    End Using
                End If
            ElseIf _linkedQuestionnaireID = 0 Then
                _Value = ""
            End If
            If Not _linkedQuestionnaireTitle = _Value Then
                _linkedQuestionnaireTitle = _Value
            End If
            Return _Value
        End Get
    End Property

    Private _questionID As Integer
    Public Property OnQuestionID As Integer
        Get
            If QLink IsNot Nothing Then
                _questionID = QLink.QuestionID
            End If
            Return _questionID
        End Get
        Set(value As Integer)
            If QLink IsNot Nothing AndAlso Not QLink.QuestionID = value Then
                QLink.QuestionID = value
                Me.HasChanged = True
            End If
        End Set
    End Property

    Private _questionDisplay As String
    Public ReadOnly Property OnQuestionDisplay As String
        Get
            Dim _Value = _questionDisplay
            If OnQuestionID > 0 Then
                If String.IsNullOrEmpty(_Value) OrElse HasChanged Then
                    ' Takes Display from the first question found for the ID, or empty text when
                    ' none is found.
                    Using _qMgr As New QuestionnaireQuestionManager(_questionID)
                        _Value = If(_qMgr.Count = 0, "", _qMgr.Item(0).Display)
                    End Using
                End If
            ElseIf _questionID = 0 Then
                _Value = ""
            End If
            If Not _questionDisplay = _Value Then
                _questionDisplay = _Value
            End If
            Return _Value
        End Get
    End Property

    Private Property _answerID As Integer
    Public Property OnAnswerID As Integer
        Get
            If QLink IsNot Nothing Then
                _answerID = QLink.AnswerID
            End If
            Return _answerID
        End Get
        Set(value As Integer)
            If QLink IsNot Nothing AndAlso Not QLink.AnswerID = value Then
                QLink.AnswerID = value
                Me.HasChanged = True
            End If
        End Set
    End Property

    Private Property _answerDisplay As String
    Public ReadOnly Property OnAnswerDisplay As String
        Get
            Dim _Value = _answerDisplay
            If OnAnswerID > 0 Then
                ' An empty cache or a set HasChanged triggers the lookup here, as for the
                ' other display texts.
                If String.IsNullOrEmpty(_Value) OrElse HasChanged Then
                    ' The choice manager runs Load(ChoiceID) and hooks its watchers, and leaving
                    ' the Using block disposes it, which unhooks them again.
                    Using _qMgr As New QuestionnaireChoiceManager(_answerID)
                        _Value = If(_qMgr.Count = 0, "", _qMgr.Item(0).Display)
                    End Using
                End If
            ElseIf _answerID = 0 Then
                _Value = ""
            End If
            If Not _answerDisplay = _Value Then
                _answerDisplay = _Value
            End If
            Return _Value
        End Get
    End Property

    Private _identity As Integer

    Public ReadOnly Property ObjectID As Integer
        Get
            ' The row ID is cached once it is nonzero. While it is still 0, each read checks the
            ' row again, so a later nonzero ID is picked up.
            If _identity = 0 And Not QLink Is Nothing Then
                _identity = qLink.ID
            End If
            Return _identity
        End Get
    End Property

    ''' <summary>
    ''' Copies the four IDs through the target's setters, so the target's HasChanged is set only if
    ''' some ID differs. The display texts are not copied and are looked up again on the target.
    ''' </summary>
    Public Sub CopyTo(link As QuestionnaireLink)
        If Not link Is Nothing Then
            link.QuestionnaireID = QuestionnaireID
            link.OnQuestionID = OnQuestionID
            link.OnAnswerID = OnAnswerID
            link.LinkedQuestionnaireID = LinkedQuestionnaireID
        End If
    End Sub
    Protected Overrides Sub Dispose(disposing As Boolean)
        If Not disposedValue Then
            ' Only the row reference is dropped. Afterwards QLink is Nothing, and the ID getters
            ' return their last cached values.
            _dataSource = Nothing
            ' free other state (managed objects).
        End If
        disposedValue = True
    End Sub
End Class
