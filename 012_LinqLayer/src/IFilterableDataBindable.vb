''' <summary>
''' Enumerable set of predicate filters over T. A filter can be removed either by its position or by
''' passing its predicate.
''' </summary>
Public Interface IDataFilterCollection(Of T As Class)
    Inherits IEnumerable(Of IDataFilter(Of T))
    Sub AddFilter(filter As Func(Of T, Boolean))
    Sub RemoveFilter(index As Integer)
    Sub RemoveFilter(filter As Func(Of T, Boolean))
End Interface

''' <summary>
''' Wraps one predicate with an Enabled switch, and offers calls to reapply the filters and to
''' refresh one item or all items.
''' </summary>
Public Interface IDataFilter(Of T As Class)
    Property FilterFunction As Func(Of T, Boolean)
    Property Enabled As Boolean
    Sub ApplyFilters()
    Sub Refresh()
    Sub Refresh(ByRef itm As T)
End Interface
