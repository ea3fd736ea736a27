' Keeps the OTCompanyGroup items in an in-memory list backed by the CompanyGroups table. The
' manager loads every row into the list when it is built. Save inserts the items whose Identity is
' 0, submits, and then clears HasChanged. RefreshItem reloads one item from the database,
' overwriting any edits not yet saved.
Imports System.Data.Linq

Public Class CompanyGroupManager
    Inherits ManagerBase(Of OTCompanyGroup)
    Private WithEvents db As New PelriNorDataContext(GetSQLConnectionString(120))

    Sub New()
        AddRange((From x In db.CompanyGroups Select New OTCompanyGroup(x)).ToList)
    End Sub

    Public Overrides Function AddNew() As OTCompanyGroup
        Dim cgt As New OTCompanyGroup
        Add(cgt)
        Return cgt
    End Function

    Public Overrides Sub Delete(itm As OTCompanyGroup)
        ' The delete is only queued on `db`; it goes to the database with the next Save.
        If itm.Identity <> 0 Then db.CompanyGroups.DeleteOnSubmit(itm.DataSource)
        Remove(itm)
    End Sub

    Public Overrides Sub RefreshItem(itemID As Integer)
        RefreshItem(FirstOrDefault(itemID))
    End Sub

    Public Overrides Sub RefreshItem(itm As OTCompanyGroup)
        If itm IsNot Nothing Then
            ' OverwriteCurrentValues replaces unsaved edits on the row with the database values.
            ' Reset then lets the wrapper bring its own state back in line with the reloaded row.
            db.Refresh(RefreshMode.OverwriteCurrentValues, itm.DataSource)
            itm.Reset()
        End If
    End Sub

    Public Overrides Sub Save()
        ForEach(Sub(x)
                    If x.Identity = 0 Then db.CompanyGroups.InsertOnSubmit(x.DataSource)
                End Sub)
        Utility.SubmitChanges(db)
        ' The flag is cleared only after the submit succeeds.
        ForEach(Sub(x) x.HasChanged = False)
    End Sub

    Public Overrides Sub Save(itm As OTCompanyGroup)
        If itm.Identity = 0 Then db.CompanyGroups.InsertOnSubmit(itm.DataSource)
        Utility.SubmitChanges(db)
        itm.HasChanged = False
    End Sub
End Class
