' Defines a nested class inside the time card manager with public fields for an invoiced-type
' value, a list of integer ids and a manager reference.
Imports LinqLayer.BusinessProcessing
Imports System.Data.Linq.SqlClient
Partial Public Class TimeCardManager
    Inherits IRefreshableList(Of TimeCard)
    Partial Friend NotInheritable Class InvoiceFilterState
        Public invoiceType As TimeCardManager.InvoicedType
        Public ids As List(Of Integer)
        Public manager As TimeCardManager
        ''' <summary>
        ''' The constructor sets nothing, so ids and manager stay Nothing until a caller assigns
        ''' them.
        ''' </summary>
        Public Sub New()
        End Sub
    End Class
End Class
