''' <summary>
''' Builds a fixed list of the five priority levels, 1 to 5. Each PriorityItem pairs a number with a
''' display label. Items are added in order, so index 0 holds priority 1.
''' </summary>
Public Class Priorities
    Inherits List(Of Priorities.PriorityItem)

    Public Sub New()
        For x = 1 To 5
            Add(New PriorityItem(x))
        Next
    End Sub

    Public Class PriorityItem
        Private i As Integer
        Private s As String

        Public ReadOnly Property description As String
            Get
                Select Case i
                    Case 1
                        Return "1 (Urgent)"
                    Case 2
                        Return "2 (Important)"
                    Case 3
                        Return "3 (Normal)"
                    Case 4
                        Return "4 (Below Normal)"
                    ' Any number other than 1 to 4, such as 0 or 6, gets the FYI label, while
                    ' value still returns the number that was passed in.
                    Case Else
                        Return "5 (FYI)"
                End Select
            End Get
        End Property

        Public ReadOnly Property value As Integer
            Get
                Return i
            End Get
        End Property

        Public Sub New(v As Integer)
            i = v
        End Sub
    End Class
End Class
