''' <summary>
''' Shape that is serialised to and from a choice's Xml.
''' </summary>
Public Class ChoiceObject
    Public Property [ID] As Integer
    Public Property [Display] As String = ""
End Class

''' <summary>
''' Wraps one PortalQuestionnaireChoices row; its text lives in the row's Xml.
''' </summary>
Partial Public Class QuestionnaireChoice
    Inherits ManagedDTO
    Public Property _PortalQuestionnaireChoice As PortalQuestionnaireChoice
    Private _identity As Integer
    Private _choiceObject As ChoiceObject = Nothing

    Public Sub New()
        DataSource = New PortalQuestionnaireChoice
    End Sub

    Public Sub New(itm As PortalQuestionnaireChoice)
        DataSource = itm
    End Sub

    Public Overrides Property DataSource As Object
        Get
            Return _PortalQuestionnaireChoice
        End Get

        Set(value As Object)
            _PortalQuestionnaireChoice = CType(value, PortalQuestionnaireChoice)
            _choiceObject = Nothing
        End Set
    End Property

    Public Overrides ReadOnly Property Identity() As Integer
        Get
            If (_identity = 0 AndAlso Not _PortalQuestionnaireChoice Is Nothing) Then
                _identity = _PortalQuestionnaireChoice.ID
            End If

            Return _identity
        End Get
    End Property

    Public ReadOnly Property [Display] As String
        Get
            Return Deserialized.Display
        End Get
    End Property

    Public Property [Xml] As String
        Get
            Return Utility.nz(_PortalQuestionnaireChoice.Xml, XElement.Parse(OtpXMLSerializer.ToXMLString(New ChoiceObject))).ToString()
        End Get

        Set(value As String)
            If (Not Xml = value) Then
                _PortalQuestionnaireChoice.Xml = XElement.Parse(value)
                _choiceObject = Nothing
                HasChanged = True
                ChangeSeverity = SeverityLevel.Major
            End If
        End Set
    End Property

    ''' <summary>
    ''' The row ID overrides any ID stored inside the Xml.
    ''' </summary>
    Public ReadOnly Property Deserialized As ChoiceObject
        Get
            If (_choiceObject Is Nothing) Then
                _choiceObject = OtpXMLSerializer.FromXMLString(Of ChoiceObject)(Xml)
                _choiceObject.ID = Identity
            End If

            Return _choiceObject
        End Get
    End Property

    Public Sub [Serialize](choice As ChoiceObject)
        Xml = OtpXMLSerializer.ToXMLString(choice)
    End Sub

    Protected Overrides Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            _PortalQuestionnaireChoice = Nothing
        End If

        Me.disposedValue = True
    End Sub
End Class
