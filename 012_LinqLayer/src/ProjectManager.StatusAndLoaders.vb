' Keeps a project's current status in step with its assignments, finds or creates tax-project
' descriptions, refreshes single projects from the LINQ to SQL context, and offers task-based
' factories, loaders and sort comparers. UpdateProjectCurrentStatus calls GetNextProjectStatus,
' which walks the status list of the project's description. It then copies the status, employee
' and location of an assignable assignment onto the project and saves it. Both loader properties
' share the InitialLoad flag, so the data context is refreshed before every load except the first.
' Each comparer sorts Nothing ahead of any project.
Imports System.Data.Linq
Imports System.Data.Linq.SqlClient
Imports System.Threading.Tasks
Imports System.Linq.Expressions

Partial Public Class ProjectManager
    Inherits IRefreshableList(Of Project)

#Region "Functions and Subs"
    ''' <summary>
    ''' A ProjectID of 0, or an ID that loads no project, returns without saving anything. Otherwise
    ''' the project is saved even when no branch below changes it.
    ''' </summary>
    Public Sub UpdateProjectCurrentStatus(ByVal ProjectID As Integer)
        'This module will update the project status from the personnel. This should be called when the
        'project is saved so that the project status is updated as soon as somebody completes the project

        If ProjectID = 0 Then Exit Sub
        ' CByte(1) makes the call bind to the (Integer, Byte) constructor. A plain Integer 1 would
        ' bind to the (ContactID, Year) overload.
        Dim pjts = New ProjectManager(ProjectID, CByte(1))


        If pjts.Count = 0 Then
            Exit Sub
        End If
        Dim d As AssignmentDesc = GetNextProjectStatus(ProjectID)

        Dim pas = New ProjectAssignmentManager(ProjectID, False)
        ' Only assignments with CanAssign set stay in the list, so every count and index below
        ' refers to assignable assignments.
        pas.RemoveAll(Function(a) Not a.CanAssign)


        If d IsNot Nothing Then
            ' With one assignable assignment, it is copied whatever status d holds. With several,
            ' only those whose DescriptionID equals d.ProjectStatusDescID are used. If several
            ' match, the last match wins; if none match, the project keeps its values. With none
            ' at all, the status resets to 1 and the rep and location to 0.
            If pas.Count > 0 Then
                If pas.Count = 1 Then
                    pjts(0).CurrentStatusID = pas(0).DescriptionID
                    pjts(0).CurrentStatusRepID = pas(0).EmployeeID
                    pjts(0).StatusLocationID = pas(0).LocationID
                Else
                    'make sure there isn't a completed status that hasn't been set. (Shouldn't happen)
                    For I As Integer = 0 To pas.Count - 1
                        If d.ProjectStatusDescID = pas(I).DescriptionID Then
                            pjts(0).CurrentStatusID = pas(I).DescriptionID
                            pjts(0).CurrentStatusRepID = pas(I).EmployeeID
                            pjts(0).StatusLocationID = pas(I).LocationID
                        End If
                    Next
                End If
            Else
                'This should not happen but just in case
                pjts(0).CurrentStatusID = 1
                pjts(0).CurrentStatusRepID = 0
                pjts(0).StatusLocationID = 0
            End If
        Else
            ' d is Nothing here when the description has no statuses or the current status is the
            ' last one; the first assignable assignment is then taken, and with none the project
            ' is left unchanged.
            If pas.Count > 0 Then
                pjts(0).CurrentStatusID = pas(0).DescriptionID
                pjts(0).CurrentStatusRepID = pas(0).EmployeeID
                pjts(0).StatusLocationID = pas(0).LocationID
            End If
        End If
        ' The save runs before the two managers are disposed, since pjts(0) belongs to pjts.
        pjts.Save(pjts(0))
        pas.Dispose()
        pjts.Dispose()
    End Sub

    ''' <summary>
    ''' Returns the status after the project's current one, in the order the AssignmentDescManager
    ''' holds them. For status IDs 5, 7 and 9: current 7 gives idx 2 and returns 9; current 9 gives
    ''' idx 3, which equals Count, so Nothing; current 0 returns 5. A current ID not in the list
    ''' leaves idx at 0, so the first status is returned as well.
    ''' </summary>
    Public Function GetNextProjectStatus(ByVal ProjectID As Integer) As AssignmentDesc
        'This module will find the current status in the project status list and then
        'return the next item in the project status list. The next item will tell us where
        'we are in tha Schedule and by passing the locationID, we'll know who the next
        'project started. We'll mark the project accordingly. 

        Dim pjts = New ProjectManager(ProjectID, CByte(1))
        If pjts.Count = 0 Then
            Return Nothing
        End If
        Dim CurStat As Integer = pjts(0).CurrentStatusID
        ' The status list comes from the project's DescriptionID, not from the project ID.
        Dim Statuses = New AssignmentDescManager(pjts(0).DescriptionID)
        Dim idx As Integer

        If Statuses.Count = 0 Then
            Return Nothing
        End If
        'If the current statusID = 0 then this is the first item. This usually happens when the project has just been started
        If CurStat = 0 Then
            Return Statuses(0)
        End If
        If Statuses.Count > 0 Then
            For I As Integer = 0 To Statuses.Count - 1
                If CurStat = Statuses(I).ProjectStatusDescID Then
                    idx = I + 1
                    Exit For
                End If
            Next
            ' idx can only equal Count when the current status matched the last entry.
            If idx = Statuses.Count Then
                Return Nothing
            End If
            Return Statuses(idx)
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Returns the ID of the first description whose text is Entity's tax form, a space and Entity.
    ''' If none exists, one is created with tax-project defaults and saved.
    ''' </summary>
    Public Function GetProjectDescriptionID(ByVal Entity As String) As Integer
        Dim pdec = New ProjectDescriptionManager(True)
        ' Keeps only descriptions whose text equals the entity's tax form, a space and the entity
        ' name. The text is rebuilt for each item tested.
        pdec.RemoveAll(Function(a) a.Description <> Utility.GetLacerteTaxForm(Entity) & " " & Entity)
        ' When nothing matches, a description is created. The defaults set first apply to every
        ' entity, and the Select Case below overrides them.
        If pdec.Count = 0 Then
            Dim newpd As ProjectDescription = pdec.AddNew()
            newpd.UseFYE = True
            newpd.UseOffsets = True
            newpd.RolloverProject = True
            newpd.ReoccurValue = 1
            newpd.Current = True
            newpd.DefaultProjectPriority = 3
            newpd.isTaxProject = True
            newpd.TaxYearFlag = True
            newpd.DueDateCount = 1
            newpd.SkipDaysOff = 1
            newpd.Description = Utility.GetLacerteTaxForm(Entity) & " " & Entity

            ' Due dates are given as months and days. Estate, for example, gets two due dates at 9
            ' and 15 months, a count of 2 and no rollover. An entity name not listed keeps the
            ' defaults and has no first due date set here.
            Select Case Entity
                Case "Corporation"
                    newpd.FirstDueDateMonths = 3
                    newpd.FirstDueDateDays = 15
                    newpd.DueDateCount = 1
                Case "Estate"
                    newpd.FirstDueDateMonths = 9
                    newpd.FirstDueDateDays = 0
                    newpd.SecondDueDateMonths = 15
                    newpd.SecondDueDateDays = 0
                    newpd.DueDateCount = 2
                    newpd.RolloverProject = False
                Case "Exempt Organization"
                    newpd.FirstDueDateMonths = 4
                    newpd.FirstDueDateDays = 15
                    newpd.DueDateCount = 1
                Case "Fiduciary"
                    newpd.FirstDueDateMonths = 3
                    newpd.FirstDueDateDays = 15
                    newpd.SecondDueDateMonths = 8
                    newpd.SecondDueDateDays = 15
                    newpd.DueDateCount = 2
                Case "Gift"
                    newpd.UseOffsets = False
                    newpd.FirstDueDateMonths = 4
                    newpd.FirstDueDateDays = 15
                    newpd.DueDateCount = 1
                    newpd.RolloverProject = False
                Case "Individual"
                    newpd.FirstDueDateMonths = 3
                    newpd.FirstDueDateDays = 15
                    newpd.DueDateCount = 1
                Case "Partnership"
                    newpd.FirstDueDateMonths = 4
                    newpd.FirstDueDateDays = 15
                    newpd.DueDateCount = 1
                Case "S-Corporation"
                    newpd.FirstDueDateMonths = 3
                    newpd.FirstDueDateDays = 15
                    newpd.DueDateCount = 1
            End Select

            pdec.Save(newpd)
        End If
        ' When several descriptions match, the first one in the list is returned.
        Return pdec(0).DescriptionID
    End Function

    ''' <summary>
    ''' Only delegates to Utility.RefreshActivityList.
    ''' </summary>
    Public Sub SendToActivityList()
        Utility.RefreshActivityList()
    End Sub

#Region "Refreshable List"
    ''' <summary>
    ''' A project not held in the list is read from tblProjects and added as a new Project. A held
    ''' project is refreshed in place. An ID with no row does nothing.
    ''' </summary>
    Public Overrides Sub RefreshItem(itemID As Integer)
        Dim itm As Project = FirstOrDefault(itemID)
        If itm Is Nothing Then
            Dim q = db.tblProjects.FirstOrDefault(Function(x) x.fldProjectID = itemID)
            If q IsNot Nothing Then
                Add(New Project(q))
            End If
        Else
            RefreshItem(itm)
        End If
    End Sub

    ''' <summary>
    ''' Overwrites the item's table values with the database values and clears HasChanged, so
    ''' unsaved edits are lost. Nothing happens once the manager is disposed or has no context. Any
    ''' exception is caught and ignored, which leaves the item and its HasChanged flag as they were.
    ''' </summary>
    Public Overrides Sub RefreshItem(itm As Project)
        If Not IsDisposed AndAlso db IsNot Nothing Then
            Try
                db.Refresh(System.Data.Linq.RefreshMode.OverwriteCurrentValues, itm.ProjectTable)
                itm.HasChanged = False
            Catch ex As System.Exception
            End Try
        End If
    End Sub
#End Region
#End Region

#Region "Shared Methods"

    ''' <summary>
    ''' Each Get overload starts a task that runs the matching constructor through
    ''' Task.Factory.StartNew and returns that task.
    ''' </summary>
    Public Shared Overloads Function [Get]() As Task(Of ProjectManager)
        'Async/Await Version
        Return Task.Factory().StartNew(Of ProjectManager)(Function() New ProjectManager(Load_Type.LoadAll))
    End Function
    ''' <summary>
    ''' noNullDateTimes is not passed on, so this builds the same LoadAll manager as the
    ''' parameterless overload.
    ''' </summary>
    Public Shared Overloads Function [Get](noNullDateTimes As Boolean)
        'Async/Await Version
        Return Task.Factory().StartNew(Of ProjectManager)(Function() New ProjectManager(Load_Type.LoadAll))
    End Function
    ''' <summary>
    ''' runUpdate defaults to 1, the value UpdateProjectCurrentStatus passes to the constructor
    ''' directly.
    ''' </summary>
    Public Shared Overloads Function [Get](ByVal ProjectID As Integer, Optional ByVal runUpdate As Byte = 1)
        'Async/Await Version
        Return Task.Factory().StartNew(Of ProjectManager)(Function() New ProjectManager(ProjectID, runUpdate))
    End Function
    Public Shared Overloads Function [Get](ByVal ProjectIDs As List(Of Integer))
        'Async/Await Version
        Return Task.Factory().StartNew(Of ProjectManager)(Function() New ProjectManager(ProjectIDs))
    End Function
    Public Shared Overloads Function [Get](ByVal Completed As Boolean, Optional ByVal runUpdate As Byte = 1)
        'Async/Await Version
        Return Task.Factory().StartNew(Of ProjectManager)(Function() New ProjectManager(Completed, runUpdate))
    End Function
    Public Shared Overloads Function [Get](ByVal ContactID As Integer, ByVal IncludeCompleted As Boolean)
        'Async/Await Version
        Return Task.Factory().StartNew(Of ProjectManager)(Function() New ProjectManager(ContactID, IncludeCompleted))
    End Function
    Public Shared Overloads Function [Get](ByVal ContactID As Integer, ByVal IncludeCompleted As Boolean, ByVal UseBillToContact As Boolean)
        'Async/Await Version
        Return Task.Factory().StartNew(Of ProjectManager)(Function() New ProjectManager(ContactID, IncludeCompleted, UseBillToContact))
    End Function
    ''' <summary>
    ''' An Integer second argument binds here rather than to the (ProjectID, runUpdate) overload. To
    ''' pass runUpdate, the caller must supply a Byte.
    ''' </summary>
    Public Shared Overloads Function [Get](ByVal ContactID As Integer, ByVal Year As Integer)
        'Async/Await Version
        Return Task.Factory().StartNew(Of ProjectManager)(Function() New ProjectManager(ContactID, Year))
    End Function
    Public Shared Overloads Function [Get](ByVal ContactID As Integer, ByVal Year As Integer, ByVal CategoryID As Integer)
        'Async/Await Version
        Return Task.Factory().StartNew(Of ProjectManager)(Function() New ProjectManager(ContactID, Year, CategoryID))
    End Function
    ''' <summary>
    ''' Get(True, 5) binds here because 5 is an Integer. Get(True) or a Byte second argument binds
    ''' to the (Completed, runUpdate) overload.
    ''' </summary>
    Public Shared Overloads Function [Get](ByVal ForPortal As Boolean, ByVal ContactID As Integer)
        'Async/Await Version
        Return Task.Factory().StartNew(Of ProjectManager)(Function() New ProjectManager(ForPortal, ContactID))
    End Function
    ''' <summary>
    ''' Year is a nullable Integer defaulting to 0, not Nothing. All five values are passed to the
    ''' constructor unchanged.
    ''' </summary>
    Public Shared Overloads Function [Get](ProjDesc As String, ProjAlias As String, Optional Year As Integer? = 0, Optional ContactID As Integer = 0, Optional usePartials As Boolean = False)
        'Async/Await Version
        Return Task.Factory().StartNew(Of ProjectManager)(Function() New ProjectManager(ProjDesc, ProjAlias, Year, ContactID, usePartials))
    End Function

    ''' <summary>
    ''' The callback is handed to the constructor inside the task, so it is invoked on whatever
    ''' thread runs that task.
    ''' </summary>
    Public Shared Overloads Function [Get](ByVal callback As Action(Of String))
        'Callback Version
        Return Task.Factory().StartNew(Of ProjectManager)(Function() New ProjectManager(callback))
    End Function
    Public Shared Overloads Function [Get](ByVal callback As Action(Of String), ByVal Completed As Boolean)
        'Callback Version
        Return Task.Factory().StartNew(Of ProjectManager)(Function() New ProjectManager(callback, Completed))
    End Function
#End Region

#Region "Loaders"
    ''' <summary>
    ''' The first read skips RefreshDataContext and clears InitialLoad, and every later read
    ''' refreshes the context first. The inner join drops projects whose contact ID matches no
    ''' contact. Rows are ordered by company name, then completion flag, then due date.
    ''' </summary>
    Private ReadOnly Property ProjectsByCompanyName As List(Of Project)
        Get
            If Not InitialLoad Then
                RefreshDataContext()
            End If
            InitialLoad = False
            Dim q = From p In db.tblProjects
                    Join c In db.tblContacts On p.fldProjectContactID Equals c.fldContactID
                    Order By c.fldCompanyName, p.fldProjectCompleted, p.fldProjectDueDate
                    Select p
            Dim lst As New List(Of Project)
            For Each itm As tblProject In q
                lst.Add(New Project(itm))
            Next
            Return lst
        End Get
    End Property

    ''' <summary>
    ''' Only rows with a created date after Utility.NullDate are returned, oldest first. The same
    ''' InitialLoad rule as the company-name loader applies.
    ''' </summary>
    Private ReadOnly Property ProjectsByCreatedDate As List(Of Project)
        Get
            If Not InitialLoad Then
                RefreshDataContext()
            End If
            InitialLoad = False
            Dim q = From p In db.tblProjects
                    Where p.fldCreatedDate > Utility.NullDate
                    Order By p.fldCreatedDate
            Dim lst As New List(Of Project)
            For Each itm As tblProject In q
                lst.Add(New Project(itm))
            Next
            Return lst
        End Get
    End Property
#End Region

#Region "Support Classes"
    ''' <summary>
    ''' Puts incomplete projects before completed ones and orders each group by due date, with dated
    ''' projects before undated ones. For example, an incomplete project due in June sorts before a
    ''' completed one due in January.
    ''' </summary>
    Public Class SortByCompletedDueDate
        Implements IComparer(Of Project)

        Public Function Compare(x As Project, y As Project) As Integer Implements System.Collections.Generic.IComparer(Of Project).Compare
            If x Is Nothing Then
                If y Is Nothing Then
                    ' If x Is Nothing And y Is Nothing, 
                    ' jobs are equal.
                    Return 0
                Else
                    Return -1
                End If
            Else
                If y Is Nothing Then
                    Return 1
                Else
                    If x.Completed And y.Completed Then
                        If x.DueDate.HasValue And y.DueDate.HasValue Then
                            Return x.DueDate.Value.CompareTo(y.DueDate.Value)
                        ElseIf Not x.DueDate.HasValue And Not y.DueDate.HasValue Then
                            Return 0
                        ElseIf x.DueDate.HasValue Then
                            Return -1
                        Else
                            Return 1
                        End If
                    ElseIf x.Completed Then
                        Return 1
                    ElseIf y.completed Then
                        Return -1
                    Else
                        If x.DueDate.HasValue And y.DueDate.HasValue Then
                            Return x.DueDate.Value.CompareTo(y.DueDate.Value)
                        ElseIf Not x.DueDate.HasValue And Not y.DueDate.HasValue Then
                            Return 0
                        ElseIf x.DueDate.HasValue Then
                            Return -1
                        Else
                            Return 1
                        End If
                    End If
                End If
            End If
        End Function
    End Class

    ''' <summary>
    ''' Compares DisplayAs with String.CompareTo, which uses the current culture.
    ''' </summary>
    Public Class SortByProjectDescriptionAsc
        Implements IComparer(Of Project)

        Public Function Compare(x As Project, y As Project) As Integer Implements System.Collections.Generic.IComparer(Of Project).Compare
            If x Is Nothing Then
                If y Is Nothing Then
                    ' If x Is Nothing And y Is Nothing, 
                    ' jobs are equal.
                    Return 0
                Else
                    Return -1
                End If
            Else
                If y Is Nothing Then
                    Return 1
                Else
                    Return x.DisplayAs.CompareTo(y.DisplayAs)
                End If
            End If
        End Function
    End Class

    ''' <summary>
    ''' Only the DisplayAs result is negated, so Nothing entries still sort first rather than last.
    ''' </summary>
    Public Class SortByProjectDescriptionDesc
        Implements IComparer(Of Project)

        Public Function Compare(x As Project, y As Project) As Integer Implements System.Collections.Generic.IComparer(Of Project).Compare
            If x Is Nothing Then
                If y Is Nothing Then
                    ' If x Is Nothing And y Is Nothing, 
                    ' jobs are equal.
                    Return 0
                Else
                    Return -1
                End If
            Else
                If y Is Nothing Then
                    Return 1
                Else
                    Return x.DisplayAs.CompareTo(y.DisplayAs) * -1
                End If
            End If
        End Function
    End Class

    ''' <summary>
    ''' Orders by ProjectManagerString using culture-aware String.CompareTo.
    ''' </summary>
    Public Class SortByProjectMgrAsc
        Implements IComparer(Of Project)

        Public Function Compare(x As Project, y As Project) As Integer Implements System.Collections.Generic.IComparer(Of Project).Compare
            If x Is Nothing Then
                If y Is Nothing Then
                    ' If x Is Nothing And y Is Nothing, 
                    ' jobs are equal.
                    Return 0
                Else
                    Return -1
                End If
            Else
                If y Is Nothing Then
                    Return 1
                Else
                    Return x.ProjectManagerString.CompareTo(y.ProjectManagerString)
                End If
            End If
        End Function
    End Class

    ''' <summary>
    ''' As with the description comparer, negation reverses only the string order; Nothing entries
    ''' stay first.
    ''' </summary>
    Public Class SortByProjectMgrDesc
        Implements IComparer(Of Project)

        Public Function Compare(x As Project, y As Project) As Integer Implements System.Collections.Generic.IComparer(Of Project).Compare
            If x Is Nothing Then
                If y Is Nothing Then
                    ' If x Is Nothing And y Is Nothing, 
                    ' jobs are equal.
                    Return 0
                Else
                    Return -1
                End If
            Else
                If y Is Nothing Then
                    Return 1
                Else
                    Return x.ProjectManagerString.CompareTo(y.ProjectManagerString) * -1
                End If
            End If
        End Function
    End Class

    ''' <summary>
    ''' Earliest received date first, and projects without a received date after all dated ones.
    ''' </summary>
    Public Class SortByProjectReceivedAsc
        Implements IComparer(Of Project)

        Public Function Compare(x As Project, y As Project) As Integer Implements System.Collections.Generic.IComparer(Of Project).Compare
            If x Is Nothing Then
                If y Is Nothing Then
                    ' If x Is Nothing And y Is Nothing, 
                    ' jobs are equal.
                    Return 0
                Else
                    Return -1
                End If
            Else
                If y Is Nothing Then
                    Return 1
                Else
                    If x.ReceivedDate.HasValue And y.ReceivedDate.HasValue Then
                        Return x.ReceivedDate.Value.CompareTo(y.ReceivedDate.Value)
                    ElseIf Not x.ReceivedDate.HasValue And Not y.ReceivedDate.HasValue Then
                        Return 0
                    ElseIf x.ReceivedDate.HasValue Then
                        Return -1
                    Else
                        Return 1
                    End If
                End If
            End If
        End Function
    End Class

    ''' <summary>
    ''' Latest received date first. Projects without a received date come before dated ones, and
    ''' Nothing entries still sort first.
    ''' </summary>
    Public Class SortByProjectReceivedDesc
        Implements IComparer(Of Project)

        Public Function Compare(x As Project, y As Project) As Integer Implements System.Collections.Generic.IComparer(Of Project).Compare
            If x Is Nothing Then
                If y Is Nothing Then
                    ' If x Is Nothing And y Is Nothing, 
                    ' jobs are equal.
                    Return 0
                Else
                    Return -1
                End If
            Else
                If y Is Nothing Then
                    Return 1
                Else
                    If x.ReceivedDate.HasValue And y.ReceivedDate.HasValue Then
                        Return x.ReceivedDate.Value.CompareTo(y.ReceivedDate.Value) * -1
                    ElseIf Not x.ReceivedDate.HasValue And Not y.ReceivedDate.HasValue Then
                        Return 0
                    ElseIf x.ReceivedDate.HasValue Then
                        Return 1
                    Else
                        Return -1
                    End If
                End If
            End If
        End Function
    End Class

    Partial Public Class SortByProjectDueDateAsc
        Implements IComparer(Of Project)

    End Class
#End Region

End Class
