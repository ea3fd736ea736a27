''' <summary>
''' Joins employees and departments into one list item made of an ID, a display text and a TypeID
''' that says which kind the ID is. Display adds a prefix for departments so the two kinds can be
''' told apart in one list. Dispose only sets a flag.
''' </summary>
Public Class EmployeeAndDepartmentMerge
    Implements IDisposable
    Public Property ID() As Integer
    Private _display As String
    Public Property Display() As String
        Get
            ' For example, a Department item holding "Sales" displays as "Dept - Sales", while an
            ' Employee item shows its text unchanged.
            If TypeID = IDType.Department Then
                Return "Dept - " & _display
            Else
                Return _display
            End If
        End Get
        Set(ByVal value As String)
            _display = value
        End Set
    End Property

    Public Enum IDType
        Department
        Employee
    End Enum

    Public Property TypeID() As IDType

    Sub New()

    End Sub

#Region "IDisposable Support"
    Private disposedValue As Boolean ' To detect redundant calls


    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
        End If
        Me.disposedValue = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
    End Sub
#End Region
End Class
