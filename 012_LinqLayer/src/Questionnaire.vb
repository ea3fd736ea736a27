''' <summary>
''' One question of a questionnaire, as held in the questionnaire's Xml.
''' </summary>
Public Class QuestionDetails
    Public Property [ID] As Integer
    Public Property [SortOrder] As Integer
End Class

''' <summary>
''' Shape that is serialised to and from a questionnaire's Xml.
''' </summary>
Public Class QuestionnaireObject
    Public Property [ID] As Integer
    Public Property [Title] As String = ""
    Public Property [EntityTypeIDs] As New List(Of Integer)
    Public Property [Questions] As New List(Of QuestionDetails)
End Class

''' <summary>
''' Wraps one PortalQuestionnaires row; its title, entity types and questions live in the row's Xml.
''' </summary>
Partial Public Class Questionnaire
    Inherits ManagedDTO
    Public Property _PortalQuestionnaire As PortalQuestionnaire
    Private _identity As Integer
    Private _questionnaireObject As QuestionnaireObject = Nothing

    Public Sub New()
        DataSource = New PortalQuestionnaire
    End Sub

    Public Sub New(itm As PortalQuestionnaire)
        DataSource = itm
    End Sub

    Public Overrides Property DataSource As Object
        Get
            Return _PortalQuestionnaire
        End Get

        Set(value As Object)
            _PortalQuestionnaire = CType(value, PortalQuestionnaire)
            _questionnaireObject = Nothing
        End Set
    End Property

    ''' <summary>
    ''' The ID is cached once it is non-zero; a new questionnaire reads 0 until it is saved.
    ''' </summary>
    Public Overrides ReadOnly Property Identity() As Integer
        Get
            If (_identity = 0 AndAlso Not _PortalQuestionnaire Is Nothing) Then
                _identity = _PortalQuestionnaire.ID
            End If

            Return _identity
        End Get
    End Property

    Public ReadOnly Property [Title] As String
        Get
            Return Deserialized.Title
        End Get
    End Property

    Public ReadOnly Property EntityTypeIDs As List(Of Integer)
        Get
            Return Deserialized.EntityTypeIDs
        End Get
    End Property

    Public ReadOnly Property AssociatedQuestionIDs As List(Of Integer)
        Get
            Return (From x As QuestionDetails In Deserialized.Questions Select x.ID).ToList()
        End Get
    End Property

    Public Property [Xml] As String
        Get
            Return Utility.nz(_PortalQuestionnaire.Xml, XElement.Parse(OtpXMLSerializer.ToXMLString(New QuestionnaireObject))).ToString()
        End Get

        Set(value As String)
            If (Not Xml = value) Then
                _PortalQuestionnaire.Xml = XElement.Parse(value)
                _questionnaireObject = Nothing
                HasChanged = True
                ChangeSeverity = SeverityLevel.Major
            End If
        End Set
    End Property

    ''' <summary>
    ''' The row ID overrides any ID stored inside the Xml.
    ''' </summary>
    Public ReadOnly Property Deserialized As QuestionnaireObject
        Get
            If (_questionnaireObject Is Nothing) Then
                _questionnaireObject = OtpXMLSerializer.FromXMLString(Of QuestionnaireObject)(Xml)
                _questionnaireObject.ID = Identity
            End If

            Return _questionnaireObject
        End Get
    End Property

    Public Sub [Serialize](questionnaire As QuestionnaireObject)
        ' Goes through the Xml setter, so change tracking applies.
        Xml = OtpXMLSerializer.ToXMLString(questionnaire)
    End Sub

    Protected Overrides Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            _PortalQuestionnaire = Nothing
        End If

        Me.disposedValue = True
    End Sub
End Class
