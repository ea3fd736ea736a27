' Loads the archived line items of one invoice into a list, each wrapped in InvLineItemArchive,
' using a data context the manager creates and keeps for its lifetime. The three constructors
' narrow the query step by step: invoice only, then line item type and level of detail, then an
' exact TimeCardIDs match. Save and Delete submit through that same context. Dispose disposes the
' items, empties the list and then disposes the context.
Imports System.Linq.Expressions
Imports PortalModels
Public Class InvLineItemArchiveManager
    Inherits List(Of InvLineItemArchive)
    Implements IDisposable
    Implements IManagerObject(Of InvLineItemArchive)

    ''' <summary>
    ''' There is one context per manager. It must outlive every save and delete on these items, so
    ''' it is disposed only in Dispose.
    ''' </summary>
    Private db As New PelriNorDataContext(GetSQLConnectionString(120))

    ''' <summary>
    ''' Kept so AddNew creates items for the same invoice.
    ''' </summary>
    Private InvID As Integer

    Sub New(ByVal InvoiceID As Integer)
        Dim qry = From x In db.InvoiceLineItemsArchives _
                Where x.InvoiceID = InvoiceID

        InvID = InvoiceID

        For Each itm In qry
            Me.Add(New InvLineItemArchive(itm))
        Next
    End Sub
    Sub New(ByVal InvoiceID As Integer, ByVal InvoiceType As InvoiceManager.InvoiceType, ByVal LevelOfDetail As InvoiceManager.InvoiceDetailLevel)
        Dim qry = From x In db.InvoiceLineItemsArchives _
                Where x.InvoiceID = InvoiceID AndAlso x.LineItemTypeID = InvoiceType AndAlso x.LevelOfDetail = LevelOfDetail

        InvID = InvoiceID

        For Each itm In qry
            Me.Add(New InvLineItemArchive(itm))
        Next
    End Sub
    ''' <summary>
    ''' TimeCardIDs is compared as a whole string, so the same IDs in another order or with other
    ''' spacing do not match.
    ''' </summary>
    Sub New(ByVal InvoiceID As Integer, ByVal InvoiceType As InvoiceManager.InvoiceType, ByVal LevelOfDetail As InvoiceManager.InvoiceDetailLevel, ByVal TimeCardIDs As String)
        Dim qry = From x In db.InvoiceLineItemsArchives _
                Where x.InvoiceID = InvoiceID AndAlso x.LineItemTypeID = InvoiceType AndAlso x.LevelOfDetail = LevelOfDetail AndAlso x.TimeCardIDs = TimeCardIDs

        InvID = InvoiceID

        For Each itm In qry
            Me.Add(New InvLineItemArchive(itm))
        Next
    End Sub
    Public Function AddNew() As InvLineItemArchive Implements IManagerObject(Of InvLineItemArchive).AddNew
        Dim itm As New InvLineItemArchive(InvID)
        Me.Add(itm)
        Return itm
    End Function
    ''' <summary>
    ''' Unchanged items are skipped, and each changed item is submitted separately.
    ''' </summary>
    Public Sub Save() Implements IManagerObject(Of InvLineItemArchive).Save
        For Each itm In Me
            If itm.HasChanged Then
                Save(itm)
            End If
        Next
    End Sub
    Public Sub Save(ByVal itm As InvLineItemArchive) Implements IManagerObject(Of InvLineItemArchive).Save
        If itm.HasChanged Then

            ' A zero LineItemID means the row was never stored, so it is queued for insert. Rows
            ' loaded by the constructors are already tracked by db.
            If itm.LineItemID = 0 Then
                db.InvoiceLineItemsArchives.InsertOnSubmit(itm.InvoiceLineItemsArchiveTable)
            End If

            SubmitChanges(db)
        End If
    End Sub
    Public Sub Delete(ByVal itm As InvLineItemArchive) Implements IManagerObject(Of InvLineItemArchive).Delete
        ' An unsaved item has no row to delete, so it is only removed from the list.
        If itm.LineItemID <> 0 Then
            db.InvoiceLineItemsArchives.DeleteOnSubmit(itm.InvoiceLineItemsArchiveTable)
            SubmitChanges(db)
        End If
        Me.Remove(itm)
    End Sub

#Region "IDisposable Support"
    Private disposedValue As Boolean = False        ' To detect redundant calls

    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then

                For Each i In Me
                    i.Dispose()
                Next

                Me.Clear()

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
#End Region

End Class
