' Builds and refreshes an invoice's line items from the time cards billed to it. It makes one line
' per work code, one line per time card, or one line per employee. Each routine loads the
' invoice's lines into an InvLineItemManager and queries the billable cards whose invoice is
' InvoiceID. It then removes lines that no longer have any cards, and updates the matching line or
' adds a new one. Cards are linked to a line through a TimeCardManager, and the line and the cards
' are saved.
Imports System.Linq.Expressions
Partial Public Class Invoice
    Inherits ManagedDTO
    Implements IComparable(Of Invoice)
    Implements IQbRefItem

#Region "Group By WorkCode"
    Private Sub CreateWorkCodeSummaryLineItems()
        Dim invLIM As New InvLineItemManager(InvoiceID)
        Using db As New PelriNorDataContext(Utility.GetSQLConnectionString(120))
            ' A card with a null work code falls into group 0. The query is deferred, so each
            ' enumeration below runs it again.
            Dim tcList = From tc In db.tblTimeCards
                Where tc.fldTimeCardBillable = True And tc.fldTimeCardInvoiceID = InvoiceID
                Group tc By wcID = If(tc.fldTimeCardWorkCodeID, 0) Into wcGroup = Group

            ' Selects lines whose nonzero work code no longer matches any group. Lines with
            ' WorkCodeID 0 are never treated as expired. The query is lazy, so the For Each, Count
            ' and ToList below each run the filter again, and each run re-queries tcList.
            Dim expiredLookupItems As IEnumerable(Of InvLineItem) = From invli In invLIM
                                                                    Where invli.WorkCodeID <> 0 AndAlso Not tcList.Select(Function(w) w.wcID).ToList.Contains(invli.WorkCodeID)

            For Each oldLI In expiredLookupItems
                ' Unlinks each card from the old line and saves the cards before the line is
                ' deleted, so no card keeps the deleted line's ID.
                For Each tc In oldLI.AssociatedTimeCards
                    tc.LineItemID = 0
                Next
                oldLI.AssociatedTimeCards.Save()
            Next

            ' Delete is only called when at least one line expired.
            If expiredLookupItems.Count > 0 Then
                invLIM.Delete(expiredLookupItems.ToList)
            End If

            For Each tc In tcList
                Dim liToGet As InvLineItem
                ' Finds the existing line for this work code. Nothing sends the group to the add
                ' branch.
                liToGet = LineItemExistsForGroup(invLIM, Function(lineItem) lineItem.WorkCodeID = tc.wcID)

                If liToGet IsNot Nothing Then
                    Dim tcm As New TimeCardManager(-1)
                    ' Collects the IDs of every card in the group so that all of them are tied to
                    ' the one summary line.
                    tcm.AddTimeCardsFromList(tc.wcGroup.Select(Function(s) s.fldTimeCardID).ToList)
                    liToGet.AssociateTimeCards(tcm)
                    GetQtyAndAmount(liToGet, tc.wcGroup)
                    liToGet.WorkCodeID = tc.wcID
                    ' A summary line covers many cards, so it takes the invoice date rather than
                    ' any single card's date.
                    liToGet.ServiceDate = InvoiceDate
                    liToGet.ShowQuantity = True
                    liToGet.InvoiceID = InvoiceID
                    liToGet.LineItemTypeID = InvoiceManager.InvoiceType.WorkCode_Invoice
                    ' On an existing line, Description and GroupHeaderName are left as they are.
                    ' Only the amounts, IDs and type are rewritten.
                    invLIM.Save(liToGet)
                    tcm.Save()
                Else
                    Dim tcm As New TimeCardManager(-1)
                    tcm.AddTimeCardsFromList(tc.wcGroup.Select(Function(s) s.fldTimeCardID).ToList)
                    ' In this branch the new line is saved before AssociateTimeCards is called,
                    ' which is the reverse of the update branch.
                    liToGet = invLIM.AddNew
                    GetQtyAndAmount(liToGet, tc.wcGroup)
                    liToGet.WorkCodeID = tc.wcID
                    liToGet.ServiceDate = InvoiceDate
                    liToGet.ShowQuantity = True
                    liToGet.InvoiceID = InvoiceID
                    liToGet.LineItemTypeID = InvoiceManager.InvoiceType.WorkCode_Invoice
                    ' Uses the long work-code text when DefaultLongWorkCodes is set. If that text
                    ' is empty, the next line falls back to the short text.
                    liToGet.Description = If(DefaultLongWorkCodes, Utility.GetWorkCodeLongDescription(liToGet.WorkCodeID), Utility.GetWorkCodeDescription(liToGet.WorkCodeID))
                    If liToGet.Description = "" Then liToGet.Description = Utility.GetWorkCodeDescription(liToGet.WorkCodeID)
                    ' An RTF description is converted to plain text for the group header. Plain
                    ' text is copied as is.
                    If Utility.IsTextRTF(liToGet.Description) Then
                        liToGet.GroupHeaderName = Utility.ConvertFromRTF(liToGet.Description)
                    Else
                        liToGet.GroupHeaderName = liToGet.Description
                    End If
                    invLIM.Save(liToGet)
                    liToGet.AssociateTimeCards(tcm)
                    tcm.Save()
                End If
            Next
        End Using
    End Sub

    Private Sub CreateWorkCodeFullLineItems()
        Dim invLIM As New InvLineItemManager(InvoiceID)
        Using db As New PelriNorDataContext(Utility.GetSQLConnectionString(120))
            ' Not grouped, so each billable card gets its own line.
            Dim tcList = From tc In db.tblTimeCards Where tc.fldTimeCardBillable = True And tc.fldTimeCardInvoiceID = InvoiceID

            ' Clears out full-detail lines that have no card left in tcList before the cards are
            ' matched.
            RemoveFullDetailLineItemsWithNoTimeCards(invLIM, tcList)

            For Each tc In tcList
                ' Matches a line to this single card instead of to a work-code group.
                Dim liToGet = LineItemExistsForGroup(invLIM, tc)

                If liToGet IsNot Nothing Then
                    Dim tcm As New TimeCardManager(-1)
                    tcm.AddTimeCard(tc.fldTimeCardID)
                    liToGet.AssociateTimeCards(tcm)
                    ' Only time × rate is rounded, to 2 places with midpoints away from zero.
                    ' Markup and override dollars are added unrounded, and null values count as 0.
                    ' For example, 0.5 h at 0.25 gives 0.125, which becomes 0.13 (not 0.12), and
                    ' then the markup and override are added.
                    liToGet.Amount = Math.Round(Utility.nz(tc.fldTimeCardBillableTime, 0) * Utility.nz(tc.fldTimeCardBillableRate, 0), 2, MidpointRounding.AwayFromZero) + Utility.nz(tc.fldTimeCardMarkUpDollars, 0) + Utility.nz(tc.OverrideDollars, 0)
                    liToGet.WorkCodeID = Utility.nz(tc.fldTimeCardWorkCodeID, 0)
                    liToGet.EmployeeID = Utility.nz(tc.fldTimeCardEmployeeID, 0)
                    ' The card must have a date, because Value on a null date throws.
                    liToGet.ServiceDate = tc.fldTimeCardDate.Value
                    liToGet.ProjectID = Utility.nz(tc.fldTimeCardProjectID, 0)
                    liToGet.ShowQuantity = True
                    ' Quantity adds markup hours to billable time. For example, 3 billable hours
                    ' and 0.5 markup hours give 3.5.
                    liToGet.Quantity = Utility.nz(tc.fldTimeCardBillableTime, 0) + Utility.nz(tc.fldTimeCardMarkUpHrs, 0)
                    liToGet.InvoiceID = InvoiceID
                    liToGet.LineItemTypeID = InvoiceManager.InvoiceType.WorkCode_Invoice
                    invLIM.Save(liToGet)
                Else
                    Dim tcm As New TimeCardManager(-1)
                    tcm.AddTimeCard(tc.fldTimeCardID)
                    liToGet = invLIM.AddNew()
                    liToGet.Amount = Math.Round(Utility.nz(tc.fldTimeCardBillableTime, 0) * Utility.nz(tc.fldTimeCardBillableRate, 0), 2, MidpointRounding.AwayFromZero) + Utility.nz(tc.fldTimeCardMarkUpDollars, 0) + Utility.nz(tc.OverrideDollars, 0)
                    liToGet.WorkCodeID = Utility.nz(tc.fldTimeCardWorkCodeID, 0)
                    liToGet.EmployeeID = Utility.nz(tc.fldTimeCardEmployeeID, 0)
                    liToGet.ServiceDate = tc.fldTimeCardDate.Value
                    liToGet.ProjectID = Utility.nz(tc.fldTimeCardProjectID, 0)
                    liToGet.ShowQuantity = True
                    liToGet.Quantity = Utility.nz(tc.fldTimeCardBillableTime, 0) + Utility.nz(tc.fldTimeCardMarkUpHrs, 0)
                    ' A new line's group header is the long or short work-code text, chosen by
                    ' DefaultLongWorkCodes.
                    If DefaultLongWorkCodes Then
                        liToGet.GroupHeaderName = Utility.GetWorkCodeLongDescription(liToGet.WorkCodeID)
                    Else
                        liToGet.GroupHeaderName = Utility.GetWorkCodeDescription(liToGet.WorkCodeID)
                    End If
                    liToGet.InvoiceID = InvoiceID
                    liToGet.LineItemTypeID = InvoiceManager.InvoiceType.WorkCode_Invoice

                    ' The description is filled in only at partial detail. At other levels a new
                    ' line keeps whatever AddNew gave it.
                    If Me.LevelOfDetail = InvoiceManager.InvoiceDetailLevel.Partial_Detail Then
                        liToGet.Description = If(DefaultLongWorkCodes, Utility.GetWorkCodeLongDescription(liToGet.WorkCodeID), Utility.GetWorkCodeDescription(liToGet.WorkCodeID))
                    End If
                    invLIM.Save(liToGet)
                    liToGet.AssociateTimeCards(tcm)
                End If
            Next
        End Using
    End Sub
#End Region

#Region "Group By Staff"
    ''' <summary>
    ''' Partial and Full detail each have their own routine. Every other detail level falls through
    ''' to the summary routine.
    ''' </summary>
    Private Sub CreateStaffLineItems(ByVal detailLevel As InvoiceManager.InvoiceDetailLevel)
        Select Case detailLevel
            Case InvoiceManager.InvoiceDetailLevel.Partial_Detail
                CreateStaffPartialLineItems()
            Case InvoiceManager.InvoiceDetailLevel.Full_Detail
                CreateStaffFullLineItems()
            Case Else
                CreateStaffSummaryLineItems()
        End Select
    End Sub

    Private Sub CreateStaffSummaryLineItems()
        Dim invLIM As New InvLineItemManager(InvoiceID)
        Using db As New PelriNorDataContext(Utility.GetSQLConnectionString(120))
            ' Same shape as the work-code summary, but grouped by employee. A card with a null
            ' employee falls into group 0.
            Dim tcList = From tc In db.tblTimeCards
                Where tc.fldTimeCardBillable = True And tc.fldTimeCardInvoiceID = InvoiceID
                Group tc By empID = If(tc.fldTimeCardEmployeeID, 0) Into wcGroup = Group

            ' Lines with a nonzero EmployeeID that matches no current group are unlinked from
            ' their cards and deleted. Lines with EmployeeID 0 are kept.
            Dim expiredLookupItems As IEnumerable(Of InvLineItem) = From invli In invLIM
                                                                    Where invli.EmployeeID <> 0 AndAlso Not tcList.Select(Function(w) w.empID).ToList.Contains(invli.EmployeeID)
            For Each oldLI In expiredLookupItems
                For Each tc In oldLI.AssociatedTimeCards
                    tc.LineItemID = 0
                Next
                oldLI.AssociatedTimeCards.Save()
            Next
            If expiredLookupItems.Count > 0 Then
                invLIM.Delete(expiredLookupItems.ToList)
            End If

            For Each tc In tcList

                Dim liToGet As InvLineItem
                ' Matches on employee. Nothing means a new line is added for this employee.
                liToGet = LineItemExistsForGroup(invLIM, Function(lineItem) lineItem.EmployeeID = tc.empID)
                If liToGet IsNot Nothing Then
                    Dim tcm As New TimeCardManager(-1)
                    tcm.AddTimeCardsFromList(tc.wcGroup.Select(Function(s) s.fldTimeCardID).ToList)
                    liToGet.AssociateTimeCards(tcm)
                    GetQtyAndAmount(liToGet, tc.wcGroup)
                    liToGet.EmployeeID = tc.empID
                    ' One line covers all of the employee's cards, so it is dated with the invoice
                    ' date.
                    liToGet.ServiceDate = InvoiceDate
                    liToGet.ShowQuantity = True
                    liToGet.InvoiceID = InvoiceID
                    liToGet.LineItemTypeID = InvoiceManager.InvoiceType.Staff_Invoice
                    invLIM.Save(liToGet)
                    tcm.Save()
                Else
                    Dim tcm As New TimeCardManager(-1)
                    tcm.AddTimeCardsFromList(tc.wcGroup.Select(Function(s) s.fldTimeCardID).ToList)
                    liToGet = invLIM.AddNew
                    GetQtyAndAmount(liToGet, tc.wcGroup)
                    liToGet.EmployeeID = tc.empID
                    liToGet.ServiceDate = InvoiceDate
                    liToGet.ShowQuantity = True
                    liToGet.InvoiceID = InvoiceID
                    liToGet.LineItemTypeID = InvoiceManager.InvoiceType.Staff_Invoice
                    ' Only a new line gets the staff member's full name as its description. An
                    ' existing line keeps the description it has.
                    Dim fullName As String = Utility.GetStaffFullName(tc.empID)
                    liToGet.Description = fullName
                    invLIM.Save(liToGet)
                    liToGet.AssociateTimeCards(tcm)
                    tcm.Save()
                End If
            Next
        End Using
    End Sub

#End Region

End Class
