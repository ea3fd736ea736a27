''' <summary>
''' Handler for managed-object events that accepts only ManagedDTO entity types and receives typed
''' event args.
''' </summary>
Public Delegate Sub ManagedObjectEventHandler(Of TEntity As ManagedDTO)(args As ManagedObjectEventArgs(Of TEntity))
