Imports System.Data.SqlClient
Imports Xunit

''' <summary>
''' The time cards the invoice run bills to a billing contact (InvoiceManager creates invoices from
''' them). Needs the SQL Server stand-in on 127.0.0.1 at STANDIN_PORT (default 14330), as
''' DatabaseInstallTests; the program installs its database there first (SilentDatabaseUpdate).
''' </summary>
Public Class TimeCardBillingTests

    <Fact>
    Public Sub UninvoicedCardsOfTheBilledContactsWithoutPaidTimeOff()
        StandIn.Use()
        Dim billTo As New tblContact With {.fldCompanyName = "Billing office", .fldCurrent = True}
        Dim client As New tblContact With {.fldCompanyName = "Client", .fldCurrent = True}
        Dim work As New valTblWorkCode With {.fldWorkCodeDesc = "Preparation", .fldPaidTimeOff = False}
        Dim vacation As New valTblWorkCode With {.fldWorkCodeDesc = "Vacation", .fldPaidTimeOff = True}
        Using db As New PelriNorDataContext(StandIn.ConnectionString)
            db.tblContacts.InsertAllOnSubmit({billTo, client})
            db.valTblWorkCodes.InsertAllOnSubmit({work, vacation})
            db.SubmitChanges()
            client.fldBillingContactID = billTo.fldContactID
            Dim card = Function(workCodeID As Integer, invoiceID As Integer?) New tblTimeCard With {
                .fldTimeCardContactID = client.fldContactID, .fldTimeCardWorkCodeID = workCodeID,
                .fldTimeCardDate = #3/1/2024#, .fldTimeCardBillable = True, .fldTimeCardInvoiceID = invoiceID}
            db.tblTimeCards.InsertAllOnSubmit({card(work.fldWorkCodeID, Nothing), card(vacation.fldWorkCodeID, Nothing), card(work.fldWorkCodeID, 42)})
            db.SubmitChanges()
        End Using

        Using open As New TimeCardManager(billTo.fldContactID, TimeCardManager.InvoicedType.Not_Invoiced),
              billed As New TimeCardManager(billTo.fldContactID, TimeCardManager.InvoicedType.Invoiced)
            Assert.Equal(work.fldWorkCodeID, Assert.Single(open).WorkCodeID)
            Assert.Equal(42, Assert.Single(billed).InvoiceID)
        End Using
        Utility.ForceOverrideSQLConnectionString(Nothing)
    End Sub

    <Theory>
    <InlineData(InvoiceManager.InvoiceType.Department_Invoice, InvoiceManager.InvoiceDetailLevel.Summary_Detail)>
    <InlineData(InvoiceManager.InvoiceType.Staff_Invoice, InvoiceManager.InvoiceDetailLevel.Partial_Detail)>
    <InlineData(InvoiceManager.InvoiceType.Staff_Invoice, InvoiceManager.InvoiceDetailLevel.Summary_Detail)>
    <InlineData(InvoiceManager.InvoiceType.WorkCode_Invoice, InvoiceManager.InvoiceDetailLevel.Summary_Detail)>
    <InlineData(InvoiceManager.InvoiceType.WorkCode_Invoice, InvoiceManager.InvoiceDetailLevel.Full_Detail)>
    <InlineData(InvoiceManager.InvoiceType.Group_Invoice, InvoiceManager.InvoiceDetailLevel.Summary_Detail)>
    Public Sub ACardWithNoStaffOrWorkCodeIsBilled(invoiceType As InvoiceManager.InvoiceType, detailLevel As InvoiceManager.InvoiceDetailLevel)
        StandIn.Use()
        Try
            Dim client As New tblContact With {.fldCompanyName = "Client", .fldCurrent = True, .fldCompanyID = 0}
            Dim invoice As New tblInvoice With {.fldInvoiceDate = #3/31/2024#, .fldInvoiceStatusID = InvoiceManager.InvoiceStatus.In_Process}
            Using db As New PelriNorDataContext(StandIn.ConnectionString)
                db.tblContacts.InsertOnSubmit(client)
                db.SubmitChanges()
                invoice.fldInvoiceContactID = client.fldContactID
                db.tblInvoices.InsertOnSubmit(invoice)
                db.SubmitChanges()
                db.tblTimeCards.InsertOnSubmit(New tblTimeCard With {.fldTimeCardContactID = client.fldContactID, .fldTimeCardDate = #3/1/2024#,
                    .fldTimeCardBillable = True, .fldTimeCardBillableTime = 2, .fldTimeCardBillableRate = 50, .fldTimeCardInvoiceID = invoice.fldInvoiceID})
                db.SubmitChanges()
            End Using

            Using invoices As New InvoiceManager(client.fldContactID, invoice.fldInvoiceID)
                Dim inv As Invoice = Assert.Single(invoices)
                inv.CreateLineItems(invoiceType, detailLevel)
                Assert.Equal(100.0, Assert.Single(inv.InvoiceLineItems).Amount)
            End Using
        Finally
            Utility.ForceOverrideSQLConnectionString(Nothing)
        End Try
    End Sub

    <Fact>
    Public Sub DeletingAnUnsavedLineLeavesOtherInvoicesCardsBilled()
        StandIn.Use()
        Try
            Dim invoiceID As Integer = StandIn.NewID()
            ' a card billed on another invoice's line that was since removed carries line 0
            Dim card As New tblTimeCard With {.fldTimeCardDate = #3/1/2024#, .fldTimeCardInvoiceID = invoiceID, .fldTimeCardInvoiced = True, .LineItemID = 0}
            Using db As New PelriNorDataContext(StandIn.ConnectionString)
                db.tblTimeCards.InsertOnSubmit(card)
                db.SubmitChanges()
            End Using

            Call New InvLineItem(StandIn.NewID()).Delete()

            Assert.Equal(invoiceID, CInt(Utility.DLookup("fldTimeCardInvoiceID", "tblTimeCard", "fldTimeCardID = " & card.fldTimeCardID)))
        Finally
            Utility.ForceOverrideSQLConnectionString(Nothing)
        End Try
    End Sub

    <Fact>
    Public Sub ACardWithoutAProjectIsSavedWhereNoProjectIsRequired()
        StandIn.Use()
        Try
            Dim client As New tblContact With {.fldCompanyName = "Client", .fldCurrent = True}
            Dim work As New valTblWorkCode With {.fldWorkCodeDesc = "Preparation"}
            Using db As New PelriNorDataContext(StandIn.ConnectionString)
                db.tblContacts.InsertOnSubmit(client)
                db.valTblWorkCodes.InsertOnSubmit(work)
                db.SubmitChanges()
            End Using

            Using cards As New TimeCardManager(StandIn.NewID())
                Dim card = cards.AddNew()
                card.TimeCardDate = #3/1/2024#
                card.ContactID = client.fldContactID
                card.WorkCodeID = work.fldWorkCodeID
                cards.Save(card)
                Assert.NotEqual(0, card.TimeCardID)
            End Using
        Finally
            Utility.ForceOverrideSQLConnectionString(Nothing)
        End Try
    End Sub

    <Fact>
    Public Sub ACardWithAProjectIsSavedWhereProjectsAreRequired()
        StandIn.Use()
        Try
            Dim office As New tblMyCompanyInfo With {.fldCompanyID = StandIn.NewID(), .fldProjectRequire = True}
            Dim client As New tblContact With {.fldCompanyName = "Client", .fldCurrent = True, .fldCompanyID = office.fldCompanyID}
            Dim work As New valTblWorkCode With {.fldWorkCodeDesc = "Preparation"}
            Using db As New PelriNorDataContext(StandIn.ConnectionString)
                db.tblMyCompanyInfos.InsertOnSubmit(office)
                db.tblContacts.InsertOnSubmit(client)
                db.valTblWorkCodes.InsertOnSubmit(work)
                db.SubmitChanges()
            End Using

            Using cards As New TimeCardManager(StandIn.NewID())
                Dim card = cards.AddNew()
                card.TimeCardDate = #3/1/2024#
                card.ContactID = client.fldContactID
                card.WorkCodeID = work.fldWorkCodeID
                card.ProjectID = StandIn.NewID()
                cards.Save()
                Assert.NotEqual(0, card.TimeCardID)
            End Using
        Finally
            Utility.ForceOverrideSQLConnectionString(Nothing)
        End Try
    End Sub
End Class
