' Wraps file access type rows, each a set of Boolean flags with a description, and keeps them in a
' lockable manager list. FileAccessType reads and writes a strongly typed FileAccessTypes row
' directly and sets HasChanged when Description or any flag is written. Its IsEditable comes from
' a binding that is installed when a manager is attached. FileAccessTypeManager loads the rows
' highest ID first, inserts items whose FileAccessTypeID is 0, submits each change immediately,
' and raises Added, Modified or Deleted. RefreshItem either pulls a missing row into the list or
' overwrites an item with its stored values.
Imports System.ComponentModel

#Region "EVT Security"

Public Class FileAccessType
    Inherits ManagedDTO
    Implements ILockableObject(Of FileAccessType)

    Public Sub New()
        ' A new item gets an empty row, so its FileAccessTypeID is 0 and Save inserts it.
        Dim ft As New FileAccessTypes
        FileAccessTypesTable = ft
    End Sub
    Public Sub New(FileAccessTypesTable As FileAccessTypes)
        Me.FileAccessTypesTable = FileAccessTypesTable
    End Sub

    Private manager As FileAccessTypeManager


    ''' <summary>
    ''' This stays null until a manager is attached, and while it is null IsEditable reports True.
    ''' </summary>
    Private _editableBinding As Func(Of Boolean)
    Public Property editableBinding As Func(Of Boolean)
        Get
            Return _editableBinding
        End Get
        Set(value As Func(Of Boolean))
            _editableBinding = value
        End Set
    End Property
    Public ReadOnly Property IsEditable As Boolean
        Get
            ' The binding is evaluated on every read, so a change to the manager's IsEditable
            ' shows up without rebinding.
            Return If(_editableBinding IsNot Nothing, _editableBinding(), True)
        End Get
    End Property

    Public Overrides Property DataSource As Object
        Get
            Return FileAccessTypesTable
        End Get
        Set(value As Object)
            FileAccessTypesTable = value
        End Set
    End Property

    Private Property ILockableObject_manager As ILockableManager(Of FileAccessType) Implements ILockableObject(Of FileAccessType).manager
        Get
            Return manager
        End Get
        Set(value As ILockableManager(Of FileAccessType))
            ' Only a FileAccessTypeManager fits; CType throws for any other ILockableManager.
            ' Assigning Nothing clears the manager but keeps the old binding, whose lambda then
            ' sees manager Is Nothing and returns True.
            manager = CType(value, FileAccessTypeManager)
            If manager IsNot Nothing Then
                editableBinding = Function() manager Is Nothing OrElse manager.IsEditable
            End If
        End Set
    End Property

    Dim _FileAccessTypesTable As FileAccessTypes
    Public Property FileAccessTypesTable As FileAccessTypes
        Get
            Return _FileAccessTypesTable
        End Get
        Set(value As FileAccessTypes)
            _FileAccessTypesTable = value
        End Set
    End Property

    Public Overrides ReadOnly Property Identity As Integer
        Get
            Return FileAccessTypeID
        End Get
    End Property


    Public Property FileAccessTypeID As Integer
        Get
            ' Identity and all of the manager's insert and delete decisions rest on this value; 0
            ' means the row has not been stored.
            Return nz(FileAccessTypesTable.FileAccessTypeID, 0)
        End Get
        Set(value As Integer)
            ' Unlike the other setters, this one does not set HasChanged.
            FileAccessTypesTable.FileAccessTypeID = value
        End Set
    End Property
    Public Property Description As String
        Get
            Return nz(FileAccessTypesTable.Description, "")
        End Get
        Set(value As String)
            FileAccessTypesTable.Description = value
            HasChanged = True
        End Set
    End Property
    Public Property ReadFile As Boolean
        Get
            Return nz(FileAccessTypesTable.ReadFile, True)
        End Get
        Set(value As Boolean)
            FileAccessTypesTable.ReadFile = value
            HasChanged = True
        End Set
    End Property

    Public Property Write As Boolean
        Get
            Return nz(FileAccessTypesTable.Write, True)
        End Get
        Set(value As Boolean)
            FileAccessTypesTable.Write = value
            HasChanged = True
        End Set
    End Property

    Public Property List As Boolean
        Get
            Return nz(FileAccessTypesTable.List, True)
        End Get
        Set(value As Boolean)
            FileAccessTypesTable.List = value
            HasChanged = True
        End Set
    End Property

    Public Property DeleteFile As Boolean
        Get
            Return nz(FileAccessTypesTable.DeleteFile, True)
        End Get
        Set(value As Boolean)
            FileAccessTypesTable.DeleteFile = value
            HasChanged = True
        End Set
    End Property

    Public Property Email As Boolean
        Get
            Return nz(FileAccessTypesTable.Email, True)
        End Get
        Set(value As Boolean)
            FileAccessTypesTable.Email = value
            HasChanged = True
        End Set
    End Property

    Public Property Portal As Boolean
        Get
            Return nz(FileAccessTypesTable.Portal, True)
        End Get
        Set(value As Boolean)
            FileAccessTypesTable.Portal = value
            HasChanged = True
        End Set
    End Property

#Region "IDisposable Support"
    ''' <summary>
    ''' After this, FileAccessTypesTable is Nothing, and every property getter dereferences it.
    ''' </summary>
    Protected Overrides Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            ' set large fields to null.
            Me.FileAccessTypesTable = Nothing
        End If
        Me.disposedValue = True
    End Sub


#End Region

End Class
Partial Public Class FileAccessTypeManager
    Inherits IRefreshableList(Of FileAccessType)
    Implements ILockableManager(Of FileAccessType)

    Private Sub ILockableManager_Add(item As FileAccessType) Implements ILockableManager(Of FileAccessType).Add
        Add(item)
    End Sub

    Public Sub New()
        ' Items are added with the highest FileAccessTypeID first.
        Dim accessTypeRecords = (From x In db.FileAccessTypes Order By x.FileAccessTypeID Descending)
        For Each itm In accessTypeRecords
            Dim accessType As New FileAccessType(itm)
            Add(accessType)
        Next
    End Sub

    ''' <summary>
    ''' This starts False, so items bound to this manager report IsEditable False until it is set
    ''' True.
    ''' </summary>
    Private _iseditable As Boolean = False
    Public Property IsEditable As Boolean
        Get
            Return _iseditable
        End Get
        Set(value As Boolean)
            _iseditable = value
        End Set
    End Property

    Public Overrides Function AddNew() As FileAccessType
        Dim itm = New FileAccessType()
        Add(itm)
        Return itm
    End Function

    Public Overrides Sub Save(f As FileAccessType)
        If f.HasChanged Then
            ' This is captured before SubmitChanges, because submitting an insert can fill in the
            ' key and make the item look like an existing one.
            Dim isNew = (f.FileAccessTypeID = 0)
            If f.FileAccessTypeID = 0 Then
                db.FileAccessTypes.InsertOnSubmit(f.FileAccessTypesTable)
            End If

            SubmitChanges(db)
            ' HasChanged is cleared only after a successful submit; if SubmitChanges throws, the
            ' item stays flagged and no event is raised.
            If f.HasChanged Then f.HasChanged = False

            If isNew Then
                RaiseAdded(f)
            Else
                RaiseModified(f)
            End If

        End If
    End Sub

    Public Overrides Sub Save()

        ' The loop repeats the steps of Save(f) for each item, with one SubmitChanges per changed
        ' item.
        For Each f In Me
            If f.HasChanged Then
                Dim isNew = (f.FileAccessTypeID = 0)
                If f.FileAccessTypeID = 0 Then
                    db.FileAccessTypes.InsertOnSubmit(f.FileAccessTypesTable)
                End If

                SubmitChanges(db)
                If f.HasChanged Then f.HasChanged = False

                If isNew = True Then
                    RaiseAdded(f)
                Else
                    RaiseModified(f)
                End If

            End If
        Next
    End Sub

    Public Overrides Sub Delete(f As FileAccessType)
        If f.FileAccessTypeID <> 0 Then
            ' Deleted is raised before the store delete, so listeners are notified even if
            ' SubmitChanges then throws.
            RaiseDeleted(f)
            db.FileAccessTypes.DeleteOnSubmit(f.FileAccessTypesTable)
            SubmitChanges(db)
        End If
        ' The item is removed from the list in every case, including items never saved.
        Remove(f)
    End Sub

    Public Overrides Sub RefreshItem(itemID As Integer)
        ' The list is searched first; an ID found in neither the list nor the store leaves
        ' everything unchanged.
        Dim itm = FirstOrDefault(Function(x) x.FileAccessTypeID = itemID)
        If itm Is Nothing Then
            Dim rec = db.FileAccessTypes.FirstOrDefault(Function(x) x.FileAccessTypeID = itemID)
            If rec IsNot Nothing Then Add(New FileAccessType(rec))
        Else
            RefreshItem(itm)
        End If
    End Sub
    Public Overrides Sub RefreshItem(itm As FileAccessType)

        ' The stored values overwrite any edits in the row, so clearing HasChanged makes the flag
        ' match the row again.
        db.Refresh(System.Data.Linq.RefreshMode.OverwriteCurrentValues, itm.FileAccessTypesTable)
        itm.HasChanged = False
    End Sub

End Class

#End Region
