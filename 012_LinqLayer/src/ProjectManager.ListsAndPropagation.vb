' Builds lists of Project wrappers from the tblProjects table using LINQ queries, and pushes
' project changes out to related activity-list events. Every GetList overload shares the
' InitialLoad flag and the db context. A call refreshes the context unless InitialLoad is set,
' then clears the flag, so only the first call after the flag is set skips the refresh.
' PropagateChanges and UpdateProjectAssignments each walk a manager built from IDs and hand every
' item on to a per-item routine.
Partial Public Class ProjectManager
    Inherits IRefreshableList(Of Project)

    Public Function GetList() As List(Of Project)
        If Not InitialLoad Then RefreshDataContext()
        InitialLoad = False
        Dim result As New List(Of Project)
        For Each t In From p In db.tblProjects Select p
            result.Add(New Project(t))
        Next
        Return result
    End Function


    Public Function GetList(sorted As Boolean, logFunction As Action(Of String)) As List(Of Project)
        If Not InitialLoad Then RefreshDataContext()
        InitialLoad = False
        Dim result As New List(Of Project)
        ' The inner join to tblContacts leaves out any project whose contact ID has no matching
        ' contact. Rows are ordered by company name, then completed flag, then due date.
        ' logFunction receives each item's DisplayAs before the item is added.
        For Each t In _
            From p In db.tblProjects
            Join c In db.tblContacts On p.fldProjectContactID Equals c.fldContactID
            Order By c.fldCompanyName, p.fldProjectCompleted, p.fldProjectDueDate
            Select p
            Dim item = New Project(t)
            logFunction(item.DisplayAs)
            result.Add(item)
        Next
        Return result
    End Function


    Public Function GetList(completedProject As Boolean, employee As Integer, logFunction As Action(Of String)) As List(Of Project)
        If Not InitialLoad Then RefreshDataContext()
        InitialLoad = False
        Dim result As New List(Of Project)
        ' Assumes the manager holds at least one employee for the given ID.
        Using EmpMgr As New EmployeeManager(employee)
            ' Super users and super admins see projects for every company. Other employees see
            ' only projects whose contact belongs to their own CompanyID.
            If EmpMgr(0).SuperUser Or EmpMgr(0).SuperAdmin Then
                ' With no Select clause, each t pairs the project with its contact, which is why
                ' the loop reads t.p.
                For Each t In _
                    From p In db.tblProjects
                    Join c In db.tblContacts On p.fldProjectContactID Equals c.fldContactID
                    Order By c.fldCompanyName, p.fldProjectCompleted, p.fldProjectDueDate
                    ' A null or False completed flag always passes this test. A completed project
                    ' passes only when completedProject is True. For example, a completed row with
                    ' completedProject False is skipped.
                    If If(t.p.fldProjectCompleted.HasValue, Not t.p.fldProjectCompleted, True) Or completedProject Then
                        Dim item = New Project(t.p)
                        logFunction(item.DisplayAs)
                        result.Add(item)
                    End If
                Next
            Else
                For Each t In _
                    From p In db.tblProjects
                    Join c In db.tblContacts On p.fldProjectContactID Equals c.fldContactID
                    Where c.fldCompanyID = EmpMgr(0).CompanyID
                    Order By c.fldCompanyName, p.fldProjectCompleted, p.fldProjectDueDate
                    If If(t.p.fldProjectCompleted.HasValue, Not t.p.fldProjectCompleted, True) Or completedProject Then
                        Dim item = New Project(t.p)
                        logFunction(item.DisplayAs)
                        result.Add(item)
                    End If
                Next
            End If
        End Using
        Return result
    End Function

    Public Function GetList(dateStart As Date, dateEnd As Date, completeProject As Boolean) As List(Of Project)
        If Not InitialLoad Then RefreshDataContext()
        InitialLoad = False
        Dim result As New List(Of Project)
        For Each t In _
            From p In db.tblProjects
            Where p.fldProjectCompleteDate >= dateStart And p.fldProjectCompleteDate <= dateEnd And If(p.fldProjectCompleted, False) = completeProject Order By p.fldProjectDueDate.Value
            Select p
            result.Add(New Project(t))
        Next
        Return result
    End Function


    Sub PropagateChanges(UpdateActivityTable As Boolean, projectIDs As List(Of Integer))
        Using x As New ProjectManager(projectIDs)
            ' Each loaded project goes to the two-argument overload with True as its flag.
            For Each t In x
                PropagateChanges(t, True)
            Next
        End Using


        ' The activity list is refreshed once, after all projects are done, and only when it is
        ' requested and the ID list is not empty.
        If UpdateActivityTable AndAlso projectIDs.Count > 0 Then Utility.RefreshActivityList()
    End Sub

    Sub UpdateProjectAssignments(projectNumber As Integer, SuperPropagate As Boolean)
        ' *************************************************************************************************
        ' Updates the projects containued within the Project Assignment table reference to this project
        ' *************************************************************************************************
        Using x As New ProjectAssignmentManager(projectNumber)
            For Each itm In x
                ' An event is created only for an assignment that is not completed and has a popup
                ' or a reminder on.
                If (itm.Popup Or itm.ReminderOn) And Not itm.Completed Then
                    Utility.CreateActivityListEvent(itm, SuperPropagate, Nothing, True)
                End If
            Next
        End Using
    End Sub

End Class
