Imports PortalServiceModel

Partial Public Class InvoiceManager
    Inherits IRefreshableList(Of Invoice)
    Implements IDisposable

    ''' <summary>
    ''' What the loaders of this file read: the contact whose invoices they return (set by the caller).
    ''' </summary>
    Public Property MyObjectLoader As New ObjectLoaderCriteria
    Public Class ObjectLoaderCriteria
        Public Property ContactID As Integer
    End Class

    'DATE RANGE
    'used primarily for transaction-level list
    Public Function GetInvoiceByCreatedDate(ByVal startDate As Date, ByVal endDate As Date) As List(Of Invoice)

        With MyObjectLoader
            ' The first call uses the data context as loaded. Every later call refreshes it and
            ' fixes null discounts before querying.
            If Not InitialLoad Then
                RefreshDataContext()
                FixNullDiscounts()
            End If
            InitialLoad = False
            ' Both date bounds are inclusive. ToList runs the query here, against the context just
            ' refreshed.
            Return (From x In db.tblInvoices
                    Where x.fldInvoiceContactID = .ContactID And
            x.fldInvoiceDate >= startDate And x.fldInvoiceDate <= endDate
                    Order By x.fldInvoiceDate
                    Select New Invoice(x, Me)).ToList
        End With
    End Function

    'DATE RANGE AND INVOICES IN CART
    'used primarily for transaction-level list
    Public Function GetInvoiceByCreatedDate(ByVal startDate As Date, ByVal endDate As Date, ByVal includeInvoicesInCart As Boolean) As List(Of Invoice)
        With MyObjectLoader
            If Not InitialLoad Then
                RefreshDataContext()
                FixNullDiscounts()
            End If
            InitialLoad = False
            If includeInvoicesInCart Then
                ' With includeInvoicesInCart set, this matches the two-argument overload.
                Return (From x In db.tblInvoices
                        Where x.fldInvoiceContactID = .ContactID And
                        x.fldInvoiceDate >= startDate And x.fldInvoiceDate <= endDate
                        Order By x.fldInvoiceDate
                        Select New Invoice(x, Me)).ToList
            Else
                ' Keeps only status IDs numerically at or below Final, so this depends on the
                ' order of the InvoiceStatus values. Statuses numbered above Final, presumably the
                ' cart ones, are dropped.
                Return (From x In db.tblInvoices
                        Where x.fldInvoiceContactID = .ContactID And
                        x.fldInvoiceDate >= startDate And x.fldInvoiceDate <= endDate And
                        x.fldInvoiceStatusID <= CType(InvoiceStatus.Final, Integer)
                        Order By x.fldInvoiceDate
                        Select New Invoice(x, Me)).ToList
            End If
        End With
    End Function

    'INVOICE IDs and DATE RANGE
    Public Function GetInvoiceByInvoiceID(ByVal invoiceIDList As List(Of Integer), ByVal startDate As Date, ByVal endDate As Date) As List(Of Invoice)

        With MyObjectLoader
            If Not InitialLoad Then
                RefreshDataContext()
                FixNullDiscounts()
            End If
            InitialLoad = False
            ' The ID list is matched against each invoice's ID, and only invoices dated
            ' from startDate to endDate inclusive are returned.
            Return (From x In db.tblInvoices
                    Where invoiceIDList.Contains(x.fldInvoiceID) AndAlso
                    x.fldInvoiceDate >= startDate AndAlso x.fldInvoiceDate <= endDate
                    Order By x.fldInvoiceDate
                    Select New Invoice(x, Me)).ToList
        End With
    End Function

End Class
