''' <summary>
''' Loads relationship rows from a PelriNorDataContext, filtered by employee or by department, into
''' a list of EmployeeDeptRelationships. The same context stays open so rows can later be inserted,
''' submitted or deleted through it. AddNew adds an unsaved item. Save inserts rows whose ID is 0
''' and submits changed items. Delete submits a removal and drops the item from the list. Dispose
''' disposes each item, clears the list and disposes the context, so no item may be used afterwards.
''' </summary>
Public Class EmployeeDeptRelationshipsManager
    Inherits List(Of EmployeeDeptRelationships)
    Implements IManagerObject(Of EmployeeDeptRelationships)
    Implements IDisposable

#Region " IDisposable Support "
    Private disposedValue As Boolean ' To detect redundant calls
    Private db As PelriNorDataContext


    Public Enum IDType
        DepartmentID
        EmployeeID
    End Enum


    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

#Region " Public Methods "
    ''' <summary>
    ''' Gives the same result as the two-argument constructor called with IDType.EmployeeID.
    ''' </summary>
    Public Sub New(ByVal EmployeeID As Integer) ' Gets deparments for employee
        db = New PelriNorDataContext(Utility.GetSQLConnectionString(120))

        For Each rel In (From x In db.tblEmployeeDeptRelationships Where x.fldEmployeeID = EmployeeID)

            Dim itm As New EmployeeDeptRelationships(rel)
            Me.Add(itm)
        Next
    End Sub

    Public Sub New(ByVal ID As Integer, ByVal idType As IDType)
        db = New PelriNorDataContext(Utility.GetSQLConnectionString(120))

        If idType = IDType.EmployeeID Then
            For Each rel In (From x In db.tblEmployeeDeptRelationships Where x.fldEmployeeID = ID)
                Me.Add(New EmployeeDeptRelationships(rel))
            Next
        ElseIf idType = IDType.DepartmentID Then
            For Each rel In (From x In db.tblEmployeeDeptRelationships Where x.fldDepartmentID = ID)
                Me.Add(New EmployeeDeptRelationships(rel))
            Next
        End If
    End Sub

    Public Function AddNew() As EmployeeDeptRelationships Implements IManagerObject(Of EmployeeDeptRelationships).AddNew
        Dim rel As New EmployeeDeptRelationships
        Me.Add(rel)

        Return rel
    End Function

    Public Sub Save() Implements IManagerObject(Of EmployeeDeptRelationships).Save
        For Each rel As EmployeeDeptRelationships In Me
            Me.Save(rel)
        Next
    End Sub

    Public Sub Save(ByVal rel As EmployeeDeptRelationships) Implements IManagerObject(Of EmployeeDeptRelationships).Save
        If rel.HasChanged Then
            ' Rows loaded by this manager's query are already tracked by db, so only new rows need
            ' InsertOnSubmit before submitting.
            If rel.ID = 0 Then
                db.tblEmployeeDeptRelationships.InsertOnSubmit(rel.EmployeeDeptRelationTable)
            End If

            Utility.SubmitChanges(db)
            ' Clearing the flag after submitting makes a repeated Save skip this item.
            rel.HasChanged = False
        End If
    End Sub

    Public Sub Delete(ByVal rel As EmployeeDeptRelationships) Implements IManagerObject(Of EmployeeDeptRelationships).Delete
        ' The integer ID converts to Boolean, so any nonzero ID counts as stored. An item with ID
        ' 0 was never inserted and is only removed from the list.
        If rel.ID Then
            db.tblEmployeeDeptRelationships.DeleteOnSubmit(rel.EmployeeDeptRelationTable)
            Utility.SubmitChanges(db)
        End If
        Me.Remove(rel)
    End Sub

#End Region

#Region "IDisposable Support"

    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                For Each rel In Me
                    rel.Dispose()
                Next
                Me.Clear()
                db.Dispose()
            End If
        End If
        Me.disposedValue = True
    End Sub

#End Region

End Class
