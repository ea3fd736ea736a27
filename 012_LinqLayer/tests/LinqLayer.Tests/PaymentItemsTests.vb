Imports Xunit

''' <summary>
''' A contact's payment items: its payments and credit memos, each with the invoices it paid.
''' </summary>
Public Class PaymentItemsTests

    <Fact>
    Public Sub ACreditMemoListsTheInvoicesItWasAppliedTo()
        StandIn.Use()
        Try
            Dim number As Integer = StandIn.NewID()
            Dim client As New tblContact With {.fldCompanyName = "Credited client", .fldCurrent = True}
            Using db As New PelriNorDataContext(StandIn.ConnectionString)
                db.tblContacts.InsertOnSubmit(client)
                db.SubmitChanges()
                Dim paid As New tblInvoice With {.fldInvoiceContactID = client.fldContactID, .fldInvoiceNumber = number, .fldInvoiceDate = #3/1/2024#, .fldInvoiceAmount = 100}
                Dim memo As New tblInvoice With {.fldInvoiceContactID = client.fldContactID, .fldInvoiceNumber = number + 1, .fldInvoiceDate = #3/2/2024#,
                    .fldInvoiceAmount = -40, .fldInvoiceTypeNewID = InvoiceManager.InvoiceType.Credit_Memo}
                db.tblInvoices.InsertAllOnSubmit({paid, memo})
                db.SubmitChanges()
                db.tblPaymentInvoices.InsertOnSubmit(New tblPaymentInvoice With {.fldPIInvoiceID = paid.fldInvoiceID, .fldPICreditMemoID = memo.fldInvoiceID, .fldPIAmount = 40, .fldPIDate = #3/2/2024#})
                db.SubmitChanges()
            End Using

            Dim items As New PaymentItemsManager(client.fldContactID)
            Assert.Equal(CStr(number), Assert.Single(items, Function(i) i.PaymentType = PaymentItems.PaymentItemType.CreditMemo).PaidInvoices)
        Finally
            Utility.ForceOverrideSQLConnectionString(Nothing)
        End Try
    End Sub

End Class
