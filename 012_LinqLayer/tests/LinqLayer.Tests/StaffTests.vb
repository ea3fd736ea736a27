Imports Xunit

''' <summary>
''' A staff member's budget copied to another (its dates and its cost at the employee's rate) and a
''' staff availability schedule deleted with the exceptions added to it since it was saved, or cleared of
''' its saved exceptions, and an employee stored without its information row keeping an alternate work
''' schedule set on it.
''' </summary>
Public Class StaffTests

    <Fact>
    Public Sub AnOpenEndedBudgetCopiesWithItsDates()
        Dim source As New StaffBudget
        source.BeginDate = #5/1/2024#
        Dim target As New StaffBudget
        target.BeginDate = #1/1/2024#
        target.EndDate = #1/31/2024#

        source.CopyTo(target)

        Assert.Equal(#5/1/2024#, target.BeginDate)
        Assert.Equal(#1/1/0001#, target.EndDate)
        Assert.Null(target.StaffBudgetRow.EndDate)
    End Sub

    <Fact>
    Public Sub ABudgetCopiedToANewOneKeepsItsCost()
        StandIn.Use()
        Try
            Dim staff As New tblEmployee With {.fldEmployeeBurden = 50D}
            Using db As New PelriNorDataContext(StandIn.ConnectionString)
                db.tblEmployees.InsertOnSubmit(staff)
                db.SubmitChanges()
            End Using
            Dim source As New StaffBudget
            source.EmployeeID = staff.fldEmployeeID
            source.Hours = 3

            Dim copy As New StaffBudget
            source.CopyTo(copy)

            Assert.Equal(150.0, copy.Cost)
        Finally
            Utility.ForceOverrideSQLConnectionString(Nothing)
        End Try
    End Sub

    <Fact>
    Public Sub ASavedScheduleGoesWithTheExceptionsAddedSince()
        StandIn.Use()
        Try
            Dim staff As Integer = StandIn.NewID()
            Using schedules As New StaffAvailabilityManager(staff)
                Dim schedule As StaffAvailability = schedules.AddNew()
                schedule.EmployeeID = staff
                schedules.Save()
                Dim dropped As New StaffAvailabilityException
                schedule.Exceptions.Add(dropped)
                schedule.Exceptions.Remove(dropped)
                schedule.Exceptions.Add(New StaffAvailabilityException)

                schedules.Delete(schedule)
            End Using
            Assert.Equal(0, Utility.DCount("*", "StaffAvailability", "EmployeeID = " & staff))
        Finally
            Utility.ForceOverrideSQLConnectionString(Nothing)
        End Try
    End Sub

    <Fact>
    Public Sub ExceptionsClearedFromASavedScheduleStayGone()
        StandIn.Use()
        Try
            Dim staff As Integer = StandIn.NewID()
            Using schedules As New StaffAvailabilityManager(staff)
                Dim schedule As StaffAvailability = schedules.AddNew()
                schedule.EmployeeID = staff
                schedule.Exceptions.Add(New StaffAvailabilityException)
                schedules.Save()

                schedule.Exceptions.Clear()
            End Using
            Using schedules As New StaffAvailabilityManager(staff)
                Assert.Empty(Assert.Single(schedules).Exceptions)
            End Using
        Finally
            Utility.ForceOverrideSQLConnectionString(Nothing)
        End Try
    End Sub

    <Fact>
    Public Sub AnEmployeeWithoutInformationKeepsAnAltWorkScheduleSetOnIt()
        StandIn.Use()
        Try
            Dim staff As New tblEmployee With {.fldCurrent = True}
            Using db As New PelriNorDataContext(StandIn.ConnectionString)
                db.tblEmployees.InsertOnSubmit(staff)
                db.SubmitChanges()
            End Using
            Using employees As New EmployeeManager(staff.fldEmployeeID)
                Dim employee As Employee = Assert.Single(employees)
                employee.IsAltWorkSchedule = True
                employees.Save(employee)
            End Using

            Using employees As New EmployeeManager(staff.fldEmployeeID)
                Assert.True(Assert.Single(employees).IsAltWorkSchedule)
            End Using
        Finally
            Utility.ForceOverrideSQLConnectionString(Nothing)
        End Try
    End Sub

    <Fact>
    Public Sub ADepartmentListsTheStaffInIt()
        StandIn.Use()
        Try
            Dim department As New valTblWorkCodeDept With {.fldWCDeptDesc = "Audit"}
            Dim staff As New tblEmployee With {.fldCurrent = True}
            Using db As New PelriNorDataContext(StandIn.ConnectionString)
                db.valTblWorkCodeDepts.InsertOnSubmit(department)
                db.tblEmployees.InsertOnSubmit(staff)
                db.SubmitChanges()
                db.tblEmployeeDeptRelationships.InsertOnSubmit(New tblEmployeeDeptRelationships With {.fldEmployeeID = staff.fldEmployeeID, .fldDepartmentID = department.fldWCDeptID})
                db.SubmitChanges()
            End Using

            Assert.Equal(staff.fldEmployeeID, Assert.Single(New EmployeeManager(New EmployeeDepartment(department), False)).EmployeeID)
        Finally
            Utility.ForceOverrideSQLConnectionString(Nothing)
        End Try
    End Sub

End Class
