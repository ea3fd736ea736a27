Public Class IndustryManager
    Inherits IRefreshableList(Of Industry)

    ''' <summary>
    ''' When valtblIndustry has no rows, the identity counter is reseeded so new IDs restart near 1.
    ''' </summary>
    Sub New()
        'Reseed the identity when the industry table is empty
        If Utility.nz(DLookup("fldIndustryID", "valtblIndustry", ""), -1) = -1 Then _
                    RunSQL("DBCC CHECKIDENT ('valtblIndustry', RESEED , 1)")

        ' Loads every industry, whether current or not.
        Refresh(False)
    End Sub

    Sub New(Current As Boolean)
        'Reseed the identity when the industry table is empty
        If Utility.nz(DLookup("fldIndustryID", "valtblIndustry", ""), -1) = -1 Then _
                    RunSQL("DBCC CHECKIDENT ('valtblIndustry', RESEED , 1)")

        Refresh(Current)
    End Sub

    Public Overrides Function AddNew() As Industry
        'Create a new record and add it to this collection.
        Dim itm = New Industry
        MyBase.Add(itm)
        Return itm
    End Function

    Overrides Sub Save()
        'Loop through all industries and save the changed ones
        For Each m In Me
            ' New industries start with HasChanged set, so they are always included.
            If m.HasChanged Then
                Save(m)
            End If
        Next
    End Sub

    Public Overloads Overrides Sub Save(ind As Industry)
        Dim wasInserted As Boolean = (ind.IndustryID = 0)
        If wasInserted Then
            db.valTblIndustries.InsertOnSubmit(ind.IndustryTable)
        End If
        ' SubmitChanges writes every pending change in the shared context, not just this industry.
        Utility.SubmitChanges(db)

        If wasInserted Then
            RaiseAdded(ind)
        Else
            RaiseModified(ind)
        End If
    End Sub

    Overloads Overrides Sub Delete(ind As Industry)
        ' An unsaved industry is only removed from the list. Listeners get Deleted before the
        ' database delete is submitted.
        If ind.IndustryID > 0 Then
            RaiseDeleted(ind)

            db.valTblIndustries.DeleteOnSubmit(ind.IndustryTable)
            Utility.SubmitChanges(db)
        End If
        Me.Remove(ind)
    End Sub

    Overloads Sub Refresh(Current As Boolean, Optional Reload As Boolean = False)
        'Reload all of the Industry from the DB
        Me.Clear()

        ' KeepChanges pulls database values but keeps local unsaved edits.
        If Reload Then db.Refresh(Data.Linq.RefreshMode.KeepChanges, db.valTblIndustries)

        Dim Industry = From x In db.valTblIndustries
        For Each ind In Industry
            If If(Not Current, True, ind.fldCurrent) Then
                Me.Add(New Industry(ind))
            End If
        Next

        RaiseListRefreshed(Me.GetType)
    End Sub

    Overloads Overrides Sub RefreshItem(itemID As Integer)
        'Find the industry in this list and then refresh it
        Dim itm = MyBase.FirstOrDefault(itemID)
        ' An item not in the list is loaded from the database and appended. An ID with no row is
        ' ignored.
        If itm Is Nothing Then
            Dim ind As valTblIndustry = db.valTblIndustries.FirstOrDefault(Function(x) x.fldIndustryID = itemID)
            If ind IsNot Nothing Then
                Me.Add(New Industry(ind))
            End If
        Else
            RefreshItem(itm)
        End If
    End Sub
    ''' <summary>
    ''' OverwriteCurrentValues discards unsaved edits to this row.
    ''' </summary>
    Overloads Overrides Sub RefreshItem(itm As Industry)
        'Refresh the industry provided
        db.Refresh(Data.Linq.RefreshMode.OverwriteCurrentValues, itm.IndustryTable)
    End Sub

End Class
