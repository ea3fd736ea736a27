''' <summary>
''' Basic persistence contract for saving all entities or one, creating a new entity and deleting
''' one.
''' </summary>
Public Interface IManagerObject(Of TEntity As Class)
    Sub Save()
    Sub Save(itm As TEntity)
    Function AddNew() As TEntity
    Sub Delete(itm As TEntity)
End Interface
