' Keeps process-wide shared dictionaries that memoise single values read from the database
' (project, employee, work code, document category, contact, office, state and country data), and
' hands out shared list managers that are rebuilt periodically for data binding. Most Get
' functions check their dictionary under their own sync-root lock. On a miss they read the value
' once through Utility.DLookup, ScalarConnection or a manager, cache it, and return it; a missing
' row caches the default passed to nz. PrePopulate methods clear related caches and refill them in
' bulk on a background task, while Reset and Clear methods drop single entries or whole groups so
' the next Get reads fresh data. Binding sources and delegates registered through AddDataHandler
' are grouped by manager type, and cEventHelper strips event handlers from those binding sources
' by reflection when the registries are cleared.
Option Explicit On
Imports System.Windows.Forms

''' <summary>
''' Every member is Shared, so all callers in the process see the same caches. Apart from the three
''' manager properties, nothing expires by age: an entry stays until a PrePopulate, Reset or Clear
''' call removes it, or until a property setter swaps in a different dictionary.
''' </summary>
Public Class DataStoreRepository

#Region "Caches"

    ''' <summary>
    ''' Project ID to fldProjectDescriptionID. It is filled one entry at a time by GetProjectDescID
    ''' and emptied, but not refilled, by PrePopulateProjectData.
    ''' </summary>
    Private Shared pdescIDCache As New Dictionary(Of Integer, Integer)
    ''' <summary>
    ''' Project ID to description text with any leading year removed (see GetProjectDescription); 0
    ''' is never stored because that getter returns early.
    ''' </summary>
    Private Shared pdescCache As New Dictionary(Of Integer, String)
    ''' <summary>
    ''' Description ID to the raw description text from valtblProjectDescriptions. It is filled
    ''' lazily or in bulk by PrePopulateProjectData.
    ''' </summary>
    Private Shared pdescByDescIDCache As New Dictionary(Of Integer, String)
    Private Shared pAliasCache As New Dictionary(Of Integer, String)
    Private Shared pStatDescCache As New Dictionary(Of Integer, String)

    ''' <summary>
    ''' The employee caches below are keyed by employee ID. ResetEmployee removes one ID from each
    ''' of them, and PrePopulateEmployeeInfo refills the name, initials and company ID caches in
    ''' bulk.
    ''' </summary>
    Private Shared enameCache As New Dictionary(Of Integer, String)
    Private Shared eInitCache As New Dictionary(Of Integer, String)
    Private Shared eFInitCache As New Dictionary(Of Integer, String)
    Private Shared eCoIDCache As New Dictionary(Of Integer, Integer)

    ''' <summary>
    ''' Work-code caches keyed by work-code ID, except the group and department caches, which are
    ''' keyed by group ID and department ID.
    ''' </summary>
    Private Shared wcDescCache As New Dictionary(Of Integer, String)
    Private Shared wcGroupDescCache As New Dictionary(Of Integer, String)
    Private Shared wcDeptDescCache As New Dictionary(Of Integer, String)
    Private Shared wcLongCache As New Dictionary(Of Integer, String)

    ''' <summary>
    ''' Contact-keyed integer caches holding the fldAssignedEmpID, fldBillingManagerID and
    ''' fldBillToContactID values of tblContacts; a contact with no row or a NULL column caches 0.
    ''' </summary>
    Private Shared acctCache As New Dictionary(Of Integer, Integer)
    Private Shared billCache As New Dictionary(Of Integer, Integer)
    Private Shared billToCache As New Dictionary(Of Integer, Integer)
    ''' <summary>
    ''' Keyed by fldFileTypeID of valtblFileType; filled by GetCategoryDescription and
    ''' PrePopulateDocCategories.
    ''' </summary>
    Private Shared docCatCache As New Dictionary(Of Integer, String)
    Private Shared coNameCache As New Dictionary(Of Integer, String)
    Private Shared acctNumCache As New Dictionary(Of Integer, String)

    '  --------------------------------------------------------------------------------
    '  Company & Office Variable Declarations
    '  --------------------------------------------------------------------------------
    Private Shared officeIDCache As New Dictionary(Of Integer, String)

    ''' <summary>
    ''' Whole Employee objects, added only when EmployeeManager(empID) returns at least one item.
    ''' </summary>
    Private Shared empCache As New Dictionary(Of Integer, Employee)
    ''' <summary>
    ''' Contact ID to the contact's fldCompanyID.
    ''' </summary>
    Private Shared coCoIdCache As New Dictionary(Of Integer, Integer)

    Private Shared projDispAsCache As New Dictionary(Of Integer, String)
    Private Shared projDispAsNoYrCache As New Dictionary(Of Integer, String)
    Private Shared schdTypeCache As New Dictionary(Of Integer, String)
    '  --------------------------------------------------------------------------------
    '  Security Variable Declarations
    '  --------------------------------------------------------------------------------
    Private Shared empRightsCache As New Dictionary(Of String, Boolean)
    ''' <summary>
    ''' Office ID to company name taken from MyCompany.Cache.
    ''' </summary>
    Private Shared offNameCache As New Dictionary(Of Integer, String)

    ''' <summary>
    ''' Project ID to effective due date, after extensions are applied in PrePopulateProjectData, or
    ''' whatever Utility.GetProjectDueDateFromDB returns on a lazy load.
    ''' </summary>
    Private Shared pDueDateCache As New Dictionary(Of Integer, Date)
    ''' <summary>
    ''' Inverse pair: contPortalCache maps portal ID to contact ID and portalIDByContCache maps
    ''' contact ID to portal ID. Each lookup function writes both so either direction is answered
    ''' from memory afterwards.
    ''' </summary>
    Private Shared contPortalCache As New Dictionary(Of Integer, Integer)
    Private Shared portalIDByContCache As New Dictionary(Of Integer, Integer)
    Private Shared contEmailCache As New Dictionary(Of Integer, String)

    Private Shared schdTypeCacheLock = New Object

#End Region

#Region "Updating"
    ''' <summary>
    ''' Guards officeIDCache in GetOfficeID and ClearOfficeIDCache.
    ''' </summary>
    Shared OfficeIDCacheSyncRoot = New Object
    ''' <summary>
    ''' Handlers the three manager properties attach to each manager they create and detach from
    ''' each manager they dispose.
    ''' </summary>
    Private Shared ListRefreshedHandler As Delegates.ListRefreshedEventHandler
    Private Shared ListReloadedHandler As Delegates.ListReloadedEventHandler
    ''' <summary>
    ''' Time the current ContactNameManager was created; compared with Date.Now on every Contacts
    ''' read.
    ''' </summary>
    Private Shared contactAge As Date
    Private Shared _contacts As ContactNameManager

    ''' <summary>
    ''' Returns the shared ContactNameManager, creating it when none exists or when the current one
    ''' is more than five minutes old. For example, a read 5 minutes 1 second after creation
    ''' disposes the old manager and builds a new one, while reads inside the window get the same
    ''' instance.
    ''' </summary>
    Public Shared ReadOnly Property Contacts As ContactNameManager
        Get
            ' The comparison is strict, so a read at exactly five minutes still reuses the
            ' instance. Date.Now is local clock time, so a clock change moves the window too.
            If _contacts Is Nothing OrElse Date.Now.Subtract(contactAge).TotalMinutes > 5 Then
                If _contacts IsNot Nothing Then
                    ' Handlers are detached before Dispose, so the disposed manager is no longer
                    ' wired to the shared handlers.
                    RemoveHandler _contacts.ListRefreshed, ListRefreshedHandler
                    RemoveHandler _contacts.ListReloaded, ListReloadedHandler
                    _contacts.Dispose()
                End If

                _contacts = New ContactNameManager(True)
                ' The age is stamped after the constructor returns, so time spent building the new
                ' manager does not count toward its five minutes.
                contactAge = Date.Now

                AddHandler _contacts.ListRefreshed, ListRefreshedHandler
                AddHandler _contacts.ListReloaded, ListReloadedHandler
            End If

            Return _contacts
        End Get
    End Property

    Private Shared employeeAge As Date
    Private Shared _employees As EmployeeManager
    ''' <summary>
    ''' Same five-minute rebuild rule as Contacts, applied to an EmployeeManager with its own age
    ''' stamp, so the three managers expire independently of one another.
    ''' </summary>
    Public Shared ReadOnly Property Employees() As EmployeeManager
        Get
            If _employees Is Nothing OrElse Date.Now.Subtract(employeeAge).TotalMinutes > 5 Then
                If _employees IsNot Nothing Then
                    RemoveHandler _employees.ListRefreshed, ListRefreshedHandler
                    RemoveHandler _employees.ListReloaded, ListReloadedHandler
                    _employees.Dispose()
                End If

                _employees = New EmployeeManager(True)
                employeeAge = Date.Now

                AddHandler _employees.ListRefreshed, ListRefreshedHandler
                AddHandler _employees.ListReloaded, ListReloadedHandler
            End If

            Return _employees
        End Get

    End Property

    Private Shared workCodeAge As Date
    Private Shared _workCodes As WorkCodeManager
    ''' <summary>
    ''' Same five-minute rebuild rule, applied to a WorkCodeManager built with two constructor
    ''' arguments.
    ''' </summary>
    Public Shared ReadOnly Property WorkCodes As WorkCodeManager
        Get
            If _workCodes Is Nothing OrElse Date.Now.Subtract(workCodeAge).TotalMinutes > 5 Then
                If _workCodes IsNot Nothing Then
                    RemoveHandler _workCodes.ListRefreshed, ListRefreshedHandler
                    RemoveHandler _workCodes.ListReloaded, ListReloadedHandler
                    _workCodes.Dispose()
                End If

                _workCodes = New WorkCodeManager(True, False)
                workCodeAge = Date.Now
                AddHandler _workCodes.ListRefreshed, ListRefreshedHandler
                AddHandler _workCodes.ListReloaded, ListReloadedHandler
            End If

            Return _workCodes
        End Get
    End Property
    ''' <summary>
    ''' Binding sources registered per manager type. The key is sender.GetType in AddDataHandler, so
    ''' every instance of one manager class shares one list, and sources registered against a
    ''' disposed manager stay listed under the type of its replacement.
    ''' </summary>
    Private Shared DataHandlers As New Dictionary(Of Type, List(Of BindingSource))
    ''' <summary>
    ''' Delegates registered per manager type. RefreshPropertyChanged calls them with DynamicInvoke
    ''' and no arguments, so a registered delegate must take no parameters; otherwise its call
    ''' throws, and the error is logged and skipped.
    ''' </summary>
    Private Shared DelegateHandlers As New Dictionary(Of Type, List(Of [Delegate]))
    ''' <summary>
    ''' Points binding at the current shared manager and registers it under the manager's type, so
    ''' RefreshPropertyChanged for ContactNameManager resets it.
    ''' </summary>
    Public Shared Sub BindToContacts(ByVal binding As BindingSource)
        binding.DataSource = Contacts
        AddDataHandler(Contacts, binding)
    End Sub
    ''' <summary>
    ''' As BindToContacts, for the shared EmployeeManager.
    ''' </summary>
    Public Shared Sub BindToEmployees(ByVal binding As BindingSource)
        binding.DataSource = Employees
        AddDataHandler(Employees, binding)
    End Sub
    ''' <summary>
    ''' As BindToContacts, for the shared WorkCodeManager.
    ''' </summary>
    Public Shared Sub BindToWorkCodes(ByVal binding As BindingSource)
        binding.DataSource = WorkCodes
        AddDataHandler(WorkCodes, binding)
    End Sub
    ''' <summary>
    ''' Resets every binding source and runs every delegate registered for the given manager type.
    ''' Each call is wrapped on its own, so one failing binding or delegate is logged and the rest
    ''' still run.
    ''' </summary>
    Private Shared Sub RefreshPropertyChanged(ByVal objType As Type)
        If DataHandlers.ContainsKey(objType) Then

            For Each bs In DataHandlers(objType)
                Try
                    ' ResetBindings(False) makes bound controls reread every item; False tells
                    ' them the list schema has not changed.
                    bs.ResetBindings(False)
                Catch ex As Exception
                    Utility.DebugPrint(ex.GetType.ToString & " - " & ex.Message)
                End Try
            Next
        End If

        If DelegateHandlers.ContainsKey(objType) Then

            For Each d In DelegateHandlers(objType)
                Try
                    ' A delegate that expects arguments throws TargetParameterCountException here,
                    ' which the Catch below logs.
                    d.DynamicInvoke()
                Catch ex As Exception
                    Utility.DebugPrint(ex.GetType.ToString & " - " & ex.Message)
                End Try
            Next
        End If

    End Sub
    ''' <summary>
    ''' Registers bs under the runtime type of sender, creating that type's list on first use. A
    ''' source already listed is not added again, so repeated BindTo calls with one BindingSource
    ''' leave a single entry. The lock is taken on the dictionary itself.
    ''' </summary>
    Public Shared Sub AddDataHandler(ByVal sender As Object, ByVal bs As BindingSource)
        SyncLock DataHandlers
            If DataHandlers.ContainsKey(sender.GetType) Then
                If Not DataHandlers(sender.GetType).Contains(bs) Then
                    DataHandlers(sender.GetType).Add(bs)
                End If
            Else
                DataHandlers.Add(sender.GetType, New List(Of BindingSource) From {bs})
            End If
        End SyncLock

    End Sub
    ''' <summary>
    ''' Delegate overload of the same registration. Contains uses delegate equality, which compares
    ''' target and method, so the same method on the same object is stored once even when wrapped in
    ''' a new delegate object.
    ''' </summary>
    Public Shared Sub AddDataHandler(ByVal sender As Object, ByVal d As [Delegate])
        SyncLock DelegateHandlers
            If DelegateHandlers.ContainsKey(sender.GetType) Then
                If Not DelegateHandlers(sender.GetType).Contains(d) Then
                    DelegateHandlers(sender.GetType).Add(d)
                End If
            Else
                DelegateHandlers.Add(sender.GetType, New List(Of [Delegate]) From {d})
            End If
        End SyncLock
    End Sub
    ''' <summary>
    ''' For each registered binding source, removes every event handler through cEventHelper, then
    ''' forgets all binding sources and delegates. After this call, RefreshPropertyChanged finds no
    ''' entries until AddDataHandler runs again.
    ''' </summary>
    Public Shared Sub ClearAllHandlers()
        For Each de In DataHandlers
            For Each bs In de.Value
                ' RemoveAllEventHandlers passes an empty event name, which matches every event
                ' field of the BindingSource type.
                cEventHelper.RemoveAllEventHandlers(bs)
            Next bs
        Next de

        DataHandlers.Clear()
        DelegateHandlers.Clear()

    End Sub
#End Region

#Region "Office Names"

    Private Shared OfficeNameCacheSyncRoot = New Object
    Public Shared Property OfficeNameCache() As Dictionary(Of Integer, String)
        Get
            Return offNameCache
        End Get
        Set(value As Dictionary(Of Integer, String))
            offNameCache = value
        End Set
    End Property
    ''' <summary>
    ''' The name comes from MyCompany.Cache rather than from a query. If that lookup throws, the
    ''' exception leaves before Add, so nothing is cached and a later call tries again.
    ''' </summary>
    Public Shared Function GetOfficeName(ByVal officeID As Integer) As String

        SyncLock OfficeNameCacheSyncRoot
            If Not offNameCache.ContainsKey(officeID) Then
                Dim l As String = MyCompany.Cache(officeID).MyCompany1.CompanyName
                offNameCache.Add(officeID, l)
            End If

            Return offNameCache(officeID)
        End SyncLock
    End Function
#End Region

#Region "Projects"

    '----------------------------------------------------------------------'
    '  Project Description ID
    '______________________________________________________________________'
    Private Shared ProjectDescriptionIDCacheSyncRoot = New Object
    ''' <summary>
    ''' The Cache properties hand out the live dictionary, so entries added or removed through them
    ''' are seen by the Get functions exactly as if they had been read from the database; the setter
    ''' replaces the whole dictionary.
    ''' </summary>
    Public Shared Property ProjectDescriptionIDCache() As Dictionary(Of Integer, Integer)
        Get
            Return pdescIDCache
        End Get
        Set(value As Dictionary(Of Integer, Integer))

            pdescIDCache = value
        End Set
    End Property

    '----------------------------------------------------------------------'
    '  Project Description by description ID
    '______________________________________________________________________'
    Private Shared ProjectDescriptionByDescIDCacheSyncRoot = New Object

    Public Shared Property ProjectDescriptionByDescIDCache() As Dictionary(Of Integer, String)
        Get
            Return pdescByDescIDCache
        End Get
        Set(value As Dictionary(Of Integer, String))
            pdescByDescIDCache = value
        End Set
    End Property

    '----------------------------------------------------------------------'
    '  Project Description by project ID
    '______________________________________________________________________'
    Private Shared ProjectDescriptionCacheSyncRoot = New Object

    Public Shared Property ProjectDescriptionCache() As Dictionary(Of Integer, String)
        Get
            Return pdescCache
        End Get
        Set(value As Dictionary(Of Integer, String))
            pdescCache = value
        End Set
    End Property

    '----------------------------------------------------------------------'
    '  Project Display As
    '______________________________________________________________________'
    Private Shared ProjectDisplayAsCacheSyncRoot = New Object

    Public Shared Property ProjectDisplayAsCache() As Dictionary(Of Integer, String)
        Get
            Return projDispAsCache
        End Get
        Set(value As Dictionary(Of Integer, String))
            projDispAsCache = value
        End Set
    End Property

    Private Shared ProjectDisplayAsNoYearCacheSyncRoot = New Object
    Public Shared Property ProjectDisplayAsNoYearCache() As Dictionary(Of Integer, String)
        Get
            Return projDispAsNoYrCache
        End Get
        Set(value As Dictionary(Of Integer, String))
            projDispAsNoYrCache = value
        End Set
    End Property

    Private Shared ProjectDueDateSyncRoot = New Object
    Public Shared Property ProjectDueDateCache() As Dictionary(Of Integer, Date)
        Get
            Return pDueDateCache
        End Get
        Set(value As Dictionary(Of Integer, Date))
            pDueDateCache = value
        End Set
    End Property

    Private Shared ProjectAliasCacheSyncRoot = New Object
    Public Shared Property ProjectAliasCache() As Dictionary(Of Integer, String)
        Get
            Return pAliasCache
        End Get
        Set(value As Dictionary(Of Integer, String))
            pAliasCache = value
        End Set
    End Property

    Private Shared ProjectStatusDescriptionCacheSyncRoot = New Object
    Public Shared Property ProjectStatusDescriptionCache() As Dictionary(Of Integer, String)
        Get
            Return pStatDescCache
        End Get
        Set(value As Dictionary(Of Integer, String))
            pStatDescCache = value
        End Set
    End Property

    ''' <summary>
    ''' Reads tblProject.fldProjectDescriptionID for the project. An unknown project or NULL column
    ''' caches 0. GetProjectDescription and GetProjectDisplayAsNoYear use the result to reach
    ''' valtblProjectDescriptions.
    ''' </summary>
    Public Shared Function GetProjectDescID(ByVal projID As Integer) As Integer
        SyncLock ProjectDescriptionIDCacheSyncRoot

            If Not ProjectDescriptionIDCache.ContainsKey(projID) Then
                'do projectDescID
                Dim l As Integer = CInt(Utility.nz(Utility.DLookup("fldProjectDescriptionID", "tblProject", "fldProjectID = @p0", New SqlClient.SqlParameter("@p0", projID)), 0))
                ProjectDescriptionIDCache.Add(projID, l)
            End If

            Return ProjectDescriptionIDCache(projID)
        End SyncLock
    End Function
    ''' <summary>
    ''' Returns the description text for a description ID exactly as stored, with no year stripping.
    ''' An unknown ID caches an empty string. PrePopulateProjectData may already have filled this
    ''' cache in bulk.
    ''' </summary>
    Public Shared Function GetProjectDescriptionFromDescID(ByVal descID As Integer) As String
        SyncLock ProjectDescriptionByDescIDCacheSyncRoot

            If Not ProjectDescriptionByDescIDCache.ContainsKey(descID) Then
                Dim p As Object = Utility.nz(Utility.DLookup("fldProjectDescription", "valtblProjectDescriptions", "fldProjectDescID = @p0", New SqlClient.SqlParameter("@p0", descID)), "")
                ProjectDescriptionByDescIDCache.Add(descID, CStr(p))
            End If

            Return ProjectDescriptionByDescIDCache(descID)
        End SyncLock
    End Function
    Public Shared Function GetProjectDescription(ByVal projID As Integer) As String

        ' Project 0 returns an empty string without touching the cache or the database.
        If projID = 0 Then Return ""

        SyncLock ProjectDescriptionCacheSyncRoot

            If Not ProjectDescriptionCache.ContainsKey(projID) Then
                ' First source is ProjectDesc from tblProjectDescriptions, with any leading
                ' four-digit prefix removed; "1234 - Audit" becomes "Audit".
                Dim l As String = CStr(Utility.nz(Utility.DLookup("ProjectDesc", "tblProjectDescriptions", "fldProjectID = @p0", New SqlClient.SqlParameter("@p0", projID)), ""))

                l = RemoveYearFromString(l)
                ' Fallback when the first source is empty or held only the prefix, for example
                ' "1234", which strips to "". The description ID comes from GetProjectDescID,
                ' which takes its own lock while this one is held, and that text is stripped the
                ' same way. If both sources are empty, the empty string is cached.
                If l = "" Then
                    l = RemoveYearFromString(CStr(Utility.nz(Utility.DLookup("fldProjectDescription", "valtblProjectDescriptions", "fldProjectDescID = @p0", New SqlClient.SqlParameter("@p0", GetProjectDescID(projID))), "")))
                End If
                ProjectDescriptionCache.Add(projID, l)
            End If

        End SyncLock
        Return ProjectDescriptionCache(projID)
    End Function

    ''' <summary>
    ''' Overwrites the cached alias, so later GetProjectAlias calls return newAlias without reading
    ''' tblProject; no table is written here. Project 0 is ignored, matching GetProjectAlias, which
    ''' never caches 0.
    ''' </summary>
    Public Shared Sub UpdateProjectAlias(projID As Integer, newAlias As String)
        If projID = 0 Then Return
        SyncLock ProjectAliasCacheSyncRoot
            If Not ProjectAliasCache.ContainsKey(projID) Then
                ProjectAliasCache.Add(projID, newAlias)
            Else
                ' Remove followed by Add replaces the entry; the result is the same as assigning
                ' through the indexer.
                ProjectAliasCache.Remove(projID)
                ProjectAliasCache.Add(projID, newAlias)
            End If
        End SyncLock
    End Sub
    ''' <summary>
    ''' Overwrites only ProjectDisplayAsCache. An already cached ProjectDisplayAsNoYear value for
    ''' the same project is left as it was.
    ''' </summary>
    Public Shared Sub UpdateProjectDisplayAs(ByVal projID As Integer, newDisplayAs As String)
        If projID = 0 Then Return
        SyncLock ProjectDisplayAsCacheSyncRoot
            If Not ProjectDisplayAsCache.ContainsKey(projID) Then
                ProjectDisplayAsCache.Add(projID, newDisplayAs)
            Else
                ProjectDisplayAsCache.Remove(projID)
                ProjectDisplayAsCache.Add(projID, newDisplayAs)
            End If
        End SyncLock
    End Sub
    ''' <summary>
    ''' Returns fldProjectAlias as stored, untrimmed; project 0 returns "" without a lookup.
    ''' </summary>
    Public Shared Function GetProjectAlias(ByVal projID As Integer) As String

        If projID = 0 Then Return ""

        SyncLock ProjectAliasCacheSyncRoot

            If Not ProjectAliasCache.ContainsKey(projID) Then
                Dim l As String = CStr(Utility.nz(Utility.DLookup("fldProjectAlias", "tblProject", "fldProjectID = @p0", New SqlClient.SqlParameter("@p0", projID)), ""))
                ProjectAliasCache.Add(projID, l)
            End If

        End SyncLock
        Return ProjectAliasCache(projID)
    End Function

    ''' <summary>
    ''' Status text keyed by fldProjectStatusDescID; ID 0 returns "" and is never cached.
    ''' </summary>
    Public Shared Function GetProjectStatusDescription(ByVal statusDescID As Integer) As String

        If statusDescID = 0 Then Return ""

        SyncLock ProjectStatusDescriptionCacheSyncRoot

            If Not ProjectStatusDescriptionCache.ContainsKey(statusDescID) Then
                Dim l As String = CStr(Utility.nz(Utility.DLookup("fldProjectStatusDesc", "valtblProjectStatuses", "fldProjectStatusDescID = @p0", New SqlClient.SqlParameter("@p0", statusDescID)), ""))
                ProjectStatusDescriptionCache.Add(statusDescID, l)
            End If

        End SyncLock
        Return ProjectStatusDescriptionCache(statusDescID)
    End Function

    ''' <summary>
    ''' Reads the same ProjectDesc value as GetProjectDescription but caches it unchanged, prefix
    ''' included, with no fallback to valtblProjectDescriptions.
    ''' </summary>
    Public Shared Function GetProjectDisplayAs(ByVal projID As Integer) As String

        If projID = 0 Then Return ""

        SyncLock ProjectDisplayAsCacheSyncRoot

            If Not ProjectDisplayAsCache.ContainsKey(projID) Then
                Dim displayAs As Object = Utility.nz(Utility.DLookup("ProjectDesc", "tblProjectDescriptions", "fldProjectID = @p0", New SqlClient.SqlParameter("@p0", projID)), "")
                ProjectDisplayAsCache.Add(projID, CStr(displayAs))
            End If

        End SyncLock
        Return ProjectDisplayAsCache(projID)
    End Function
    ''' <summary>
    ''' Builds "description - alias" from the description-ID text and the trimmed alias. For
    ''' example, "Audit" and "Main" give "Audit - Main", and an empty alias gives just "Audit".
    ''' There is no 0 check here, so project 0 is looked up and cached like any other ID.
    ''' </summary>
    Public Shared Function GetProjectDisplayAsNoYear(ByVal projID As Integer) As String
        SyncLock ProjectDisplayAsNoYearCacheSyncRoot

            If Not ProjectDisplayAsNoYearCache.ContainsKey(projID) Then
                Dim l As String = GetProjectAlias(projID).Trim
                ' While this lock is held, the alias, description-ID and by-description-ID locks
                ' are taken one after another. None of those functions takes this lock, so the
                ' nesting does not loop back.
                Dim desc = Trim(GetProjectDescriptionFromDescID(GetProjectDescID(projID)))
                If l <> "" Then desc &= " - " & l

                ProjectDisplayAsNoYearCache.Add(projID, desc)
            End If

            Return ProjectDisplayAsNoYearCache(projID)
        End SyncLock
    End Function
    '___   Function returns the Schedule Color Description   ___
    Public Shared Function GetScheduleTypeDescription(ByVal schdTypeID As Integer) As String
        Dim l As String = ""
        ' Locks on the dictionary itself instead of a separate sync root. The value is copied into
        ' l inside the lock, so the Return reads no shared state.
        SyncLock schdTypeCache
            If Not schdTypeCache.ContainsKey(schdTypeID) Then
                l = CStr(Utility.nz(ScalarConnection.RunScalar("SELECT fldScheduleColorDescription FROM valtblScheduleColor WHERE  fldScheduleColorID = @p0", New SqlClient.SqlParameter("@p0", schdTypeID)), ""))
                schdTypeCache.Add(schdTypeID, l)
            End If
            l = schdTypeCache(schdTypeID)
        End SyncLock

        Return l
    End Function

    'Function to get rid of project year info
    Private Shared Function RemoveYearFromString(ByVal s As String) As String
        ' Strips a four-character numeric prefix. s must not be Nothing because Length is read
        ' first; callers pass CStr of nz results.
        If s.Length >= 4 AndAlso s.Substring(0, 4).IsNumeric Then 'strip year from beginning
            'Only strip dash if it has spaces on both sides
            If s.Length >= 6 AndAlso s.Substring(4, 2).Trim = "-" Then
                ' Characters 4 and 5 trimmed to a lone dash, as in "1234 - Audit" (" -") or "1234-
                ' Audit" ("- "), drop six characters and trim, giving "Audit".
                s = s.Substring(6).Trim
            Else
                ' Otherwise only the four characters go: "1234Audit" gives "Audit", and
                ' "1234-Audit" gives "-Audit" because "-A" does not trim to "-".
                s = s.Substring(4).Trim
            End If
        Else
            ' Text without the numeric prefix is only trimmed: "  Audit " gives "Audit".
            s = s.Trim
        End If

        Return s
    End Function
    ''' <summary>
    ''' Starts a background task and returns at once, so callers cannot wait on it, and an exception
    ''' inside the task is not reported to them. The task empties the by-description-ID,
    ''' description-ID and due-date caches, then bulk-loads descriptions and effective due dates;
    ''' the description-ID cache refills lazily through GetProjectDescID. Getters running between
    ''' the clear and the refill load their own entries, which is why each bulk Add is guarded by
    ''' ContainsKey.
    ''' </summary>
    Public Shared Sub PrePopulateProjectData()
        System.Threading.Tasks.Task.Factory.StartNew(Sub()
                                                      SyncLock ProjectDescriptionByDescIDCacheSyncRoot
                                                          If ProjectDescriptionByDescIDCache.Any Then ProjectDescriptionByDescIDCache.Clear()
                                                      End SyncLock
                                                      SyncLock ProjectDescriptionIDCacheSyncRoot
                                                          If ProjectDescriptionIDCache.Any Then ProjectDescriptionIDCache.Clear()
                                                      End SyncLock
                                                      SyncLock ProjectDueDateSyncRoot
                                                          If ProjectDueDateCache.Any Then ProjectDueDateCache.Clear()
                                                      End SyncLock
                                                      ' The by-description-ID lock is held for the whole
                                                      ' enumeration. If DescriptionID repeats, the first
                                                      ' description seen is kept.
                                                      Using pdc As New ProjectDescriptionManager(False)
                                                          SyncLock ProjectDescriptionByDescIDCacheSyncRoot
                                                              For Each p In pdc
                                                                  If Not ProjectDescriptionByDescIDCache.ContainsKey(p.DescriptionID) Then
                                                                      ProjectDescriptionByDescIDCache.Add(p.DescriptionID, p.Description)
                                                                  End If
                                                              Next p
                                                          End SyncLock

                                                      End Using
                                                      ' Only projects whose fldProjectCompleted is 0 or
                                                      ' NULL are read; completed projects get their date
                                                      ' lazily through GetProjectDueDate.
                                                      Using dt = ScalarConnection.DTable("SELECT fldProjectID, fldProjectDueDate, fldProject1stExtention, fldProject1stExtentionDueDate, fldProject2ndExtention, fldProject2ndExtentionDueDate FROM tblProject WHERE IsNull(fldProjectCompleted,0) = 0")
                                                          SyncLock ProjectDueDateSyncRoot
                                                              For Each dr As DataRow In dt.Rows
                                                                  Dim pid As Integer = CInt(dr("fldProjectID"))
                                                                  ' A NULL base due date becomes NullDate, which the
                                                                  ' check at the end of the loop treats as no date.
                                                                  Dim dueDate As Date = CDate(nz(dr("fldProjectDueDate"), NullDate))

                                                                  ' The second extension date applies only when both
                                                                  ' flags are set; otherwise the first extension date
                                                                  ' applies when the first flag is set; otherwise the
                                                                  ' base date is used. A NULL extension date keeps the
                                                                  ' date chosen so far. Flags False/True keep the base
                                                                  ' date, because the second flag is read only inside
                                                                  ' the first.
                                                                  If CBool(nz(dr("fldProject1stExtention"), False)) Then
                                                                      If CBool(nz(dr("fldProject2ndExtention"), False)) Then
                                                                          dueDate = CDate(nz(dr("fldProject2ndExtentionDueDate"), dueDate))
                                                                      Else
                                                                          dueDate = CDate(nz(dr("fldProject1stExtentionDueDate"), dueDate))
                                                                      End If
                                                                  End If

                                                                  ' Rows whose effective date is not later than
                                                                  ' NullDate are left out, so GetProjectDueDate will
                                                                  ' fetch them from the database when asked.
                                                                  If dueDate > NullDate AndAlso Not ProjectDueDateCache.ContainsKey(pid) Then ProjectDueDateCache.Add(pid, dueDate)
                                                              Next dr
                                                          End SyncLock
                                                      End Using
                                                  End Sub)
    End Sub

    ''' <summary>
    ''' Answers from the cache when it can; otherwise it reads through
    ''' Utility.GetProjectDueDateFromDB and caches that result as returned, with no NullDate filter
    ''' like the one the bulk load applies.
    ''' </summary>
    Public Shared Function GetProjectDueDate(projectID As Integer) As Date
        SyncLock ProjectDueDateSyncRoot

            If ProjectDueDateCache.ContainsKey(projectID) Then
                Return ProjectDueDateCache(projectID)
            End If

            ' Not in cache, get it from database.
            Dim dueDate As Date = Utility.GetProjectDueDateFromDB(projectID)
            ' Add to cache.
            ProjectDueDateCache.Add(projectID, dueDate)

            Return dueDate
        End SyncLock
    End Function
    ''' <summary>
    ''' Overwrites or adds the cached date so later reads skip the database; nothing is written to
    ''' tblProject here.
    ''' </summary>
    Friend Shared Sub UpdateProjectDueDate(projectID As Integer, dueDate As Date)
        SyncLock ProjectDueDateSyncRoot

            If ProjectDueDateCache.ContainsKey(projectID) Then
                ProjectDueDateCache(projectID) = dueDate
            Else
                ProjectDueDateCache.Add(projectID, dueDate)
            End If

        End SyncLock
    End Sub

#End Region

#Region "Employee Caches"
    ''' <summary>
    ''' Guards EmployeeCache in GetEmployee and ResetEmployee.
    ''' </summary>
    Private Shared EmployeeCacheSyncRoot = New Object

    Public Shared Property EmployeeCache() As Dictionary(Of Integer, Employee)
        Get
            Return empCache
        End Get
        Set(value As Dictionary(Of Integer, Employee))
            empCache = value
        End Set
    End Property

    Private Shared EmployeeNameCacheSyncRoot = New Object
    Public Shared Property EmployeeNameCache() As Dictionary(Of Integer, String)
        Get
            Return enameCache
        End Get
        Set(value As Dictionary(Of Integer, String))
            enameCache = value
        End Set
    End Property

    Private Shared EmployeeInitialsCacheSyncRoot = New Object
    Public Shared Property EmployeeInitialsCache() As Dictionary(Of Integer, String)
        Get
            Return eInitCache
        End Get
        Set(value As Dictionary(Of Integer, String))
            eInitCache = value
        End Set
    End Property

    Private Shared EmployeeFirstInitialLastNameCacheSyncRoot = New Object
    Public Shared Property EmployeeFirstInitialLastNameCache() As Dictionary(Of Integer, String)
        Get
            Return eFInitCache
        End Get
        Set(value As Dictionary(Of Integer, String))
            eFInitCache = value
        End Set
    End Property

    Private Shared EmployeeCompanyIDCacheSyncRoot = New Object
    Public Shared Property EmployeeCompanyIDCache() As Dictionary(Of Integer, Integer)
        Get
            Return eCoIDCache
        End Get
        Set(value As Dictionary(Of Integer, Integer))
            eCoIDCache = value
        End Set
    End Property

    ''' <summary>
    ''' Guards EmployeeRightsCache for both rights functions, whose keys share the one dictionary.
    ''' </summary>
    Private Shared EmployeeRightsCacheSyncRoot = New Object
    Public Shared Property EmployeeRightsCache() As Dictionary(Of String, Boolean)
        Get
            Return empRightsCache
        End Get
        Set(value As Dictionary(Of String, Boolean))
            empRightsCache = value
        End Set
    End Property

    '  --------------------------------------------------------------------------------
    '  Employee Email Cache
    '  --------------------------------------------------------------------------------
    Private Shared EmployeeEmailCacheSyncRoot = New Object
    ''' <summary>
    ''' An auto-property with an initializer, unlike the neighbouring caches, which wrap a field; it
    ''' has a setter, so it can be replaced.
    ''' </summary>
    Public Shared Property EmployeeEmailCache As New Dictionary(Of Integer, String)
    ''' <summary>
    ''' No 0 check: ID 0 is looked up and cached like any other.
    ''' </summary>
    Public Shared Function GetEmployeeEmail(ByVal id As Integer) As String
        SyncLock EmployeeEmailCacheSyncRoot

            If Not EmployeeEmailCache.ContainsKey(id) Then

                Dim s As String = CStr(Utility.nz(Utility.DLookup("fldEmailAddress", "tblEmployees", "fldEmployeeID = @p0", New SqlClient.SqlParameter("@p0", id)), ""))
                ' Keeps the text before the first "#": "text#more#" gives "text", a value without
                ' "#" is kept whole, and "" stays "".
                s = Split(s, "#")(0)

                EmployeeEmailCache.Add(id, s)
            End If

            Return EmployeeEmailCache(id)
        End SyncLock
    End Function

    '  --------------------------------------------------------------------------------
    '  Employee Phone Cache
    '  --------------------------------------------------------------------------------
    Private Shared EmployeePhoneCacheSyncRoot = New Object
    Public Shared Property EmployeePhoneCache As New Dictionary(Of Integer, String)
    ''' <summary>
    ''' ID 0 returns "" and is not cached.
    ''' </summary>
    Public Shared Function GetEmployeePhone(ByVal empID As Integer) As String
        If empID = 0 Then Return ""
        SyncLock EmployeePhoneCacheSyncRoot

            If Not EmployeePhoneCache.ContainsKey(empID) Then
                ' ISNULL falls through only on NULL: work, then mobile, then home, then "". An
                ' empty but non-NULL work phone is returned as it is.
                Dim cmd As String = "SELECT ISNULL(fldWorkPhone, ISNULL(fldMobilePhone, ISNULL(fldHomePhone, ''))) FROM tblEmployees WHERE fldEmployeeID = @p0"
                ' The cache holds the text already passed through Utility.FormatPhoneNumber.
                EmployeePhoneCache.Add(empID, Utility.FormatPhoneNumber(CStr(Utility.nz(ScalarConnection.RunScalar(cmd, New SqlClient.SqlParameter("@p0", empID)), ""))))
            End If

        End SyncLock
        Return EmployeePhoneCache(empID)
    End Function

    '  --------------------------------------------------------------------------------
    '  Employee Name Functions
    '  --------------------------------------------------------------------------------
    Public Shared Function GetEmployeeName(ByVal empID As Integer) As String

        ' ID 0 returns "" without a lookup; other unknown IDs cache "".
        If empID = 0 Then Return ""

        SyncLock EmployeeNameCacheSyncRoot

            If Not EmployeeNameCache.ContainsKey(empID) Then
                'do employee
                Dim s As String = CStr(Utility.nz(Utility.DLookup("FullName", "tblEmployees", "fldEmployeeID = @p0", New SqlClient.SqlParameter("@p0", empID)), ""))
                EmployeeNameCache.Add(empID, s)
            End If

            Return EmployeeNameCache(empID)
        End SyncLock
    End Function

    ''' <summary>
    ''' fldInitials of tblEmployees; ID 0 returns "" and unknown IDs cache "".
    ''' </summary>
    Public Shared Function GetEmployeeInitials(ByVal empID As Integer) As String

        If empID = 0 Then Return ""
        SyncLock EmployeeInitialsCacheSyncRoot

            If Not EmployeeInitialsCache.ContainsKey(empID) Then
                'do employee, set value
                Dim eInit As String = CStr(Utility.nz(Utility.DLookup("fldInitials", "tblEmployees", "fldEmployeeID = @p0", New SqlClient.SqlParameter("@p0", empID)), ""))
                EmployeeInitialsCache.Add(empID, eInit)
            End If

            Return EmployeeInitialsCache(empID)
        End SyncLock
    End Function

    '  --------------------------------------------------------------------------------
    '  Employee Company ID function
    '  --------------------------------------------------------------------------------

    Public Shared Function GetEmployeeCompanyID(ByVal empID As Integer) As Integer
        ' No 0 check; an unknown employee or NULL fldCompanyID caches 0.
        SyncLock EmployeeCompanyIDCacheSyncRoot
            If Not EmployeeCompanyIDCache.ContainsKey(empID) Then
                'do employee, set value
                Dim eCoID As Integer = CInt(Utility.nz(Utility.DLookup("fldCompanyID", "tblEmployees", "fldEmployeeID = @p0", New SqlClient.SqlParameter("@p0", empID)), 0))
                EmployeeCompanyIDCache.Add(empID, eCoID)
            End If
            Return EmployeeCompanyIDCache(empID)
        End SyncLock
    End Function

    ''' <summary>
    ''' Builds an EmployeeManager for one ID and caches its first item. If the manager is empty
    ''' nothing is added, and the dictionary read below raises KeyNotFoundException to the caller.
    ''' </summary>
    Public Shared Function GetEmployee(ByVal empID As Integer) As Employee
        SyncLock EmployeeCacheSyncRoot
            If Not EmployeeCache.ContainsKey(empID) Then
                Using empc As New EmployeeManager(empID)
                    If empc.Count > 0 Then
                        EmployeeCache.Add(empID, empc(0))
                    End If
                End Using
            End If
            Return EmployeeCache(empID)
        End SyncLock
    End Function

    ''' <summary>
    ''' FirstInitialLastName from tblEmployees; unknown IDs, including 0, cache "".
    ''' </summary>
    Public Shared Function GetEmployeeFirstInitialLastName(ByVal empID As Integer) As String
        SyncLock EmployeeFirstInitialLastNameCacheSyncRoot
            If Not EmployeeFirstInitialLastNameCache.ContainsKey(empID) Then
                Dim eFInit As String = CStr(Utility.nz(Utility.DLookup("FirstInitialLastName", "tblEmployees", "fldEmployeeID = @p0", New SqlClient.SqlParameter("@p0", empID)), ""))
                EmployeeFirstInitialLastNameCache.Add(empID, eFInit)
            End If
            Return EmployeeFirstInitialLastNameCache(empID)
        End SyncLock
    End Function


    ''' <summary>
    ''' Answers whether the current user, OTMy.EmployeeID, holds the right stored in the
    ''' tblEmployees column named by rights. The key is the right name alone, so a change of current
    ''' user is seen only after ResetEmployee clears this cache.
    ''' </summary>
    Public Shared Function GetEmployeeRights(ByVal rights As String) As Boolean

        SyncLock EmployeeRightsCacheSyncRoot

            'Employee Rights
            If Not EmployeeRightsCache.ContainsKey(rights) Then
                Dim ok As Boolean = False
                Select Case rights
                    ' These rights come from their own column only, so fldAdmin does not grant
                    ' them.
                    Case "fldSuperUser", "fldSuperAdmin", "fldPortalUpdateProjects", "fldPortalUpdateContacts", "fldPortalUpdateInvoices", "fldPortalUpdateDocuments", "fldBillingInvoicingReadOnly"
                        ok = CBool(Utility.nz(Utility.DLookup(rights, "tblEmployees", "fldEmployeeID = @p0", New SqlClient.SqlParameter("@p0", OTMy.EmployeeID)), False))
                    Case Else
                        ' Every other right is true when its column or fldAdmin is true; the two
                        ' values are joined with Or before CBool. A right column False with
                        ' fldAdmin True gives True.
                        ok = CBool(Utility.nz(Utility.DLookup(rights, "tblEmployees", "fldEmployeeID = @p0", New SqlClient.SqlParameter("@p0", OTMy.EmployeeID)), False) _
                         Or Utility.nz(Utility.DLookup("fldAdmin", "tblEmployees", "fldEmployeeID = @p0", New SqlClient.SqlParameter("@p0", OTMy.EmployeeID)), False))
                End Select

                If Not EmployeeRightsCache.ContainsKey(rights) Then
                    EmployeeRightsCache.Add(rights, ok)
                End If
            End If

            Return EmployeeRightsCache(rights)

        End SyncLock
    End Function
    ''' <summary>
    ''' This shares EmployeeRightsCache with GetEmployeeRights but stores its answers under its own
    ''' key, so each function keeps its own answer for a right name. Rights outside the list are read from
    ''' EmployeeInformation without the fldAdmin check, and here fldBillingInvoicingReadOnly falls
    ''' in that group.
    ''' </summary>
    Public Shared Function GetEmployeeInformationRights(ByVal rights As String) As Boolean

        ' For example, "fldSuperUser" is stored as "EmployeeInformation:fldSuperUser", which
        ' leaves GetEmployeeRights' plain "fldSuperUser" entry untouched.
        Dim key As String = "EmployeeInformation:" & rights
        SyncLock EmployeeRightsCacheSyncRoot

            'Employee Rights
            If Not EmployeeRightsCache.ContainsKey(key) Then
                Dim ok As Boolean = False

                Select Case rights
                    Case "fldSuperUser", "fldSuperAdmin", "fldPortalUpdateProjects", "fldPortalUpdateContacts", "fldPortalUpdateInvoices", "fldPortalUpdateDocuments"
                        ' The listed rights are still read from tblEmployees by fldEmployeeID.
                        ok = CBool(Utility.nz(Utility.DLookup(rights, "tblEmployees", "fldEmployeeID = @p0", New SqlClient.SqlParameter("@p0", OTMy.EmployeeID)), False))
                    Case Else
                        ' The rest come from EmployeeInformation, matched on its EmployeeID
                        ' column.
                        ok = CBool(Utility.nz(Utility.DLookup(rights, "EmployeeInformation", "EmployeeID = @p0", New SqlClient.SqlParameter("@p0", OTMy.EmployeeID)), False))
                End Select

                If Not EmployeeRightsCache.ContainsKey(key) Then
                    EmployeeRightsCache.Add(key, ok)
                End If
            End If

            Return EmployeeRightsCache(key)

        End SyncLock
    End Function
    ''' <summary>
    ''' Runs on a background task and returns at once. It clears the company ID, initials, name and
    ''' email caches, then refills them from one EmployeeManager enumerated four times, holding only
    ''' one cache lock during each pass. The first-initial-last-name, Employee, rights and phone
    ''' caches are not touched.
    ''' </summary>
    Public Shared Sub PrePopulateEmployeeInfo()
        System.Threading.Tasks.Task.Factory.StartNew(
            Sub()
                SyncLock EmployeeCompanyIDCacheSyncRoot
                    If EmployeeCompanyIDCache.Any Then EmployeeCompanyIDCache.Clear()
                End SyncLock
                SyncLock EmployeeInitialsCacheSyncRoot
                    If EmployeeInitialsCache.Any Then EmployeeInitialsCache.Clear()
                End SyncLock
                SyncLock EmployeeNameCacheSyncRoot
                    If EmployeeNameCache.Any Then EmployeeNameCache.Clear()
                End SyncLock
                SyncLock EmployeeEmailCacheSyncRoot
                    If EmployeeEmailCache.Any Then EmployeeEmailCache.Clear()
                End SyncLock
                ' Bulk Adds skip IDs already present, so values loaded by a getter between the
                ' clear and this pass are kept.
                Using eman As New EmployeeManager(False)
                    SyncLock EmployeeCompanyIDCacheSyncRoot
                        For Each e As Employee In eman
                            If Not EmployeeCompanyIDCache.ContainsKey(e.EmployeeID) Then
                                EmployeeCompanyIDCache.Add(e.EmployeeID, e.CompanyID)
                            End If
                        Next e

                    End SyncLock
                    SyncLock EmployeeInitialsCacheSyncRoot
                        For Each e As Employee In eman
                            If Not EmployeeInitialsCache.ContainsKey(e.EmployeeID) Then
                                EmployeeInitialsCache.Add(e.EmployeeID, e.Initials)
                            End If
                        Next e
                    End SyncLock
                    SyncLock EmployeeNameCacheSyncRoot
                        For Each e As Employee In eman
                            If Not EmployeeNameCache.ContainsKey(e.EmployeeID) Then
                                EmployeeNameCache.Add(e.EmployeeID, e.FullName)
                            End If
                        Next e

                    End SyncLock
                    SyncLock EmployeeEmailCacheSyncRoot
                        For Each e In eman
                            If Not EmployeeEmailCache.ContainsKey(e.EmployeeID) Then
                                EmployeeEmailCache.Add(e.EmployeeID, e.EmailAddress)
                            End If
                        Next e
                    End SyncLock
                End Using
            End Sub)

    End Sub
    ''' <summary>
    ''' Removes one employee ID from each per-employee cache, each under its own lock taken one at a
    ''' time.
    ''' </summary>
    Public Shared Sub ResetEmployee(ByVal id As Integer)
        SyncLock EmployeeCompanyIDCacheSyncRoot
            If EmployeeCompanyIDCache.ContainsKey(id) Then EmployeeCompanyIDCache.Remove(id)
        End SyncLock

        SyncLock EmployeeInitialsCacheSyncRoot
            If EmployeeInitialsCache.ContainsKey(id) Then EmployeeInitialsCache.Remove(id)
        End SyncLock

        SyncLock EmployeeNameCacheSyncRoot
            If EmployeeNameCache.ContainsKey(id) Then EmployeeNameCache.Remove(id)
        End SyncLock

        SyncLock EmployeeFirstInitialLastNameCacheSyncRoot
            If EmployeeFirstInitialLastNameCache.ContainsKey(id) Then EmployeeFirstInitialLastNameCache.Remove(id)
        End SyncLock

        SyncLock EmployeeInitialsCacheSyncRoot
            If EmployeeInitialsCache.ContainsKey(id) Then EmployeeInitialsCache.Remove(id)
        End SyncLock

        SyncLock EmployeeCacheSyncRoot
            If EmployeeCache.ContainsKey(id) Then EmployeeCache.Remove(id)
        End SyncLock

        SyncLock EmployeeRightsCacheSyncRoot
            ' The rights cache is keyed by right name, not employee ID, so it is emptied entirely;
            ' every right is read again on its next check.
            EmployeeRightsCache.Clear()
        End SyncLock

        SyncLock EmployeeEmailCacheSyncRoot
            If EmployeeEmailCache.ContainsKey(id) Then EmployeeEmailCache.Remove(id)
        End SyncLock
    End Sub

    '  --------------------------------------------------------------------------------
    '  OfficeID Caching
    '  --------------------------------------------------------------------------------
    Public Shared Function GetOfficeID(ByVal CompanyID As Integer) As String

        ' Keyed by company ID; returns fldOffice from tblMyCompanyInfo as a string, and an unknown
        ' company caches "".
        SyncLock OfficeIDCacheSyncRoot
            If Not officeIDCache.ContainsKey(CompanyID) Then
                'do office, set value
                Dim OC As String = CStr(Utility.nz(Utility.DLookup("fldOffice", "tblMyCompanyInfo", "fldCompanyID = @p0", New SqlClient.SqlParameter("@p0", CompanyID)), ""))
                officeIDCache.Add(CompanyID, OC)
            End If

            Return officeIDCache(CompanyID)
        End SyncLock
    End Function

    ''' <summary>
    ''' Empties the office cache so every company's office is reread on its next request.
    ''' </summary>
    Public Shared Sub ClearOfficeIDCache()
        SyncLock OfficeIDCacheSyncRoot
            officeIDCache.Clear()
        End SyncLock
    End Sub

#End Region

#Region "WorkCode Caches"
    '----------------------------------------------------------------------'
    '  WorkCodeDesc Cache
    '______________________________________________________________________'
    Private Shared WorkCodeDescCacheSyncRoot = New Object
    Public Shared Property WorkCodeDescCache() As Dictionary(Of Integer, String)
        Get
            Return wcDescCache
        End Get
        Set(value As Dictionary(Of Integer, String))
            wcDescCache = value
        End Set
    End Property

    Private Shared WorkCodeGroupDescCacheSyncRoot = New Object
    Public Shared Property WorkCodeGroupDescCache() As Dictionary(Of Integer, String)
        Get
            Return wcGroupDescCache
        End Get
        Set(value As Dictionary(Of Integer, String))
            wcGroupDescCache = value
        End Set
    End Property

    Private Shared WorkCodeDeptDescCacheSyncRoot = New Object
    Public Shared Property WorkCodeDeptDescCache() As Dictionary(Of Integer, String)
        Get
            Return wcDeptDescCache
        End Get
        Set(value As Dictionary(Of Integer, String))
            wcDeptDescCache = value
        End Set
    End Property

    Private Shared WorkCodeLongDescCacheSyncRoot = New Object
    Public Shared Property WorkCodeLongDescCache() As Dictionary(Of Integer, String)
        Get
            Return wcLongCache
        End Get
        Set(value As Dictionary(Of Integer, String))
            wcLongCache = value
        End Set
    End Property

    ''' <summary>
    ''' Locks on WorkCodeDescCacheSyncRoot; unknown IDs cache an empty string.
    ''' </summary>
    Public Shared Function GetWorkCodeDescription(ByVal wcID As Integer) As String
        SyncLock WorkCodeDescCacheSyncRoot
            If Not WorkCodeDescCache.ContainsKey(wcID) Then
                Dim wcDesc As Object = Utility.nz(Utility.DLookup("fldWorkCodeDesc", "valtblWorkCodes", "fldWorkCodeID = @p0", New SqlClient.SqlParameter("@p0", wcID)), "")

                WorkCodeDescCache.Add(wcID, CStr(wcDesc))
            End If
            Return WorkCodeDescCache(wcID)
        End SyncLock
    End Function

    ''' <summary>
    ''' Group text from valTblWorkCodeGroups keyed by group ID; unknown IDs cache "".
    ''' </summary>
    Public Shared Function GetWorkCodeGroupDescription(ByVal GroupID As Integer) As String
        SyncLock WorkCodeGroupDescCacheSyncRoot
            If Not WorkCodeGroupDescCache.ContainsKey(GroupID) Then
                'do group
                Dim groupDesc As Object = Utility.nz(Utility.DLookup("fldWorkCodeGroupDescription", "valTblWorkCodeGroups", "fldWorkCodeGroupID = @p0", New SqlClient.SqlParameter("@p0", GroupID)), "")
                WorkCodeGroupDescCache.Add(GroupID, CStr(groupDesc))
            End If
            Return WorkCodeGroupDescCache(GroupID)
        End SyncLock
    End Function

    ''' <summary>
    ''' Department text from valTblWorkCodeDepts keyed by department ID; unknown IDs cache "".
    ''' </summary>
    Public Shared Function GetWorkCodeDeptDescription(ByVal DeptID As Integer) As String
        SyncLock WorkCodeDeptDescCacheSyncRoot


            If Not WorkCodeDeptDescCache.ContainsKey(DeptID) Then
                Dim deptDesc As Object = Utility.nz(Utility.DLookup("fldWCDeptDesc", "valTblWorkCodeDepts", "fldWCDeptID = @p0", New SqlClient.SqlParameter("@p0", DeptID)), "")
                WorkCodeDeptDescCache.Add(DeptID, CStr(deptDesc))
            End If

            Return WorkCodeDeptDescCache(DeptID)
        End SyncLock
    End Function


    ''' <summary>
    ''' Holds the long-description lock and may take the description lock inside it;
    ''' GetWorkCodeDescription takes no other lock, so the nesting ends there.
    ''' </summary>
    Public Shared Function GetWorkCodeLongDescription(ByVal wcid As Integer) As String
        SyncLock WorkCodeLongDescCacheSyncRoot


            If Not WorkCodeLongDescCache.ContainsKey(wcid) Then
                Dim desc As String = CStr(Utility.nz(Utility.DLookup("fldWorkCodeLongDescription", "valtblWorkCodes", "fldWorkCodeID = @p0", New SqlClient.SqlParameter("@p0", wcid)), ""))
                ' An empty long description falls back to the short one, and that text is cached
                ' as the long description, so this ID is not asked for its long text again.
                If desc = "" Then
                    desc = GetWorkCodeDescription(wcid)
                End If
                WorkCodeLongDescCache.Add(wcid, desc)
            End If

            Return WorkCodeLongDescCache(wcid)
        End SyncLock
    End Function
    ''' <summary>
    ''' Background task that returns at once. It clears the description and long-description caches
    ''' and refills them from a WorkCodeManager: the description cache receives each code's FullName
    ''' and the long cache its LongDescription. The group and department caches are not touched.
    ''' </summary>
    Public Shared Sub PrePopulateWorkCodeInfo()
        System.Threading.Tasks.Task.Factory.StartNew(Sub()
                                                      SyncLock WorkCodeDescCacheSyncRoot
                                                          If WorkCodeDescCache.Count > 0 Then WorkCodeDescCache.Clear()
                                                      End SyncLock
                                                      SyncLock WorkCodeLongDescCacheSyncRoot
                                                          If WorkCodeLongDescCache.Count > 0 Then WorkCodeLongDescCache.Clear()
                                                      End SyncLock
                                                      Using wcm As New WorkCodeManager(False, False)
                                                          SyncLock WorkCodeDescCacheSyncRoot
                                                              For Each wc In wcm
                                                                  If Not WorkCodeDescCache.ContainsKey(wc.WorkCodeID) Then
                                                                      WorkCodeDescCache.Add(wc.WorkCodeID, wc.FullName)
                                                                  End If
                                                              Next wc
                                                          End SyncLock
                                                          SyncLock WorkCodeLongDescCacheSyncRoot
                                                              For Each wc In wcm
                                                                  If Not WorkCodeLongDescCache.ContainsKey(wc.WorkCodeID) Then
                                                                      WorkCodeLongDescCache.Add(wc.WorkCodeID, wc.LongDescription)
                                                                  End If
                                                              Next wc
                                                          End SyncLock
                                                      End Using
                                                  End Sub)
    End Sub
#End Region

#Region "DocumentCategoryDescCache"
    Private Shared DocumentCategoryDescCacheSyncRoot = New Object
    Public Shared Property DocumentCategoryDescCache() As Dictionary(Of Integer, String)
        Get
            Return docCatCache
        End Get
        Set(value As Dictionary(Of Integer, String))
            docCatCache = value
        End Set
    End Property

    ''' <summary>
    ''' Keyed by fldFileTypeID of valtblFileType; unknown IDs cache "".
    ''' </summary>
    Public Shared Function GetCategoryDescription(ByVal catID As Integer) As String
        SyncLock DocumentCategoryDescCacheSyncRoot
            If Not DocumentCategoryDescCache.ContainsKey(catID) Then
                Dim catDesc As Object = Utility.nz(Utility.DLookup("fldFileTypeDescription", "valtblFileType", "fldFileTypeID = @p0", New SqlClient.SqlParameter("@p0", catID)), "")

                DocumentCategoryDescCache.Add(catID, CStr(catDesc))
            End If

            Return DocumentCategoryDescCache(catID)
        End SyncLock
    End Function

    Private Shared FileImageDictSyncRoot = New Object
    ''' <summary>
    ''' Outer key is the image size; inner key is the lowercased extension with the leading dot, as
    ''' FileInfo.Extension gives it, for example ".pdf".
    ''' </summary>
    Private Shared IconDict As New Dictionary(Of Size, Dictionary(Of String, Image))

    ''' <summary>
    ''' Uses the 16 by 16 size. Failures are already logged and turned into Nothing by the sized
    ''' overload, and this Catch also returns Nothing.
    ''' </summary>
    Public Shared Function GetIconImage(ByVal fType As String) As Image
        Try

            Return GetIconImage(fType, New Size(16, 16))

        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Uses the file's extension: "report.PDF" gives ".PDF", which the sized overload lowercases to
    ''' ".pdf". A name without an extension gives "", so the probe file is named "icon".
    ''' </summary>
    Public Shared Function GetIconImage(ByVal f As IO.FileInfo) As Image
        Try

            Return GetIconImage(f.Extension)

        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Returns the shell icon for a file extension, scaled to size, and caches one image per size
    ''' and extension. Any failure is passed to Utility.HandleExceptionXML and gives Nothing, with
    ''' nothing cached, so the next call tries again.
    ''' </summary>
    Public Shared Function GetIconImage(ByVal fType As String, ByVal size As Size) As Image
        Try
            ' Lowercasing makes ".PDF" and ".pdf" share one cache entry and one probe file.
            fType = fType.ToLower()
            SyncLock FileImageDictSyncRoot
                If Not IconDict.ContainsKey(size) Then
                    IconDict.Add(size, New Dictionary(Of String, Image))
                End If

                Dim d = IconDict(size)

                If Not d.ContainsKey(fType) Then
                    ' The icon is taken from an actual file with this extension, so an empty file
                    ' such as "icon.pdf" is created in the application data directory if it is
                    ' missing, and kept for later calls.
                    Dim f As New IO.FileInfo(My.Computer.FileSystem.CombinePath(Utility.GetOTAppDataDirectory.FullName, "icon" & fType))
                    If Not f.Exists Then f.Create.Close()

                    Try
                        ' ExtractAssociatedIcon needs an existing path. The icon is converted to a
                        ' bitmap and a scaled copy is cached, while the icon and bitmap themselves
                        ' are disposed.
                        Using ico = System.Drawing.Icon.ExtractAssociatedIcon(f.FullName), bmp = ico.ToBitmap
                            d.Add(fType, bmp.GetThumbnailImage(size.Width, size.Height, New Image.GetThumbnailImageAbort(AddressOf ThumbAbort), Nothing))
                        End Using
                    Catch ex As Exception
                        Try
                            ' Second attempt with the same probe file name in the user's temp
                            ' folder, used when the application data directory fails.
                            f = New IO.FileInfo(My.Computer.FileSystem.CombinePath(IO.Path.GetTempPath, "icon" & fType))
                            If Not f.Exists Then f.Create.Close()
                            Using ico = System.Drawing.Icon.ExtractAssociatedIcon(f.FullName), bmp = ico.ToBitmap
                                d.Add(fType, bmp.GetThumbnailImage(size.Width, size.Height, New Image.GetThumbnailImageAbort(AddressOf ThumbAbort), Nothing))
                            End Using
                        Catch err As Exception
                            ' Both failures are wrapped in one AggregateException, which the outer
                            ' Catch logs before returning Nothing.
                            Throw New AggregateException("Could not retrieve file icons: " & ex.Message & " -=and=- " & err.Message, {ex, err})
                        End Try

                    End Try

                End If
                ' Every caller asking for this size and extension gets the same Image instance, so
                ' a caller that disposes it breaks later callers.
                Return d(fType)
            End SyncLock
        Catch ex As Exception
            Utility.HandleExceptionXML(ex)
            Return Nothing
        End Try
    End Function
    Public Shared Function GetIconImage(ByVal f As IO.FileInfo, ByVal size As Size) As Image
        Return GetIconImage(f.Extension, size)
    End Function

    ''' <summary>
    ''' GetThumbnailImage takes an abort callback. Returning False never asks it to stop.
    ''' </summary>
    Private Shared Function ThumbAbort() As Boolean
        Return False
    End Function

    ''' <summary>
    ''' Background refill of category descriptions from a DocCategoryManager built for
    ''' OTMy.EmployeeID, so only the categories that manager returns for the current user are
    ''' preloaded; the rest load through GetCategoryDescription.
    ''' </summary>
    Public Shared Sub PrePopulateDocCategories()
        System.Threading.Tasks.Task.Factory.StartNew(Sub()
                                                      SyncLock DocumentCategoryDescCacheSyncRoot
                                                          If DocumentCategoryDescCache.Any Then DocumentCategoryDescCache.Clear()
                                                      End SyncLock
                                                      Using dc As New DocCategoryManager(False, OTMy.EmployeeID)
                                                          SyncLock DocumentCategoryDescCacheSyncRoot
                                                              For Each dcat In dc
                                                                  If Not DocumentCategoryDescCache.ContainsKey(dcat.FileTypeID) Then
                                                                      DocumentCategoryDescCache.Add(dcat.FileTypeID, dcat.Description)
                                                                  End If
                                                              Next dcat
                                                          End SyncLock
                                                      End Using
                                                  End Sub)
    End Sub
#End Region

#Region "ContactNameCache"
    '  --------------------------------------------------------------------------------
    '  AccountManager Cache
    '  --------------------------------------------------------------------------------

    Private Shared AccountManagerCacheSyncRoot = New Object
    Public Shared Property AccountManagerCache() As Dictionary(Of Integer, Integer)
        Get
            Return acctCache
        End Get
        Set(value As Dictionary(Of Integer, Integer))
            acctCache = value
        End Set
    End Property

    Private Shared BillingManagerCacheSyncRoot = New Object
    Public Shared Property BillingManagerCache() As Dictionary(Of Integer, Integer)
        Get
            Return billCache
        End Get
        Set(value As Dictionary(Of Integer, Integer))
            billCache = value
        End Set
    End Property

    Private Shared BillToIDCacheSyncRoot = New Object
    Public Shared Property BillToIDCache() As Dictionary(Of Integer, Integer)
        Get
            Return billToCache
        End Get
        Set(value As Dictionary(Of Integer, Integer))
            billToCache = value
        End Set
    End Property

    Private Shared ContactNameCacheSyncRoot = New Object
    Public Shared Property ContactNameCache() As Dictionary(Of Integer, String)
        Get
            Return coNameCache
        End Get
        Set(value As Dictionary(Of Integer, String))
            coNameCache = value
        End Set
    End Property

    Private Shared AccountNumberCacheSyncRoot = New Object
    Public Shared Property AccountNumberCache() As Dictionary(Of Integer, String)
        Get
            Return acctNumCache
        End Get
        Set(value As Dictionary(Of Integer, String))
            acctNumCache = value
        End Set
    End Property

    Private Shared ContactCompanyIDCacheSyncRoot = New Object
    Public Shared Property ContactCompanyIDCache() As Dictionary(Of Integer, Integer)
        Get
            Return coCoIdCache
        End Get
        Set(value As Dictionary(Of Integer, Integer))

            coCoIdCache = value
        End Set
    End Property

    Private Shared ContactPortalIDCacheSyncRoot = New Object
    Public Shared Property ContactPortalIDCache() As Dictionary(Of Integer, Integer)
        Get
            Return contPortalCache
        End Get
        Set(value As Dictionary(Of Integer, Integer))

            contPortalCache = value
        End Set
    End Property
    Private Shared PortalIDByContactCacheSyncRoot = New Object
    ''' <summary>
    ''' Read-only, unlike most caches here: the dictionary can be changed but not replaced.
    ''' </summary>
    Public Shared ReadOnly Property PortalIDByContactCache As Dictionary(Of Integer, Integer)
        Get
            Return portalIDByContCache
        End Get
    End Property

    'Contact Email Address Cache
    Private Shared ContactEmailAddressCacheSyncRoot = New Object
    Public Shared ReadOnly Property ContactEmailAddressCache As Dictionary(Of Integer, String)
        Get
            Return contEmailCache
        End Get
    End Property

    ''' <summary>
    ''' fldAssignedEmpID of the contact; an unknown contact or NULL caches 0.
    ''' </summary>
    Public Shared Function GetAccountManager(contactID As Integer) As Integer

        SyncLock AccountManagerCacheSyncRoot

            If Not AccountManagerCache.ContainsKey(contactID) Then
                Dim mgrID As Integer = CInt(Utility.nz(Utility.DLookup("fldAssignedEmpID", "tblContacts", "fldContactID = @p0", New SqlClient.SqlParameter("@p0", contactID)), 0))
                AccountManagerCache.Add(contactID, mgrID)
            End If

            Return AccountManagerCache(contactID)

        End SyncLock
    End Function

    ''' <summary>
    ''' fldBillingManagerID of the contact; an unknown contact or NULL caches 0.
    ''' </summary>
    Public Shared Function GetBillingManager(contactID As Integer) As Integer

        SyncLock BillingManagerCacheSyncRoot

            If Not BillingManagerCache.ContainsKey(contactID) Then
                Dim mgrID As Integer = CInt(Utility.nz(Utility.DLookup("fldBillingManagerID", "tblContacts", "fldContactID = @p0", New SqlClient.SqlParameter("@p0", contactID)), 0))
                BillingManagerCache.Add(contactID, mgrID)
            End If

            Return BillingManagerCache(contactID)

        End SyncLock
    End Function

    ''' <summary>
    ''' fldBillToContactID of the contact; an unknown contact or NULL caches 0.
    ''' </summary>
    Public Shared Function GetBillToContactID(contactID As Integer) As Integer

        SyncLock BillToIDCacheSyncRoot

            If Not BillToIDCache.ContainsKey(contactID) Then
                Dim billToID As Integer = CInt(Utility.nz(Utility.DLookup("fldBillToContactID", "tblContacts", "fldContactID = @p0", New SqlClient.SqlParameter("@p0", contactID)), 0))
                BillToIDCache.Add(contactID, billToID)
            End If

            Return BillToIDCache(contactID)
        End SyncLock
    End Function

    ''' <summary>
    ''' Contact 0 returns "" without a lookup. Other unknown IDs cache "", and
    ''' PrePopulateContactData fills this cache from each contact's Name.
    ''' </summary>
    Public Shared Function GetCompanyName(contactID As Integer) As String

        If contactID = 0 Then Return ""

        SyncLock ContactNameCacheSyncRoot

            If Not ContactNameCache.ContainsKey(contactID) Then
                Dim compName As String = CStr(Utility.nz(Utility.DLookup("fldCompanyName", "tblContacts", "fldContactID = @p0", New SqlClient.SqlParameter("@p0", contactID)), ""))
                ContactNameCache.Add(contactID, compName)
            End If

            Return ContactNameCache(contactID)

        End SyncLock
    End Function

    ''' <summary>
    ''' Contact 0 returns "". The text before the first "#" is cached, so "text#more#" is stored as
    ''' "text".
    ''' </summary>
    Public Shared Function GetContactEmail(contactID As Integer) As String
        If contactID = 0 Then Return ""

        Dim email As String = ""
        SyncLock ContactEmailAddressCacheSyncRoot
            If Not ContactEmailAddressCache.ContainsKey(contactID) Then
                email = Split(CStr(Utility.nz(Utility.DLookup("fldEmailAddress", "tblContacts", "fldContactID = @p0", New SqlClient.SqlParameter("@p0", contactID)), "")), "#")(0)
                ContactEmailAddressCache.Add(contactID, email)
            Else
                email = ContactEmailAddressCache(contactID)
            End If
        End SyncLock
        Return email
    End Function

    ''' <summary>
    ''' fldAccountNumber of the contact; no 0 check, and unknown IDs cache "".
    ''' </summary>
    Public Shared Function GetAccountNumber(ByVal ContactID As Integer) As String
        SyncLock AccountNumberCacheSyncRoot

            If Not AccountNumberCache.ContainsKey(ContactID) Then
                Dim accountNum As String = CStr(Utility.nz(Utility.DLookup("fldAccountNumber", "tblContacts", "fldContactID = @p0", New SqlClient.SqlParameter("@p0", ContactID)), ""))
                AccountNumberCache.Add(ContactID, accountNum)
            End If

            Return AccountNumberCache(ContactID)

        End SyncLock
    End Function
    ''' <summary>
    ''' fldCompanyID of the contact; unknown IDs cache 0.
    ''' </summary>
    Public Shared Function GetContactCompanyID(contactID As Integer) As Integer

        SyncLock ContactCompanyIDCacheSyncRoot

            If Not ContactCompanyIDCache.ContainsKey(contactID) Then
                Dim coID As Integer = CInt(Utility.nz(Utility.DLookup("fldCompanyID", "tblContacts", "fldContactID = @p0", New SqlClient.SqlParameter("@p0", contactID)), 0))
                ContactCompanyIDCache.Add(contactID, coID)
            End If

            Return ContactCompanyIDCache(contactID)

        End SyncLock
    End Function
    '----------------------------------------------------------------------'
    '  Contact ID from Contact Portal ID
    '______________________________________________________________________'
    Public Shared Function GetContactIDFromPortalID(ByVal portalID As Integer) As Integer

        ' Takes the contact-to-portal lock and then the portal-to-contact lock, the same order
        ' used by GetContactPortalID and ResetContact. The inner SyncLock on
        ' PortalIDByContactCacheSyncRoot re-enters a lock this thread already holds, which Monitor
        ' allows.
        SyncLock PortalIDByContactCacheSyncRoot
        SyncLock ContactPortalIDCacheSyncRoot

            Dim ciID As Integer
            If Not ContactPortalIDCache.ContainsKey(portalID) Then
                ' Looks up ContactID by PortalUserID. An unknown portal ID caches 0, and if
                ' contact 0 has no entry yet, the inverse map also records 0 for this portal ID.
                ciID = CInt(Utility.nz(ScalarConnection.DLookup("ContactID", "ContactInformation", "PortalUserID = @p0", New SqlClient.SqlParameter("@p0", portalID)), 0))
                ContactPortalIDCache.Add(portalID, ciID)
                ' Add to the inverse cache.

                SyncLock PortalIDByContactCacheSyncRoot
                    If Not PortalIDByContactCache.ContainsKey(ciID) Then
                        PortalIDByContactCache.Add(ciID, portalID)
                    End If
                End SyncLock
            Else
                ciID = ContactPortalIDCache(portalID)
            End If

            Return ciID
        End SyncLock
        End SyncLock
    End Function
    ''' <summary>
    ''' Looks up PortalID by ContactID and caches both directions. For contact 7 with portal 30, it
    ''' adds 7 to 30 here and 30 to 7 in the inverse map. The inverse entry is added only when that
    ''' portal ID is absent, so an earlier mapping wins.
    ''' </summary>
    Public Shared Function GetContactPortalID(ByVal contactID As Integer) As Integer

        SyncLock PortalIDByContactCacheSyncRoot

            Dim pid As Integer
            If Not PortalIDByContactCache.ContainsKey(contactID) Then
                pid = CInt(Utility.nz(ScalarConnection.DLookup("PortalID", "ContactInformation", "ContactID = @p0", New SqlClient.SqlParameter("@p0", contactID)), 0))
                PortalIDByContactCache.Add(contactID, pid)

                SyncLock ContactPortalIDCacheSyncRoot
                    If Not ContactPortalIDCache.ContainsKey(pid) Then
                        ContactPortalIDCache.Add(pid, contactID)
                    End If
                End SyncLock
            Else
                pid = PortalIDByContactCache(contactID)
            End If
            Return pid
        End SyncLock
    End Function
    ''' <summary>
    ''' Background task that clears the name, bill-to, account manager, billing manager, account
    ''' number and company ID caches, then refills them from one ContactNameManager, one pass and
    ''' one lock per cache. The portal maps and the email cache are not touched.
    ''' </summary>
    Public Shared Sub PrePopulateContactData()
        System.Threading.Tasks.Task.Factory.StartNew(Sub()
                                                      SyncLock ContactNameCacheSyncRoot
                                                          If ContactNameCache.Any Then ContactNameCache.Clear()
                                                      End SyncLock
                                                      SyncLock BillToIDCacheSyncRoot
                                                          If BillToIDCache.Any Then BillToIDCache.Clear()
                                                      End SyncLock
                                                      SyncLock AccountManagerCacheSyncRoot
                                                          If AccountManagerCache.Any Then AccountManagerCache.Clear()
                                                      End SyncLock
                                                      SyncLock BillingManagerCacheSyncRoot
                                                          If BillingManagerCache.Any Then BillingManagerCache.Clear()
                                                      End SyncLock
                                                      SyncLock AccountNumberCacheSyncRoot
                                                          If AccountNumberCache.Any Then AccountNumberCache.Clear()
                                                      End SyncLock
                                                      SyncLock ContactCompanyIDCacheSyncRoot
                                                          If ContactCompanyIDCache.Any Then ContactCompanyIDCache.Clear()
                                                      End SyncLock


                                                      ' Bulk Adds skip contacts already present, so values
                                                      ' loaded by a getter after the clear are kept.
                                                      Using cnm As New ContactNameManager(False)
                                                          SyncLock ContactNameCacheSyncRoot
                                                              For Each c In cnm
                                                                  If Not ContactNameCache.ContainsKey(c.ContactID) Then
                                                                      ContactNameCache.Add(c.ContactID, c.Name)
                                                                  End If
                                                              Next c
                                                          End SyncLock

                                                          SyncLock BillToIDCacheSyncRoot
                                                              For Each c In cnm
                                                                  If Not BillToIDCache.ContainsKey(c.ContactID) Then
                                                                      BillToIDCache.Add(c.ContactID, c.BillingContactID)
                                                                  End If
                                                              Next c
                                                          End SyncLock
                                                          SyncLock AccountManagerCacheSyncRoot
                                                              For Each c In cnm
                                                                  If Not AccountManagerCache.ContainsKey(c.ContactID) Then
                                                                      AccountManagerCache.Add(c.ContactID, c.AssignedEmpID)
                                                                  End If
                                                              Next c
                                                          End SyncLock

                                                          SyncLock BillingManagerCacheSyncRoot
                                                              For Each c In cnm
                                                                  If Not BillingManagerCache.ContainsKey(c.ContactID) Then
                                                                      BillingManagerCache.Add(c.ContactID, c.BillingManager)
                                                                  End If
                                                              Next c
                                                          End SyncLock

                                                          SyncLock AccountNumberCacheSyncRoot
                                                              For Each c In cnm
                                                                  If Not AccountNumberCache.ContainsKey(c.ContactID) Then
                                                                      AccountNumberCache.Add(c.ContactID, c.AccountNumber)
                                                                  End If
                                                              Next c
                                                          End SyncLock
                                                          SyncLock ContactCompanyIDCacheSyncRoot
                                                              For Each c In cnm
                                                                  If Not ContactCompanyIDCache.ContainsKey(c.ContactID) Then
                                                                      ContactCompanyIDCache.Add(c.ContactID, c.CompanyID)
                                                                  End If
                                                              Next c
                                                          End SyncLock
                                                      End Using
                                                  End Sub)
    End Sub

#End Region

    ''' <summary>
    ''' Empties every contact cache except the email cache, taking each lock on its own, so no two
    ''' are held at once.
    ''' </summary>
    Public Shared Sub ResetContacts()
        SyncLock ContactNameCacheSyncRoot
            ContactNameCache.Clear()
        End SyncLock
        SyncLock BillToIDCacheSyncRoot
            BillToIDCache.Clear()
        End SyncLock
        SyncLock AccountManagerCacheSyncRoot
            AccountManagerCache.Clear()
        End SyncLock
        SyncLock BillingManagerCacheSyncRoot
            BillingManagerCache.Clear()
        End SyncLock
        SyncLock AccountNumberCacheSyncRoot
            AccountNumberCache.Clear()
        End SyncLock
        SyncLock ContactCompanyIDCacheSyncRoot
            ContactCompanyIDCache.Clear()
        End SyncLock
        SyncLock ContactPortalIDCacheSyncRoot
            ContactPortalIDCache.Clear()
        End SyncLock
        SyncLock PortalIDByContactCacheSyncRoot
            PortalIDByContactCache.Clear()
        End SyncLock
    End Sub

    ''' <summary>
    ''' Removes one contact from each contact-keyed cache. The portal pair is removed through the
    ''' inverse map: contact 7 mapped to portal 30 drops 7 from one map and 30 from the other.
    ''' </summary>
    Public Shared Sub ResetContact(ByVal ContactID As Integer)
        SyncLock ContactNameCacheSyncRoot
            If ContactNameCache.ContainsKey(ContactID) Then ContactNameCache.Remove(ContactID)
        End SyncLock
        SyncLock BillToIDCacheSyncRoot
            If BillToIDCache.ContainsKey(ContactID) Then BillToIDCache.Remove(ContactID)
        End SyncLock
        SyncLock AccountManagerCacheSyncRoot
            If AccountManagerCache.ContainsKey(ContactID) Then AccountManagerCache.Remove(ContactID)
        End SyncLock
        SyncLock BillingManagerCacheSyncRoot
            If BillingManagerCache.ContainsKey(ContactID) Then BillingManagerCache.Remove(ContactID)
        End SyncLock
        SyncLock AccountNumberCacheSyncRoot
            If AccountNumberCache.ContainsKey(ContactID) Then AccountNumberCache.Remove(ContactID)
        End SyncLock
        SyncLock ContactCompanyIDCacheSyncRoot
            If ContactCompanyIDCache.ContainsKey(ContactID) Then ContactCompanyIDCache.Remove(ContactID)
        End SyncLock
        SyncLock PortalIDByContactCacheSyncRoot
            If PortalIDByContactCache.ContainsKey(ContactID) Then
                ' The portal ID is read before removal because it is the key needed to clear the
                ' other direction.
                Dim pid As Integer = PortalIDByContactCache(ContactID)
                PortalIDByContactCache.Remove(ContactID)
                SyncLock ContactPortalIDCacheSyncRoot
                    If ContactPortalIDCache.ContainsKey(pid) Then ContactPortalIDCache.Remove(pid)
                End SyncLock
            End If
        End SyncLock
    End Sub

    Private Shared _stateLock As New Object
    ''' <summary>
    ''' State ID to state name, guarded by _stateLock.
    ''' </summary>
    Private Shared StateCache As New Dictionary(Of Integer, String)
    ''' <summary>
    ''' row(1) is the second column of SELECT *, so this depends on the column order of
    ''' valtblStates. A missing row caches an empty string. If the query throws, nothing is cached
    ''' and the error is passed on to the caller.
    ''' </summary>
    Public Shared Function GetStateName(stateID As Integer) As String
        Dim ret As String = String.Empty
        SyncLock _stateLock
            If Not StateCache.ContainsKey(stateID) Then
                Try
                    Dim row = ScalarConnection.DRow("SELECT * FROM valtblStates WHERE StateID = @p0", New SqlClient.SqlParameter("@p0", stateID))
                    If row IsNot Nothing Then
                        ret = CStr(row(1))
                    End If
                    StateCache.Add(stateID, ret)
                Catch ex As Exception
                    Throw
                End Try
            End If

            ret = StateCache(stateID)
        End SyncLock
        Return ret
    End Function

    Private Shared _countryLock As New Object
    Private Shared CountryCache As New Dictionary(Of Integer, String)
    ''' <summary>
    ''' Country ID to fldCountryName; unknown IDs cache "".
    ''' </summary>
    Public Shared Function GetCountryName(countryID As Integer) As String
        Dim ret As String = String.Empty
        SyncLock _countryLock
            If Not CountryCache.ContainsKey(countryID) Then
                CountryCache.Add(countryID, CStr(nz(DLookup("fldCountryName", "valtblCountries", "fldCountryID = @p0", New SqlClient.SqlParameter("@p0", countryID)), "")))

            End If
            ret = CountryCache(countryID)
        End SyncLock
        Return ret
    End Function

    Private Shared _countryIdLock As New Object
    Private Shared CountryIdCache As New Dictionary(Of String, Integer)
    ''' <summary>
    ''' The query compares lowercased names, but the cache key is the string as passed, so "France"
    ''' and "FRANCE" become two entries with the same ID. An unknown name caches 0. country must not
    ''' be Nothing, because ContainsKey rejects a null key.
    ''' </summary>
    Public Shared Function GetCountryID(country As String) As Integer
        SyncLock _countryIdLock
            If Not CountryIdCache.ContainsKey(country) Then
                CountryIdCache.Add(country, CInt(nz(ScalarConnection.DLookup("fldCountryID", "valtblCountries", "LOWER(fldCountryName) = @p0", New SqlClient.SqlParameter("@p0", country.ToLower)), 0)))
            End If
            Return CountryIdCache(country)
        End SyncLock
    End Function

    '---------------------------------------------------------------------------------------------------------------------------------
    '---------------------------------------------------------------------------------------------------------------------------------
End Class

''' <summary>
''' Removes event handlers from an object by reflection and caches, per type, the fields behind its
''' events. Instance fields holding a delegate are emptied directly; static fields are used as keys
''' into the object's EventHandlerList. The private constructor allows no instances.
''' </summary>
Friend NotInheritable Class cEventHelper
        ''' <summary>
        ''' Per-type list of event-backing fields, built once and locked on the dictionary itself.
        ''' </summary>
        Private Shared dicEventFieldInfos As New Dictionary(Of Type, List(Of Reflection.FieldInfo))

        Private Sub New()
        End Sub
        ''' <summary>
        ''' NonPublic is needed because backing fields are private. Static and Instance cover both
        ''' kinds of event, and IgnoreCase lets event and field names match regardless of case.
        ''' </summary>
        Private Shared ReadOnly Property AllBindings() As Reflection.BindingFlags
            Get
                Return Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static Or Reflection.BindingFlags.Instance Or Reflection.BindingFlags.IgnoreCase
            End Get
        End Property

        ''' <summary>
        ''' Returns the cached field list for t, building and storing it on first request; repeated
        ''' calls return the same list object.
        ''' </summary>
        Private Shared Function GetTypeEventFields(ByVal t As Type) As List(Of Reflection.FieldInfo)

            SyncLock dicEventFieldInfos
                'if t already exists then just return stored fields
                If dicEventFieldInfos.ContainsKey(t) Then
                    Return dicEventFieldInfos(t)
                Else
                    Dim lFI As New List(Of Reflection.FieldInfo)

                    'build list of event fields
                    BuildEventFields(t, lFI)

                    'save list to dictionary
                    dicEventFieldInfos.Add(t, lFI)

                    Return lFI
                End If
            End SyncLock

        End Function

        ''' <summary>
        ''' For each event of t, looks for a field with exactly the event's name on the type that
        ''' declares the event, so inherited events resolve against their base class. Events without
        ''' such a field are not collected and are never cleared.
        ''' </summary>
        Private Shared Sub BuildEventFields(ByVal t As Type, ByVal lFI As List(Of Reflection.FieldInfo))
            'this finds all the events in the passed in type
            Dim lEI() As Reflection.EventInfo = t.GetEvents(AllBindings)

            'spin through the event info and get the FieldInfo
            'for the events that are declared within the passed
            'type (to avoid getting info multiple times)
            For Each eI As Reflection.EventInfo In lEI

                'Get the corresponding field info from the declaring type
                Dim fldI As Reflection.FieldInfo = eI.DeclaringType.GetField(eI.Name, AllBindings)

                'check that it has been declared
                If (fldI IsNot Nothing) Then
                    lFI.Add(fldI)
                End If

            Next eI
        End Sub
        ''' <summary>
        ''' Calls the getter of a property named Events on obj by reflection. If t has no get_Events
        ''' method, GetMethod returns Nothing and the Invoke call throws.
        ''' </summary>
        Private Shared Function GetStaticEventHandlerList(ByVal t As Type, ByVal obj As Object) As System.ComponentModel.EventHandlerList
            'brute force
            Return CType(t.GetMethod("get_Events", AllBindings).Invoke(obj, New Object() {}), System.ComponentModel.EventHandlerList)
        End Function
        ''' <summary>
        ''' An empty name matches every event field of the object's type.
        ''' </summary>
        Public Shared Sub RemoveAllEventHandlers(ByVal obj As Object)
            'remove all events
            RemoveEventHandler(obj, "")
        End Sub

        ''' <summary>
        ''' EventName is compared case-insensitively with field names; "" clears all of them. A
        ''' Nothing obj does nothing.
        ''' </summary>
        Public Shared Sub RemoveEventHandler(ByVal obj As Object, ByVal EventName As String)
            'this function removes a particular handler by
            'nulling out the pointer built into the object
            'NOTE: this works on instance AND static events!!

            'make sure we have an object
            If (obj IsNot Nothing) Then

                'get the type
                Dim t As Type = obj.GetType
                'get list of event fields in this type

                Dim lFI As List(Of Reflection.FieldInfo) = GetTypeEventFields(t)

                'this list is used to provide STATIC access to
                'the event handler list associated with the passed
                'in object obj.

                Dim eventHandlers As System.ComponentModel.EventHandlerList = Nothing

                'spin through the events fields removing the
                'delegates if necessary
                For Each fldI As Reflection.FieldInfo In lFI

                    'do this if  eName is nothing or they are the
                    'same (return 0 if same)
                    If (EventName = "" OrElse (String.Compare(EventName, fldI.Name, True) = 0)) Then

                        'if the field is static then
                        'handle the static events private to the class
                        'THERE IS NO STATIC EVENTHANDLER LIST gets the static
                        'one via a method call.

                        If fldI.IsStatic Then

                            '  'Get static EventHandlerList associated with this type
                            '  'only need to access this once (unlinke non-static that use this for every field)
                            If (eventHandlers Is Nothing) Then
                                ' Fetched at most once per call and reused for every static field
                                ' of the object.
                                eventHandlers = GetStaticEventHandlerList(t, obj)
                            End If

                            ' For a static field, GetValue ignores obj; the value is the key
                            ' object under which the handlers are stored in the EventHandlerList.
                            Dim key As Object = fldI.GetValue(obj)

                            'get the value for this field in the object
                            'dictionary keyed with the value of the delegate pointer
                            'from the class/structure field
                            'this entry points to the head of the linked list of
                            'registered events for this event
                            Dim eDel As [Delegate] = eventHandlers(key)


                            'avoid race condition
                            If (eDel IsNot Nothing) Then
                                ' GetInvocationList splits the combined delegate into single
                                ' handlers. Each one is removed through the event's remove
                                ' accessor, so the object's own bookkeeping for that event runs.
                                Dim lstDel() As [Delegate] = eDel.GetInvocationList

                                'make sure list isn't empty
                                If (lstDel IsNot Nothing) Then
                                    'remove all the event handlers attached to this event
                                    Dim e As Reflection.EventInfo = t.GetEvent(fldI.Name, AllBindings)
                                    For Each singleDel As [Delegate] In lstDel

                                        e.RemoveEventHandler(obj, singleDel)

                                    Next singleDel
                                End If
                            End If
                        Else
                            '=----------- Do instance event
                            Dim e As Reflection.EventInfo = t.GetEvent(fldI.Name, AllBindings)
                            ' For an instance event, the field holds the combined delegate itself,
                            ' so it is split and removed handler by handler through the event.
                            If (e IsNot Nothing) Then
                                Dim singleDel As [Delegate] = TryCast(fldI.GetValue(obj), [Delegate])
                                If (singleDel IsNot Nothing) Then
                                    Dim lstDel() As [Delegate] = singleDel.GetInvocationList
                                    ' Reassigning singleDel inside the loop does not change
                                    ' lstDel, which was copied from the invocation list first.
                                    For Each singleDel In lstDel
                                        e.RemoveEventHandler(obj, singleDel)
                                    Next
                                End If
                            End If
                        End If
                    End If
                Next fldI
            End If
        End Sub
    End Class
