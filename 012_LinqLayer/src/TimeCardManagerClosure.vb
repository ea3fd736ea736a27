Partial Public Class TimeCardManager

    ''' <summary>
    ''' The state chk() runs on: the manager whose data context it queries (chj), the invoiced
    ''' filter (chf), the billing contact (chg) and the first and last day of the period (chh, chi).
    ''' </summary>
    Partial Friend NotInheritable Class pm
        Friend chj As TimeCardManager
        Friend chf As InvoicedType
        Friend chg As Integer
        Friend chh As Date
        Friend chi As Date
    End Class

End Class
