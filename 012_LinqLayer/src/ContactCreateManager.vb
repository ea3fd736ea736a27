' Holds every row of tblContactCreateQueues as ContactCreate objects and saves, adds and deletes
' them through the data context db.
Imports System.Data.Linq

Public Class ContactCreateManager
    Inherits IRefreshableList(Of ContactCreate)
    Implements IManagerObject(Of ContactCreate)

    Private Loader As Func(Of List(Of ContactCreate))

    Public Sub New()
        MyBase.New()
        ' Clears the list and refreshes the data context only when InitialLoad is already False;
        ' every run then sets InitialLoad to False.
        Loader = Function()
                     If InitialLoad = False Then
                         Clear()
                         RefreshDataContext()
                     End If
                     InitialLoad = False
                     Dim returnList As New List(Of ContactCreate)
                     For Each se As tblContactCreateQueue In db.tblContactCreateQueues
                         returnList.Add(New ContactCreate(se))
                     Next
                     Return returnList
                 End Function

        Me.AddRange(Loader.Invoke)
    End Sub

    Public Overrides Sub Save()
        For Each i As ContactCreate In Me
            If i.HasChanged Then
                Save(i)
            End If
        Next
    End Sub

    Public Overrides Sub Save(cc As ContactCreate)
        ' Only unsaved entries are inserted; rows already tracked by the context are updated by
        ' SubmitChanges. HasChanged is cleared only after the submit succeeds.
        If cc.Identity = 0 Then db.tblContactCreateQueues.InsertOnSubmit(cc.ContactCreateTable)
        Utility.SubmitChanges(db)
        cc.HasChanged = False
    End Sub

    Public Overrides Function AddNew() As ContactCreate
        Dim cc As ContactCreate = New ContactCreate
        Me.Add(cc)
        Return cc
    End Function

    ''' <summary>
    ''' RaiseDeleted fires before anything is submitted. An entry that was never saved (Identity 0)
    ''' is only removed from the list, although SubmitChanges still runs.
    ''' </summary>
    Public Overrides Sub Delete(cc As ContactCreate)
        RaiseDeleted(cc)
        If cc.Identity > 0 Then db.tblContactCreateQueues.DeleteOnSubmit(cc.ContactCreateTable)
        Utility.SubmitChanges(db)
        Remove(cc)
    End Sub

    ''' <summary>
    ''' Counts by building a full manager, which loads every queue row, and then disposes of it.
    ''' </summary>
    Public Shared ReadOnly Property ContactCreateCount As Integer
        Get
            Dim dsrcount As Integer = 0
            Using ccm As New ContactCreateManager
                For Each cc As ContactCreate In ccm
                    dsrcount += 1
                Next
            End Using
            Return dsrcount
        End Get
    End Property

End Class
