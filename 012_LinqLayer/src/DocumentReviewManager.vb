''' <summary>
''' Document reviews (tblDocumentReviews): every review, or one review for one employee (-1: any
''' employee).
''' </summary>
Public Class DocumentReviewManager
    Inherits List(Of DocumentReview)
    Implements IDisposable

    Dim db As New PelriNorDataContext(GetSQLConnectionString(120))

    Public Sub New()
        For Each row In db.tblDocumentReviews
            Add(New DocumentReview(row))
        Next
    End Sub

    Public Sub New(ByVal documentReviewID As Integer, ByVal employeeID As Integer)
        For Each row In From x In db.tblDocumentReviews
                        Where x.fldDocumentReviewID = documentReviewID AndAlso (employeeID = -1 OrElse x.fldEmployeeID = employeeID)
            Add(New DocumentReview(row))
        Next
    End Sub

    ''' <summary>
    ''' A new review (id 0) is inserted; the change is submitted at once.
    ''' </summary>
    Public Sub Save(ByVal review As DocumentReview)
        If review.DocumentReviewID = 0 Then db.tblDocumentReviews.InsertOnSubmit(review.DocumentReviewsTable)
        SubmitChanges(db)
        review.HasChanged = False
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Clear()
        db.Dispose()
    End Sub
End Class
