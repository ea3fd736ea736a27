Imports Xunit

''' <summary>
''' Payments read back from the portal: the list they are shown in, and the payment made from one,
''' when one of a payment's invoices is not known here.
''' </summary>
Public Class PortalPaymentTests

    <Fact>
    Public Sub APaymentOnAnUnknownInvoiceIsListedButNotSavedWithoutItsApplications()
        StandIn.Use()
        Try
            Dim portalID As Integer = StandIn.NewID()
            Dim client As New tblContact With {.fldCompanyName = "Client", .fldCurrent = True}
            Using db As New PelriNorDataContext(StandIn.ConnectionString)
                db.tblContacts.InsertOnSubmit(client)
                db.SubmitChanges()
                db.tblInvoices.InsertOnSubmit(New tblInvoice With {.fldInvoiceContactID = client.fldContactID, .fldInvoiceNumber = 1001, .fldInvoiceDate = #3/5/2024#, .fldInvoiceAmount = 250, .Portal2ID = portalID})
                db.SubmitChanges()
            End Using
            Dim payment As New PortalPaymentUtility.PortalPayment With {.Id = portalID, .Amount = 150, .Source = "Card", .CreatedAt = #3/6/2024#, .IsPortal2Payment = True}
            payment.Applications.Add(New PortalPaymentUtility.PaymentInvoiceResponse With {.InvoiceId = portalID, .Amount = 100})
            payment.Applications.Add(New PortalPaymentUtility.PaymentInvoiceResponse With {.InvoiceId = portalID + 1, .Amount = 50})

            Dim listed = Assert.Single(PortalPaymentUtility.SetPaymentInfo(New List(Of PortalPaymentUtility.PortalPayment) From {payment}, Nothing))
            Assert.Equal(-1, PortalPaymentUtility.CreateOTPayment(payment, listed.OTInvoicesLinkedToPortalPayment))
            Assert.Equal(0, Utility.DCount("*", "tblPayment", "fldPaymentContactID = " & client.fldContactID))
        Finally
            Utility.ForceOverrideSQLConnectionString(Nothing)
        End Try
    End Sub

End Class
