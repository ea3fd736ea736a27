''' <summary>
''' Builds one flat list that mixes departments and employees, each wrapped as an
''' EmployeeAndDepartmentMerge. Each entry carries an ID, display text and a TypeID flag saying
''' which kind of record the ID belongs to. The parameterless constructor adds departments that have
''' a current employee, then every current employee. The integer constructor adds a single employee.
''' Save, Delete and AddNew all throw NotImplementedException, so the list can only be built and
''' read.
''' </summary>
Public Class EmployeeAndDepartmentMergeManager
    Inherits List(Of EmployeeAndDepartmentMerge)
    Implements IDisposable
    Implements IManagerObject(Of EmployeeAndDepartmentMerge)

#Region " IDisposable Support "
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' No resources are held, so disposing only records that it happened.
        If Not Me.disposedValue Then
            If disposing Then
            End If
        End If
        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Me.Dispose(True)
    End Sub
#End Region

    Public Sub New()
        Using db As New EmployeeDepartmentManager
            ' Every employee is loaded once, before the department loop; only those with Current
            ' set are added further down.
            Dim empmng As New EmployeeManager(Load_Type.LoadAll)

            db.ForEach(Sub(department)


                           ' Each department opens its own relationship manager, and so its own
                           ' data context, which the Using block disposes after the check.
                           Using relmng As New EmployeeDeptRelationshipsManager(department.EmployeeDeptID, EmployeeDeptRelationshipsManager.IDType.DepartmentID)

                               Dim lst As List(Of Integer) = (From x In relmng Select x.EmployeeID).ToList

                               Using emp As New EmployeeManager(lst)
                                   ' A department is kept only if at least one linked employee is
                                   ' current. For flags False and True, All gives False and the
                                   ' department is added. A department with no linked employees is
                                   ' dropped, because All on an empty list gives True.
                                   If Not emp.All(Function(x) x.Current = False) Then
                                       Dim itm As New EmployeeAndDepartmentMerge
                                       itm.ID = department.EmployeeDeptID
                                       itm.Display = department.EmployeeDeptDesc
                                       itm.TypeID = EmployeeAndDepartmentMerge.IDType.Department
                                       Add(itm)
                                   End If
                               End Using
                           End Using
                       End Sub)

            ' Employees are added after all departments, so the list holds departments first and
            ' then employees.
            empmng.ForEach(Sub(emp)
                               If emp.Current = True Then


                                   Dim itm As New EmployeeAndDepartmentMerge
                                   itm.ID = emp.EmployeeID
                                   itm.Display = emp.FullName
                                   itm.TypeID = EmployeeAndDepartmentMerge.IDType.Employee
                                   Add(itm)
                               End If
                           End Sub)
        End Using
    End Sub

    Public Sub New(ByVal employeeID As Integer)
        Dim mng As New EmployeeManager(employeeID)
        ' The ID must match an existing employee, because emp is read with no check. Unlike the
        ' other constructor, the Current flag is not tested here.
        Dim emp As Employee = mng.FirstOrDefault

        Dim itm As New EmployeeAndDepartmentMerge
        itm.ID = emp.EmployeeID
        itm.Display = emp.FullName
        itm.TypeID = EmployeeAndDepartmentMerge.IDType.Employee
        Me.Add(itm)
    End Sub


    Public Sub Save() Implements IManagerObject(Of EmployeeAndDepartmentMerge).Save
        Throw New NotImplementedException
    End Sub

    Public Sub Save(itm As EmployeeAndDepartmentMerge) Implements IManagerObject(Of EmployeeAndDepartmentMerge).Save
        Throw New NotImplementedException
    End Sub

    Public Sub Delete(itm As EmployeeAndDepartmentMerge) Implements IManagerObject(Of EmployeeAndDepartmentMerge).Delete
        Throw New NotImplementedException
    End Sub

    Public Function AddNew() As EmployeeAndDepartmentMerge Implements IManagerObject(Of EmployeeAndDepartmentMerge).AddNew
        Throw New NotImplementedException
    End Function
End Class
