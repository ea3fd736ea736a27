Partial Public Class TimeCardManager

    ''' <summary>
    ''' The state GetTimeCards() runs on: the manager whose data context it queries, the invoiced
    ''' filter, the billing contact and the first and last day of the period.
    ''' </summary>
    Partial Friend NotInheritable Class BillingContactTimeCardsQuery
        Friend manager As TimeCardManager
        Friend invoiceType As InvoicedType
        Friend billingContactID As Integer
        Friend startDate As Date
        Friend endDate As Date
    End Class

End Class
