' Returns billable time cards filtered by invoice status, each row wrapped in a TimeCard. The
' first call while InitialLoad is True reuses the current context, and every later call refreshes
' it first.
Imports System.Web.UI.WebControls

Partial Public Class TimeCardManager
    Inherits IRefreshableList(Of TimeCard)

    Public Function FetchAllTimeCards(ByVal invoiced As InvoicedType) As List(Of TimeCard)
        If InitialLoad = False Then
            RefreshDataContext()
        End If
        InitialLoad = False
        Select Case invoiced
            Case InvoicedType.Invoiced
                Dim q = From x In db.tblTimeCards Where x.fldTimeCardInvoiced.GetValueOrDefault(False) = True And x.fldTimeCardBillable = True Select New TimeCard(x)
                Return q.ToList
            Case InvoicedType.Not_Invoiced
                ' A null invoiced flag reads as False here, so unflagged billable rows count as
                ' not invoiced.
                Dim q = From x In db.tblTimeCards Where x.fldTimeCardInvoiced.GetValueOrDefault(False) = False And x.fldTimeCardBillable = True Select New TimeCard(x)
                Return q.ToList
            Case InvoicedType.Dont_Care
                Dim q = From x In db.tblTimeCards Where x.fldTimeCardBillable.GetValueOrDefault(False) = True Select New TimeCard(x)
                Return q.ToList
            Case Else
                ' Any other InvoicedType value returns billable cards whatever their invoice
                ' status.
                Dim q = From x In db.tblTimeCards Where x.fldTimeCardBillable = True Select New TimeCard(x)
                Return q.ToList
        End Select
    End Function

End Class
