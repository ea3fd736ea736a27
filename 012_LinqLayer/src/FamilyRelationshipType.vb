''' <summary>
''' Wraps a valTblFamilyRelationship row as a relationship type, with a HasChanged flag that decides
''' whether it is written, and FamilyRelationshipTypeManager holds a list of these over its own data
''' context. The manager loads either all rows or only current ones when it is constructed. Save
''' submits only entries flagged HasChanged, inserting those whose id is still 0, and Delete submits
''' a delete only for rows that already have an id. Disposing the manager disposes each entry and
''' then the context, so neither should be used afterwards.
''' </summary>
Public Class FamilyRelationshipType
    Implements IDisposable

    Private _valTblFamilyRelationshipsTable As valTblFamilyRelationship
    Public Property HasChanged() As Boolean = False

    Public Sub New()
        FamilyRelationshipsTable = New valTblFamilyRelationship
        ' New entries start flagged so that the manager's Save inserts them even if no property is
        ' ever set.
        HasChanged = True
    End Sub

    Public Sub New(ByVal tbl As valTblFamilyRelationship)
        ' Wrapped existing rows start unflagged and are written only after a description or
        ' Current edit.
        FamilyRelationshipsTable = tbl
    End Sub

    Public Property FamilyRelationshipsTable() As valTblFamilyRelationship
        Get
            Return _valTblFamilyRelationshipsTable
        End Get
        Set(value As valTblFamilyRelationship)
            _valTblFamilyRelationshipsTable = value
        End Set
    End Property

    Public Property FamilyRelationID() As Integer
        Get
            Return (nz(_valTblFamilyRelationshipsTable.fldFamilyRelationID, 0))
        End Get
        Set(ByVal value As Integer)
            ' Setting the id does not flag the entry as changed.
            _valTblFamilyRelationshipsTable.fldFamilyRelationID = value
        End Set
    End Property

    Public Property FamilyRelationDesc() As String
        Get
            Return nz(_valTblFamilyRelationshipsTable.fldFamilyRelationDesc, "")
        End Get
        Set(ByVal value As String)
            _valTblFamilyRelationshipsTable.fldFamilyRelationDesc = value
            HasChanged = True
        End Set
    End Property

    Public Property Current As Boolean
        Get
            ' A null fldCurrent reads as False.
            Return CBool(nz(_valTblFamilyRelationshipsTable.fldCurrent, False))
        End Get
        Set(value As Boolean)
            _valTblFamilyRelationshipsTable.fldCurrent = value
            HasChanged = True
        End Set
    End Property

    Public ReadOnly Property IsInUse As Boolean
        Get
            Dim inUse As Boolean = False
            Using ctx As New PelriNorDataContext(GetSQLConnectionString(120))
                ' Usage is matched by id against the relationship type of family info records,
                ' queried in a separate short-lived context.
                inUse = (From x As tblFamilyInfo In ctx.tblFamilyInfos
                         Where x.fldRelationshipTypeID = Me.FamilyRelationID).Count > 0
            End Using
            Return inUse
        End Get
    End Property

    Private disposedValue As Boolean
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not disposedValue Then
            If disposing Then
                FamilyRelationshipsTable = Nothing
            End If
        End If
        disposedValue = True
    End Sub
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
End Class
Public Class FamilyRelationshipTypeManager
    Inherits List(Of FamilyRelationshipType)
    Implements IDisposable
    Implements IManagerObject(Of FamilyRelationshipType)

    Dim db As New PelriNorDataContext(GetSQLConnectionString(120))

    Public Sub New()
        For Each FamilyRelationship In (From x In db.valTblFamilyRelationships Select x)
            Me.Add(New FamilyRelationshipType(FamilyRelationship))
        Next
    End Sub

    Public Sub New(ByVal Current As Boolean)
        For Each FamilyRelationship In (From x In db.valTblFamilyRelationships Select x)
            ' With Current False every row is added; with Current True only rows whose fldCurrent
            ' is True, a null counting as False.
            If Not Current Or nz(FamilyRelationship.fldCurrent, False) Then
                Me.Add(New FamilyRelationshipType(FamilyRelationship))
            End If
        Next
    End Sub

    Public Function AddNew() As FamilyRelationshipType Implements IManagerObject(Of FamilyRelationshipType).AddNew
        Dim pn As New FamilyRelationshipType
        Me.Add(pn)
        Return pn
    End Function

    Public Sub Save() Implements IManagerObject(Of FamilyRelationshipType).Save
        For Each fr In Me
            ' Unflagged entries are skipped here, and the single-entry Save checks the flag again.
            If fr.HasChanged Then Me.Save(fr)
        Next
    End Sub

    Public Sub Save(rel As FamilyRelationshipType) Implements IManagerObject(Of FamilyRelationshipType).Save
        If rel.HasChanged Then
            ' An id of 0 marks a row never stored, so it is queued for insert before the submit;
            ' other flagged rows are submitted as updates.
            If rel.FamilyRelationID = 0 Then
                db.valTblFamilyRelationships.InsertOnSubmit(rel.FamilyRelationshipsTable)
            End If
            SubmitChanges(db)
        End If
    End Sub

    Public Sub Delete(rel As FamilyRelationshipType) Implements IManagerObject(Of FamilyRelationshipType).Delete
        ' Entries with id 0 were never stored, so they are only removed from the list.
        If rel.FamilyRelationID <> 0 Then
            db.valTblFamilyRelationships.DeleteOnSubmit(rel.FamilyRelationshipsTable)
            SubmitChanges(db)
        End If
        Me.Remove(rel)
    End Sub

    Private disposedValue As Boolean = False        ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                Dim ctx As Object = Me.LastOrDefault
                ' Each entry is disposed, which drops its table reference, before the list is
                ' cleared; the context is disposed last.
                For Each e In Me
                    e.Dispose()
                Next
                Me.Clear()
                db.Dispose()
                If ctx Is Nothing Then
                    ctx = db
                End If
            End If
        End If
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "
    ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
