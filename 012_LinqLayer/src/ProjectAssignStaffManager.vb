''' <summary>
''' One staff budget line of a project from the old budget system (a tblProjectAssignStaff row).
''' </summary>
Public Class ProjectAssignStaff
    Public Property ProjectAssignStaffTable As tblProjectAssignStaff

    Public Sub New(ByVal tbl As tblProjectAssignStaff)
        ProjectAssignStaffTable = tbl
    End Sub

    Public ReadOnly Property ProjectID As Integer
        Get
            Return nz(ProjectAssignStaffTable.fldProjectID, 0)
        End Get
    End Property
    Public ReadOnly Property EmployeeID As Integer
        Get
            Return nz(ProjectAssignStaffTable.fldEmployeeID, 0)
        End Get
    End Property
    Public ReadOnly Property StaffBudgetHours As Double
        Get
            Return nz(ProjectAssignStaffTable.fldStaffBudgetHours, 0.0)
        End Get
    End Property
    Public ReadOnly Property StaffBudgetDollars As Double
        Get
            Return nz(ProjectAssignStaffTable.fldStaffBudgetDollars, 0.0)
        End Get
    End Property
    Public ReadOnly Property EstimateRetailDollars As Double
        Get
            Return nz(ProjectAssignStaffTable.fldEstimateRetailDollars, 0.0)
        End Get
    End Property
End Class

''' <summary>
''' Every staff budget line of the old budget system.
''' </summary>
Public Class ProjectAssignStaffManager
    Inherits List(Of ProjectAssignStaff)

    Public Sub New()
        Using db As New PelriNorDataContext(GetSQLConnectionString(120))
            For Each row In db.tblProjectAssignStaffs
                Add(New ProjectAssignStaff(row))
            Next
        End Using
    End Sub
End Class
