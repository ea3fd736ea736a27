' Combines manager save, add and delete operations with a collection view whose filters are
' predicates over T.
Imports System.ComponentModel

Public Interface IBoundDataItemCollection(Of T As Class)
    Inherits IManagerObject(Of T), ICollectionView
    ReadOnly Property Filters As IDataFilterCollection(Of T)
End Interface
