' Fills this list with AssignmentDesc wrappers around rows of valTblProjectStatuses, and each Load
' overload picks a different filter and sort order for them. Every overload builds its query,
' stores it in client, then clears the list and adds the query's results. Save, AddNew and Delete
' change the rows through the one data context db. The sort-order helpers read and write
' tblProjectDescriptionStatusRelationships directly with SQL text, outside that context.
Imports DataEntryLayer.EnumsAndConstants
Imports System.Data.SqlClient

Partial Public Class AssignmentDescManager
    Inherits IRefreshableList(Of AssignmentDesc)
    Implements IDisposable, IManagerObject(Of AssignmentDesc)

    ''' <summary>
    ''' One data context serves every query, insert and delete of this instance. Items returned by
    ''' Load belong to it, so Save and Delete should be called on the same manager that loaded the
    ''' item.
    ''' </summary>
    Dim db As New PelriNorDataContext(GetSQLConnectionString(120))

    ''' <summary>
    ''' Each constructor only calls the Load overload with the same parameters, so a new manager is
    ''' already filled when it is returned.
    ''' </summary>
    Public Sub New()
        Load
    End Sub

    Public Sub New(unprocessed As String)
        Load(unprocessed)
    End Sub

    Public Sub New(Current As Boolean)
        Load(Current)
    End Sub

    Public Sub New(ProjectDescID As Integer)
        Load(ProjectDescID)
    End Sub

    Public Sub New(ProjectDescID As Integer, AssignmentGroup As Boolean)
        Load(ProjectDescID, AssignmentGroup)
    End Sub

    Public Sub New(ProjectID As Integer, ProjectDescID As Integer)
        Load(ProjectID, ProjectDescID)
    End Sub

    Public Overloads Sub Load()
        ' The query is stored in client so the list can be rebuilt later with the same filter. Only
        ' the most recent Load's filter is kept.
        client = Function()
                  ' The first run uses the context as created. Every later run of client calls
                  ' RefreshDataContext first, so a reload sees rows changed since the last query.
                  If Not InitialLoad Then
                      RefreshDataContext()
                  End If
                  InitialLoad = False
                  ' ToLower makes the "unprocessed" exclusion ignore case, so "Unprocessed" and
                  ' "UNPROCESSED" are both left out. Description breaks ties between rows with
                  ' equal fldSortOrder.
                  Return (From x In db.valTblProjectStatuses
                          Where x.fldCurrent = True And x.fldProjectStatusDesc.ToLower <> "unprocessed"
                          Order By x.fldSortOrder, x.fldProjectStatusDesc
                          Select New AssignmentDesc(x)).ToList
              End Function
        Clear()
        AddRange(client.Invoke())
    End Sub

    Public Overloads Sub Load(unprocessed As String)

        client = Function()
                  If Not InitialLoad Then
                      RefreshDataContext()
                  End If
                  InitialLoad = False
                  ' This query ignores fldCurrent, so the "unprocessed" status is included even
                  ' when it is not marked current.
                  Dim unprocessedStatus = (From x In db.valTblProjectStatuses
                            Where x.fldProjectStatusDesc.ToLower = "unprocessed"
                            Select New AssignmentDesc(x))
                  Dim currentStatuses = (From x In db.valTblProjectStatuses
                            Where x.fldCurrent = True And x.fldProjectStatusDesc.ToLower <> "unprocessed"
                            Order By x.fldSortOrder, x.fldProjectStatusDesc
                            Select New AssignmentDesc(x))

                  ' Union puts the "unprocessed" status together with the current ones and drops
                  ' duplicate rows. currentStatuses already leaves "unprocessed" out, so it comes only from unprocessedStatus.
                  Return (unprocessedStatus.Union(currentStatuses)).ToList
              End Function
        Clear()
        AddRange(client.Invoke())
    End Sub

    Public Overloads Sub Load(Current As Boolean)
        client = Function()
                  If Not InitialLoad Then
                      RefreshDataContext()
                  End If
                  InitialLoad = False
                  ' True gives the same list as the parameterless Load. False returns every status
                  ' row, including non-current ones and "unprocessed", with no Order By.
                  If Current Then
                      Return (From x In db.valTblProjectStatuses
                              Where x.fldCurrent = True And x.fldProjectStatusDesc.ToLower <> "unprocessed"
                              Order By x.fldSortOrder, x.fldProjectStatusDesc
                              Select New AssignmentDesc(x)).ToList
                  Else
                      Return (From x In db.valTblProjectStatuses
                              Select New AssignmentDesc(x)).ToList
                  End If
              End Function
        Clear()
        AddRange(client.Invoke())
    End Sub

    Public Overloads Sub Load(ProjectDescID As Integer)
        client = Function()
                  If Not InitialLoad Then
                      RefreshDataContext()
                  End If
                  InitialLoad = False
                  ' The join keeps only statuses linked to the given project description. Order
                  ' comes from the relationship row's fldSortOrder rather than the status's own,
                  ' so one status can sit in different positions for different descriptions.
                  Return (From z In db.valTblProjectStatuses
                          Join y In db.tblProjectDescriptionStatusRelationships On z.fldProjectStatusDescID Equals y.fldProjectStatusID
                          Where y.fldProjectDescriptionID = ProjectDescID And z.fldProjectStatusDesc.ToLower <> "unprocessed"
                          Order By y.fldSortOrder
                          Select New AssignmentDesc(z)).ToList
              End Function
        Clear()
        AddRange(client.Invoke())
    End Sub

    Public Overloads Sub Load(ProjectDescID As Integer, AssignmentGroup As Boolean)
        client = Function()
                  If Not InitialLoad Then
                      RefreshDataContext()
                  End If
                  InitialLoad = False
                  Return (From z In db.valTblProjectStatuses
                          Join y In db.tblProjectDescriptionStatusRelationships On z.fldProjectStatusDescID Equals y.fldProjectStatusID
                          Where y.fldProjectDescriptionID = ProjectDescID And z.fldProjectStatusDesc.ToLower <> "unprocessed"
                          Order By y.fldSortOrder
                          Select New AssignmentDesc(z)).ToList
              End Function
        Clear()
        AddRange(client.Invoke())
    End Sub

    Public Overloads Sub Load(ProjectID As Integer, ProjectDescID As Integer)
        client = Function()
                  If Not InitialLoad Then
                      RefreshDataContext()
                  End If
                  InitialLoad = False
                  ' Statuses are linked through tblProjectStatusRelations by project. Sorting here
                  ' uses the status's own fldSortOrder, not a per-project order.
                  Return (From z In db.valTblProjectStatuses
                          Join y In db.tblProjectStatusRelations On z.fldProjectStatusDescID Equals y.fldProjectStatusID
                          Where y.fldProjectID = ProjectID And z.fldProjectStatusDesc.ToLower <> "unprocessed"
                          Order By z.fldSortOrder
                          Select New AssignmentDesc(z)).ToList
              End Function
        Clear()
        AddRange(client.Invoke())
    End Sub

    Public Overloads Overrides Sub Save(s As AssignmentDesc)
        ' An ID of 0 marks an item created by AddNew that has never been stored, so only those
        ' items are queued for insert. Items with a nonzero ID are not attached here and rely on
        ' already being known to db.
        If s.ProjectStatusDescID = 0 Then
            db.valTblProjectStatuses.InsertOnSubmit(s.StatusTable)
        End If
        SubmitChanges(db)
    End Sub

    Public Overrides Sub Save()
        ' Only items whose HasChanged is set go through Save(s), and each one calls SubmitChanges.
        ' So three changed items cause three submissions.
        For Each s In Me
            If s.HasChanged Then
                Save(s)
            End If
        Next
    End Sub

    Public Overrides Function AddNew() As AssignmentDesc
        ' The item wraps a blank valTblProjectStatuse, so its ProjectStatusDescID is 0. Save and
        ' Delete test that value to tell it apart from stored rows.
        Dim Assignment As New AssignmentDesc(New valTblProjectStatuse)
        Me.Add(Assignment)

        Return Assignment
    End Function

    Public Overrides Sub Delete(s As AssignmentDesc)
        ' An item that was never saved (ID 0) is only removed from the list, with no call to the
        ' database.
        If s.ProjectStatusDescID <> 0 Then
            db.valTblProjectStatuses.DeleteOnSubmit(s.StatusTable)
            SubmitChanges(db)
        End If
        Me.Remove(s)
    End Sub

    Function GetSortOrder(DescriptionID As Integer, AssignmentID As Integer)
        ' The lookup result passes through nz with 0 as the fallback, which covers the case where
        ' the description and status pair has no relationship row. The function has no declared
        ' return type, so it returns Object.
        Return nz(DLookup("fldSortOrder", "tblProjectDescriptionStatusRelationships", $"fldProjectDescriptionID = {DescriptionID} AND fldProjectStatusID = {AssignmentID}"), 0)
    End Function

    Sub UpdateSortOrder(DescriptionID As Integer, AssignmentID As Integer, SortOrder As Integer)
        ' This writes straight to the table and not through db, so items already loaded do not
        ' change. A later Load by description sees the new value because that query orders by this
        ' column in the database.
        RunSQL($"UPDATE tblProjectDescriptionStatusRelationships SET fldSortOrder = {SortOrder} WHERE fldProjectDescriptionID = {DescriptionID} AND fldProjectStatusID = {AssignmentID}")
    End Sub
#Region "IDisposable Support"
    Private disposedValue As Boolean = False ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
        End If
        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
