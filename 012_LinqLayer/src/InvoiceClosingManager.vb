' Loads invoice closing rows into a list of InvoiceClosing items, either all of them or the one
' matching an ID, each built with a reference back to this manager. Inserts, updates and deletes
' go through the single data context the manager owns. Dispose releases only that context, not the
' items.
Imports PortalModels
Public Class InvoiceClosingManager
    Inherits List(Of InvoiceClosing)
    Implements IDisposable
    Implements IManagerObject(Of InvoiceClosing)
    Private db As New PelriNorDataContext(GetSQLConnectionString(120))

    Public Sub New()
        For Each i In From x In db.valTblInvoiceClosings
            Add(New InvoiceClosing(Me, i))
        Next
    End Sub

    Public Sub New(ByVal ID As Integer)
        For Each i In From x In db.valTblInvoiceClosings _
                    Where x.fldInvoiceClosingID = ID
            Add(New InvoiceClosing(Me, i))
        Next
    End Sub

    Public Function AddNew() As InvoiceClosing Implements IManagerObject(Of InvoiceClosing).AddNew

        Dim tbl As New InvoiceClosing(Me)
        Me.Add(tbl)

        Return tbl
    End Function

    ''' <summary>
    ''' Unlike the line item manager, there is no HasChanged check here: every call submits,
    ''' inserting first when ClosingID is 0.
    ''' </summary>
    Public Sub Save(ByVal closing As InvoiceClosing) Implements IManagerObject(Of InvoiceClosing).Save
        If closing.ClosingID() = 0 Then
            db.valTblInvoiceClosings.InsertOnSubmit(closing.ClosingTable)
        End If

        SubmitChanges(db)
    End Sub

    ''' <summary>
    ''' Submits once per item in the list, whether or not it changed.
    ''' </summary>
    Public Sub Save() Implements IManagerObject(Of InvoiceClosing).Save
        For Each h In Me
            Save(h)
        Next
    End Sub

    Public Sub Delete(ByVal closing As InvoiceClosing) Implements IManagerObject(Of InvoiceClosing).Delete
        ' A Nothing argument is ignored, and an unsaved closing is only removed from the list.
        If closing IsNot Nothing Then
            If closing.ClosingID <> 0 Then
                db.valTblInvoiceClosings.DeleteOnSubmit(closing.ClosingTable)
                SubmitChanges(db)
            End If

            Me.Remove(closing)
        End If
    End Sub

#Region "IDisposable Support"
    Private disposedValue As Boolean = False        ' To detect redundant calls

    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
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
