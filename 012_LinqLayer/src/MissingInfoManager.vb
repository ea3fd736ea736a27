''' <summary>
''' The missing-information items of one project (ProjectMissingInfo rows), in the order they were
''' added.
''' </summary>
Public Class MissingInfoManager
    Inherits List(Of MissingInfo)
    Implements IManagerObject(Of MissingInfo), IDisposable

    Dim db As New PelriNorDataContext(GetSQLConnectionString(120))

    ''' <summary>
    ''' With includeReceived False only the items still outstanding are loaded.
    ''' </summary>
    Public Sub New(ByVal projectID As Integer, Optional ByVal includeReceived As Boolean = True)
        Dim qry = From x In db.ProjectMissingInfos
                  Where x.ProjectID = projectID AndAlso (includeReceived OrElse x.Received Is Nothing OrElse x.Received = False)
                  Order By x.fldID
        For Each row In qry
            Add(New MissingInfo(row))
        Next
    End Sub

    Public Function AddNew() As MissingInfo Implements IManagerObject(Of MissingInfo).AddNew
        Dim itm As New MissingInfo
        Add(itm)
        Return itm
    End Function

    Public Sub Save() Implements IManagerObject(Of MissingInfo).Save
        For Each itm In Me.ToList
            Save(itm)
        Next
    End Sub

    ''' <summary>
    ''' An unsaved item (id 0) is inserted; unchanged items are skipped.
    ''' </summary>
    Public Sub Save(ByVal itm As MissingInfo) Implements IManagerObject(Of MissingInfo).Save
        If itm.HasChanged Then
            If itm.ID = 0 Then db.ProjectMissingInfos.InsertOnSubmit(itm.ProjectMissingInfoTable)
            SubmitChanges(db)
            itm.HasChanged = False
        End If
    End Sub

    Public Sub Delete(ByVal itm As MissingInfo) Implements IManagerObject(Of MissingInfo).Delete
        If itm.ID <> 0 Then
            db.ProjectMissingInfos.DeleteOnSubmit(itm.ProjectMissingInfoTable)
            SubmitChanges(db)
        End If
        Remove(itm)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Clear()
        db.Dispose()
    End Sub
End Class
