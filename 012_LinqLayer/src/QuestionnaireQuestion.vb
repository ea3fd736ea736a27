' Models a questionnaire question whose content is stored as serialized XML in a
' PortalQuestionnaireQuestion record. QuestionObject and ChoiceDetails are the shape that XML is
' read into and written from. QuestionnaireQuestion exposes the record's ID and lazily pulls
' Display, Type and Choices from Deserialized. Deserialized parses Xml once per instance. On its
' first use it drops choices that have no PortalQuestionnaireChoices row and writes the result
' back through Serialize and the Xml setter, which marks the question as changed when the text
' differs. Cached values stay for the life of the instance.
Imports System.Xml.Serialization

Public Class ChoiceDetails
    Public Property [ID] As Integer
    Public Property [SortOrder] As Integer
    Public Property [RequireInput] As Boolean
    Public Property [InputDesc] As String
End Class

Public Class QuestionObject
    Public Property [ID] As Integer
    Public Property [Display] As String
    ''' <summary>
    ''' Starts as an empty list, so a new QuestionObject has no choices.
    ''' </summary>
    Public Property [Choices] As New List(Of ChoiceDetails)
    Public Property [Type] As QuestionType

    ''' <summary>
    ''' Appends a choice carrying the given ID; its other ChoiceDetails fields keep their defaults.
    ''' </summary>
    Public Sub AddChoice(choiceID As Integer, label As String)
        Call Choices.Add(New ChoiceDetails() With {.ID = choiceID})
    End Sub
End Class

Partial Public Class QuestionnaireQuestion
    Inherits ManagedDTO
    Public Property _PortalQuestionnaireQuestion As PortalQuestionnaireQuestion
    Private _identity As Integer
    Private _display As String = ""
    ''' <summary>
    ''' Nullable, so that "not yet read" can be told apart from any QuestionType value.
    ''' </summary>
    Private _questionType As QuestionType? = Nothing
    Private _checked_for_existing_choices As Boolean = False
    Private _questionObject As QuestionObject = Nothing
    Private _choices As List(Of ChoiceDetails) = Nothing

    Public Sub New()
        ' A blank record lets Xml and Deserialized work before any stored record is supplied.
        DataSource = New PortalQuestionnaireQuestion
    End Sub

    Public Sub New(itm As PortalQuestionnaireQuestion)
        DataSource = itm
    End Sub

    Public Overrides Property DataSource As Object
        Get
            Return _PortalQuestionnaireQuestion
        End Get

        Set(value As Object)
            ' Assigning anything other than a PortalQuestionnaireQuestion or Nothing throws an
            ' InvalidCastException.
            _PortalQuestionnaireQuestion = CType(value, PortalQuestionnaireQuestion)
        End Set
    End Property

    Public Overrides ReadOnly Property Identity() As Integer
        Get
            Return ObjectID
        End Get
    End Property

    Public Property [ObjectID] As Integer
        Get
            ' The record ID is cached once it is non-zero. While it is 0, as for an unsaved
            ' record, it is read again on every access, so an ID assigned later is picked up.
            If (_identity = 0 AndAlso Not _PortalQuestionnaireQuestion Is Nothing) Then
                _identity = _PortalQuestionnaireQuestion.ID
            End If

            Return _identity
        End Get

        Set(value As Integer)

        End Set
    End Property

    Public Property [ReferenceID] As Integer
        Get
            Return ObjectID
        End Get

        Set(value As Integer)

        End Set
    End Property

    Public ReadOnly Property [Display] As String
        Get
            ' An empty or whitespace display is not cached and is read again from Deserialized on
            ' each access.
            If (Not _PortalQuestionnaireQuestion Is Nothing AndAlso String.IsNullOrWhiteSpace(_display)) Then
                _display = Deserialized.Display
            End If

            Return _display
        End Get
    End Property

    Public ReadOnly Property [Type] As QuestionType
        Get
            If (Not _PortalQuestionnaireQuestion Is Nothing AndAlso Not _questionType.HasValue) Then
                _questionType = Deserialized.Type
            End If

            Return _questionType.Value
        End Get
    End Property

    Public ReadOnly Property AssociatedChoiceIDs As List(Of Integer)
        Get
            ' Reflects Choices after Deserialized has removed choices with no matching row.
            Return (From x As ChoiceDetails In Choices Select x.ID).ToList()
        End Get
    End Property

    Public Property [Xml] As String
        Get
            ' The second argument is a serialized empty QuestionObject parsed into an XElement;
            ' the result is returned as text.
            Return Utility.nz(_PortalQuestionnaireQuestion.Xml, XElement.Parse(OtpXMLSerializer.ToXMLString(New QuestionObject))).ToString()
        End Get

        Set(value As String)
            ' The comparison is on text, so the same content in different formatting still counts
            ' as a change and is marked Major.
            If (Not Xml = value) Then
                _PortalQuestionnaireQuestion.Xml = XElement.Parse(value)
                HasChanged = True
                ChangeSeverity = SeverityLevel.Major
            End If
        End Set
    End Property

    Public ReadOnly Property Deserialized As QuestionObject
        Get
            If (_questionObject Is Nothing) Then
                _questionObject = OtpXMLSerializer.FromXMLString(Of QuestionObject)(Xml)
                ' The ID is overwritten with this question's Identity, whatever the XML held.
                _questionObject.ID = Identity
            End If

            If (Not _checked_for_existing_choices) Then
                ' Iterates a copy so that choices can be removed from the real list inside the
                ' loop. Each choice costs one count query; for example, choices 4 and 7 with only
                ' row 4 present leave just 4.
                For Each c As ChoiceDetails In _questionObject.Choices.ToList()
                    If (Utility.DCount("ID", "PortalQuestionnaireChoices", "ID = @p0", New SqlClient.SqlParameter("@p0", c.ID)) = 0) Then
                        _questionObject.Choices.Remove(c)
                    End If
                Next

                ' The result is written back even when nothing was removed. Because this goes
                ' through the Xml setter, merely reading Display, Type or Choices can set
                ' HasChanged.
                Call Serialize(_questionObject)

                _checked_for_existing_choices = True
            End If

            Return _questionObject
        End Get
    End Property

    Public ReadOnly Property [Choices] As List(Of ChoiceDetails)
        Get
            If (_choices Is Nothing) Then
                ' This is the same list instance as Deserialized.Choices, so edits made here
                ' change the cached QuestionObject and are saved by passing Deserialized to
                ' Serialize.
                _choices = Deserialized.Choices
            End If

            Return _choices
        End Get
    End Property

    ''' <summary>
    ''' Only Xml is replaced; _questionObject, _display, _questionType and _choices stay as they
    ''' were. A different object passed here is therefore not reflected by those properties on this
    ''' instance.
    ''' </summary>
    Public Sub [Serialize](question As QuestionObject)
        Xml = OtpXMLSerializer.ToXMLString(question)
    End Sub

    Protected Overrides Sub Dispose(disposing As Boolean)
        ' Only the first call clears the record reference; later calls just set the flag again.
        If Not Me.disposedValue Then
            ' set large fields to null.
            _PortalQuestionnaireQuestion = Nothing
        End If

        Me.disposedValue = True
    End Sub
End Class
