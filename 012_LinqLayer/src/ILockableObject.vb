''' <summary>
''' An object points back to its manager, which takes items through Add.
''' </summary>
Public Interface ILockableManager(Of T)
    Sub Add(item As T)
End Interface

Public Interface ILockableObject(Of T)
    Property manager As ILockableManager(Of T)
End Interface
