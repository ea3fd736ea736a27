' Builds an invoice's line items from the billable time cards charged to it. Partial detail makes
' one item per employee and work code group. Full detail makes one item per time card. Both paths
' share an InvLineItemManager for this invoice and a data context. Each reuses an existing item
' when a lookup finds one and otherwise adds a new one. Project items are dispatched by detail
' level.
Imports System.Data.Linq.SqlClient
Imports System.Linq.Expressions
Imports LinqLayer.InvoiceManager

Partial Public Class Invoice
    Inherits ManagedDTO

#Region "Processing"

    ''' <summary>
    ''' Existing items that carry an employee or have no project are deleted first, then each group
    ''' updates or creates its own item.
    ''' </summary>
    Private Sub CreateStaffPartialLineItems()
        Dim lnm As New InvLineItemManager(InvoiceID)
        Using dc As New PelriNorDataContext(Utility.GetSQLConnectionString(120))
            ' Only billable time cards on this invoice are grouped, one group per employee and
            ' work code. A group whose employee or work code is null uses 0 for it below.
            Dim promlist = From tc In dc.tblTimeCards Where (tc.fldTimeCardBillable = True And tc.fldTimeCardInvoiceID = Me.InvoiceID) Group tc By empID = tc.fldTimeCardEmployeeID, wcID = tc.fldTimeCardWorkCodeID Into Group Select empID, wcID, wcGroup = Group
            ' This query is deferred, so the loop, Count and ToList each evaluate it against lnm
            ' at that moment.
            Dim removelist = From li As InvLineItem In lnm Where li.EmployeeID <> 0 Or li.ProjectID = 0
            For Each itm As InvLineItem In removelist 'li cashes TCs -> wipe them out, save, then delete
                For Each tc As TimeCard In itm.AssociatedTimeCards
                    tc.LineItemID = 0
                Next
                itm.AssociatedTimeCards.Save()
            Next
            ' Delete is called only when at least one item matched.
            If removelist.Count > 0 Then
                lnm.Delete(removelist.ToList)
            End If
            For Each grplist In promlist
                ' Nulls become 0 on both sides, so a group with a null employee matches an item
                ' whose EmployeeID is 0.
                Dim itm As InvLineItem = LineItemExistsForGroup(lnm, Function(li) li.EmployeeID = nz(grplist.empID, 0) And li.WorkCodeID = nz(grplist.wcID, 0))
                If itm IsNot Nothing Then
                    Dim tcm As New TimeCardManager(-1)
                    ' The manager holds every time card ID in this group.
                    tcm.AddTimeCardsFromList((From tc In grplist.wcGroup Select tc.fldTimeCardID).ToList)
                    itm.AssociateTimeCards(tcm)
                    GetQtyAndAmount(itm, grplist.wcGroup)
                    itm.ServiceDate = Me.InvoiceDate
                    itm.ShowQuantity = True
                    itm.EmployeeID = nz(grplist.empID, 0)
                    itm.InvoiceID = Me.InvoiceID
                    itm.WorkCodeID = nz(grplist.wcID, 0)
                    itm.LineItemTypeID = InvoiceType.Date_Invoice
                    lnm.Save(itm)
                    tcm.Save()
                Else
                    Dim tcm As New TimeCardManager(-1)
                    tcm.AddTimeCardsFromList((From tc In grplist.wcGroup Select tc.fldTimeCardID).ToList)
                    ' Only a new item gets a description and group header, so an edited
                    ' description on an existing item survives regeneration.
                    itm = lnm.AddNew
                    GetQtyAndAmount(itm, grplist.wcGroup)
                    itm.ServiceDate = Me.InvoiceDate
                    itm.ShowQuantity = True
                    itm.EmployeeID = nz(grplist.empID, 0)
                    itm.InvoiceID = Me.InvoiceID
                    itm.WorkCodeID = nz(grplist.wcID, 0)
                    itm.LineItemTypeID = InvoiceType.Date_Invoice
                    Dim wcldesc As String = Utility.GetWorkCodeLongDescription(nz(grplist.wcID, 0))
                    ' The long description is fetched even when the short one is used.
                    If DefaultLongWorkCodes Then
                        itm.Description = wcldesc
                    Else
                        itm.Description = Utility.GetWorkCodeDescription(itm.WorkCodeID)
                    End If
                    itm.GroupHeaderName = Utility.GetStaffFullName(itm.EmployeeID)
                    ' A new item is saved before its time cards are associated, whereas an
                    ' existing item is associated first.
                    lnm.Save(itm)
                    itm.AssociateTimeCards(tcm)
                    tcm.Save()
                End If
            Next
        End Using
    End Sub

    ''' <summary>
    ''' Writes one line item per billable time card on the invoice, after removing full-detail items
    ''' that no longer have time cards.
    ''' </summary>
    Private Sub CreateStaffFullLineItems()
        Dim lnm As New InvLineItemManager(InvoiceID)
        Using dc As New PelriNorDataContext(Utility.GetSQLConnectionString(120))
            Dim TClst = From tc In dc.tblTimeCards Where (tc.fldTimeCardBillable = True And tc.fldTimeCardInvoiceID = Me.InvoiceID)
            RemoveFullDetailLineItemsWithNoTimeCards(lnm, TClst)


            For Each tc In TClst
                ' The lookup here takes the time card itself rather than a grouping predicate.
                Dim itm As InvLineItem = LineItemExistsForGroup(lnm, tc)
                If itm IsNot Nothing Then
                    Dim tcm As TimeCardManager = New TimeCardManager(-1)
                    tcm.AddTimeCard(tc.fldTimeCardID)
                    itm.AssociateTimeCards(tcm)
                    ' Rounding applies only to time times rate, and dollar adjustments are added
                    ' after it. For example, 1.5 h at 33.33 gives 49.995, which rounds away from
                    ' zero to 50.00. Adding 10 markup and 0 override gives 60.00.
                    itm.Amount = Math.Round(nz(tc.fldTimeCardBillableTime, 0) * nz(tc.fldTimeCardBillableRate, 0), 2, MidpointRounding.AwayFromZero) + nz(tc.fldTimeCardMarkUpDollars, 0) + nz(tc.OverrideDollars, 0)
                    itm.WorkCodeID = nz(tc.fldTimeCardWorkCodeID, 0)
                    itm.EmployeeID = nz(tc.fldTimeCardEmployeeID, 0)
                    ' Full detail dates each item by its time card, while partial detail uses the
                    ' invoice date.
                    itm.ServiceDate = tc.fldTimeCardDate
                    itm.ProjectID = nz(tc.fldTimeCardProjectID, 0)
                    itm.ShowQuantity = True
                    ' Markup hours raise the shown quantity but not the amount. For example, 1.5
                    ' billable plus 0.5 markup shows 2.0.
                    itm.Quantity = nz(tc.fldTimeCardBillableTime, 0) + nz(tc.fldTimeCardMarkUpHrs, 0)
                    itm.InvoiceID = Me.InvoiceID
                    itm.LineItemTypeID = InvoiceType.Staff_Invoice
                    lnm.Save(itm)
                Else
                    Dim tcm As TimeCardManager = New TimeCardManager(-1)
                    tcm.AddTimeCard(tc.fldTimeCardID)
                    itm = lnm.AddNew
                    itm.Amount = Math.Round(nz(tc.fldTimeCardBillableTime, 0) * nz(tc.fldTimeCardBillableRate, 0), 2, MidpointRounding.AwayFromZero) + nz(tc.fldTimeCardMarkUpDollars, 0) + nz(tc.OverrideDollars, 0)
                    itm.WorkCodeID = nz(tc.fldTimeCardWorkCodeID, 0)
                    itm.EmployeeID = nz(tc.fldTimeCardEmployeeID, 0)
                    itm.ServiceDate = tc.fldTimeCardDate
                    itm.ProjectID = nz(tc.fldTimeCardProjectID, 0)
                    itm.ShowQuantity = True
                    itm.Quantity = nz(tc.fldTimeCardBillableTime, 0) + nz(tc.fldTimeCardMarkUpHrs, 0)
                    itm.InvoiceID = Me.InvoiceID
                    itm.LineItemTypeID = InvoiceType.Staff_Invoice
                    lnm.Save(itm)
                    itm.AssociateTimeCards(tcm)
                End If
            Next
        End Using
    End Sub

    ''' <summary>
    ''' Any detail level other than Full_Detail falls through to the summary builder.
    ''' </summary>
    Private Sub CreateProjectLineItems(detailLevel As InvoiceDetailLevel)
        Select Case detailLevel
            Case InvoiceDetailLevel.Full_Detail
                CreateProjectFullLineItems()
            Case Else 'partial
                CreateProjectSummaryLineItems()
        End Select
    End Sub

#End Region 'Processing

End Class
