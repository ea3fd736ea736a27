Option Strict On

Imports System.Data.Linq
Imports System.Data.Linq.Mapping
Imports System.Reflection

''' <summary>
''' The table of Google sync rows and the database routines the managers call. Lists of IDs go to
''' the database as one comma-separated string, since a routine takes no list parameter.
''' </summary>
Partial Public Class PelriNorDataContext

    Public ReadOnly Property tblGoogleSyncs As System.Data.Linq.Table(Of tblGoogleSync)
        Get
            Return Me.GetTable(Of tblGoogleSync)()
        End Get
    End Property

#Region "Projects"

    ''' <summary>
    ''' Every project when projectIDs is Nothing, otherwise the projects whose IDs the
    ''' comma-separated string names.
    ''' </summary>
    <FunctionAttribute(Name:="dbo.GetProjectsMgr")>
    Public Function GetProjectsMgr(<Parameter(Name:="ProjectIDs", DbType:="NVarChar(MAX)")> Optional ByVal projectIDs As String = Nothing) As ISingleResult(Of tblProject)
        Dim result As IExecuteResult = Me.ExecuteMethodCall(Me, CType(MethodInfo.GetCurrentMethod, MethodInfo), projectIDs)
        Return CType(result.ReturnValue, ISingleResult(Of tblProject))
    End Function

    Public Function GetProjectsMgr(ByVal projectIDs As List(Of Integer)) As ISingleResult(Of tblProject)
        Return GetProjectsMgr(String.Join(",", projectIDs))
    End Function

    <FunctionAttribute(Name:="dbo.GetProjectsMgrByCompleted")>
    Public Function GetProjectsMgrByCompleted(<Parameter(Name:="Completed", DbType:="Bit")> ByVal completed As System.Nullable(Of Boolean)) As ISingleResult(Of tblProject)
        Dim result As IExecuteResult = Me.ExecuteMethodCall(Me, CType(MethodInfo.GetCurrentMethod, MethodInfo), completed)
        Return CType(result.ReturnValue, ISingleResult(Of tblProject))
    End Function

    ''' <summary>
    ''' A contact's projects, filtered either by completion or by year; the parameter left
    ''' Nothing does not filter.
    ''' </summary>
    <FunctionAttribute(Name:="dbo.GetProjectsMgrByContact")>
    Public Function GetProjectsMgrByContact(<Parameter(Name:="ContactID", DbType:="Int")> ByVal contactID As System.Nullable(Of Integer), <Parameter(Name:="IncludeCompleted", DbType:="Bit")> ByVal includeCompleted As System.Nullable(Of Boolean), <Parameter(Name:="Year", DbType:="Int")> ByVal year As System.Nullable(Of Integer)) As ISingleResult(Of tblProject)
        Dim result As IExecuteResult = Me.ExecuteMethodCall(Me, CType(MethodInfo.GetCurrentMethod, MethodInfo), contactID, includeCompleted, year)
        Return CType(result.ReturnValue, ISingleResult(Of tblProject))
    End Function

    Public Function GetProjectsMgrByContact(ByVal contactID As Integer, ByVal includeCompleted As Boolean) As ISingleResult(Of tblProject)
        Return GetProjectsMgrByContact(contactID, includeCompleted, Nothing)
    End Function

    Public Function GetProjectsMgrByContact(ByVal contactID As Integer, ByVal year As Integer) As ISingleResult(Of tblProject)
        Return GetProjectsMgrByContact(contactID, True, year)
    End Function

    ''' <summary>
    ''' As GetProjectsMgrByContact; with useBillToContact the projects of the contacts billed to
    ''' this contact come too.
    ''' </summary>
    <FunctionAttribute(Name:="dbo.GetProjectsMgrByContact2")>
    Public Function GetProjectsMgrByContact2(<Parameter(Name:="ContactID", DbType:="Int")> ByVal contactID As System.Nullable(Of Integer), <Parameter(Name:="IncludeCompleted", DbType:="Bit")> ByVal includeCompleted As System.Nullable(Of Boolean), <Parameter(Name:="UseBillToContact", DbType:="Bit")> ByVal useBillToContact As System.Nullable(Of Boolean)) As ISingleResult(Of tblProject)
        Dim result As IExecuteResult = Me.ExecuteMethodCall(Me, CType(MethodInfo.GetCurrentMethod, MethodInfo), contactID, includeCompleted, useBillToContact)
        Return CType(result.ReturnValue, ISingleResult(Of tblProject))
    End Function

    <FunctionAttribute(Name:="dbo.GetProjectsMgrByContactandCategory")>
    Public Function GetProjectsMgrByContactandCategory(<Parameter(Name:="ContactID", DbType:="Int")> ByVal contactID As System.Nullable(Of Integer), <Parameter(Name:="Year", DbType:="Int")> ByVal year As System.Nullable(Of Integer), <Parameter(Name:="CategoryID", DbType:="Int")> ByVal categoryID As System.Nullable(Of Integer)) As ISingleResult(Of tblProject)
        Dim result As IExecuteResult = Me.ExecuteMethodCall(Me, CType(MethodInfo.GetCurrentMethod, MethodInfo), contactID, year, categoryID)
        Return CType(result.ReturnValue, ISingleResult(Of tblProject))
    End Function

    <FunctionAttribute(Name:="dbo.GetProjectsMgrByFilter")>
    Private Function GetProjectsMgrByFilterResult(<Parameter(Name:="ProjDesc", DbType:="NVarChar(255)")> ByVal projDesc As String, <Parameter(Name:="ProjAlias", DbType:="NVarChar(255)")> ByVal projAlias As String, <Parameter(Name:="Year", DbType:="Int")> ByVal year As System.Nullable(Of Integer), <Parameter(Name:="ContactID", DbType:="Int")> ByVal contactID As System.Nullable(Of Integer), <Parameter(Name:="UsePartials", DbType:="Bit")> ByVal usePartials As System.Nullable(Of Boolean)) As ISingleResult(Of ProjectIDResult)
        Dim result As IExecuteResult = Me.ExecuteMethodCall(Me, CType(MethodInfo.GetCurrentMethod, MethodInfo), projDesc, projAlias, year, contactID, usePartials)
        Return CType(result.ReturnValue, ISingleResult(Of ProjectIDResult))
    End Function

    ''' <summary>
    ''' IDs of the projects matching description, alias, year and contact; a 0 or empty filter
    ''' is left out, and usePartials matches parts of the description and alias.
    ''' </summary>
    Public Function GetProjectsMgrByFilter(ByVal projDesc As String, ByVal projAlias As String, ByVal year As System.Nullable(Of Integer), ByVal contactID As System.Nullable(Of Integer), ByVal usePartials As System.Nullable(Of Boolean)) As List(Of Integer)
        Return GetProjectsMgrByFilterResult(projDesc, projAlias, year, contactID, usePartials).Select(Function(r) r.fldProjectID).ToList()
    End Function

    <FunctionAttribute(Name:="dbo.GetProjectsMgrByCompletedDateRange")>
    Public Function GetProjectsMgrByCompletedDateRange(<Parameter(Name:="StartDate", DbType:="DateTime")> ByVal startDate As System.Nullable(Of Date), <Parameter(Name:="EndDate", DbType:="DateTime")> ByVal endDate As System.Nullable(Of Date), <Parameter(Name:="Completed", DbType:="Bit")> ByVal completed As System.Nullable(Of Boolean)) As ISingleResult(Of tblProject)
        Dim result As IExecuteResult = Me.ExecuteMethodCall(Me, CType(MethodInfo.GetCurrentMethod, MethodInfo), startDate, endDate, completed)
        Return CType(result.ReturnValue, ISingleResult(Of tblProject))
    End Function

    <FunctionAttribute(Name:="dbo.GetEventProjectIDsForPortal")>
    Private Function GetEventProjectIDsForPortalResult(<Parameter(Name:="ContactID", DbType:="Int")> ByVal contactID As System.Nullable(Of Integer)) As ISingleResult(Of ProjectIDResult)
        Dim result As IExecuteResult = Me.ExecuteMethodCall(Me, CType(MethodInfo.GetCurrentMethod, MethodInfo), contactID)
        Return CType(result.ReturnValue, ISingleResult(Of ProjectIDResult))
    End Function

    ''' <summary>
    ''' IDs of the projects the contact's portal shows.
    ''' </summary>
    Public Function GetEventProjectIDsForPortal(ByVal contactID As Integer) As List(Of Integer)
        Return GetEventProjectIDsForPortalResult(contactID).Select(Function(r) r.fldProjectID).ToList()
    End Function

#End Region

#Region "Activity list"

    ' The activity list composes these into its own queries, so they are table-valued
    ' functions (IsComposable) returning the event IDs of tblCurrentEvents rows. LINQ to SQL reads
    ' a routine's rows only into a class (EventIDResult); the public forms select the IDs.

    <FunctionAttribute(Name:="dbo.QuickFillAll", IsComposable:=True)>
    Private Function QuickFillAllRows() As IQueryable(Of EventIDResult)
        Return Me.CreateMethodCallQuery(Of EventIDResult)(Me, CType(MethodInfo.GetCurrentMethod, MethodInfo))
    End Function

    Public Function QuickFillAll() As IQueryable(Of Integer)
        Return QuickFillAllRows().Select(Function(r) r.fldEventID)
    End Function

    <FunctionAttribute(Name:="dbo.QuickFillSavedSearches", IsComposable:=True)>
    Private Function QuickFillSavedSearchesRows() As IQueryable(Of EventIDResult)
        Return Me.CreateMethodCallQuery(Of EventIDResult)(Me, CType(MethodInfo.GetCurrentMethod, MethodInfo))
    End Function

    Public Function QuickFillSavedSearches() As IQueryable(Of Integer)
        Return QuickFillSavedSearchesRows().Select(Function(r) r.fldEventID)
    End Function

    <FunctionAttribute(Name:="dbo.QuickFillCompleted", IsComposable:=True)>
    Private Function QuickFillCompletedRows() As IQueryable(Of EventIDResult)
        Return Me.CreateMethodCallQuery(Of EventIDResult)(Me, CType(MethodInfo.GetCurrentMethod, MethodInfo))
    End Function

    Public Function QuickFillCompleted() As IQueryable(Of Integer)
        Return QuickFillCompletedRows().Select(Function(r) r.fldEventID)
    End Function

    ''' <summary>
    ''' The open events of the employees the comma-separated string names; done picks the
    ''' completed ones instead. One employee's open events when only employeeIDs is given.
    ''' </summary>
    <FunctionAttribute(Name:="dbo.QuickFillEmployee", IsComposable:=True)>
    Private Function QuickFillEmployeeRows(<Parameter(Name:="EmployeeIDs", DbType:="NVarChar(MAX)")> ByVal employeeIDs As String, <Parameter(Name:="Done", DbType:="Bit")> ByVal done As System.Nullable(Of Boolean)) As IQueryable(Of EventIDResult)
        Return Me.CreateMethodCallQuery(Of EventIDResult)(Me, CType(MethodInfo.GetCurrentMethod, MethodInfo), employeeIDs, done)
    End Function

    Public Function QuickFillEmployee(ByVal employeeIDs As String, ByVal done As System.Nullable(Of Boolean)) As IQueryable(Of Integer)
        Return QuickFillEmployeeRows(employeeIDs, done).Select(Function(r) r.fldEventID)
    End Function

    Public Function QuickFillEmployee(ByVal employeeID As Integer) As IQueryable(Of Integer)
        Return QuickFillEmployee(employeeID.ToString(), False)
    End Function

    Public Function QuickFillEmployee(ByVal employeeIDs As List(Of Integer), ByVal done As Boolean) As IQueryable(Of Integer)
        Return QuickFillEmployee(String.Join(",", employeeIDs), done)
    End Function

    <FunctionAttribute(Name:="dbo.QuickFillEventType", IsComposable:=True)>
    Private Function QuickFillEventTypeRows(<Parameter(Name:="EventType", DbType:="Int")> ByVal eventType As System.Nullable(Of Integer), <Parameter(Name:="EmployeeIDs", DbType:="NVarChar(MAX)")> ByVal employeeIDs As String) As IQueryable(Of EventIDResult)
        Return Me.CreateMethodCallQuery(Of EventIDResult)(Me, CType(MethodInfo.GetCurrentMethod, MethodInfo), eventType, employeeIDs)
    End Function

    Public Function QuickFillEventType(ByVal eventType As System.Nullable(Of Integer), ByVal employeeIDs As String) As IQueryable(Of Integer)
        Return QuickFillEventTypeRows(eventType, employeeIDs).Select(Function(r) r.fldEventID)
    End Function

    Public Function QuickFillEventType(ByVal eventType As Integer, ByVal employeeIDs As List(Of Integer)) As IQueryable(Of Integer)
        Return QuickFillEventType(eventType, String.Join(",", employeeIDs))
    End Function

    ''' <summary>
    ''' The events of one contact (contactID with its contact type), or of every employee
    ''' (order, view, descending, showCompleted); a Nothing parameter does not filter.
    ''' </summary>
    <FunctionAttribute(Name:="dbo.QuickFill", IsComposable:=True)>
    Private Function QuickFillRows(<Parameter(Name:="ContactID", DbType:="Int")> ByVal contactID As System.Nullable(Of Integer), <Parameter(Name:="ContactType", DbType:="Int")> ByVal contactType As System.Nullable(Of Integer), <Parameter(Name:="OrderBy", DbType:="Int")> ByVal order As System.Nullable(Of Integer), <Parameter(Name:="View", DbType:="Int")> ByVal view As System.Nullable(Of Integer), <Parameter(Name:="Descending", DbType:="Bit")> ByVal descending As System.Nullable(Of Boolean), <Parameter(Name:="ShowCompleted", DbType:="Bit")> ByVal showCompleted As System.Nullable(Of Boolean)) As IQueryable(Of EventIDResult)
        Return Me.CreateMethodCallQuery(Of EventIDResult)(Me, CType(MethodInfo.GetCurrentMethod, MethodInfo), contactID, contactType, order, view, descending, showCompleted)
    End Function

    Public Function QuickFill(ByVal contactID As System.Nullable(Of Integer), ByVal contactType As System.Nullable(Of Integer), ByVal order As System.Nullable(Of Integer), ByVal view As System.Nullable(Of Integer), ByVal descending As System.Nullable(Of Boolean), ByVal showCompleted As System.Nullable(Of Boolean)) As IQueryable(Of Integer)
        Return QuickFillRows(contactID, contactType, order, view, descending, showCompleted).Select(Function(r) r.fldEventID)
    End Function

    Public Function QuickFill(ByVal contactID As Integer, ByVal contactType As Integer) As IQueryable(Of Integer)
        Return QuickFill(contactID, contactType, Nothing, Nothing, Nothing, True)
    End Function

    Public Function QuickFill(ByVal order As Integer, ByVal view As Integer, ByVal descending As Boolean, ByVal showCompleted As Boolean) As IQueryable(Of Integer)
        Return QuickFill(Nothing, Nothing, order, view, descending, showCompleted)
    End Function

    <FunctionAttribute(Name:="dbo.QuickFillFiltered", IsComposable:=True)>
    Private Function QuickFillFilteredRows(<Parameter(Name:="EmployeeID", DbType:="Int")> ByVal employeeID As System.Nullable(Of Integer), <Parameter(Name:="OrderBy", DbType:="Int")> ByVal order As System.Nullable(Of Integer), <Parameter(Name:="View", DbType:="Int")> ByVal view As System.Nullable(Of Integer), <Parameter(Name:="Descending", DbType:="Bit")> ByVal descending As System.Nullable(Of Boolean), <Parameter(Name:="ShowCompleted", DbType:="Bit")> ByVal showCompleted As System.Nullable(Of Boolean)) As IQueryable(Of EventIDResult)
        Return Me.CreateMethodCallQuery(Of EventIDResult)(Me, CType(MethodInfo.GetCurrentMethod, MethodInfo), employeeID, order, view, descending, showCompleted)
    End Function

    Public Function QuickFillFiltered(ByVal employeeID As System.Nullable(Of Integer), ByVal order As System.Nullable(Of Integer), ByVal view As System.Nullable(Of Integer), ByVal descending As System.Nullable(Of Boolean), ByVal showCompleted As System.Nullable(Of Boolean)) As IQueryable(Of Integer)
        Return QuickFillFilteredRows(employeeID, order, view, descending, showCompleted).Select(Function(r) r.fldEventID)
    End Function

#End Region

End Class

''' <summary>
''' A row of a procedure that returns project IDs (GetProjectsMgrByFilter, GetEventProjectIDsForPortal).
''' </summary>
Public Class ProjectIDResult
    <Column(DbType:="Int NOT NULL")>
    Public Property fldProjectID As Integer
End Class

''' <summary>
''' A row of the activity list's QuickFill functions: the event ID of a tblCurrentEvents row.
''' </summary>
Public Class EventIDResult
    <Column(DbType:="Int NOT NULL")>
    Public Property fldEventID As Integer
End Class
