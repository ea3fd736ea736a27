''' <summary>
''' Holds a contact's name parts together with an id, a contact id and a ContactType, as a
''' ManagedDTO with no backing table: DataSource returns Nothing and ignores assignments.
''' </summary>
Public Class IndividualContactName
    Inherits ManagedDTO
    Property FirstName As String
    Property LastName As String
    Property Initial As String
    Property ID As Integer
    Property ContactID As Integer
    Property Type As ContactType
    Public Enum ContactType
        Alternate
        Dependent
        Contact
    End Enum
    Public Sub New()
        FirstName = ""
        LastName = ""
        Initial = ""
        ID = 0
    End Sub
    Public Overrides Property DataSource() As Object
        Get
            Return Nothing
        End Get
        Set(ByVal value As Object)
        End Set
    End Property
    Public Overrides ReadOnly Property Identity As Integer
        Get
            Return ID
        End Get
    End Property
    Public ReadOnly Property Name As String
        Get
            ' "Ann", "B", "Cole" gives "Ann B. Cole"; an empty initial gives "Ann Cole", and an
            ' empty last name adds nothing.
            Return FirstName & If(Initial = "", "", " " & Initial & ".") & If(LastName = "", "", " " & LastName)
        End Get
    End Property

    Protected Overrides Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                FirstName = Nothing
                LastName = Nothing
                Initial = Nothing
                ID = 0
                ContactID = 0
                ' Nothing for an enum is its zero value, so Type resets to Alternate.
                Type = Nothing
            End If
        End If
        Me.disposedValue = True
    End Sub
End Class
