' Wraps rows of valTblProductLines in ProductLine objects and keeps them in a ProductLineManager
' list that reads, inserts, updates and deletes them through the shared db context. ProductLine
' exposes the row's columns as non-null properties and sets HasChanged whenever one is written.
' IsNew records whether the object was built empty rather than around a loaded row. The manager
' loads rows in Refresh and writes flagged items back in Save, which picks insert or update by a
' zero ID. It raises Added, Modified, Deleted or ListRefreshed events so listeners can follow the
' list.
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Data.Linq
Imports System.Data.Linq.Mapping
Imports System.Linq

Partial Public Class ProductLine
    Inherits ManagedDTO


#Region " Declarations "
    Public _valTblProductLinesTable As valTblProductLine
    Private _IsNew As Boolean
#End Region

#Region " Constructors "
    ''' <summary>
    ''' IsNew is held False while the fresh row is assigned, then set True. The row is attached to
    ''' db only when Save calls InsertOnSubmit, and HasChanged is set so Save writes it even if no
    ''' field is edited.
    ''' </summary>
    Public Sub New()
        IsNew = False
        ProductLinesTable = New valTblProductLine
        IsNew = True
        HasChanged = True
    End Sub

    ''' <summary>
    ''' Wraps a row already loaded from db, so IsNew stays False and a later Save raises Modified
    ''' rather than Added.
    ''' </summary>
    Public Sub New(ByVal plTable As valTblProductLine)
        IsNew = False
        ProductLinesTable = plTable
    End Sub
#End Region

#Region " Properties "
    Public Property ProductLinesTable() As valTblProductLine
        Get
            Return _valTblProductLinesTable
        End Get
        Set(ByVal value As valTblProductLine)
            _valTblProductLinesTable = value
        End Set
    End Property

    ''' <summary>
    ''' Is 0 for a row never stored, because ProductLineID falls back to 0 when the key is null.
    ''' </summary>
    Public Overrides ReadOnly Property Identity As Integer
        Get
            Return Me.ProductLineID
        End Get
    End Property

    Public Property IsNew As Boolean
        Get
            Return _IsNew
        End Get
        Set(value As Boolean)
            _IsNew = value
        End Set
    End Property

    Public Overrides Property DataSource As Object
        Get
            Return Me.ProductLinesTable
        End Get
        Set(value As Object)
            Me.ProductLinesTable = DirectCast(value, valTblProductLine)
        End Set
    End Property

    Public Property ProductLineID As Integer
        Get
            Return Utility.nz(Me._valTblProductLinesTable.fldProductLineID, 0)
        End Get
        Set(ByVal value As Integer)
            Me._valTblProductLinesTable.fldProductLineID = value
            HasChanged = True
        End Set
    End Property

    Public Property Description As String
        Get
            ' Maps to fldProductLine. It returns an empty string when no row is attached
            ' or the value is null.
            If (_valTblProductLinesTable Is Nothing) Then
                Return String.Empty
            Else
                Return Utility.nz(_valTblProductLinesTable.fldProductLine, "")
            End If
        End Get
        Set(ByVal value As String)
            _valTblProductLinesTable.fldProductLine = value
            HasChanged = True
        End Set
    End Property

    Public Property Current As Boolean
        Get
            Return Utility.nz(_valTblProductLinesTable.fldCurrent, False)
        End Get
        Set(value As Boolean)
            _valTblProductLinesTable.fldCurrent = value
            HasChanged = True
        End Set
    End Property

    Public ReadOnly Property HasData As Boolean
        Get
            ' Counts contacts whose first, second or third product line column holds this ID. With
            ' ID 7 the criteria reads fldProductLine1ID = 7 OR fldProductLine2ID = 7 OR
            ' fldProductLine3ID = 7, and any count above 0 yields True.
            Return Utility.nz(Utility.DLookup("COUNT(fldContactID)", "tblContacts", String.Format("fldProductLine1ID = {0} OR fldProductLine2ID = {0} OR fldProductLine3ID = {0}", Me.ProductLineID)), 0) > 0
        End Get
    End Property
#End Region

#Region "IDisposable Support"
    Protected Overrides Sub Dispose(disposing As Boolean)
        If (disposing) Then
            _valTblProductLinesTable = Nothing
        End If
        Me.disposedValue = True
    End Sub
#End Region

End Class

Partial Public Class ProductLineManager
    Inherits IRefreshableList(Of ProductLine)

    Sub New()
        ' When no product line ID can be looked up, the table is treated as empty and its identity
        ' seed is reset with DBCC CHECKIDENT before anything is loaded.
        If nz(DLookup("fldProductLineID", "valTblProductLines", ""), -1) = -1 Then RunSQL("DBCC CHECKIDENT ('valTblProductLines', RESEED , 1)")

        Refresh(False)
    End Sub

    ''' <summary>
    ''' Current True loads only rows flagged current; see Refresh for the filter.
    ''' </summary>
    Sub New(ByVal Current As Boolean)
        If nz(DLookup("fldProductLineID", "valTblProductLines", ""), -1) = -1 Then RunSQL("DBCC CHECKIDENT ('valTblProductLines', RESEED , 1)")

        Refresh(Current)
    End Sub

    Public Overrides Function AddNew() As ProductLine
        Dim pl As New ProductLine
        Add(pl)
        Return pl
    End Function

    Public Overrides Sub Save()
        For Each pl In Me
            If pl.HasChanged Then Save(pl)
        Next
    End Sub

    ''' <summary>
    ''' An ID of 0 marks a row not yet stored, so it is queued for insert; other changed rows are
    ''' already tracked by db and are written by SubmitChanges alone. IsNew is cleared afterwards so
    ''' a later save of the same item raises Modified.
    ''' </summary>
    Public Overrides Sub Save(pl As ProductLine)
        If pl.HasChanged Then
            'Check for new ID 
            If pl.ProductLineID = 0 Then db.valTblProductLines.InsertOnSubmit(pl.ProductLinesTable)

            SubmitChanges(db)
            If pl.IsNew Then RaiseAdded(pl) Else RaiseModified(pl)
            pl.IsNew = False
        End If
    End Sub

    ''' <summary>
    ''' Only rows with a positive ID exist in the database, and Deleted is raised before the row is
    ''' removed. The item leaves the list in either case.
    ''' </summary>
    Public Overrides Sub Delete(pl As ProductLine)
        If pl.ProductLineID > 0 Then
            RaiseDeleted(pl)
            db.valTblProductLines.DeleteOnSubmit(pl.ProductLinesTable)
            SubmitChanges(db)
        End If
        MyBase.Remove(pl)
    End Sub

    Public Overloads Sub Refresh(ByVal Current As Boolean, Optional ByVal Reload As Boolean = False)
        Me.Clear()
        ' KeepChanges reloads database values but keeps local edits that have not yet been
        ' submitted.
        If Reload Then db.Refresh(System.Data.Linq.RefreshMode.KeepChanges, db.valTblProductLines)
        ' Rows come in fldProductLine order. With Current False every row is added; with Current
        ' True only rows whose fldCurrent is True are added.
        For Each pl In (From x In db.valTblProductLines Order By x.fldProductLine)
            If If(Current = False, True, pl.fldCurrent) Then Add(New ProductLine(pl))
        Next
        RaiseListRefreshed(Me.GetType)
    End Sub

    Public Overrides Sub RefreshItem(itemID As Integer)
        ' An item not yet in the list is fetched by key and appended if the row exists; an item
        ' already present is reloaded in place.
        Dim itm = FirstOrDefault(itemID)
        If itm Is Nothing Then
            Dim pl = (From a In db.valTblProductLines Where a.fldProductLineID = itemID).FirstOrDefault
            If pl IsNot Nothing Then MyBase.Add(New ProductLine(pl))
        Else
            RefreshItem(itm)
        End If


    End Sub

    Public Overrides Sub RefreshItem(itm As ProductLine)
        ' OverwriteCurrentValues replaces unsaved edits with the database values, so HasChanged is
        ' reset and Save() passes over the item.
        db.Refresh(System.Data.Linq.RefreshMode.OverwriteCurrentValues, itm.ProductLinesTable)
        itm.HasChanged = False
    End Sub
End Class
