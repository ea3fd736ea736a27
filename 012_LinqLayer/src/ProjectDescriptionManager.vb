''' <summary>
''' Keeps a list of ProjectDescription wrappers in step with the valTblProjectDescriptions table
''' through the data context db. Each constructor calls the matching Refresh overload. That overload
''' reloads the table if the list already holds items, clears the list, refills it from a filtered
''' and sorted query, then raises the refreshed event. AddNew, Save, Delete and RefreshItem work on
''' single items: they push changes to the context, submit them, and raise the added, modified or
''' deleted events.
''' </summary>
Public Class ProjectDescriptionManager
    Inherits IRefreshableList(Of ProjectDescription)

    Public Sub New()
        Refresh()
    End Sub

    Public Sub New(ByVal ProjectDescID As Int32)
        Refresh(ProjectDescID)
    End Sub

    Public Sub New(ByVal Current As Boolean)
        Refresh(Current)
    End Sub

    Public Sub New(ByVal GroupID As Integer, ByVal Grouped As Boolean)
        Refresh(GroupID, Grouped)
    End Sub

    Public Overloads Sub Refresh()
        ' The table is re-read only when the list is non-empty, and OverwriteCurrentValues
        ' discards unsubmitted edits held in the context.
        If Me.Count > 0 Then db.Refresh(Linq.RefreshMode.OverwriteCurrentValues, db.valTblProjectDescriptions)
        Clear()
        ' A null SortOrder counts as 999999, so unordered rows come last: orders 1, 5 and null
        ' sort as 1, 5, then null, with ties broken by description text.
        Dim i = From d In db.valTblProjectDescriptions Order By If(d.SortOrder, 999999) Ascending, d.fldProjectDescription
        For Each entry In i
            Dim manager As New ProjectDescription(entry)
            Add(manager)
        Next
        RaiseListRefreshed(Me.GetType)
    End Sub

    Public Overloads Sub Refresh(ByVal ProjectDescID As Int32)
        If Me.Count > 0 Then db.Refresh(Linq.RefreshMode.OverwriteCurrentValues, db.valTblProjectDescriptions)
        Clear()
        For Each entry In From d In db.valTblProjectDescriptions Where d.fldProjectDescID = ProjectDescID
            Dim manager As New ProjectDescription(entry)
            Add(manager)
        Next
        RaiseListRefreshed(Me.GetType)
    End Sub

    Public Overloads Sub Refresh(ByVal Current As Boolean)
        If Me.Count > 0 Then db.Refresh(Linq.RefreshMode.OverwriteCurrentValues, db.valTblProjectDescriptions)
        Clear()
        If Current Then
            ' Rows with a null fldCurrent are counted as current; the Else branch takes only rows
            ' explicitly False.
            For Each entry In From d In db.valTblProjectDescriptions Where (d.fldCurrent = True Or (d.fldCurrent.HasValue = False)) Order By If(d.SortOrder, 999999) Ascending, d.fldProjectDescription
                Dim manager As New ProjectDescription(entry)
                Add(manager)
            Next
        Else
            For Each entry In From d In db.valTblProjectDescriptions Where (d.fldCurrent = False) Order By If(d.SortOrder, 999999) Ascending, d.fldProjectDescription
                Dim manager As New ProjectDescription(entry)
                Add(manager)
            Next
        End If
        RaiseListRefreshed(Me.GetType)
    End Sub

    Public Overloads Sub Refresh(ByVal GroupID As Integer, ByVal Grouped As Boolean)
        If Me.Count > 0 Then db.Refresh(Linq.RefreshMode.OverwriteCurrentValues, db.valTblProjectDescriptions)
        Clear()
        ' Each entry pairs a description row d with one matching relationship row, so a
        ' description appears once per relationship linking it to GroupID.
        For Each entry In From d In db.valTblProjectDescriptions Join y In db.tblProjectGroupRelationships On d.fldProjectDescID Equals y.fldProjectDescriptionID Where y.fldProjectGroupID = GroupID Order By If(d.SortOrder, 999999) Ascending, d.fldProjectDescription
            Dim manager As New ProjectDescription(entry.d)
            Add(manager)
        Next
        RaiseListRefreshed(Me.GetType)
    End Sub

    Public Overrides Function AddNew() As ProjectDescription
        Dim itm As New ProjectDescription
        ' The new item is only added to the list; it reaches the database when Save inserts it.
        itm.Current = True
        itm.PromptIfAssignedAfterDueDate = True
        Add(itm)
        Return itm
    End Function

    Public Overrides Sub Save(ProjDesc As ProjectDescription)
        If ProjDesc.ProjectExpenses.HasChanged Then ProjDesc.SetProjectExpensesXML()

        ' On a rename, the old text is replaced with the new text in the description columns of
        ' tblProjectDescriptions rows for projects using this description; the comparison with an
        ' empty string requires a non-empty old description.
        If ProjDesc.oldDescription > "" AndAlso ProjDesc.oldDescription <> ProjDesc.Description Then
            db.ExecuteCommand("update pd set ProjectDesc = REPLACE(projectdesc, {0}, {1}), fldProjectDescription = REPLACE(projectdesc, {0}, {1}) from tblProjectDescriptions pd inner join tblproject p on p.fldprojectid = pd.fldProjectID where p.fldprojectdescriptionid = {2}", ProjDesc.oldDescription, ProjDesc.Description, ProjDesc.DescriptionID)
        End If

        ' A DescriptionID of 0 marks an unsaved row, and a row with an empty description is never
        ' inserted.
        If ProjDesc.DescriptionID = 0 AndAlso ProjDesc.Description <> "" Then
            db.valTblProjectDescriptions.InsertOnSubmit(ProjDesc.ProjectDescriptionTable)
        End If

        Utility.SubmitChanges(db)
        ' IsNew is read after submitting to pick the event, and it is cleared only once the row
        ' has a non-zero ID.
        If ProjDesc.IsNew Then
            RaiseAdded(ProjDesc)
        Else
            RaiseModified(ProjDesc)
        End If
        If ProjDesc.DescriptionID <> 0 Then ProjDesc.IsNew = False
    End Sub

    Public Overrides Sub Save()
        For Each projDesc In Me
            Save(projDesc)
        Next
    End Sub

    Public Overrides Sub Delete(projDesc As ProjectDescription)
        ' A non-zero ID converts to True, so items that were never saved are only removed from the
        ' list; their status relationships are deleted first by direct SQL.
        If projDesc.DescriptionID Then
            Utility.RunSQL("DELETE FROM tblProjectDescriptionStatusRelationships WHERE fldProjectDescriptionID = " & projDesc.DescriptionID)
            db.valTblProjectDescriptions.DeleteOnSubmit(projDesc.ProjectDescriptionTable)
            RaiseDeleted(projDesc)
            Utility.SubmitChanges(db)
        End If
        Remove(projDesc)
    End Sub

    Public Overrides Sub RefreshItem(itemID As Integer)
        ' If the ID is not in the list, the row is fetched and appended; otherwise the existing
        ' item's row is reloaded.
        Dim f = FirstOrDefault(itemID)
        If f Is Nothing Then
            Dim i = (From x In db.valTblProjectDescriptions Where x.fldProjectDescID = itemID).FirstOrDefault
            If i IsNot Nothing Then
                Add(New ProjectDescription(i))
            End If
        Else
            RefreshItem(f)
        End If
    End Sub

    Public Overrides Sub RefreshItem(itm As ProjectDescription)
        db.Refresh(Linq.RefreshMode.OverwriteCurrentValues, itm.ProjectDescriptionTable)
    End Sub
End Class
