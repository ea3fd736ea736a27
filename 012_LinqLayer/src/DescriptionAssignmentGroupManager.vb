''' <summary>
''' The statuses (assignments) of one project description in their sort order.
''' </summary>
Public Class DescriptionAssignmentGroupManager
    Inherits List(Of DescriptionAssignmentGroup)
    Implements IDisposable

    Public Sub New(ByVal projectDescriptionID As Integer)
        Using db As New PelriNorDataContext(GetSQLConnectionString(120))
            Dim qry = From x In db.tblProjectDescriptionStatusRelationships
                      Where x.fldProjectDescriptionID = projectDescriptionID
                      Order By x.fldSortOrder
            For Each row In qry
                Add(New DescriptionAssignmentGroup(row))
            Next
        End Using
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Clear()
    End Sub
End Class
