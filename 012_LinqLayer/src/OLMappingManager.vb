' Keeps every OLMapping row in memory, loaded once at construction, and looks rows up by employee
' and EntryID. Save queues new mappings for insert and submits all pending changes on the shared
' context. Delete only queues a removal, which reaches the database with the next Save.
Imports System.Data.Linq

Public Class OLMappingManager
    Inherits List(Of OLMapping)
    Implements IDisposable


    Private db As PelriNorDataContext = New PelriNorDataContext(Utility.GetSQLConnectionString(ConnCmdTimeout.DEFAULT))

    Public Sub New()

        Dim mapsx = From x As OLMapping In db.OLMappings Select x

        For Each r In mapsx

            Me.Add(r)

        Next

    End Sub

    ''' <summary>
    ''' The mapping is neither added to the list nor queued for insert; Save does both when its ID
    ''' is zero or null.
    ''' </summary>
    Public Function AddNew() As OLMapping

        AddNew = New OLMapping


    End Function

    ''' <summary>
    ''' Searches only the rows loaded at construction or added since, and returns the first match or
    ''' Nothing.
    ''' </summary>
    Public Function MappingExists(EmployeeID As Integer, EntryID As String) As OLMapping

        Dim re As OLMapping = Nothing

        Dim rex = Me.Where(Function(x) x.EmployeeID = EmployeeID And x.EntryID = EntryID)

        For Each r In rex

            re = r
            Exit For

        Next

        Return re

    End Function

    Public Sub Save(map As OLMapping)

        If Utility.nz(map.ID, 0) = 0 Then

            db.OLMappings.InsertOnSubmit(map)

            If Not Me.Contains(map) Then Me.Add(map)

        End If

        ' Submits for every mapping, including edits to loaded rows and deletes queued by Delete.
        Utility.SubmitChanges(db)

    End Sub

    Public Sub Delete(map As OLMapping)

        ' An unsaved mapping with ID 0 is only dropped from the list.
        If Utility.nz(map.ID, 0) <> 0 Then

            db.OLMappings.DeleteOnSubmit(map)

        End If

        Remove(map)

    End Sub

#Region "IDisposable Support"
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then

                db.Dispose()

            End If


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
