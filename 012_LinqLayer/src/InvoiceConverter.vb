''' <summary>
''' Converts an invoice of the old format (no line items) by building its line items from its time
''' cards, with the invoice's own type and level of detail.
''' </summary>
Public Class InvoiceConverter
    Implements IDisposable

    Private ReadOnly _invoices As InvoiceManager

    Public Sub New(ByVal invoiceID As Integer)
        _invoices = New InvoiceManager(New List(Of Integer) From {invoiceID})
    End Sub

    Public Sub SaveToDatabase()
        For Each inv As Invoice In _invoices
            inv.ReCreateLineItems()
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _invoices.Dispose()
    End Sub
End Class
