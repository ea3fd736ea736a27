' Keeps an in-memory list of access-relation wrappers in step with the DocAccessRelations table
' through the shared db context. The constructor loads every row, highest AccessTypeID first.
' AddNew only adds to the list; a record reaches the table when Save inserts it (ID 0) or submits
' its edits, after which Added or Modified is raised and HasChanged is cleared. Delete and the
' RefreshItem overloads keep the list and the table aligned.
Partial Public Class DocAccessRelationsManager 
    Inherits IRefreshableList(Of DocAccessRelations)
    Implements ILockableManager(Of DocAccessRelations)

    ''' <summary>
    ''' Lets callers holding the ILockableManager interface add through the list's own Add.
    ''' </summary>
    Private Sub ILockableManager_Add(item As DocAccessRelations) Implements ILockableManager(Of DocAccessRelations).Add
        Add(item)
    End Sub

    
     Private _iseditable As Boolean = False
#Region " Public Overrides "
    Public Sub New()
        For Each relation In (From x In db.DocAccessRelations
                           Order By x.AccessTypeID Descending)

            Dim newRecord As New DocAccessRelations(relation)
            Me.Add(newRecord)
        Next

    End Sub

    Public Property IsEditable As Boolean
        Get
            Return _iseditable
        End Get
        Set(value As Boolean)
            _iseditable = value
        End Set
    End Property

    Public Overrides Function AddNew() As DocAccessRelations
        Dim newItm As New DocAccessRelations
        Add(newItm)
        Return newItm
    End Function

    Public Overrides Sub Save(ByVal d As DocAccessRelations)
        ' Read before submitting, so an ID of 0 still marks the record as new and Added rather
        ' than Modified is raised.
        Dim isPostDb As Boolean = d.DocAccessRelationID = 0
        If d.HasChanged Then
            If d.DocAccessRelationID = 0 Then
                db.DocAccessRelations.InsertOnSubmit(d.DocAccessRelationTable)
            End If
            Utility.SubmitChanges(db)
            If isPostDb Then RaiseAdded(d) Else RaiseModified(d)
            If d.HasChanged Then d.HasChanged = False
        End If
    End Sub

    Public Overrides Sub Save()
        ' Submits once per changed item rather than in one batch; unchanged items are skipped and
        ' raise no event.
        For Each itm In Me
            If itm.HasChanged Then
                Dim isPostDb As Boolean = itm.DocAccessRelationID = 0
                If itm.DocAccessRelationID = 0 Then
                    db.DocAccessRelations.InsertOnSubmit(itm.DocAccessRelationTable)
                End If
                Utility.SubmitChanges(db)
                If isPostDb Then RaiseAdded(itm) Else RaiseModified(itm)
                If itm.HasChanged Then itm.HasChanged = False
            End If
        Next
    End Sub

    Public Overrides Sub Delete(ByVal d As DocAccessRelations)
        ' A nonzero ID converts to True, so only stored records are deleted from the table, with
        ' Deleted raised first; a never-saved record is just dropped from the list below.
        If d.DocAccessRelationID Then
            RaiseDeleted(d)
            db.DocAccessRelations.DeleteOnSubmit(d.DocAccessRelationTable)
            Utility.SubmitChanges(db)
        End If
        Me.Remove(d)
    End Sub

    Public Overrides Sub RefreshItem(itemID As Integer)
        ' If the ID is not in the list, the row is fetched from the table and added; if the table
        ' lacks it too, nothing changes.
        Dim relation As DocAccessRelations = Me.FirstOrDefault(itemID)
        If relation Is Nothing Then
            Dim dbRelation As DocAccessRelation = db.DocAccessRelations.FirstOrDefault(Function(x) x.DocAccessRelationID = itemID)
            If dbRelation IsNot Nothing Then
                Me.Add(New DocAccessRelations(dbRelation))
            End If
        Else
            RefreshItem(relation)
        End If
    End Sub

    Public Overrides Sub RefreshItem(itm As DocAccessRelations)
        ' Overwrites the wrapped row with the table's values, discarding unsaved edits, so the
        ' change flag is reset.
        db.Refresh(System.Data.Linq.RefreshMode.OverwriteCurrentValues, itm.DocAccessRelationTable)
        itm.HasChanged = False
    End Sub
#End Region

End Class 
