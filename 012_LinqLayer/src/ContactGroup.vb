''' <summary>
''' One contact group (a ContactGroups row). ContactGroupManager loads, saves and deletes them.
''' </summary>
Public Class ContactGroup
    Implements IDisposable

    Public Property ContactGroupsTable As ContactGroups
    ''' <summary>
    ''' A new group starts changed so that Save inserts it.
    ''' </summary>
    Public Property HasChanged As Boolean

    Public Sub New()
        ContactGroupsTable = New ContactGroups
        HasChanged = True
    End Sub
    Public Sub New(ByVal tbl As ContactGroups)
        ContactGroupsTable = tbl
    End Sub

    ''' <summary>
    ''' 0 until the group is saved.
    ''' </summary>
    Public ReadOnly Property ContactGroupID As Integer
        Get
            Return ContactGroupsTable.ContactGroupID
        End Get
    End Property

    Private disposedValue As Boolean
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not disposedValue Then
            ContactGroupsTable = Nothing
        End If
        disposedValue = True
    End Sub
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
End Class
