''' <summary>
''' The progress-bill links (ProgressBillingInvoices rows) of one invoice or one progress bill.
''' </summary>
Public Class ProgressBillInvoiceManager
    Inherits List(Of ProgressBillInvoice)
    Implements IDisposable

    Public Enum ID_Type
        InvoiceID
        ProgressBillID
    End Enum

    Dim db As New PelriNorDataContext(GetSQLConnectionString(120))

    Public Sub New(ByVal id As Integer, ByVal idType As ID_Type)
        Dim qry = From x In db.ProgressBillingInvoices
                  Where If(idType = ID_Type.InvoiceID, x.InvoiceID = id, x.ProgressBillID = id)
        For Each row In qry
            Add(New ProgressBillInvoice(row))
        Next
    End Sub

    ''' <summary>
    ''' A link never saved (id 0) is only taken out of the list.
    ''' </summary>
    Public Sub Delete(ByVal itm As ProgressBillInvoice)
        If itm.ProgressBillInvoiceID <> 0 Then
            db.ProgressBillingInvoices.DeleteOnSubmit(itm.ProgressBillingInvoiceTable)
            SubmitChanges(db)
        End If
        Remove(itm)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Clear()
        db.Dispose()
    End Sub
End Class
