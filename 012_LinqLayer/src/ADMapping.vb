' Wraps single rows of the tblADMappings table, each pairing an employee ID with a SID string, and
' keeps a working list of them in memory. ADMapping forwards every property to the row it holds,
' and its DataSource gives that same row object to the data context. ADMappingManager fills itself
' from the data context `db`, with either all rows or only those with one SID. New items go to the
' database on Save, and deletes are queued when the manager deletes them. An ID of 0 marks a row
' that has not been inserted yet.
Imports System.Collections.Generic
Imports System.Linq

Public Class ADMapping
    Inherits ManagedDTO
    ''' <summary>
    ''' The row object this wrapper reads and writes; it is the object the manager passes to
    ''' InsertOnSubmit and DeleteOnSubmit.
    ''' </summary>
    Private tblADMapping As tblADMapping

    Sub New()
        tblADMapping = New tblADMapping
    End Sub

    Sub New(ByVal tbl As tblADMapping)
        tblADMapping = tbl
    End Sub

    Public Property ID() As Integer
        Get
            Return tblADMapping.ID
        End Get
        Set(ByVal value As Integer)
            tblADMapping.ID = value
        End Set
    End Property

    Public Property EmployeeID() As Integer
        Get
            Return tblADMapping.EmployeeID
        End Get
        Set(ByVal value As Integer)
            tblADMapping.EmployeeID = value
        End Set
    End Property

    Public Property SID() As String
        Get
            Return tblADMapping.SID
        End Get
        Set(ByVal value As String)
            tblADMapping.SID = value
        End Set
    End Property

    Public Overrides ReadOnly Property Identity() As Integer
        Get
            Return ID
        End Get
    End Property

    Public Overrides Property DataSource As Object
        Get
            Return tblADMapping
        End Get
        Set(value As Object)
            ' DirectCast throws if the value is not a tblADMapping, so a wrong object type is
            ' rejected at once and not stored.
            tblADMapping = DirectCast(value, tblADMapping)
        End Set
    End Property

    #Region "IDisposable Support"

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        tblADMapping = Nothing
    End Sub

#End Region

End Class

Public Class ADMappingManager
    Inherits IRefreshableList(Of ADMapping)


    Sub New()
        Me.AddRange((From x In db.tblADMappings() Select New ADMapping(x)))
    End Sub

    Sub New(ByVal SID As String)
        Me.AddRange((From x In db.tblADMappings Where x.SID = SID Select New ADMapping(x)))
    End Sub

    ''' <summary>
    ''' Deleted is raised before the row is queued for deletion and taken out of the list. The
    ''' delete is only queued here, and it reaches the database with the next submit on `db`.
    ''' </summary>
    Public Overrides Sub Delete(ByVal itm As ADMapping)
        RaiseDeleted(itm)
        If Not itm.ID = 0 Then db.tblADMappings.DeleteOnSubmit(itm.DataSource)
        Me.Remove(itm)
    End Sub

    Public Overrides Sub Save()

        For Each o In Me

            ' Only rows with ID 0 need InsertOnSubmit; rows loaded from `db` are already tracked,
            ' so their edits go out with the same submit.
            If o.ID = 0 Then db.tblADMappings.InsertOnSubmit(o.DataSource)

        Next

        Utility.SubmitChanges(db)

    End Sub

    Public Overrides Sub Save(ByVal itm As ADMapping)

        If itm.ID = 0 Then db.tblADMappings.InsertOnSubmit(itm.DataSource)
        Utility.SubmitChanges(db)

    End Sub

    Public Overrides Function AddNew() As ADMapping
        Dim itm = New ADMapping()
        Add(itm)
        Return itm
    End Function
End Class
