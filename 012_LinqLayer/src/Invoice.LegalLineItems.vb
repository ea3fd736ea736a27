' Builds legal-invoice line items from the billable time cards tied to this invoice, and gives the
' invoice its disposal, string and ordering behaviour. CreateLegalLineItems queries those time
' cards and first removes full-detail line items whose time cards are gone. For each remaining
' card it then updates the line item LineItemExistsForGroup returns, or creates a new one, saving
' through one InvLineItemManager.
Imports System.Math
Imports System.Data.SqlClient
Imports System.Linq.Expressions
Imports System.Linq
Imports System.Text.RegularExpressions
Imports System.Web
Partial Public Class Invoice
    Inherits ManagedDTO
    Implements IComparable(Of Invoice)
    Implements IQbRefItem

    Private Sub CreateLegalLineItems()
        Dim lineItems As New InvLineItemManager(Me.InvoiceID)
        Dim timecards As IQueryable(Of tblTimeCard)
        Using db As New PelriNorDataContext(Utility.GetSQLConnectionString(120))

            ' The query is deferred, so it runs against the database when enumerated, and that
            ' must happen before the Using block disposes the context.
            timecards = From tc In db.tblTimeCards
                            Where tc.fldTimeCardBillable = True And tc.fldTimeCardInvoiceID = Me.InvoiceID

            'remove line items for timecards which are not found
            RemoveFullDetailLineItemsWithNoTimeCards(lineItems, timecards)


            'add missing line items, first checking for matching group

            For Each tc In timecards
                Dim item As InvLineItem = LineItemExistsForGroup(lineItems, tc)
                ' A matched item gets its amounts and keys refreshed but keeps its existing
                ' Description, which is built only for new items.
                If item IsNot Nothing Then
                    Dim mgr As New TimeCardManager(-1)
                    mgr.AddTimeCard(tc.fldTimeCardID)
                    item.AssociateTimeCards(mgr)
                    ' Only time times rate is rounded, away from zero, before the dollar markup
                    ' and override are added; for example, 1.5 hours at 200.00 with 25.00 markup
                    ' gives 300.00 + 25.00 + 0 = 325.00.
                    item.Amount = Math.Round(nz(tc.fldTimeCardBillableTime, 0.0) * nz(tc.fldTimeCardBillableRate, 0.0), 2, MidpointRounding.AwayFromZero) +
           nz(tc.fldTimeCardMarkUpDollars, 0.0) + nz(tc.OverrideDollars, 0.0)
                    item.WorkCodeID = CInt(nz(tc.fldTimeCardWorkCodeID, 0))
                    ' Every billable time card needs a date here, because .Value fails when it is
                    ' empty.
                    item.ServiceDate = tc.fldTimeCardDate.Value
                    item.EmployeeID = CInt(nz(tc.fldTimeCardEmployeeID, 0))
                    item.ProjectID = CInt(nz(tc.fldTimeCardProjectID, 0))
                    item.ShowQuantity = True
                    ' Quantity adds markup hours to billable hours (1.5 + 0.5 = 2.0), while Amount
                    ' above prices only the billable hours.
                    item.Quantity = nz(tc.fldTimeCardBillableTime, 0.0) + nz(tc.fldTimeCardMarkUpHrs, 0.0)
                    item.InvoiceID = Me.InvoiceID
                    item.LineItemTypeID = InvoiceManager.InvoiceType.Legal_Invoice
                    lineItems.Save(item)
                Else
                    ' In this branch the item is saved before its time cards are associated; the
                    ' branch above associates them first.
                    Dim mgr As New TimeCardManager(-1)
                    mgr.AddTimeCard(tc.fldTimeCardID)
                    item = lineItems.AddNew
                    item.Amount = Math.Round(nz(tc.fldTimeCardBillableTime, 0.0) * nz(tc.fldTimeCardBillableRate, 0.0), 2, MidpointRounding.AwayFromZero) +
                                                          nz(tc.fldTimeCardMarkUpDollars, 0.0) + nz(tc.OverrideDollars, 0.0)
                    item.WorkCodeID = CInt(nz(tc.fldTimeCardWorkCodeID, 0))
                    item.ServiceDate = tc.fldTimeCardDate.Value
                    item.EmployeeID = CInt(nz(tc.fldTimeCardEmployeeID, 0))
                    item.ProjectID = CInt(nz(tc.fldTimeCardProjectID, 0))
                    item.ShowQuantity = True
                    item.Quantity = nz(tc.fldTimeCardBillableTime, 0.0) + nz(tc.fldTimeCardMarkUpHrs, 0.0)
                    item.InvoiceID = Me.InvoiceID
                    item.LineItemTypeID = InvoiceManager.InvoiceType.Legal_Invoice
                    item.Description = nz(tc.fldTimeCardNote, "")
                    If Me.PrintWorkCodes Then
                        Dim basedesc As String = Utility.GetWorkCodeDescription(item.WorkCodeID)
                        Dim longdesc As String = Utility.GetWorkCodeLongDescription(item.WorkCodeID)
                        ' An empty long description falls back to the base work code text.
                        If longdesc = "" Then longdesc = basedesc
                        Dim dbdesc As String = item.Description.Trim
                        Dim workcodeDesc As String = If(Me.DefaultLongWorkCodes = True, longdesc, basedesc)
                        ' The separator is added only for a non-empty note that does not already
                        ' start with a dash: "Research" and "Reviewed file" give "Research -
                        ' Reviewed file", while "- call" gives "Research- call" and an empty note
                        ' gives "Research".
                        If dbdesc <> "" AndAlso Not dbdesc.StartsWith("-") Then workcodeDesc &= " - "

                        item.Description = workcodeDesc & dbdesc
                    End If

                    lineItems.Save(item)
                    item.AssociateTimeCards(mgr)
                End If
            Next

        End Using
    End Sub

    Public Overrides Function ToString() As String Implements IQbRefItem.ToString
        Return MyBase.ToString
    End Function
    Protected Overrides Sub Dispose(disposing As Boolean)
        ' Cached child collections are released only on an explicit dispose; the handler removal
        ' and the flag below run on every call.
        If Not Me.disposedValue Then
            If disposing Then

                If _TimeCards IsNot Nothing Then _TimeCards.Dispose() : _TimeCards = Nothing
                If _LineItems IsNot Nothing Then _LineItems.Dispose() : _LineItems = Nothing
                _contactObject = Nothing
                If _LineItemsArchive IsNot Nothing Then _LineItemsArchive.Dispose() : _LineItemsArchive = Nothing
                If _expenseItems IsNot Nothing Then _expenseItems.Dispose() : _expenseItems = Nothing
                If _mileageItems IsNot Nothing Then _mileageItems.Dispose()
                _InvoiceTable = Nothing
                Me.manager = Nothing
            End If
        End If
        RemoveRefreshInvoiceContactObjectHandler()
        Me.disposedValue = True
    End Sub

    ''' <summary>
    ''' A null invoice sorts before any real one; otherwise invoices order by InvoiceID alone.
    ''' </summary>
    Public Function CompareTo(other As Invoice) As Integer Implements IComparable(Of Invoice).CompareTo
        If other Is Nothing Then
            Return 1
        Else
            Return Me.InvoiceID.CompareTo(other.InvoiceID)
        End If
    End Function

End Class
