Imports System.Data.Linq

''' <summary>
''' A change conflict that SubmitChanges could not resolve. HandleExceptionXML logs the conflict's
''' members with it.
''' </summary>
Public Class ObjectResolutionFailedException
    Inherits Exception

    Public ReadOnly Property ChangeConflict As ObjectChangeConflict

    Public Sub New(ByVal innerException As Exception, ByVal conflict As ObjectChangeConflict)
        MyBase.New("A change conflict could not be resolved.", innerException)
        ChangeConflict = conflict
    End Sub
End Class

''' <summary>
''' A managed item whose manager is gone (never registered, collected or disposed).
''' </summary>
Public Class ManagedItemOrphanedException
    Inherits Exception

    Public ReadOnly Property Item As ManagedDTO

    Public Sub New(ByVal item As ManagedDTO)
        MyBase.New(String.Format("The manager of {0} no longer exists.", item))
        Me.Item = item
    End Sub
End Class
