' Loads schedule-colour rows through a LINQ to SQL data context into a list of Location wrappers,
' and persists changes by passing that same context to SubmitChanges. Both constructors query at
' once: one takes every row and the other filters on fldCurrent. The wrappers therefore hold
' records tracked by the context, and edits to them are picked up on submit. Entries whose ID is 0
' are queued for insert when saved. Delete removes only stored rows from the database but always
' drops the entry from the list.
Imports System.Data.Linq
Imports System.Data.Linq.SqlClient
Public Class LocationManager
    Inherits List(Of Location)
    Implements IDisposable

    ''' <summary>
    ''' One context serves the whole manager, so loaded and newly inserted records are tracked
    ''' together until Dispose releases it.
    ''' </summary>
    Private db As PelriNorDataContext = New PelriNorDataContext(GetSQLConnectionString(120))

    Public Sub New()
        Dim q = From x In db.valTblScheduleColors
        For Each xx In q
            Dim lc As New Location(xx)
            Me.Add(lc)
        Next
    End Sub

    Public Sub New(ByVal Current As Boolean)
        Dim q = From x In db.valTblScheduleColors Where x.fldCurrent = Current
        For Each xx In q
            Dim lc As New Location(xx)
            Me.Add(lc)
        Next
    End Sub

    Public Function AddNew() As Location
        Dim lc As New Location
        Me.Add(lc)
        Return lc
    End Function

    Public Sub Save()
        For Each lc In Me
            ' An ID of 0 marks a record that was never inserted. Stored rows need no call here
            ' because the context already tracks their edits. SubmitChanges runs after each entry
            ' rather than once at the end.
            If lc.LocationID = 0 Then
                db.valTblScheduleColors.InsertOnSubmit(lc.LocationTable)
            End If
            SubmitChanges(db)
        Next
    End Sub
    Public Sub Save(ByVal Locat As Location)
        If Locat.LocationID = 0 Then
            db.valTblScheduleColors.InsertOnSubmit(Locat.LocationTable)
        End If
        SubmitChanges(db)
    End Sub

    Public Sub Delete(ByVal Locat As Location)
        ' An entry that was never saved has no row to delete, so it is only removed from the list.
        If Locat.LocationID <> 0 Then
            db.valTblScheduleColors.DeleteOnSubmit(Locat.LocationTable)
            SubmitChanges(db)
        End If
        Me.Remove(Locat)

    End Sub

    Private disposedValue As Boolean = False        ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            ' Each wrapper is disposed before the context, which leaves its record reference set
            ' to Nothing.
            For Each lc In Me
                lc.Dispose()
            Next
            Me.Clear()
            db.Dispose()
        End If
        Me.disposedValue = True
    End Sub


    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

End Class
