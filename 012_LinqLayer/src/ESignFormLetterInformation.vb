''' <summary>
''' Wraps one ESignatureFormLetters row for a manager, exposing its ID and Name and flagging edits.
''' The row is held as DataSource; Identity reads ObjectID, and Name reads and writes straight
''' through to the row.
''' </summary>
Public Class ESignFormLetterInformation
    Inherits ManagedDTO

    Private _identity As Integer = 0
    Private Property _ESignFormLetterInfo As ESignatureFormLetters = Nothing
    Public Overrides Property DataSource As Object
        Get
            Return _ESignFormLetterInfo
        End Get
        Set(value As Object)
            _ESignFormLetterInfo = CType(value, ESignatureFormLetters)
        End Set
    End Property

    Public Overrides ReadOnly Property Identity As Integer
        Get
            Return ObjectID
        End Get
    End Property

    Public Property ObjectID As Integer
        Get
            ' Caches the row's ID once it is nonzero; while the row still has ID 0 it is read
            ' again on each call, so an ID set on insert is picked up. The setter ignores its
            ' value.
            If _identity = 0 AndAlso _ESignFormLetterInfo IsNot Nothing Then
                _identity = _ESignFormLetterInfo.ID

            End If
            Return _identity
        End Get
        Set(value As Integer)

        End Set
    End Property

    Private Property _name As String
    Public Property Name As String
        Get
            If _ESignFormLetterInfo IsNot Nothing Then _name = Utility.nz(_ESignFormLetterInfo.Name, "")
            Return _name
        End Get
        Set(value As String)
            ' Assigning the current name, or any name when no row is wrapped, changes nothing and
            ' leaves HasChanged unset.
            If Me.Name = value OrElse _ESignFormLetterInfo Is Nothing Then Exit Property
            _ESignFormLetterInfo.Name = value
            Me.HasChanged = True
            Me.ChangeSeverity = SeverityLevel.Major
        End Set
    End Property

    Public Sub New()
        DataSource = New ESignatureFormLetters
    End Sub
    Public Sub New(itm As ESignatureFormLetters)
        DataSource = itm

    End Sub

    Public Overrides Function ToString() As String
        Return Me.Name
    End Function

#Region "IDisposable Support"
    Protected Overrides Sub Dispose(disposing As Boolean)
        If Not disposedValue Then
            _ESignFormLetterInfo = Nothing
        End If
        Me.disposedValue = True
    End Sub
#End Region

End Class
