''' <summary>
''' A debit memo: an invoice row with a negative invoice number, tied to the invoice it adjusts.
''' Payment.GetDebitMemos reads them through the payment's tblPaymentInvoice rows.
''' </summary>
Public Class DebitMemo
    Public Property InvoiceTable As tblInvoice

    Private Sub New(ByVal tbl As tblInvoice)
        InvoiceTable = tbl
    End Sub

    ''' <summary>
    ''' Nothing when no invoice row has the id.
    ''' </summary>
    Public Shared Function GetMemo(ByVal debitMemoID As Integer) As DebitMemo
        Using ctx As New PelriNorDataContext(GetSQLConnectionString(120))
            Dim tbl = ctx.tblInvoices.FirstOrDefault(Function(x) x.fldInvoiceID = debitMemoID)
            If tbl Is Nothing Then Return Nothing
            Return New DebitMemo(tbl)
        End Using
    End Function
End Class
