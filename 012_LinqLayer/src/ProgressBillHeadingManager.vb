' Loads progress bill headings into a list and saves or deletes them through one LINQ to SQL data
' context that lives as long as the manager. Each heading it creates holds a reference back to it,
' so ProgressBillHeading.SaveChanges also routes through Save here. A HeadingID of 0 marks a row
' not yet inserted: Save queues it with InsertOnSubmit before SubmitChanges, and Delete only
' removes it from the list. Dispose releases the context, so the manager cannot reach the database
' afterwards.
Option Strict On : Option Explicit On
Imports System.Collections.Generic

Public Class ProgressBillHeadingManager : Inherits List(Of ProgressBillHeading) : Implements IDisposable, IManagerObject(Of ProgressBillHeading)
    ''' <summary>
    ''' Opened with GetSQLConnectionString(120) and shared by every load, save and delete this
    ''' manager performs.
    ''' </summary>
    Dim db As New PelriNorDataContext(GetSQLConnectionString(120))
    Dim disposedValue As Boolean = False
    Public Sub New()
        Dim q = From x In db.ProgressBillingHeadings Select x
        For Each tbl In q
            Dim c As New ProgressBillHeading(Me, tbl)
            Me.Add(c)
        Next
    End Sub
    ''' <summary>
    ''' Loads only the headings whose ID matches, leaving the list empty when none does.
    ''' </summary>
    Public Sub New(ByVal ID As Integer)
        Dim q = From x In db.ProgressBillingHeadings Where x.ProgressBillHeadingID = ID
        For Each tbl In q
            Dim c As New ProgressBillHeading(Me, tbl)
            Me.Add(c)
        Next
    End Sub
    Public Function AddNew() As ProgressBillHeading Implements IManagerObject(Of ProgressBillHeading).AddNew
        Dim c As New ProgressBillHeading(Me)
        Me.Add(c)
        Return c
    End Function
    Public Sub Save(ByVal heading As ProgressBillHeading) Implements IManagerObject(Of ProgressBillHeading).Save
        If heading.HeadingID = 0 Then db.ProgressBillingHeadings.InsertOnSubmit(heading.HeadingTable)
        SubmitChanges(db)
    End Sub
    ''' <summary>
    ''' Calls SubmitChanges once per heading rather than once for the whole list.
    ''' </summary>
    Public Sub Save() Implements IManagerObject(Of ProgressBillHeading).Save
        For Each head In Me
            Me.Save(head)
        Next

    End Sub
    Public Sub Delete(ByVal heading As ProgressBillHeading) Implements IManagerObject(Of ProgressBillHeading).Delete
        If heading.HeadingID <> 0 Then
            db.ProgressBillingHeadings.DeleteOnSubmit(heading.HeadingTable)
            SubmitChanges(db)
        End If
        ' Removal from the list happens whether or not a database delete was queued.
        Me.Remove(heading)
    End Sub
#Region "IDisposable Support"
    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                db.Dispose()
            End If
        End If
        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code. Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region
End Class
