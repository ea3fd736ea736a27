''' <summary>
''' Wraps ProjectBudgets rows as a list of BudgetInfo items, each constructor filling the list from
''' a filtered query on a shared data context created with the field initializer, which runs before
''' any constructor body so the queries can use it. Only the project-based constructors record a
''' project ID, and AddNew relies on it to default a new item's due date. Save writes changed items
''' through the same context and then pushes the saved hours onto the first uncompleted assignment
''' found for the item's ProjectAssignmentID. Delete sends a delete only for stored rows, but always
''' drops the item from the list.
''' </summary>
Public Class BudgetInfoManager
    Inherits List(Of BudgetInfo)
    Implements IDisposable

    Public Enum IDType
        ProjectID
        EmployeeID
        AssignmentID
    End Enum

    Sub New()

        For Each row In From x In db.ProjectBudgets
            Add(New BudgetInfo(row))
        Next

    End Sub

    Sub New(ProjectID As Integer)

        _ProjectID = ProjectID
        For Each row In From x In db.ProjectBudgets Where x.ProjectID = ProjectID
            Add(New BudgetInfo(row))
        Next

    End Sub

    Sub New(ID As Integer, itemType As IDType)

        Select Case itemType
            Case IDType.AssignmentID
                For Each row In From x In db.ProjectBudgets Where x.AssignmentID = ID
                    Add(New BudgetInfo(row))
                Next
            Case IDType.EmployeeID

                For Each row In From x In db.ProjectBudgets Where x.EmployeeID = ID
                    Add(New BudgetInfo(row))
                Next
            Case IDType.ProjectID
                _ProjectID = ID

                For Each row In From x In db.ProjectBudgets Where x.ProjectID = ID
                    Add(New BudgetInfo(row))
                Next
            Case Else
        End Select
    End Sub


    Sub New(ProjectID As Integer, AssignmentID As Integer, EmployeeID As Integer)
        _ProjectID = ProjectID
        For Each row In From x In db.ProjectBudgets Where x.ProjectID = ProjectID And x.AssignmentID = AssignmentID And x.EmployeeID = EmployeeID
            Add(New BudgetInfo(row))
        Next
    End Sub

    Sub New(ProjectID As Integer, AssignmentID As Integer, EmployeeID As Integer, WorkCodeID As Integer)
        _ProjectID = ProjectID
        For Each row In From x In db.ProjectBudgets Where x.ProjectID = ProjectID And x.AssignmentID = AssignmentID And x.EmployeeID = EmployeeID And x.WorkCodeID = WorkCodeID
            Add(New BudgetInfo(row))
        Next
    End Sub

    Private db As New PelriNorDataContext(Utility.GetSQLConnectionString(120))
    Private _ProjectID As Integer

    Public Function AddNew() As BudgetInfo
        Dim itm As New BudgetInfo
        itm.DueDate = Utility.nz(Utility.DLookup("case when fldProject2ndExtention = 1 then fldProject2ndExtentionDueDate when fldProject1stExtention = 1 then fldProject1stExtentionDueDate else fldProjectDueDate end", "tblProject", "fldProjectID = " & _ProjectID), Date.Now.Date)
        Add(itm)
        Return itm
    End Function

    Public Sub Save(itm As BudgetInfo)
        'If item is new, insert and save changes
        If itm.HasChanged Then
            If itm.ID = 0 Then
                If itm.WorkCodeID > 0 OrElse itm.ProjectID > 0 OrElse itm.EmployeeID > 0 Then db.ProjectBudgets.InsertOnSubmit(itm.BudgetInfoTable)
            End If
            Utility.SubmitChanges(db)
            'Remove completed assignments once updated
            If itm.ProjectAssignmentID > 0 Then
                Dim man As New ProjectAssignmentManager(itm.ProjectAssignmentID, ProjectAssignmentManager.IDType.StatusID, True)
                man.RemoveAll(Function(a) a.Completed)
                If man.Count > 0 Then
                    man(0).TimeEstimate = itm.Hours
                    man.Save(man(0))
                End If
            End If
        End If
    End Sub

    Public Sub Save()

        For Each row In Me
            Save(row)
        Next

    End Sub

    Public Sub Delete(itm As BudgetInfo)
        If itm.ID <> 0 Then
            db.ProjectBudgets.DeleteOnSubmit(itm.BudgetInfoTable)
            Utility.SubmitChanges(db)
        End If
        Remove(itm)
    End Sub

#Region " IDisposable Support "
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
            End If
        End If
        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
