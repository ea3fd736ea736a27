' Wraps rows of the document–event relationship table and manages lists of them through a LINQ to
' SQL data context. DocEventRelationship holds one row and shows its nullable columns as plain
' values, and every setter raises HasChanged. DocEventRelationshipManager is a list of these
' wrappers loaded through its own PelriNorDataContext. It can load all rows, the rows of one
' document, or the rows of one event and type, and while loading it deletes rows that have a
' positive relation ID but no document ID. Callers use AddNew, set properties, then call Save or
' Delete; HasChanged and DocRelationID together decide what each save sends to the database.
Imports System.Data.SqlClient
Imports System.Runtime.CompilerServices

''' <summary>
''' The getters turn null columns into 0 or an empty string, so callers never get Nothing from the
''' ID or description properties. A DocRelationID of 0 is what the manager reads as a row that is
''' not yet stored.
''' </summary>
Public Class DocEventRelationship
    Implements IDisposable
#Region " IDisposable Support "
    Private disposedValue As Boolean = False        ' To detect redundant calls

    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                If DocumentEventRelationshipTable IsNot Nothing Then
                    DocumentEventRelationshipTable = Nothing
                End If
                If (_largeImage IsNot Nothing) Then
                    _largeImage.Dispose()
                    _largeImage = Nothing
                End If

                If (_smallImage IsNot Nothing) Then
                    _smallImage.Dispose()
                    _smallImage = Nothing
                End If
            End If
        End If
        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region
    ''' <summary>
    ''' Every property setter sets this flag, and only the manager's Save clears it. Writing fields
    ''' directly on DocumentEventRelationshipTable does not set it.
    ''' </summary>
    Private _HasChanged As Boolean = False
    Private _DocumentEventRelationship As tblDocumentEventRelationship
    Private _smallImage As Image
    Private _largeImage As Image

    ''' <summary>
    ''' HasChanged starts False here too, so an item from AddNew is not inserted by Save until at
    ''' least one property setter has run.
    ''' </summary>
    Public Sub New()
        _DocumentEventRelationship = New tblDocumentEventRelationship
    End Sub

    Public Sub New(ByVal tbl As tblDocumentEventRelationship)
        _DocumentEventRelationship = tbl
    End Sub

    Public Property DocumentEventRelationshipTable As tblDocumentEventRelationship
        Get
            Return _DocumentEventRelationship
        End Get
        Set(value As tblDocumentEventRelationship)
            _DocumentEventRelationship = value
        End Set
    End Property
    Public Property HasChanged() As Boolean
        Get
            Return _HasChanged
        End Get
        Set(value As Boolean)
            _HasChanged = value
        End Set
    End Property

    Public Property DocRelationID As Integer
        Get
            Return Utility.nz(_DocumentEventRelationship.fldDocRelationID, 0)
        End Get
        Set(value As Integer)
            _DocumentEventRelationship.fldDocRelationID = value
            HasChanged = True
        End Set
    End Property
    Public Property DocumentID As Integer
        Get
            Return Utility.nz(_DocumentEventRelationship.fldDocumentID, 0)
        End Get
        Set(value As Integer)
            _DocumentEventRelationship.fldDocumentID = value
            HasChanged = True
        End Set
    End Property
    Public Property EventID As Integer
        Get
            Return Utility.nz(_DocumentEventRelationship.fldEventID, 0)
        End Get
        Set(value As Integer)
            _DocumentEventRelationship.fldEventID = value
            HasChanged = True
        End Set
    End Property
    Public Property EventTypeID As Integer
        Get
            Return Utility.nz(_DocumentEventRelationship.fldEventTypeID, 0)
        End Get
        Set(value As Integer)
            _DocumentEventRelationship.fldEventTypeID = value
            HasChanged = True
        End Set
    End Property
    Public Property EventDesc As String
        Get
            Return Utility.nz(_DocumentEventRelationship.fldEventDesc, "")
        End Get
        Set(value As String)
            _DocumentEventRelationship.fldEventDesc = value
            HasChanged = True
        End Set

    End Property
    ''' <summary>
    ''' Returns Nothing when there is no row or no linked document. Otherwise it fetches a 32 by 32
    ''' icon for the document's file extension, with ".unk" passed as the fallback extension.
    ''' </summary>
    Public ReadOnly Property DocumentImage As Image
        Get
            If DocumentEventRelationshipTable Is Nothing Then Return Nothing
            If DocumentEventRelationshipTable.tblDocument Is Nothing Then Return Nothing
            Return DataStoreRepository.GetIconImage(DocumentEventRelationshipTable.tblDocument.fldDocumentFileExtension.IfNull(".unk"), New Size(32, 32))
        End Get
    End Property
    Public Function RelationshipExists()
        ' Builds the criteria from the two integer IDs; for example, DocumentID 5 and EventTypeID
        ' 2 give "fldDocumentID = 5 AND fldEventTypeID = 2". A null lookup result becomes 0
        ' through nz, so the result is True only when a matching row has a positive ID.
        Return CInt(Utility.nz(Utility.DLookup("fldDocRelationID", "tblDocumentEventRelationship", "fldDocumentID = " & DocumentID & " AND fldEventTypeID = " & EventTypeID), 0)) > 0
    End Function
End Class

Public Class DocEventRelationshipManager
    Inherits List(Of DocEventRelationship)
    Implements IDisposable, IManagerObject(Of DocEventRelationship)

#Region " IDisposable Support "
    Private disposedValue As Boolean = False        ' To detect redundant calls

    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        Dim db As Object
        If Not Me.disposedValue Then
            If disposing Then
                db = Me.LastOrDefault
                For Each itm In Me.ToList
                    itm.Dispose()
                Next
                Clear()
                ' The context is disposed after the items, because the items wrap rows that came
                ' from it.
                Me.db.Dispose()
                If db Is Nothing Then
                    db = Me.db
                End If
            End If
        End If
        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region


    Private db As PelriNorDataContext

    Public Sub New()
        db = New PelriNorDataContext(Utility.GetSQLConnectionString(120))
        Dim drr = db.tblDocumentEventRelationships
        For Each row In drr
            ' A row with a null or zero document ID and a positive relation ID is deleted at once,
            ' with one submit for each such row, and is not added to the list. For example,
            ' fldDocumentID Nothing with fldDocRelationID 7 deletes row 7.
            If (row.fldDocumentID.GetValueOrDefault(0) = 0) AndAlso (row.fldDocRelationID > 0) Then
                db.tblDocumentEventRelationships.DeleteOnSubmit(row)
                Utility.SubmitChanges(db)
            Else
                Dim cust = New DocEventRelationship(row)
                Me.Add(cust)
            End If
        Next
    End Sub
    ''' <summary>
    ''' A null fldDocumentID never equals the filter value. So the cleanup branch below can only
    ''' match rows here when documentID is 0.
    ''' </summary>
    Public Sub New(ByVal documentID As Integer)
        Db = New PelriNorDataContext(Utility.GetSQLConnectionString(120))
        Dim dr = From x In Db.tblDocumentEventRelationships
                 Where x.fldDocumentID = documentID
        For Each row In dr
            If (row.fldDocumentID.GetValueOrDefault(0) = 0) AndAlso (row.fldDocRelationID > 0) Then
                Db.tblDocumentEventRelationships.DeleteOnSubmit(row)
                Utility.SubmitChanges(Db)
            Else
                Dim cust = New DocEventRelationship(row)
                Add(cust)
            End If
        Next
    End Sub
    Public Sub New(ByVal eventID As Integer, ByVal eventType As Integer)
        Db = New PelriNorDataContext(Utility.GetSQLConnectionString(120))
        Dim dr As IQueryable(Of tblDocumentEventRelationship)
        ' For type 13 the first argument is compared with fldDocumentID instead of fldEventID, and
        ' the event type column is not filtered.
        If eventType = 13L Then
            dr = From x In Db.tblDocumentEventRelationships
                 Where x.fldDocumentID = eventID
        Else
            dr = From x In Db.tblDocumentEventRelationships
                 Where x.fldEventID = eventID AndAlso x.fldEventTypeID = eventType
        End If
        For Each row In dr
            If (row.fldDocumentID.GetValueOrDefault(0) = 0) AndAlso (row.fldDocRelationID > 0) Then
                Db.tblDocumentEventRelationships.DeleteOnSubmit(row)
                Utility.SubmitChanges(Db)
            Else
                Dim cust = New DocEventRelationship(row)
                Add(cust)
            End If
        Next
    End Sub
    ''' <summary>
    ''' The new wrapper is only added to the list; nothing reaches the database until Save.
    ''' </summary>
    Public Function AddNew() As DocEventRelationship Implements IManagerObject(Of DocEventRelationship).AddNew
        Dim _documentRel As New DocEventRelationship
        Add(_documentRel)
        Return _documentRel
    End Function
    Public Sub Save(ByVal r As DocEventRelationship) Implements IManagerObject(Of DocEventRelationship).Save
        If r.HasChanged Then
            ' An insert is queued only for an unsaved row (DocRelationID 0) that already has a
            ' document. With DocRelationID 0 and DocumentID 0 nothing is queued, yet HasChanged is
            ' still cleared. A stored row loaded by this context needs no insert, because its
            ' edits go out with the submit.
            If ((r.DocRelationID = 0) And (r.DocumentID > 0)) Then
                Db.tblDocumentEventRelationships.InsertOnSubmit(r.DocumentEventRelationshipTable)
            End If
            Utility.SubmitChanges(Db)
            r.HasChanged = False
        End If
    End Sub
    ''' <summary>
    ''' All inserts are queued first and then submitted in one call. Afterwards every item's flag is
    ''' cleared, including items whose insert was skipped.
    ''' </summary>
    Public Sub Save() Implements IManagerObject(Of DocEventRelationship).Save
        For Each r In Me
            If r.HasChanged Then
                If ((r.DocRelationID = 0) And (r.DocumentID > 0)) Then
                    Db.tblDocumentEventRelationships.InsertOnSubmit(r.DocumentEventRelationshipTable)
                End If
            End If
        Next
        Utility.SubmitChanges(Db)
        Me.ForEach(Sub(r) r.HasChanged = False)
    End Sub

    Public Sub Delete(ByVal r As DocEventRelationship) Implements IManagerObject(Of DocEventRelationship).Delete
        ' Only a stored row (nonzero DocRelationID) is deleted from the database. An unsaved row
        ' is just dropped from the list.
        If r.DocRelationID <> 0 Then
            db.tblDocumentEventRelationships.DeleteOnSubmit(r.DocumentEventRelationshipTable)
            Utility.SubmitChanges(Db)
        End If
        Remove(r)
    End Sub

End Class
