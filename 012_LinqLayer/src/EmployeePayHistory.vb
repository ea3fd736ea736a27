''' <summary>
''' Wraps a tblEmployeePayHistory row so callers read and write pay history through typed
''' properties, and keeps a list of these wrappers that can be loaded, inserted, updated and
''' deleted. EmployeePayHistoryManager fills itself from its own PelriNorDataContext, with either
''' every row or one employee's rows, and keeps that context for later saves and deletes. Each
''' property setter sets HasChanged. Save uses that flag, together with a HistoryID of zero, to
''' choose between doing nothing, updating and inserting.
''' </summary>
Public Class EmployeePayHistory

    Private _HasChanged = False
    Private _EmployeePayHistoryTable As tblEmployeePayHistory

    ''' <summary>
    ''' A fresh record starts flagged as changed, so Save inserts it even if no property is ever
    ''' set.
    ''' </summary>
    Sub New()

        EmployeePayHistoryTable = New tblEmployeePayHistory

        HasChanged = True

    End Sub
    ''' <summary>
    ''' Wrapping an existing row leaves HasChanged False, so only later property sets mark it for
    ''' saving.
    ''' </summary>
    Sub New(tbl As tblEmployeePayHistory)

        EmployeePayHistoryTable = tbl

    End Sub

    Public Property EmployeePayHistoryTable As tblEmployeePayHistory
        Get
            Return _EmployeePayHistoryTable
        End Get
        Set(value As tblEmployeePayHistory)
            _EmployeePayHistoryTable = value
        End Set
    End Property
    Public Property HasChanged As Boolean
        Get
            Return _HasChanged
        End Get
        Set(value As Boolean)
            _HasChanged = value
        End Set
    End Property
    Public Property HistoryID As Integer
        Get
            ' Null columns read as 0, and Save takes a HistoryID of 0 to mean the row has not been
            ' inserted yet.
            Return CInt(nz(_EmployeePayHistoryTable.fldHistoryID, 0))
        End Get
        Set(value As Integer)
            _EmployeePayHistoryTable.fldHistoryID = value
            ' Setters flag a change even when the new value equals the old one.
            HasChanged = True
        End Set
    End Property
    Public Property HistoryEmployeeID As Integer
        Get
            Return CInt(nz(_EmployeePayHistoryTable.fldHistoryEmployeeID, 0))
        End Get
        Set(value As Integer)
            _EmployeePayHistoryTable.fldHistoryEmployeeID = value
            HasChanged = True
        End Set
    End Property

    Public Property HistoryEmployeePay As Double
        Get
            Return CDbl(nz(_EmployeePayHistoryTable.fldHistoryEmployeePay, 0))
        End Get
        Set(value As Double)
            _EmployeePayHistoryTable.fldHistoryEmployeePay = value
            HasChanged = True
        End Set
    End Property
    Public Property HistoryDate As Date
        Get
            Return nz(_EmployeePayHistoryTable.fldHistoryDate, NullDate)
        End Get
        Set(value As Date)
            _EmployeePayHistoryTable.fldHistoryDate = value
            HasChanged = True
        End Set
    End Property
    Public Property HistoryTitle() As String
        Get
            Return nz(_EmployeePayHistoryTable.fldHistoryTitle, "")
        End Get
        Set(value As String)
            _EmployeePayHistoryTable.fldHistoryTitle = value
            HasChanged = True
        End Set
    End Property

    Public Property HistoryNote() As String
        Get
            Return nz(_EmployeePayHistoryTable.fldHistoryNote, "")
        End Get
        Set(value As String)
            _EmployeePayHistoryTable.fldHistoryNote = value
            HasChanged = True

        End Set
    End Property

End Class

Public Class EmployeePayHistoryManager
    Inherits List(Of EmployeePayHistory)
    Implements IManagerObject(Of EmployeePayHistory)

    ''' <summary>
    ''' Rows loaded in the constructors are attached to this context, which Save and Delete later
    ''' use.
    ''' </summary>
    Private db As PelriNorDataContext

    Public Sub New()
        MyBase.New()
        db = New PelriNorDataContext(GetSQLConnectionString(120))
        For Each Entity As tblEmployeePayHistory In From x In db.tblEmployeePayHistories
            Me.Add(New EmployeePayHistory(Entity))
        Next Entity
    End Sub

    Public Sub New(EmployeeID As Integer)
        MyBase.New()

        db = New PelriNorDataContext(GetSQLConnectionString(120))

        ' Only rows for this employee are loaded; an ID with no rows gives an empty list.
        For Each Entity As tblEmployeePayHistory In From x In db.tblEmployeePayHistories Where x.fldHistoryEmployeeID = EmployeeID
            Me.Add(New EmployeePayHistory(Entity))
        Next Entity

    End Sub

    ''' <summary>
    ''' The item is only added to the list; nothing reaches the database until Save.
    ''' </summary>
    Public Function AddNew() As EmployeePayHistory Implements IManagerObject(Of EmployeePayHistory).AddNew

        Dim oItm As New EmployeePayHistory

        Me.Add(oItm)

        Return oItm

    End Function

    ''' <summary>
    ''' Unchanged items are skipped. A HistoryID of 0 queues the row for insert before submitting;
    ''' otherwise the tracked row's edits are submitted. Clearing HasChanged afterwards keeps a
    ''' repeated Save from submitting the item again.
    ''' </summary>
    Public Sub Save(itm As EmployeePayHistory) Implements IManagerObject(Of EmployeePayHistory).Save

        If itm.HasChanged Then
            If itm.HistoryID = 0 Then
                db.tblEmployeePayHistories.InsertOnSubmit(itm.EmployeePayHistoryTable)
            End If
            SubmitChanges(db)
            itm.HasChanged = False
        End If

    End Sub

    Public Sub Save() Implements IManagerObject(Of EmployeePayHistory).Save
        For Each oItm In Me
            Save(oItm)
        Next
    End Sub

    ''' <summary>
    ''' A record that was never saved (HistoryID 0) is only dropped from the list; a saved one is
    ''' deleted from the database first.
    ''' </summary>
    Public Sub Delete(itm As EmployeePayHistory) Implements IManagerObject(Of EmployeePayHistory).Delete
        If itm.HistoryID > 0 Then
            db.tblEmployeePayHistories.DeleteOnSubmit(itm.EmployeePayHistoryTable)
            SubmitChanges(db)
        End If

        Remove(itm)
    End Sub

End Class
