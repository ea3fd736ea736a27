''' <summary>
''' One checklist item (a CheckListItems row) of a call, to-do, project or assignment. The owner is
''' AssignmentID together with TaskTypeID, which uses the activity-list numbers (1 call, 2 to-do,
''' 4 project, 5 assignment).
''' </summary>
Partial Public Class CheckList

    Public Enum TypeEnum
        [Call] = 1
        ToDo = 2
        Project = 4
        Assignment = 5
    End Enum

    Public Property CheckListTable As CheckListItems
    Public Property HasChanged As Boolean

    Public Sub New()
        CheckListTable = New CheckListItems
        HasChanged = True
    End Sub
    Public Sub New(ByVal tbl As CheckListItems)
        CheckListTable = tbl
    End Sub

    Public ReadOnly Property CheckListItemID As Integer
        Get
            Return CheckListTable.CheckListItemID
        End Get
    End Property
    ''' <summary>
    ''' The id of the owning call, to-do, project or assignment (status).
    ''' </summary>
    Public Property AssignmentID As Integer
        Get
            Return nz(CheckListTable.AssignmentID, 0)
        End Get
        Set(ByVal value As Integer)
            If value <> AssignmentID OrElse CheckListTable.AssignmentID Is Nothing Then
                CheckListTable.AssignmentID = value
                HasChanged = True
            End If
        End Set
    End Property
    Public Property TaskTypeID As Integer
        Get
            Return nz(CheckListTable.TaskTypeID, 0)
        End Get
        Set(ByVal value As Integer)
            If value <> TaskTypeID OrElse CheckListTable.TaskTypeID Is Nothing Then
                CheckListTable.TaskTypeID = value
                HasChanged = True
            End If
        End Set
    End Property
    Public Property Description As String
        Get
            Return nz(CheckListTable.Description, "")
        End Get
        Set(ByVal value As String)
            If value <> Description OrElse CheckListTable.Description Is Nothing Then
                CheckListTable.Description = value
                HasChanged = True
            End If
        End Set
    End Property
    Public Property Completed As Boolean
        Get
            Return nz(CheckListTable.Completed, False)
        End Get
        Set(ByVal value As Boolean)
            If value <> Completed OrElse CheckListTable.Completed Is Nothing Then
                CheckListTable.Completed = value
                HasChanged = True
            End If
        End Set
    End Property
End Class

''' <summary>
''' The checklist items of one owner (New(ownerID, taskTypeID)), or an empty list to add items to
''' (New()). Each manager has its own data context.
''' </summary>
Public Class CheckListManager
    Inherits List(Of CheckList)
    Implements IDisposable

    Private db As New PelriNorDataContext(Utility.GetSQLConnectionString(120))
    Private ReadOnly _ownerID As Integer
    Private ReadOnly _taskTypeID As Integer

    Public Sub New()
    End Sub

    ''' <summary>
    ''' taskTypeID takes any of the owner-type enums (CheckList.TypeEnum, TaskType, ...).
    ''' </summary>
    Public Sub New(ByVal ownerID As Integer, ByVal taskTypeID As Integer)
        _ownerID = ownerID
        _taskTypeID = taskTypeID
        For Each row In From x In db.CheckListItems Where x.AssignmentID = ownerID AndAlso x.TaskTypeID = taskTypeID
            Add(New CheckList(row))
        Next
    End Sub

    ''' <summary>
    ''' The new item belongs to this manager's owner (if it has one) and is inserted by the next
    ''' Save.
    ''' </summary>
    Public Function AddNew() As CheckList
        Dim item As New CheckList
        If _taskTypeID <> 0 Then
            item.AssignmentID = _ownerID
            item.TaskTypeID = _taskTypeID
        End If
        Add(item)
        Return item
    End Function

    Public Sub Save()
        For Each itm In Me
            StageChanges(itm)
        Next
        Utility.SubmitChanges(db)
        ForEach(Sub(i) i.HasChanged = False)
    End Sub

    Public Sub Save(ByVal item As CheckList)
        StageChanges(item)
        Utility.SubmitChanges(db)
        item.HasChanged = False
    End Sub

    Private Sub StageChanges(ByVal item As CheckList)
        If item.HasChanged AndAlso item.CheckListItemID = 0 Then
            db.CheckListItems.InsertOnSubmit(item.CheckListTable)
        End If
    End Sub

    ''' <summary>
    ''' An item never saved is only taken out of the list.
    ''' </summary>
    Public Sub Delete(ByVal item As CheckList)
        If item.CheckListItemID <> 0 Then
            db.CheckListItems.DeleteOnSubmit(item.CheckListTable)
            Utility.SubmitChanges(db)
        End If
        Remove(item)
    End Sub

    Private disposedValue As Boolean
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not disposedValue AndAlso disposing Then
            Clear()
            db.Dispose()
        End If
        disposedValue = True
    End Sub
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
End Class

''' <summary>
''' A checklist template item (AssignmentCheckListItemGroup row): the text of an item that a new
''' project (StatusDescriptionID -1) or a new assignment of a status description gets.
''' </summary>
Public Class CheckListAssignmentGroup
    Public Property GroupTable As AssignmentCheckListItemGroup

    Public Sub New(ByVal tbl As AssignmentCheckListItemGroup)
        GroupTable = tbl
    End Sub

    Public ReadOnly Property CheckListItemDescription As String
        Get
            Return nz(GroupTable.CheckListItemDescription, "")
        End Get
    End Property
End Class

''' <summary>
''' The template items for a status description (-1: the project's own list) of a project
''' description.
''' </summary>
Public Class CheckListAssignmentGroupManager
    Inherits List(Of CheckListAssignmentGroup)
    Implements IDisposable

    Public Sub New(ByVal statusDescriptionID As Integer, ByVal projectDescriptionID As Integer)
        Using db As New PelriNorDataContext(Utility.GetSQLConnectionString(120))
            For Each row In From x In db.AssignmentCheckListItemGroups
                            Where x.StatusDescriptionID = statusDescriptionID AndAlso x.ProjectDescriptionID = projectDescriptionID
                Add(New CheckListAssignmentGroup(row))
            Next
        End Using
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Clear()
    End Sub
End Class

''' <summary>
''' Checklist owner types by other callers' names; same numbers as CheckList.TypeEnum.
''' </summary>
Public Enum TaskType
    Project = 4
    Assignment = 5
    Status = 5
End Enum

Public Enum TaskTypes
    Assignments = 5
End Enum

Public Enum CheckListOwner
    ToDo = 2
End Enum

''' <summary>
''' Project-file constants: the checklist owner type of an assignment (status) and the
''' activity-list entry that says the client was spoken with.
''' </summary>
Public Class ClientFileProjectData
    Public Enum TaskType
        Status = 5
    End Enum
    Public Enum ActivityEventID
        SpokeWith = 42
    End Enum
End Class
