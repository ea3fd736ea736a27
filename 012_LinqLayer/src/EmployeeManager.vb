' Keeps an in-memory list of Employee objects backed by the LINQ to SQL employee table, loads it
' from the data context `db` by company and rights, ID, login name, department or a caller's
' query, and writes edits back. Save and Delete queue inserts or deletes on `db`, call
' SubmitChanges, then raise the Added, Modified or Deleted notifications and reset each employee's
' change flags. Everything shares the one context `db`, so a refresh or save affects every
' Employee wrapping a row from it. Static helpers also check the server connection list and the
' PortConfig table to tell where a user is logged in.
Imports System.Data.Linq.SqlClient
Imports System.Linq
Imports System.Data.Linq
Imports System.Linq.Expressions
Imports System.Collections.Generic

Partial Public Class EmployeeManager
    Inherits IRefreshableList(Of Employee)

#Region "Constructors"
    ''' <summary>
    ''' Only LoadAll fills the list, and it loads current employees only (Refresh(True)); any other
    ''' load type leaves the manager empty for a later Refresh or LoadQuery.
    ''' </summary>
    Public Sub New(Optional ByVal loadType As Load_Type = Load_Type.LoadAll)
        If loadType = Load_Type.LoadAll Then
            Me.Refresh(True)
        End If
    End Sub

    ''' <summary>
    ''' Current = True keeps only employees whose fldCurrent is set; False loads every employee the
    ''' logged-in user may see.
    ''' </summary>
    Public Sub New(ByVal Current As Boolean)
        Refresh(Current)
    End Sub

    Public Sub New(ByVal EmployeeID As Integer)
        Refresh(EmployeeID)
    End Sub
    Public Sub New(ByVal EmployeeIDs As List(Of Integer))
        Refresh(EmployeeIDs)
    End Sub
    Public Sub New(ByVal LoginName As String)
        Refresh(LoginName)
    End Sub
    ''' <summary>
    ''' Compiles the caller's expression on every call and runs it against `db`. The optional
    ''' post-step then filters or reshapes the rows in memory. Rows whose fldEmployeeID is already
    ''' in the manager reuse the existing Employee instance. Only unseen rows become new Employees
    ''' and are added. The returned list keeps the query's order and can hold the same instance
    ''' twice if the query returns a row twice.
    ''' </summary>
    Public Function LoadQuery(ByVal query As System.Linq.Expressions.Expression(Of Func(Of PelriNorDataContext, IQueryable(Of tblEmployee))),
                              Optional ByVal applyAfterCompile As Func(Of IQueryable(Of tblEmployee), IQueryable(Of tblEmployee)) = Nothing,
                              Optional ByVal options As DataLoadOptions = Nothing) As IList(Of Employee)
        Dim list As New List(Of Employee)
        If applyAfterCompile Is Nothing Then
            ' An identity function lets the loop below use a single path whether or not a
            ' post-step was given.
            applyAfterCompile = Function(x) x
        End If
        Try

            ' LINQ to SQL rejects changes to these settings once the context has already run a
            ' query. The Catch reports that failure and the query then runs with the context's
            ' current settings.
            If db.DeferredLoadingEnabled Then db.DeferredLoadingEnabled = False
            If Not options Is Nothing Then db.LoadOptions = options
        Catch ex As Exception
            HandleExceptionXML(ex)
        End Try
        Dim callerResult = System.Data.Linq.CompiledQuery.Compile(query).Invoke(db)
        For Each element In applyAfterCompile(callerResult)
            ' A second row with the same ID in this result takes the Else branch, because the
            ' first one was just added.
            If Not Me.ContainsKey(element.fldEmployeeID) Then
                Dim retVal As New Employee(element, True)
                Me.Add(retVal)
                list.Add(retVal)
            Else
                list.Add(Me.FirstOrDefault(element.fldEmployeeID))
            End If
        Next

        Return list
    End Function

    ''' <summary>
    ''' available = False loads the department's members; True loads current employees outside that
    ''' department (see the Refresh overload).
    ''' </summary>
    Public Sub New(ByVal ed As EmployeeDepartment, ByVal available As Boolean)
        Refresh(ed, available)
    End Sub


#End Region

#Region "Download"

    ''' <summary>
    ''' The new employee is only added to the list. Nothing reaches the database until Save. Its
    ''' EmployeeInformation row gets default schedule settings so Save can insert it alongside the
    ''' employee.
    ''' </summary>
    Public Overrides Function AddNew() As Employee
        Dim newEmp As New Employee
        Dim emp_info As New EmployeeInformation
        emp_info.EmployeeID = newEmp.EmployeeID
        emp_info.AltWorkScheduleType = CInt(Employee.AltWorkSchedulTypes.Five_Eight)
        emp_info.IsAltWorkSchedule = False
        emp_info.ScheduleAppointmentConflictChecking = True
        newEmp.EmployeeTable.EmployeeInformations.Add(emp_info)
        Me.Add(newEmp)
        Return newEmp
    End Function
    ''' <summary>
    ''' Saves every employee in the list in one SubmitChanges. Exchange contact, calendar, mail and
    ''' task settings are saved for each employee on every call, even when nothing is submitted
    ''' afterwards.
    ''' </summary>
    Public Overrides Sub Save()
        Dim hasChanged As Boolean = False
        Dim initialsChanged As Boolean = False
        'Check if there are changes, if there are no changes, make sure hasChanged is set to False
        For Each d In Me
            ' An EmployeeID of 0 marks an employee that has not been stored yet, so its table row
            ' and all of its EmployeeInformation rows are queued for insert.
            If d.EmployeeID = 0 Then
                db.tblEmployees.InsertOnSubmit(d.EmployeeTable)
                'If the user does not have employee information enabled, we must create it for them. 
                For Each info In d.EmployeeTable.EmployeeInformations

                    db.EmployeeInformations.InsertOnSubmit(info)
                Next
                hasChanged = True
            End If
            If d.ContactSettingsAccessed Then
                d.SaveExchangeContactSettings()
            End If
            d.SaveExchangeCalendarSettings()
            d.SaveExchangeMailSettings()
            d.SaveExchangeTaskSettings()
            If d.HasChanged Then
                hasChanged = True
                ' The modified time is stamped only on changed employees, before submit, so it is
                ' written in the same batch.
                d.ModifiedDate = Now
            End If
            If d.InitialsChanged Then
                ' The flag is reset as it is read, and the initials cache is cleared once after
                ' submit rather than per employee.
                d.InitialsChanged = False
                initialsChanged = True
            End If
        Next

        'Return if no changes were found
        If hasChanged = False Then Return

        ' Reached only when at least one employee was new or changed; otherwise the method has
        ' already returned without submitting.
        SubmitChanges(db)
        'Get changes to database and update the items in the current list with their real data ID
        'Set their HasChanged flag to false
        For Each d In Me
            ' Notifications go out only after a successful submit, so listeners see stored data.
            ' NeedsSync is cleared for every item, changed or not.
            If d.HasChanged Then
                If d.IsNew Then
                    RaiseAdded(d)
                Else
                    RaiseAppropriateSaveEvent(d)
                End If
                d.IsNew = False
                d.HasChanged = False
            End If
            d.NeedsSync = False
        Next
        If initialsChanged Then
            Utility.ClearEmployeeInitialsCache()
        End If
    End Sub
    ''' <summary>
    ''' Saves a single employee. An unchanged employee that is already stored returns at once, while
    ''' a new one (ID 0) always continues.
    ''' </summary>
    Public Overrides Sub Save(ByVal Emp As Employee)
        If Not Emp.HasChanged AndAlso Emp.EmployeeID <> 0 Then Return
        If Emp.EmployeeID = 0 Then
            db.tblEmployees.InsertOnSubmit(Emp.EmployeeTable)
            'If the user does not have employee information enabled, we must create it for them. 
            For Each info In Emp.EmployeeTable.EmployeeInformations
                db.EmployeeInformations.InsertOnSubmit(info)
            Next
        End If
        If Emp.ContactSettingsAccessed Then
            Emp.SaveExchangeContactSettings()
        End If
        Emp.SaveExchangeCalendarSettings()
        Emp.SaveExchangeMailSettings()
        Emp.SaveExchangeTaskSettings()
        'Get changes to database and update the items in the current list with their real data ID
        'Set their HasChanged flag to false
        SubmitChanges(db)
        If Emp.IsNew Then
            RaiseAdded(Emp)
        Else
            RaiseAppropriateSaveEvent(Emp)
        End If
        Emp.IsNew = False
        ' Unlike the list Save, only this employee's entry in the initials cache is updated, after
        ' submit so the stored ID is used.
        If Emp.InitialsChanged Then
            Emp.InitialsChanged = False
            Utility.UpdateEmployeeInitialsCache(Emp.EmployeeID)
        End If
        Emp.HasChanged = False
        Emp.NeedsSync = False
    End Sub
    ''' <summary>
    ''' Same steps as Save(Emp). A new employee always raises Added, but an existing one raises the
    ''' modify notification only when UpdateEmpInQB is True, so a caller can save without notifying.
    ''' </summary>
    Public Overloads Sub Save(ByVal Emp As Employee, ByVal UpdateEmpInQB As Boolean)
        If Not Emp.HasChanged AndAlso Emp.EmployeeID <> 0 Then Return
        If Emp.EmployeeID = 0 Then
            db.tblEmployees.InsertOnSubmit(Emp.EmployeeTable)
            'If the user does not have employee information enabled, we must create it for them. 
            For Each i In Emp.EmployeeTable.EmployeeInformations
                db.EmployeeInformations.InsertOnSubmit(i)
            Next
        End If
        If Emp.ContactSettingsAccessed Then
            Emp.SaveExchangeContactSettings()
        End If
        Emp.SaveExchangeCalendarSettings()
        Emp.SaveExchangeMailSettings()
        Emp.SaveExchangeTaskSettings()
        'Get changes to database and update the items in the current list with their real data ID
        'Set their HasChanged flag to false

        SubmitChanges(db)

        If Emp.IsNew Then
            RaiseAdded(Emp)
        ElseIf UpdateEmpInQB = True Then
            RaiseAppropriateSaveEvent(Emp)
        End If
        Emp.IsNew = False
        If Emp.InitialsChanged Then
            Emp.InitialsChanged = False
            Utility.UpdateEmployeeInitialsCache(Emp.EmployeeID)
        End If
        Emp.HasChanged = False
        Emp.NeedsSync = False
    End Sub
    ''' <summary>
    ''' Deleted is raised before the row is removed and submitted. An unsaved employee (ID 0) is
    ''' only dropped from the list, with no database work and no notification.
    ''' </summary>
    Public Overrides Sub Delete(ByVal emp As Employee)
        If emp.EmployeeID <> 0 Then
            RaiseDeleted(emp)
            db.tblEmployees.DeleteOnSubmit(emp.EmployeeTable)
            SubmitChanges(db)
        End If
        ' The cast makes the call use Remove as declared on the base list type.
        DirectCast(Me, IRefreshableList(Of Employee)).Remove(emp)
    End Sub
    ''' <summary>
    ''' Grants every permission listed here by setting it to True on the object only. A Save is
    ''' still needed to store them.
    ''' </summary>
    Public Shared Sub SetDefaultRights(ByVal emp As Employee)
        emp.ContactAdd = True
        emp.ContactEdit = True
        emp.ContactDel = True
        emp.ContactClientServices = True

        emp.AltAdd = True
        emp.AltEdit = True
        emp.AltDel = True
        emp.PersonalAdd = True
        emp.PersonalEdit = True
        emp.PersonalDel = True
        emp.LinkAdd = True
        emp.LinkDel = True

        emp.NotesAdd = True
        emp.NotesEdit = True
        emp.NotesDel = True
        emp.NotesHistory = True
        emp.NotesTimeCard = True

        emp.ToDosAdd = True
        emp.ToDosEdit = True
        emp.ToDosDel = True
        emp.ToDosTransfer = True
        emp.ToDosTimeCard = True
        emp.ToDosHistory = True

        emp.CallsAdd = True
        emp.CallsEdit = True
        emp.CallsDel = True
        emp.CallsTransfer = True
        emp.CallsTimeCard = True
        emp.CallsHistory = True

        emp.ScheduleAdd = True
        emp.ScheduleEdit = True
        emp.ScheduleDel = True
        emp.ScheduleTransfer = True
        emp.ScheduleManage = True
        emp.ScheduleTimeCard = True
        emp.ScheduleHistory = True
        emp.ScheduleMultiple = True

        emp.ProjectAdd = True
        emp.ProjectEdit = True
        emp.ProjectPostStatus = True
        emp.ProjectTimeCard = True
        emp.ProjectStatusHistory = True
        emp.ProjectReports = True
        emp.ProjectDelivery = True
        emp.ProjectList = True
        emp.ProjectEstimateProcessing = True
        emp.ProjectCompletion = True
        emp.ProjectDateEdit = True

        emp.RecordsAdd = True
        emp.RecordsEdit = True
        emp.RecordsDel = True
        emp.RecordsBox = True
        emp.RecordsManage = True
        emp.RecordsReports = True

        emp.DocumentCreate = True
        emp.DocumentDetails = True
        emp.DocumentAdd = True
        emp.DocumentReports = True

        emp.ActivityListManager = True

        emp.ProjectNoteAdd = True
        emp.ProjectNoteEdit = True
        emp.ProjectNoteDelete = True

        emp.ProFileUse = True

        emp.MobileAccess = True
    End Sub

#End Region

#Region "Refresh"


    ''' <summary>
    ''' OverwriteCurrentValues replaces the employee's unsaved edits with the stored values.
    ''' </summary>
    Public Sub Refresh(ByVal emp As Employee)
        db.Refresh(System.Data.Linq.RefreshMode.OverwriteCurrentValues, emp.EmployeeTable)
    End Sub

    ''' <summary>
    ''' The list's contents depend on the logged-in employee. If that ID has no row, the user is
    ''' treated as an ordinary user of company 0. Super admins and super users see every employee.
    ''' Others see their own company plus all super admins and super users. For example, a user of
    ''' company 3 sees company 3's employees and the super admins of any company.
    ''' </summary>
    Public Sub Refresh(ByVal Current As Boolean, Optional ByVal Reload As Boolean = False)
        Dim currentEmployeeID As Integer = GetEmployeeID()
        Dim userCompanyID As Integer = 0
        Dim superAdminError As Boolean
        ' KeepChanges re-reads the table from the database but keeps values the user has edited
        ' and not yet saved.
        If Reload Then db.Refresh(System.Data.Linq.RefreshMode.KeepChanges, db.tblEmployees)
        Dim cee = (From e In db.tblEmployees Where e.fldEmployeeID = currentEmployeeID)

        If cee.Count = 0 Then
            superAdminError = True
        Else
            userCompanyID = CInt(Utility.nz(cee.First.fldCompanyID, 0))
        End If

        Me.Clear()
        ' Each call to cee.First runs the query again.
        If superAdminError = False AndAlso (cee.First.fldSuperAdmin Or cee.First.fldSuperUser) Then
            ' A null sort order counts as 999999, so unordered employees come after ordered ones,
            ' and ties are broken by full name.
            Dim qry = From e In db.tblEmployees Order By If(e.fldSortOrder, 999999), e.FullName

            For Each emp As tblEmployee In qry
                ' The current-only filter is applied in memory after the query, not in SQL.
                If Current = False Or emp.fldCurrent Then
                    Dim retVal As New Employee(emp)
                    Me.Add(retVal)
                End If
            Next
        Else
            ' When the user's company is 0 (including a null company read through nz), rows with a
            ' null company match as well as rows with company 0.
            Dim qry = From e In db.tblEmployees Where e.fldCompanyID = userCompanyID OrElse (e.fldCompanyID Is Nothing AndAlso userCompanyID = 0) OrElse e.fldSuperAdmin OrElse e.fldSuperUser Order By If(e.fldSortOrder, 999999), e.FullName

            For Each emp As tblEmployee In qry
                If Current = False Or emp.fldCurrent Then
                    Dim retVal As New Employee(emp)
                    Me.Add(retVal)
                End If
            Next
        End If

        RaiseListRefreshed(Me.GetType)
    End Sub

    ''' <summary>
    ''' Replaces the list's contents with the rows matching this ID. If no row matches, the list is
    ''' left empty.
    ''' </summary>
    Public Sub Refresh(ByVal EmployeeID As Integer)
        Me.Clear()
        For Each emp As tblEmployee In From e In db.tblEmployees Where e.fldEmployeeID = EmployeeID

            Dim retVal As New Employee(emp)
            Me.Add(retVal)
        Next
        RaiseListRefreshed(Me.GetType)
    End Sub

    Public Sub Refresh(ByVal EmployeeIDs As List(Of Integer))
        Me.Clear()
        ' The ID list becomes an IN condition in SQL. An empty list yields an empty manager.
        For Each emp As tblEmployee In db.tblEmployees.Where(Function(e) EmployeeIDs.Contains(e.fldEmployeeID))
            Dim retVal As New Employee(emp)
            Me.Add(retVal)
        Next
        RaiseListRefreshed(Me.GetType)
    End Sub

    Public Sub Refresh(ByVal LoginName As String)
        Me.Clear()
        ' Both sides are lowered so the login match ignores case.
        For Each emp As tblEmployee In From e In db.tblEmployees Where e.fldLoginName.ToLower = LoginName.ToLower
            Dim retVal As New Employee(emp)
            Me.Add(retVal)
        Next
        RaiseListRefreshed(Me.GetType)
    End Sub
    ''' <summary>
    ''' This overload does not clear the list. The employee IDs of the department's
    ''' relationship rows are collected. When ed is Nothing, nothing is excluded.
    ''' </summary>
    Public Sub Refresh(ByVal ed As EmployeeDepartment, ByVal available As Boolean)
        ' Unlike the other overloads, this one adds to the existing list. With available = False
        ' and ed Nothing, nothing is added.
        Dim unavailableTypes As New List(Of Integer)
        If ed IsNot Nothing Then
            For Each ewpr In From x In db.tblEmployeeDeptRelationships Where x.fldDepartmentID = ed.EmployeeDeptID
                unavailableTypes.Add(ewpr.fldEmployeeID)
            Next
        End If

        If Not available Then
            For Each id As Integer In unavailableTypes
                ' Each member is loaded through its own EmployeeManager, so the Employee objects
                ' added here also belong to those managers.
                Dim emp As New EmployeeManager(id)
                If emp IsNot Nothing AndAlso emp.Count > 0 Then
                    Me.Add(emp(0))
                End If
            Next
        Else
            Dim avaEmps As New EmployeeManager(True)
            ' No current employees means nothing to add.
            If avaEmps IsNot Nothing AndAlso avaEmps.Count = 0 Then Return
            For Each ew In avaEmps
                If unavailableTypes.Contains(ew.EmployeeID) = False Then
                    Me.Add(ew)
                End If
            Next

        End If
    End Sub

#End Region

#Region "Missing Base Functions"
    ''' <summary>
    ''' Employees without a table row are skipped without any error, so every listed item wraps a
    ''' row.
    ''' </summary>
    Protected Sub Add(ByVal item As Employee)
        'Code added to eliminate scheduling event list exceptions.
        If item.EmployeeTable IsNot Nothing Then
            MyBase.Add(item)
        End If
    End Sub
    ''' <summary>
    ''' Reproduces the Refresh ordering in memory. A SortOrder of 5 comes before a null one (treated
    ''' as 999999), and two nulls are ordered by FullName.
    ''' </summary>
    Public Sub SortByDefault()
        Me.Sort(Function(a, b)
                    Dim value As Integer = (If(a.SortOrder, 999999).CompareTo(If(b.SortOrder, 999999)))
                    If value = 0 Then
                        value = a.FullName.CompareTo(b.FullName)
                    End If
                    Return value
                End Function
        )
    End Sub

#End Region

#Region "Custom Functions"
    ''' <summary>
    ''' Collects distinct host names from the server connection list whose program name contains the
    ''' application name, whose database is the configured one, and which are not this computer.
    ''' </summary>
    Public Shared Function GetCurrentLoginCount() As Boolean
        Dim lst As New List(Of String)
        For Each r As DataRow In ScalarConnection.GetServerConnections.Rows
            If r("ProgramName").ToString.Contains(Utility.otAppName) Then
                If r("DBName").ToString = RegistrySettings.Database Then
                    If r("HostName").ToString <> My.Computer.Name Then
                        ' Hosts that resolve to the same IP as this computer are treated as local
                        ' and left out.
                        If Utility.GetIPFromHostName(r("HostName").ToString) <> Utility.GetIPFromHostName(My.Computer.Name) Then
                            If lst.Contains(r("HostName").ToString) = False Then
                                lst.Add(r("HostName").ToString)
                            End If
                        End If

                    End If
                End If
            End If
        Next

        Return lst.Count
    End Function
    Public Shared Function IsUserConnected(ByVal employeeID As Integer) As Boolean
        Dim val As Boolean = False
        ' PortConfig may store "DOMAIN\NAME"; only the part after the backslash is compared with
        ' the connection host names, ignoring case.
        Dim computer As String = CStr(nz(DLookup("ComputerName", "PortConfig", String.Format("EmployeeID = {0}", employeeID)), ""))
        If computer.Contains("\") Then computer = computer.Split("\")(1)
        ' With no computer on record the user cannot be matched, so the method returns False.
        If computer = "" Then Return val

        For Each row As DataRow In ScalarConnection.GetServerConnections.Rows
            If row("HostName").ToString.ToLower = computer.ToLower = True Then
                val = True
                Exit For
            End If
        Next
        Return val
    End Function
    ''' <summary>
    ''' Compares this machine's name with the computer stored for the employee in PortConfig,
    ''' trimmed and ignoring case. A name containing a backslash gets a second try with only the
    ''' part after it.
    ''' </summary>
    Public Shared Function IsUserLoggedInLocally(empID As Integer) As Boolean
        Dim computerName As String = My.Computer.Name.Trim.ToLower
        Dim loginComputerText As String = nz(DLookup("ComputerName", "PortConfig", String.Format("EmployeeID = {0}", empID)), "").ToString.Trim.ToLower

        If computerName = loginComputerText Then
            Return True
        Else
            If computerName.Contains("\") Then computerName = computerName.Split("\")(1)
            If computerName = loginComputerText Then
                Return True
            Else
                Return False
            End If
        End If

    End Function
    Public Shared Function IsUserLoggedInLocally(emp As Employee) As Boolean
        Return IsUserLoggedInLocally(emp.EmployeeID)
    End Function

    Public Shared Function IsUserLoggedInUnderWindowsAccount(empID As Integer, account As String) As Boolean
        Dim currentUser As String = My.User.Name.Trim.ToLower
        Dim loginUserText As String = nz(DLookup("WindowsUsername", "PortConfig", String.Format("EmployeeID = {0}", empID)), "").ToString.Trim.ToLower
        If currentUser = loginUserText Then
            Return True
        Else
            If currentUser.Contains("\") Then currentUser = currentUser.Split("\")(1)
            If currentUser = loginUserText Then
                Return True
            Else
                Return False
            End If
        End If

    End Function
    Public Shared Function IsUserLoggedInUnderWindowsAccount(emp As Employee, account As String) As Boolean
        Return IsUserLoggedInUnderWindowsAccount(emp.EmployeeID, account)
    End Function
    ''' <summary>
    ''' Returns the cached instance when present. Otherwise it reads the row from `db`, wraps it and
    ''' adds it, so later calls reuse the same object.
    ''' </summary>
    Public Function [Get](ByVal employeeID As Integer) As Employee
        Dim empItem As Employee = Me.FirstOrDefault(employeeID)
        If empItem Is Nothing Then
            Dim dbEmp As tblEmployee = db.tblEmployees.FirstOrDefault(Function(x) x.fldEmployeeID = employeeID)

            empItem = New Employee(dbEmp)
            Me.Add(empItem)
        End If
        Return empItem
    End Function

    ''' <summary>
    ''' An employee that is not cached is loaded if its row exists. A row that no longer exists
    ''' removes any list entries with that ID. A cached employee is re-read in place.
    ''' </summary>
    Public Overrides Sub RefreshItem(itemID As Integer)
        Dim empItem As Employee = Me.FirstOrDefault(itemID)
        If empItem Is Nothing Then
            Dim dbEmp As tblEmployee = db.tblEmployees.FirstOrDefault(Function(x) x.fldEmployeeID = itemID)
            If dbEmp IsNot Nothing Then
                Add(New Employee(dbEmp))
            Else
                RemoveAll(Function(x) x.EmployeeID = itemID)
            End If
        Else
            RefreshItem(empItem)
        End If
    End Sub

    ''' <summary>
    ''' Overwrites the wrapped row with stored values, discarding unsaved edits.
    ''' </summary>
    Public Overrides Sub RefreshItem(itm As Employee)
        db.Refresh(System.Data.Linq.RefreshMode.OverwriteCurrentValues, itm.EmployeeTable)
    End Sub

    ''' <summary>
    ''' All save paths raise their modify notification through this one method.
    ''' </summary>
    Private Sub RaiseAppropriateSaveEvent(ByVal c As Employee)
        RaiseModified(c)
    End Sub

#End Region

End Class
