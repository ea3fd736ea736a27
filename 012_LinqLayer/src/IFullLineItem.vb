''' <summary>
''' Partial and summary invoice line contracts. Each one holds an original amount beside an override
''' and raises OverrideChanged with itself. Combine merges two items of the same contract into one.
''' </summary>
Public Interface IPartialLineItem
    Event OverrideChanged(Item As IPartialLineItem)
    Function Combine(Item As IPartialLineItem) As IPartialLineItem
    Property ItemID As Integer
    Property InvoiceID As Integer
    Property OriginalAmount As Double
    Property Override As Double
    Property SortOrder As Double
    ReadOnly Property SubItems As Object
    Property Description As String
End Interface

Public Interface ISummaryLineItem
    Event OverrideChanged(Item As ISummaryLineItem)
    Function Combine(Item As ISummaryLineItem) As ISummaryLineItem
    Property Description As String
    Property InvoiceID As Integer
    Property ItemID As Integer
    Property Override As Double
    Property SortOrder As Double

    Property OriginalAmount As Double
End Interface
