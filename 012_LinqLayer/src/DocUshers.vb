''' <summary>
''' Wraps rows of the DocumentReviewRelationships table, each linking a review to a document, and
''' manages them as a list tied to one data context. DocReviewRelationship holds one row plus a
''' HasChanged flag that its ID, ReviewID and DocumentID setters raise. DocReviewRelationshipManager
''' loads wrappers for every row or for one review or document, and queues inserts and deletes on
''' its own context. After saving a changed wrapper or deleting a stored one, it updates the
''' activity list entry of the linked DocumentReview. DocumentHistoryTypes is a separate fixed list
''' pairing history codes 1 to 17 with display text.
''' </summary>
Public Class DocReviewRelationship
    Implements IDisposable

    ''' <summary>
    ''' A fresh wrapper owns a new empty row and starts as changed, so the manager's Save inserts it
    ''' even if no property is ever set.
    ''' </summary>
    Public Sub New()
        _DocumentReviewRelationshipsTable = New DocumentReviewRelationship
        HasChanged = True
    End Sub
    ''' <summary>
    ''' Wrapping an existing row leaves HasChanged False, so loaded rows are not resubmitted until
    ''' one of the setters is called.
    ''' </summary>
    Public Sub New(tbl As DocumentReviewRelationship)
        _DocumentReviewRelationshipsTable = tbl
    End Sub
    Private _HasChanged = False
    Private _DocumentReviewRelationshipsTable As DocumentReviewRelationship
    Public Property DocumentReviewRelationshipsTable As DocumentReviewRelationship
        Get
            Return _DocumentReviewRelationshipsTable
        End Get
        Set(value As DocumentReviewRelationship)
            _DocumentReviewRelationshipsTable = value
        End Set
    End Property

    Public Property HasChanged As Boolean
        Get
            Return _HasChanged
        End Get
        Set(value As Boolean)
            _HasChanged = value
        End Set
    End Property

    Public Property ID As Integer
        Get
            Return nz(_DocumentReviewRelationshipsTable.ID, 0)
        End Get
        Set(value As Integer)
            _DocumentReviewRelationshipsTable.ID = value
            HasChanged = True
        End Set
    End Property

    Public Property ReviewID As Integer
        Get
            Return nz(_DocumentReviewRelationshipsTable.ReviewID, 0)
        End Get
        Set(value As Integer)
            _DocumentReviewRelationshipsTable.ReviewID = value
            HasChanged = True
        End Set
    End Property

    Public Property DocumentID As Integer
        Get
            Return nz(_DocumentReviewRelationshipsTable.DocumentID, 0)
        End Get
        Set(value As Integer)
            _DocumentReviewRelationshipsTable.DocumentID = value
            HasChanged = True
        End Set
    End Property

    ''' <summary>
    ''' Queries the database by the current ReviewID and DocumentID, not by this row's ID, so it
    ''' reports whether any stored row links the same pair; it is true only when nz of the looked-up
    ''' ID with 0 is above zero.
    ''' </summary>
    Public Function RelationshipExists()
        Return nz(DLookup("ID", "DocumentReviewRelationships", "ReviewID = " & ReviewID & " AND DocumentID = " & DocumentID), 0) > 0
    End Function

    ' To detect redundant calls
    Private disposedValue As Boolean

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                ' Disposing only drops the reference to the row, and after that the wrapper's
                ' column-backed properties have no row to read.
                If DocumentReviewRelationshipsTable IsNot Nothing Then
                    DocumentReviewRelationshipsTable = Nothing
                End If
            End If
        End If
        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
End Class
''' <summary>
''' Every wrapper this manager loads comes from the single data context created in its constructor,
''' and Save and Delete queue their work on that same context.
''' </summary>
Public Class DocReviewRelationshipManager
    Inherits List(Of DocReviewRelationship)
    Implements IDisposable
    Implements IManagerObject(Of DocReviewRelationship)
    Private db As PelriNorDataContext
    Sub New()
        db = New PelriNorDataContext(GetSQLConnectionString(120))
        ' Wraps every relationship row without marking any of them changed.
        For Each rr In From x In db.DocumentReviewRelationships
            Add(New DocReviewRelationship(rr))
        Next
    End Sub
    Public Enum DocReviewIDType
        ReviewID
        DocumentID
    End Enum
    ''' <summary>
    ''' Loads only the rows whose ReviewID or DocumentID equals ID; any Type other than ReviewID
    ''' filters on DocumentID.
    ''' </summary>
    Sub New(ByVal ID As Integer, ByVal Type As DocReviewIDType)
        db = New PelriNorDataContext(GetSQLConnectionString(120))
        If Type = DocReviewIDType.ReviewID Then
            For Each rr In db.DocumentReviewRelationships.Where(Function(x) x.ReviewID = ID)
                Add(New DocReviewRelationship(rr))
            Next
        Else
            For Each rr In db.DocumentReviewRelationships.Where(Function(x) x.DocumentID = ID)
                Add(New DocReviewRelationship(rr))
            Next
        End If

    End Sub
    ''' <summary>
    ''' The new wrapper is only added to this list; its row reaches the database when Save runs,
    ''' because its ID is 0 and HasChanged is True.
    ''' </summary>
    Public Function AddNew() As DocReviewRelationship Implements IManagerObject(Of DocReviewRelationship).AddNew
        Dim rr As New DocReviewRelationship

        Add(rr)
        Return rr
    End Function

    Public Sub Save(ByVal r As DocReviewRelationship) Implements IManagerObject(Of DocReviewRelationship).Save
        ' Unchanged wrappers are skipped entirely, including the activity-list step. HasChanged is
        ' cleared afterwards, so saving the same wrapper again without a change skips it.
        If r.HasChanged Then
            ' An ID of 0 means the row was never stored, so it is queued for insert; a changed row
            ' that is already stored is written by the same submit.
            If r.ID = 0 Then
                db.DocumentReviewRelationships.InsertOnSubmit(r.DocumentReviewRelationshipsTable) 'collecting phase
            End If
            SubmitChanges(db)
            ' The review is reached through the relationship row's tblDocumentReview after the
            ' submit; a completed review has its activity list event completed, and any other
            ' review has one created.
            Dim rev As DocumentReview = New DocumentReview(r.DocumentReviewRelationshipsTable.tblDocumentReview)

            If rev.Completed = False Then
                Utility.CreateActivityListEvent(rev, False, Nothing)
            Else
                CompleteActivityListEvent(rev, False, Nothing)
            End If
            r.HasChanged = False

        End If

    End Sub
    Public Sub Save() Implements IManagerObject(Of DocReviewRelationship).Save
        For Each r In Me
            Save(r)
        Next
    End Sub
    Public Sub Delete(ByVal r As DocReviewRelationship) Implements IManagerObject(Of DocReviewRelationship).Delete

        ' A wrapper with ID 0 was never inserted, so nothing is queued or submitted for it, but it
        ' is still removed from this list below.
        If r.ID <> 0 Then
            db.DocumentReviewRelationships.DeleteOnSubmit(r.DocumentReviewRelationshipsTable)
            DeleteActivityListEvent(New DocumentReview(r.DocumentReviewRelationshipsTable.tblDocumentReview), False, Nothing)
            SubmitChanges(db)

        End If

        Remove(r)
    End Sub
    ' To detect redundant calls
    Private disposedValue As Boolean

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                ' Each wrapper is disposed before the list is emptied and the data context is
                ' disposed, so the manager cannot save or delete afterwards.
                For Each a In Me
                    a.Dispose()
                Next
                Clear()
                db.Dispose()

            End If
        End If
        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
End Class
Public Class DocumentHistoryTypes
    Inherits List(Of HistoryTypes)

    Public Sub New()
        ' Builds one entry per history code, from 1 through 17 in ascending order.
        For v As Integer = 1 To 17

            Me.Add(New HistoryTypes(v))

        Next

    End Sub

    Public Class HistoryTypes
        Private i As Integer, s As String

        Public ReadOnly Property Value As Integer
            Get
                Return i
            End Get
        End Property
        Public ReadOnly Property Description As String
            Get
                ' Any code outside 1 to 17 matches no Case, so the getter ends without a Return
                ' and yields Nothing.
                Select Case i
                    Case = 1
                        Return "Created"
                    Case = 2
                        Return "Modified"
                    Case = 3
                        Return "Accessed"
                    Case = 4
                        Return "Emailed"
                    Case = 5
                        Return "Printed"
                    Case = 6
                        Return "Deleted"
                    Case = 7
                        Return "Profile Viewed"
                    Case = 8
                        Return "Profile Changed"
                    Case = 9
                        Return "Removed"
                    Case = 10
                        Return "Copied"
                    Case = 11
                        Return "Added"
                    Case = 12
                        Return "File Name Changed"
                    Case = 13
                        Return "Archived"
                    Case = 14
                        Return "Client Portal Upload"
                    Case = 15
                        Return "Client Portal Download"
                    Case = 16
                        Return "Reviewed"
                    Case = 17
                        Return "Sent to portal"


                End Select



            End Get
        End Property
        Public Sub New(ByVal v As Integer)
            i = v

        End Sub
    End Class


End Class
