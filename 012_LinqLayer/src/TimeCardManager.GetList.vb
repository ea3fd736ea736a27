' Loads the current employee's time cards for the current company, filtered by invoiced state.
' Each call reads the employee and company IDs from OTMy and queries db. The InitialLoad flag is
' shared with other members: it makes the first call use the existing data context and every later
' call refresh it first.
Imports System.Data.Linq

Partial Public Class TimeCardManager
    Inherits IRefreshableList(Of TimeCard)

    ''' <summary>
    ''' Every case joins time cards to contacts on the contact ID and keeps cards for this employee
    ''' whose contact's billing contact ID equals the company ID. Each case sorts newest date first,
    ''' then latest start time first, and only inv changes the remaining filters.
    ''' </summary>
    Public Function GetList(ByVal inv As InvoicedType) As List(Of TimeCard)

        ' Both IDs are read once into locals before any query runs, so every case filters on the
        ' same pair of values.
        Dim empID As Integer = OTMy.EmployeeID
        Dim coid As Integer = OTMy.CompanyID

        ' The first call skips RefreshDataContext. InitialLoad is then cleared, so each later call
        ' refreshes the data context before querying.
        If Not InitialLoad Then
            RefreshDataContext()
        End If
        InitialLoad = False

        Dim timeCards As List(Of TimeCard)

        Select Case inv
            ' Keeps billable cards whose invoice code is neither 2 nor 3, whatever their invoiced
            ' flag.
            Case InvoicedType.Dont_Care
                timeCards = (From x In db.tblTimeCards _
                             Join c In db.tblContacts On x.fldTimeCardContactID Equals c.fldContactID _
                             Where x.fldTimeCardEmployeeID = empID _
                             And c.fldBillingContactID = coid _
                             And x.fldTimeCardBillable = True _
                             And (x.fldTimeCardInvoiceCodeID <> 3 And x.fldTimeCardInvoiceCodeID <> 2) _
                             Order By x.fldTimeCardDate Descending, x.fldTimeCardStartTime Descending _
                             Select New TimeCard(x)).ToList

            ' Only a flag equal to True matches here, so a card whose nullable invoiced flag is
            ' empty is left out.
            Case InvoicedType.Invoiced
                timeCards = (From x In db.tblTimeCards _
                             Join c In db.tblContacts On x.fldTimeCardContactID Equals c.fldContactID _
                             Where x.fldTimeCardEmployeeID = empID _
                             And x.fldTimeCardInvoiced = True _
                             And c.fldBillingContactID = coid _
                             And x.fldTimeCardBillable = True _
                             And (x.fldTimeCardInvoiceCodeID <> 3 And x.fldTimeCardInvoiceCodeID <> 2) _
                             Order By x.fldTimeCardDate Descending, x.fldTimeCardStartTime Descending _
                             Select New TimeCard(x)).ToList

            ' A missing invoiced flag counts as not invoiced, the same as False.
            Case InvoicedType.Not_Invoiced
                timeCards = (From x In db.tblTimeCards _
                             Join c In db.tblContacts On x.fldTimeCardContactID Equals c.fldContactID _
                             Where x.fldTimeCardEmployeeID = empID _
                             And (x.fldTimeCardInvoiced.HasValue = False Or x.fldTimeCardInvoiced = False) _
                             And c.fldBillingContactID = coid _
                             And x.fldTimeCardBillable = True _
                             And (x.fldTimeCardInvoiceCodeID <> 3 And x.fldTimeCardInvoiceCodeID <> 2) _
                             Order By x.fldTimeCardDate Descending, x.fldTimeCardStartTime Descending _
                             Select New TimeCard(x)).ToList

            ' This is the only case without the billable and invoice-code filters, so it returns
            ' every card for the employee and company.
            Case InvoicedType.Include_Non_Billable
                timeCards = (From x In db.tblTimeCards _
                             Join c In db.tblContacts On x.fldTimeCardContactID Equals c.fldContactID _
                             Where x.fldTimeCardEmployeeID = empID _
                             And c.fldBillingContactID = coid _
                             Order By x.fldTimeCardDate Descending, x.fldTimeCardStartTime Descending _
                             Select New TimeCard(x)).ToList

            ' Any other value uses the same filters as Dont_Care.
            Case Else
                timeCards = (From x In db.tblTimeCards _
                             Join c In db.tblContacts On x.fldTimeCardContactID Equals c.fldContactID _
                             Where x.fldTimeCardEmployeeID = empID _
                             And c.fldBillingContactID = coid _
                             And x.fldTimeCardBillable = True _
                             And (x.fldTimeCardInvoiceCodeID <> 3 And x.fldTimeCardInvoiceCodeID <> 2) _
                             Order By x.fldTimeCardDate Descending, x.fldTimeCardStartTime Descending _
                             Select New TimeCard(x)).ToList
        End Select

        ' ToList runs the query inside the chosen case, so the list is already built here and is
        ' empty when no card matches.
        Return timeCards

    End Function

End Class
