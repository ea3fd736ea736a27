' Keeps a list of Email wrappers tied to one data context that the manager owns. An item whose
' EmailID is 0 is queued for insert on Save, and SubmitChanges then writes it. Delete removes an
' already stored row at once. Dispose releases the context.
Imports System.Data.Linq
Public Class EmailManager
    Inherits List(Of Email)
    Implements IDisposable, IManagerObject(Of Email)

    Private db As PelriNorDataContext

    Public Sub New()
        db = New PelriNorDataContext(Utility.GetSQLConnectionString(120))
    End Sub

    Public Function AddNew() As Email Implements IManagerObject(Of Email).AddNew
        Dim itm As New Email
        Me.Add(itm)
        Return itm
    End Function

    Public Sub Delete(itm As Email) Implements IManagerObject(Of Email).Delete
        ' An unsaved item (ID 0) has no row to delete, so it is only dropped from the list.
        If itm.EmailID <> 0 Then
            db.Emails.DeleteOnSubmit(itm.EmailTable)
            db.SubmitChanges()
        End If
        Me.Remove(itm)
    End Sub

    Public Sub Save() Implements IManagerObject(Of Email).Save
        For Each itm In Me
            Commit(itm)
        Next
        db.SubmitChanges()
    End Sub

    Public Sub Save(itm As Email) Implements IManagerObject(Of Email).Save
        Commit(itm)
        db.SubmitChanges()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        db.Dispose()
    End Sub

    Private Sub Commit(itm As Email)
        ' Only new rows are queued here; the data context tracks edits to rows it already holds.
        If itm.EmailID = 0 Then
            db.Emails.InsertOnSubmit(itm.EmailTable)
        End If
    End Sub

End Class
