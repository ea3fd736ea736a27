' Manages an in-memory list of Profession objects backed by the valTblProfessions table of the
' shared db context. The constructors fill the list either through Refresh or by a single ID
' lookup. Save and Delete push each change to the database and then raise the matching list event.
' RefreshItem re-reads single rows from the database. Because Utility.SubmitChanges receives the
' whole context, any change pending in db is submitted along with the profession being saved or
' deleted.
Partial Public Class ProfessionManager
    Inherits IRefreshableList(Of Profession)

    Public Sub New()
        ' With no argument, only professions flagged current are loaded.
        Refresh(True)
    End Sub

    Public Sub New(ByVal Current As Boolean)
        Refresh(Current)
    End Sub

    Public Sub New(ByVal professionID As Integer?)
        Me.Clear()
        Dim list = (From x In db.valTblProfessions
                   Where x.fldProfessionID = professionID
                    Select x)
        For Each itm In list
            Dim lte As New Profession(itm)
            ' Wraps each matching row in a Profession; an unmatched ID leaves the list empty, but
            ' listeners are still notified.
            Me.Add(lte)
        Next
        RaiseListRefreshed(Me.GetType)

    End Sub
    Public Overloads Overrides Function AddNew() As Profession
        Dim Prof As New Profession
        Me.Add(Prof)
        Return Prof
    End Function
    Public Overloads Overrides Sub Save()
        ' Each item triggers its own submit, so there is one database round trip per profession.
        For Each prof In Me
            Save(prof)
        Next
    End Sub
    Public Overloads Overrides Sub Save(ByVal Prof As Profession)
        ' ProfessionID 0 means the row has never been stored, so it must be queued for insert
        ' before the submit.
        If Prof.ProfessionID = 0 Then
            db.valTblProfessions.InsertOnSubmit(Prof.ProfessionTable)
        End If
        Utility.SubmitChanges(db)
        If Prof.IsNew Then
            RaiseAdded(Prof)
        Else
            RaiseModified(Prof)
        End If
        ' Cleared after the event so listeners can still tell an insert from an update.
        Prof.IsNew = False
    End Sub
    Public Overloads Overrides Sub Delete(ByVal Prof As Profession)
        If Prof.ProfessionID <> 0 Then
            ' Listeners are told before the row is removed from the database and the list.
            RaiseDeleted(Prof)
            db.valTblProfessions.DeleteOnSubmit(Prof.ProfessionTable)
            Utility.SubmitChanges(db)
        End If
        ' Unsaved items (ID 0) are only dropped from the list, with no database call.
        Me.Remove(Prof)
    End Sub
    Public Overloads Sub Refresh(ByVal Current As Boolean, Optional Reload As Boolean = False)

        Me.Clear()
        If Reload Then
            ' KeepChanges reloads the table but keeps local edits that have not been submitted.
            db.Refresh(System.Data.Linq.RefreshMode.KeepChanges, db.valTblProfessions)
        End If

        ' Current=True keeps only rows with fldCurrent set; False keeps every row. The result is
        ' sorted by profession name.
        Dim list = (From x In db.valTblProfessions
                    Where (Not Current) OrElse x.fldCurrent
                    Order By x.fldProfession
                    Select x)
        For Each itm In list
            If If(Not Current, True, itm.fldCurrent) Then
                Dim lte As New Profession(itm)
                Me.Add(lte)
            End If
        Next
        RaiseListRefreshed(Me.GetType)

    End Sub
    Overloads Overrides Sub RefreshItem(ByVal itemID As Integer)
        Dim itm = Me.FirstOrDefault(itemID)
        ' An ID not yet in the list is fetched and appended, without sorting or a refresh event.
        If itm Is Nothing Then
            Dim State = (From x In db.valTblProfessions
                            Where x.fldProfessionID = itemID
                           ).FirstOrDefault
            If Not State Is Nothing Then
                Me.Add(New Profession(State))
            End If
        Else
            RefreshItem(itm)
        End If

    End Sub
    Overloads Overrides Sub RefreshItem(ByVal itm As Profession)
        ' Re-reads this one row, keeping any edits that have not been submitted.
        db.Refresh(System.Data.Linq.RefreshMode.KeepChanges, itm.ProfessionTable)
    End Sub


End Class
