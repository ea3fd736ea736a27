''' <summary>
''' Loads every ContactGroupContacts row for one group ID at construction, wrapping each in a new
''' ContactGroupContacts and adding it to this list. The data context stays open for the object's
''' lifetime. Dispose(True) disposes each wrapped item, empties the list, then disposes the context.
''' </summary>
Public Class ContactGroupContactManager
    Inherits List(Of ContactGroupContacts)
    Implements IManagerObject(Of ContactGroupContacts), IDisposable
    ''' <summary>
    ''' Each manager owns its own context, and only Dispose releases it.
    ''' </summary>
    Private db As New PelriNorDataContext(GetSQLConnectionString(120))
    Sub New(ByVal contactGroupID As Integer)
        MyBase.New

        ' The query runs against the database as the loop enumerates it; a group with no rows
        ' leaves the list empty.
        For Each cgc In (From c In db.ContactGroupContacts Where c.ContactGroupID = contactGroupID)
            Dim cg As ContactGroupContacts = New ContactGroupContacts(cgc)
            MyBase.Add(cg)
        Next
    End Sub

    Public Sub Save() Implements IManagerObject(Of ContactGroupContacts).Save
        Throw New NotImplementedException()
    End Sub

    Public Sub Save(itm As ContactGroupContacts) Implements IManagerObject(Of ContactGroupContacts).Save
        Throw New NotImplementedException()
    End Sub

    Public Function AddNew() As ContactGroupContacts Implements IManagerObject(Of ContactGroupContacts).AddNew
        Throw New NotImplementedException()
    End Function

    Public Sub Delete(itm As ContactGroupContacts) Implements IManagerObject(Of ContactGroupContacts).Delete
        Throw New NotImplementedException()
    End Sub

    ' IDisposable
    Private disposedValue As Boolean = False        ' To detect redundant calls

    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                For Each itm In Me
                    itm.Dispose()
                Next
                ' Clearing after disposing the items keeps disposed objects out of the list.
                Me.Clear()
                db.Dispose()
            End If
        End If
        ' The flag is set even when disposing is False, so any later call does nothing.
        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

End Class
