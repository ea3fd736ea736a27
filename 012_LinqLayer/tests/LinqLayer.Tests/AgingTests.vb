Imports Xunit

''' <summary>
''' Aging: a contact's open balance by invoice age (0-30, 31-60, 61-90, over 90 days), less the payments
''' applied to each invoice; invoices print it as the previous balance.
''' </summary>
Public Class AgingTests

    <Fact>
    Public Sub OpenInvoicesFallIntoBucketsByAge()
        StandIn.Use()
        Try
            Dim client As New tblContact With {.fldCompanyName = "Aged client", .fldCompanyID = 0}
            Using db As New PelriNorDataContext(StandIn.ConnectionString)
                db.tblContacts.InsertOnSubmit(client)
                db.SubmitChanges()
                Dim invoice = Function(daysOld As Integer, amount As Double) New tblInvoice With {
                    .fldInvoiceContactID = client.fldContactID, .fldInvoiceDate = Date.Today.AddDays(-daysOld),
                    .fldInvoiceAmount = amount, .fldInvoiceStatusID = InvoiceManager.InvoiceStatus.Final}
                Dim old = invoice(45, 50)
                db.tblInvoices.InsertAllOnSubmit({invoice(3, 100), old, invoice(120, 10)})
                Dim payment As New tblPayment With {.fldPaymentContactID = client.fldContactID, .fldPaymentAmount = 20, .fldPaymentDate = Date.Today}
                db.tblPayments.InsertOnSubmit(payment)
                db.SubmitChanges()
                db.tblPaymentInvoices.InsertOnSubmit(New tblPaymentInvoice With {.fldPIInvoiceID = old.fldInvoiceID, .fldPIPaymentID = payment.fldPaymentID, .fldPIAmount = 20, .fldPIDate = Date.Today})
                db.SubmitChanges()
            End Using

            Using aging As New Aging(client.fldContactID)
                Assert.Equal({100.0, 30.0, 0.0, 10.0}, {aging.Aging0to30, aging.Aging31to60, aging.Aging61to90, aging.AgingOver90})
            End Using
        Finally
            Utility.ForceOverrideSQLConnectionString(Nothing)
        End Try
    End Sub

    <Fact>
    Public Sub AnUnappliedPaymentIsCreditedInTheOpeningBalance()
        StandIn.Use()
        Try
            Dim companyID As Integer = StandIn.NewID()
            Dim client As New tblContact With {.fldCompanyName = "Credited client", .fldCompanyID = companyID}
            Using db As New PelriNorDataContext(StandIn.ConnectionString)
                db.tblMyCompanyInfos.InsertOnSubmit(New tblMyCompanyInfo With {.fldCompanyID = companyID, .fldIncludeCredits = True})
                db.tblContacts.InsertOnSubmit(client)
                db.SubmitChanges()
                Dim invoice As New tblInvoice With {.fldInvoiceContactID = client.fldContactID, .fldInvoiceDate = #3/1/2024#, .fldInvoiceAmount = 500,
                    .fldInvoiceDiscount = 0, .fldFinanceChargeAmount = 0, .fldInvoiceStatusID = InvoiceManager.InvoiceStatus.Final}
                Dim applied As New tblPayment With {.fldPaymentContactID = client.fldContactID, .fldPaymentAmount = 300, .fldPaymentDate = #3/5/2024#}
                db.tblInvoices.InsertOnSubmit(invoice)
                db.tblPayments.InsertAllOnSubmit({applied, New tblPayment With {.fldPaymentContactID = client.fldContactID, .fldPaymentAmount = 40, .fldPaymentDate = #3/6/2024#}})
                db.SubmitChanges()
                db.tblPaymentInvoices.InsertOnSubmit(New tblPaymentInvoice With {.fldPIInvoiceID = invoice.fldInvoiceID, .fldPIPaymentID = applied.fldPaymentID, .fldPIAmount = 300, .fldPIDate = #3/5/2024#})
                db.SubmitChanges()
            End Using

            Using invoices As New InvoiceManager(client.fldContactID)
                Assert.Equal(160.0, invoices.CalculateBeginningBalance(#3/31/2024#, client.fldContactID))
            End Using
        Finally
            Utility.ForceOverrideSQLConnectionString(Nothing)
        End Try
    End Sub

    <Fact>
    Public Sub ALateChargeShowsTheOverdueInvoicesAmountDue()
        StandIn.Use()
        Try
            Dim client As New tblContact With {.fldCompanyName = "Late client", .fldCompanyID = 0}
            Dim invoice As New tblInvoice With {.fldInvoiceDate = #4/30/2024#, .fldInvoiceStatusID = InvoiceManager.InvoiceStatus.In_Process}
            Using db As New PelriNorDataContext(StandIn.ConnectionString)
                db.tblContacts.InsertOnSubmit(client)
                db.SubmitChanges()
                invoice.fldInvoiceContactID = client.fldContactID
                db.tblInvoices.InsertOnSubmit(invoice)
                db.SubmitChanges()
                db.tblInvoiceLateCharges.InsertOnSubmit(New tblInvoiceLateCharge With {.InvoiceID = invoice.fldInvoiceID, .InvoiceContactID = client.fldContactID,
                    .LateInvoiceChargeableAmount = 500, .LateFeeAmount = 7.5, .LateInvoiceDate = #3/1/2024#, .LateFeeAssessDate = #4/30/2024#})
                db.SubmitChanges()
            End Using

            Using invoices As New InvoiceManager(client.fldContactID, invoice.fldInvoiceID)
                Assert.Contains("Amount Due: " & 500.0.ToString("C2"), Assert.Single(invoices).LateFeeBreakDown)
            End Using
        Finally
            Utility.ForceOverrideSQLConnectionString(Nothing)
        End Try
    End Sub

    <Fact>
    Public Sub AnUnsavedInvoicesLateChargesFollowItsFinanceCharge()
        StandIn.Use()
        Try
            Dim client As New tblContact With {.fldCompanyName = "Late payer", .fldCompanyID = 0, .fldLateChargeTypeSource = 2, .fldLateChargeType = 1, .fldLateChargeInterestRate = 0.18}
            Using db As New PelriNorDataContext(StandIn.ConnectionString)
                db.tblContacts.InsertOnSubmit(client)
                db.SubmitChanges()
                db.tblInvoices.InsertOnSubmit(New tblInvoice With {.fldInvoiceContactID = client.fldContactID, .fldInvoiceDate = Date.Today.AddDays(-90),
                    .fldInvoiceAmount = 500, .fldInvoiceDiscount = 0, .fldFinanceChargeAmount = 0, .fldInvoiceStatusID = InvoiceManager.InvoiceStatus.Final})
                db.SubmitChanges()
            End Using

            Dim invoice As New Invoice(client.fldContactID)
            invoice.CalculateLateFee()
            invoice.FinanceChargeAmount = 40
            Assert.Equal(40.0, invoice.LateCharges.TotalLateFees)
        Finally
            Utility.ForceOverrideSQLConnectionString(Nothing)
        End Try
    End Sub

End Class
