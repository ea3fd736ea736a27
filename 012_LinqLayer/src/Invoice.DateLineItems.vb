' Rebuilds an invoice's date-type line items from its time cards, updating matching rows in place
' rather than recreating them. The partial routine groups cards by day, either per employee or per
' work code depending on DefaultPrintStaff, while the full routine makes one item per time card.
' Both first remove items that no longer match. Then, for each group or card, they look up a match
' with LineItemExistsForGroup, update it or add a new one through the same InvLineItemManager,
' save it, and link its time cards with AssociateTimeCards.
Imports otsc = LinqLayer
Imports otpd = LinqLayer
Partial Public Class Invoice
    Inherits ManagedDTO
    Implements IQbRefItem, IComparable(Of Invoice)

    ''' <summary>
    ''' Makes one item per day per employee when DefaultPrintStaff is set, otherwise one per day per
    ''' work code. Custom line items (added by hand) are never deleted here.
    ''' </summary>
    Private Sub CreateDatePartialLineItems()
        ' One manager for this invoice serves the delete, the lookups and every save below.
        Dim lineitemmanager As New InvLineItemManager(Me.InvoiceID)
        If Me.DefaultPrintStaff Then
            ' Builds a day-and-employee description by joining work code names with commas. The
            ' separator is added only once the text is non-empty, and a code whose name is empty
            ' adds nothing, so codes A, "" and B give "A, B".
            Dim concat = Function(l As String, w As WorkCode)
                             Dim sep = If(l = "", "", ", ")
                             ' The long description is used only when DefaultLongWorkCodes is set
                             ' and the code has one; otherwise FullName is used.
                             Dim desc = If(Me.DefaultLongWorkCodes = False OrElse w.LongDescription = "", w.FullName, w.LongDescription)
                             l &= If(desc = "", "", sep & desc)
                             Return l
                         End Function

            ' Inner join, so time cards whose work code is not found are left out. Amount sums the
            ' day's cards and rounds once to cents. The query is deferred, so it runs again for
            ' the delete check and again for the loop.
            Dim employeeconcats = From t In New TimeCardManager(Me) _
                                  Join w In New WorkCodeManager(Load_Type.LoadAll) On t.WorkCodeID Equals w.WorkCodeID _
                                  Group t, w By t.TimeCardDate, t.EmployeeID Into g = Group _
                                  Select ServiceDate = TimeCardDate, _
                                         Description = g.Aggregate("", Function(s, x) concat(s, x.w)), _
                                         Amount = Math.Round(g.Sum(Function(x) x.t.BillableAmountPlusOverRide), 2, MidpointRounding.AwayFromZero), _
                                         Quantity = g.Sum(Function(x) x.t.BillableTimeWithMarkups), _
                                         TimeCards = g.Select(Function(x) x.t), _
                                         EmployeeID

            'Delete the old line items
            Dim itemstodelete = lineitemmanager.Where(Function(x) Not x.IsCustomLineItem AndAlso Not employeeconcats.Any(Function(eg) eg.ServiceDate = x.ServiceDate AndAlso x.EmployeeID <> 0 AndAlso x.EmployeeID = eg.EmployeeID))
            ' ToList fixes the set before deleting, so the manager is not changed while it is
            ' being enumerated. Custom items are never chosen, and any other item with EmployeeID
            ' 0 can never match a group, so it is always deleted.
            lineitemmanager.Delete(itemstodelete.ToList)
            For Each eg In employeeconcats
                ' Matches on service date and nonzero employee, the same key the delete step kept,
                ' so every item that survived the delete can be found here.
                Dim theitem = LineItemExistsForGroup(lineitemmanager, Function(f) f.ServiceDate = eg.ServiceDate AndAlso f.EmployeeID <> 0 AndAlso f.EmployeeID = eg.EmployeeID)
                If theitem IsNot Nothing Then 'update existing
                    theitem.AssociateTimeCards(New TimeCardManager((From x In eg.TimeCards Select x.TimeCardID).ToList))
                    theitem.Amount = eg.Amount
                    theitem.ServiceDate = eg.ServiceDate
                    theitem.LineItemTypeID = otpd.InvoiceManager.InvoiceType.Date_Invoice
                    theitem.EmployeeID = eg.EmployeeID
                    theitem.InvoiceID = Me.InvoiceID
                    theitem.Quantity = eg.Quantity
                    lineitemmanager.Save(theitem)
                Else
                    'create new 
                    theitem = lineitemmanager.AddNew
                    theitem.Amount = eg.Amount
                    theitem.ServiceDate = eg.ServiceDate
                    theitem.LineItemTypeID = otpd.InvoiceManager.InvoiceType.Date_Invoice
                    theitem.EmployeeID = eg.EmployeeID
                    theitem.Description = eg.Description
                    theitem.InvoiceID = Me.InvoiceID
                    theitem.Quantity = eg.Quantity
                    lineitemmanager.Save(theitem)
                    ' On the add path, time cards are linked only after Save has stored the new
                    ' item.
                    theitem.AssociateTimeCards(New TimeCardManager((From x In eg.TimeCards Select x.TimeCardID).ToList))
                End If
            Next
        Else
            ' Groups by date and work code before joining, so a group whose work code is missing
            ' from the manager drops out. Amount rounds each card to cents before summing: two
            ' cards of 0.125 give 0.13 + 0.13 = 0.26, where the staff branch would round 0.25 to
            ' 0.25.
            Dim employeeconcats = From t In New TimeCardManager(Me) _
                                  Group t By t.TimeCardDate, t.WorkCodeID Into g = Group _
                                  Select TimeCardDate, WorkCodeID, TimeCards = g _
                                  Join w In New WorkCodeManager(Load_Type.LoadAll) On WorkCodeID Equals w.WorkCodeID _
                                  Select ServiceDate = TimeCardDate, _
                                         Description = If(Me.DefaultLongWorkCodes = False OrElse w.LongDescription = "", w.FullName, w.LongDescription), _
                                         Amount = TimeCards.Sum(Function(y) Math.Round(y.BillableAmountPlusOverRide, 2, MidpointRounding.AwayFromZero)), _
                                         Quantity = TimeCards.Sum(Function(y) y.BillableTimeWithMarkups), _
                                         TimeCards, _
                                         WorkCodeID
            ' The group's WorkCodeID is read with .Value. Items with WorkCodeID 0 never match and
            ' are deleted unless custom.
            Dim itemstodelete = lineitemmanager.Where(Function(x) Not x.IsCustomLineItem AndAlso Not employeeconcats.Any(Function(eg) eg.ServiceDate = x.ServiceDate AndAlso x.WorkCodeID <> 0 AndAlso x.WorkCodeID = eg.WorkCodeID.Value))
            lineitemmanager.Delete(itemstodelete.ToList)
            For Each eg In employeeconcats
                Dim theitem = LineItemExistsForGroup(lineitemmanager, Function(f) f.ServiceDate = eg.ServiceDate AndAlso f.WorkCodeID <> 0 AndAlso f.WorkCodeID = eg.WorkCodeID.Value)
                If theitem IsNot Nothing Then 'update existing
                    theitem.AssociateTimeCards(New TimeCardManager((From x In eg.TimeCards Select x.TimeCardID).ToList))
                    theitem.Amount = eg.Amount
                    theitem.ServiceDate = eg.ServiceDate
                    theitem.LineItemTypeID = otpd.InvoiceManager.InvoiceType.Date_Invoice
                    theitem.WorkCodeID = eg.WorkCodeID.Value
                    theitem.Description = eg.Description
                    theitem.InvoiceID = Me.InvoiceID
                    theitem.Quantity = eg.Quantity
                    lineitemmanager.Save(theitem)
                Else
                    'create new 
                    theitem = lineitemmanager.AddNew
                    theitem.Amount = eg.Amount
                    theitem.ServiceDate = eg.ServiceDate
                    theitem.LineItemTypeID = otpd.InvoiceManager.InvoiceType.Date_Invoice
                    theitem.WorkCodeID = eg.WorkCodeID.Value
                    theitem.Description = eg.Description
                    theitem.InvoiceID = Me.InvoiceID
                    theitem.Quantity = eg.Quantity
                    lineitemmanager.Save(theitem)
                    theitem.AssociateTimeCards(New TimeCardManager((From x In eg.TimeCards Select x.TimeCardID).ToList))
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Makes one date line item per time card, carrying its employee, work code and project, with
    ''' the amount rounded to cents for each card.
    ''' </summary>
    Private Sub CreateDateFullLineItems()
        Dim lineitemmanager As New InvLineItemManager(Me.InvoiceID)

        ' Each element pairs the card t with its work code w, and only t is read below. The inner
        ' join again drops cards with no matching work code.
        Dim employeeconcats = From t In New TimeCardManager(Me) _
                              Join w In New WorkCodeManager(Load_Type.LoadAll) On t.WorkCodeID Equals w.WorkCodeID
        'Delete the items that arent attached to any timecards
        RemoveFullDetailLineItemsWithNoTimeCards(lineitemmanager, employeeconcats.Select(Function(x) x.t.TimeCardTable))

        ' This is the same deferred query, not a copy, so it runs again when the loop enumerates
        ' it.
        Dim modifiedCollection = employeeconcats
        For Each tc In modifiedCollection
            ' Here the lookup uses the card's table row rather than a predicate, so each card maps
            ' to its own item.
            Dim theitem = LineItemExistsForGroup(lineitemmanager, tc.t.TimeCardTable)

            If theitem IsNot Nothing Then
                'update existing
                theitem.AssociateTimeCards(New TimeCardManager(New List(Of Integer) From {tc.t.TimeCardID}))
                theitem.Amount = Math.Round(tc.t.BillableAmountPlusOverRide, 2, MidpointRounding.AwayFromZero)
                theitem.ServiceDate = tc.t.TimeCardDate
                theitem.LineItemTypeID = otpd.InvoiceManager.InvoiceType.Date_Invoice
                theitem.EmployeeID = tc.t.EmployeeID
                theitem.WorkCodeID = tc.t.WorkCodeID.Value
                ' ProjectID and WorkCodeID are read with .Value, so a card lacking either throws
                ' InvalidOperationException here.
                theitem.ProjectID = tc.t.ProjectID.Value
                theitem.InvoiceID = Me.InvoiceID
                theitem.Quantity = tc.t.BillableTimeWithMarkups
                lineitemmanager.Save(theitem)
            Else
                'create new 
                theitem = lineitemmanager.AddNew
                theitem.Amount = Math.Round(tc.t.BillableAmountPlusOverRide, 2, MidpointRounding.AwayFromZero)
                theitem.ServiceDate = tc.t.TimeCardDate
                theitem.LineItemTypeID = otpd.InvoiceManager.InvoiceType.Date_Invoice
                theitem.EmployeeID = tc.t.EmployeeID
                theitem.WorkCodeID = tc.t.WorkCodeID.Value
                theitem.ProjectID = tc.t.ProjectID.Value
                theitem.InvoiceID = Me.InvoiceID
                theitem.Quantity = tc.t.BillableTimeWithMarkups
                lineitemmanager.Save(theitem)
                ' As in the partial routine, a new item is saved before its single time card is
                ' linked.
                theitem.AssociateTimeCards(New TimeCardManager(New List(Of Integer) From {tc.t.TimeCardID}))
            End If
        Next
    End Sub

End Class
