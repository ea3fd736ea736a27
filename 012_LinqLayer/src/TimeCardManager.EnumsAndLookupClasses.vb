' Declares the enums and delegates nested in TimeCardManager, and lookup classes that each wrap
' one generated LINQ to SQL row with typed properties that read columns through nz with a default
' of 0 or an empty string. FileNameManager and EmployeeDepartmentManager load every row of their
' table, ordered by description, from a data context they create themselves and keep until
' disposed. Their Save inserts an item whose ID is 0 and otherwise submits whatever that context
' already tracks, so items must be saved or deleted through the manager that loaded them.
' WorkCodeGroup instead opens a short-lived context for each relationship query or change.
Imports System.Data.Linq
Imports DEControls
Imports Telerik.WinControls.UI
Imports OTDAL

Partial Public Class TimeCardManager
    Inherits IRefreshableList(Of TimeCard)

#Region "Triggers"

    ''' <summary>
    ''' Only ContactID is given a value, so the rest count up from 0: ProjectID is 1, InvoiceID 2,
    ''' WorkCodeID 3, EmployeeID 4 and LineItemID 5; inserting a member in the middle shifts every
    ''' later value.
    ''' </summary>
    Public Enum IDType
        ContactID = 0
        ProjectID
        InvoiceID
        WorkCodeID
        EmployeeID
        LineItemID
    End Enum

    ''' <summary>
    ''' Implicit numbering from 0 gives Invoiced 1, Dont_Care 2 and Include_Non_Billable 3.
    ''' </summary>
    Public Enum InvoicedType
        Not_Invoiced = 0
        Invoiced
        Dont_Care
        Include_Non_Billable
    End Enum

    ''' <summary>
    ''' Numbering starts at 1 (enBillable 1 through enProgressBill 7), so no member is 0 and a
    ''' variable of this type left at its default matches no named code.
    ''' </summary>
    Public Enum TimeCardBillingCode
        enBillable = 1
        enNonBillable
        ebWriteOff
        enUnassigned
        enFlatRate
        enProject
        enProgressBill
    End Enum

    ''' <summary>
    ''' The card is passed ByRef, so a handler can replace the caller's reference, not just change
    ''' the card's fields.
    ''' </summary>
    Public Delegate Sub TimeCardAddedEventHandler(ByRef tc As TimeCard)
    Public Delegate Sub ConflictDetectedEventHandler(ByRef tc As TimeCard)
    Public Delegate Sub ZeroTimeDetectedEventHandler(ByRef tc As TimeCard)

#End Region
End Class
#Region "Supporting Classes"

#Region "File Folder Names"

''' <summary>
''' The parameterless constructor builds a new, unsaved row whose ID reads as 0, and
''' FileNameManager.Save takes that to mean the row must be inserted.
''' </summary>
Public Class FileName
    Implements IDisposable
    Private _FileNameTable As tblFileNames

    Public Sub New()
        Me.FileNameTable = New tblFileNames
    End Sub

    Public Sub New(ftTable As tblFileNames)
        Me.FileNameTable = ftTable
    End Sub

    Public Property FileNameTable() As tblFileNames
        Get
            Return Me._FileNameTable
        End Get
        Set(ByVal Value As tblFileNames)
            Me._FileNameTable = Value
        End Set
    End Property

    Public Property FileNameID() As Integer
        Get
            ' A row that has never been inserted reads as 0 here; Delete and Save in
            ' FileNameManager depend on that to tell new rows from stored ones.
            Return nz(Me.FileNameTable.fldFileNameID, 0)
        End Get
        Set(ByVal Value As Integer)
            Me.FileNameTable.fldFileNameID = Value
        End Set
    End Property

    Public Property FileDesc() As String
        Get
            Return nz(Me.FileNameTable.fldFileNameDesc, "")
        End Get
        Set(value As String)
            Me.FileNameTable.fldFileNameDesc = value
        End Set
    End Property

    Public Property FileMergeFields() As String
        Get
            Return nz(Me.FileNameTable.fldFileNameMergeFields, "")
        End Get
        Set(value As String)
            Me.FileNameTable.fldFileNameMergeFields = value
        End Set
    End Property


#Region "IDisposable Support"
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' Only the row reference is dropped; the data context that tracks the row belongs to the
        ' manager and is disposed there.
        If Not Me.disposedValue Then
            If disposing Then
                Me._FileNameTable = Nothing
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

''' <summary>
''' A plain list of FileName items filled once at construction; later database changes are not seen
''' unless a new manager is built.
''' </summary>
Public Class FileNameManager
    Inherits System.Collections.Generic.List(Of FileName)
    Implements IDisposable, IManagerObject(Of FileName)

    ''' <summary>
    ''' Each manager owns its own context for its whole lifetime, and the rows it loads stay tracked
    ''' by it, which is why edits to those rows are written by SubmitChanges on this same context.
    ''' </summary>
    Private db As PelriNorDataContext = New PelriNorDataContext(GetSQLConnectionString(120))
    Public Sub New()
        For Each row As tblFileNames In db.tblFileNames.OrderBy(Function(x) x.fldFileNameDesc)
            Me.Add(New FileName(row))
        Next
    End Sub

#Region "Public Functions"

    ''' <summary>
    ''' The item is only added to the list; nothing reaches the database until Save, which inserts
    ''' it because its ID is still 0.
    ''' </summary>
    Public Function AddNew() As FileName Implements IManagerObject(Of FileName).AddNew
        Dim rtn As FileName = New FileName
        Me.Add(rtn)
        Return rtn
    End Function

    Public Sub Delete(itm As FileName) Implements IManagerObject(Of FileName).Delete
        ' An item that was never saved is neither deleted nor removed from the list; a stored one
        ' is deleted in the database before it leaves the list.
        If itm.FileNameID <> 0 Then
            db.tblFileNames.DeleteOnSubmit(itm.FileNameTable)
            SubmitChanges(db)
            Me.Remove(itm)
        End If

    End Sub

    ''' <summary>
    ''' Each item gets its own SubmitChanges call, so saving a list of N items submits N times.
    ''' </summary>
    Public Sub Save() Implements IManagerObject(Of FileName).Save
        For Each itm As FileName In Me
            Me.Save(itm)
        Next
    End Sub

    Public Sub Save(itm As FileName) Implements IManagerObject(Of FileName).Save
        ' Rows with a nonzero ID are already tracked by db, so just submitting writes any property
        ' changes made to them.
        If itm.FileNameID = 0 Then
            db.tblFileNames.InsertOnSubmit(itm.FileNameTable)
        End If
        SubmitChanges(db)
    End Sub

#End Region

#Region "IDisposable Support"
    Private disposedValue As Boolean 'To detect redundant calls

    'IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                Dim lastobj As Object
                lastobj = Me.LastOrDefault
                ' Each item is disposed and the list cleared before the context is disposed, so no
                ' item keeps pointing at a row after the manager is gone.
                For Each itm As FileName In Me
                    itm.Dispose()
                Next
                Me.Clear()
                db.Dispose()
                If lastobj Is Nothing Then
                    lastobj = db
                End If
            End If
        End If
        Me.disposedValue = True
    End Sub

    'this code added by GUI to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        'do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region
End Class

#End Region

#Region "Employee Department classes"
''' <summary>
''' Wraps one valTblWorkCodeDept row; HasChanged decides whether EmployeeDepartmentManager.Save
''' writes it at all.
''' </summary>
Public Class EmployeeDepartment
    Inherits ManagedDTO
    Implements IDisposable


    ''' <summary>
    ''' Starts False, so a department loaded from the database is skipped by Save until one of the
    ''' marking setters runs.
    ''' </summary>
    Private _HasChanged = False

    Public Sub New()
        'for new records
        _valTblWorkCodeDeptsTable = New valTblWorkCodeDept
        ' A new record is marked changed at once, so Save inserts it even if no property has been
        ' set.
        Me.HasChanged = True

    End Sub

    Public Sub New(wct As valTblWorkCodeDept)
        valTblWorkCodeDeptsTable = wct
    End Sub

    Private _valTblWorkCodeDeptsTable As valTblWorkCodeDept
    Public Property valTblWorkCodeDeptsTable() As valTblWorkCodeDept
        Get
            Return _valTblWorkCodeDeptsTable
        End Get
        Set(ByVal value As valTblWorkCodeDept)
            _valTblWorkCodeDeptsTable = value
        End Set
    End Property

    Public Property HasChanged() As Boolean
        Get
            Return _HasChanged
        End Get
        Set(ByVal value As Boolean)
            _HasChanged = value
        End Set
    End Property

    Public Property EmployeeDeptID() As Integer
        Get
            Return nz(_valTblWorkCodeDeptsTable.fldWCDeptID, 0)
        End Get
        Set(ByVal value As Integer)
            ' Setting the ID does not mark the item changed; only the description setter does.
            _valTblWorkCodeDeptsTable.fldWCDeptID = value
        End Set
    End Property

    Public Property EmployeeDeptDesc() As String
        Get
            Return nz(_valTblWorkCodeDeptsTable.fldWCDeptDesc, "")
        End Get
        Set(ByVal value As String)
            _valTblWorkCodeDeptsTable.fldWCDeptDesc = value
            Me.HasChanged = True
        End Set
    End Property

    ''' <summary>
    ''' The same value as EmployeeDeptID, so an unsaved department has an identity of 0.
    ''' </summary>
    Public Overrides ReadOnly Property Identity As Integer
        Get
            Return EmployeeDeptID
        End Get
    End Property

    Public Overrides Property DataSource() As Object
        Get
            Return valTblWorkCodeDeptsTable
        End Get
        Set(ByVal value As Object)
            ' The Object value is assigned to a typed property, so anything that is not a
            ' valTblWorkCodeDept fails at runtime when the conversion is attempted.
            valTblWorkCodeDeptsTable = value
        End Set
    End Property

#Region "IDisposable Support"
    Private disposedValue As Boolean = False ' To detect redundant calls

    ' IDisposable
    Protected Overrides Sub Dispose(disposing As Boolean)
        ' The row reference is cleared whether or not disposing is True.
        If Not Me.disposedValue Then
            Me.valTblWorkCodeDeptsTable = Nothing
        End If
        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class


Public Class EmployeeDepartmentManager
    Inherits IRefreshableList(Of EmployeeDepartment)
    Implements IDisposable, IManagerObject(Of EmployeeDepartment)

    Private db As PelriNorDataContext = New PelriNorDataContext(GetSQLConnectionString(120))

    ''' <summary>
    ''' Loads every department ordered by description into the list through this manager's own
    ''' context.
    ''' </summary>
    Public Sub New()
        disposedValue = False
        For Each empdept As valTblWorkCodeDept In db.valTblWorkCodeDepts.OrderBy(Function(x) x.fldWCDeptDesc)
            Me.Add(New EmployeeDepartment(empdept))
        Next
    End Sub

    ''' <summary>
    ''' The new item is already marked changed with ID 0, so the next Save inserts it.
    ''' </summary>
    Public Overrides Function AddNew() As EmployeeDepartment
        Dim itm As New EmployeeDepartment
        Me.Add(itm)
        Return itm
    End Function

    Public Overrides Sub Save()
        For Each emp As EmployeeDepartment In Me
            Me.Save(emp)
        Next
    End Sub

    Public Overrides Sub Save(ed As EmployeeDepartment)
        ' Unchanged items are skipped without calling SubmitChanges at all.
        If ed.HasChanged Then

            If ed.EmployeeDeptID = 0 Then
                db.valTblWorkCodeDepts.InsertOnSubmit(ed.valTblWorkCodeDeptsTable)
            End If
            SubmitChanges(db)
        End If
    End Sub

    Public Overrides Sub Delete(ed As EmployeeDepartment)
        ' RunSQL executes before SubmitChanges, so the relationship rows that point at this
        ' department ID are already gone when the queued department delete is sent.
        db.valTblWorkCodeDepts.DeleteOnSubmit(ed.valTblWorkCodeDeptsTable)
        RunSQL("DELETE FROM tblWorkCodeDeptRelationships WHERE fldWorkCodeDeptID = " & ed.EmployeeDeptID)
        SubmitChanges(db)
        Me.Remove(ed)
    End Sub

    'implements the refresh capability of this class
    Public Sub New(employeedepartmentid As Integer)
        disposedValue = False
        Me.Refresh(employeedepartmentid)
    End Sub

#Region "IDisposable Support"
    Private disposedValue As Boolean 'To detect redundant calls

    'IDisposable
    Protected Overrides Sub Dispose(disposing As Boolean)
        ' Only the context is disposed here; the department items in the list are not disposed,
        ' unlike in FileNameManager.
        If Not Me.disposedValue Then
            If disposing Then
                db.Dispose()
            End If
        End If
        Me.disposedValue = True
    End Sub

    'this code added by GUI to correctly implement the disposable pattern.
    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        'do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class

#End Region

#Region "Work Code Group Classes"
''' <summary>
''' Wraps one valtblWorkCodeGroup row and manages its links to work codes through the
''' tblWorkCodeGroupRelationships table.
''' </summary>
Public Class WorkCodeGroup

    Public Sub New()
        valtblWorkCodeGroupsTable = New valtblWorkCodeGroup
        ' A new group is marked changed at once, in the same way as EmployeeDepartment.
        Me.HasChanged = True
    End Sub

    Public Sub New(tbl As valtblWorkCodeGroup)
        valtblWorkCodeGroupsTable = tbl
    End Sub

    Private _HasChanged = False
    Private _valtblWorkCodeGroupsTable As valtblWorkCodeGroup
    Public Property valtblWorkCodeGroupsTable As valtblWorkCodeGroup
        Get
            Return _valtblWorkCodeGroupsTable
        End Get
        Set(value As valtblWorkCodeGroup)
            _valtblWorkCodeGroupsTable = value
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

    Public Property WorkCodeGroupID As Integer
        Get
            Return nz(Me._valtblWorkCodeGroupsTable.fldWorkCodeGroupID, 0)
        End Get
        Set(value As Integer)
            Me._valtblWorkCodeGroupsTable.fldWorkCodeGroupID = value
        End Set
    End Property
    Public Property WorkCodeGroupDescription As String
        Get
            Return nz(Me._valtblWorkCodeGroupsTable.fldWorkCodeGroupDescription, "")
        End Get
        Set(value As String)
            Me._valtblWorkCodeGroupsTable.fldWorkCodeGroupDescription = value
            Me.HasChanged = True
        End Set
    End Property

    Public Property WorkCodeDepartmentID As Integer
        Get
            Return nz(Me._valtblWorkCodeGroupsTable.fldWorkCodeDepartmentID, 0)
        End Get
        Set(value As Integer)
            Me._valtblWorkCodeGroupsTable.fldWorkCodeDepartmentID = value
            Me.HasChanged = True
        End Set
    End Property

    Public Property BillingDesc As String
        Get
            Return nz(Me._valtblWorkCodeGroupsTable.fldBillingDesc, "")
        End Get
        Set(value As String)
            Me._valtblWorkCodeGroupsTable.fldBillingDesc = value
            Me.HasChanged = True
        End Set
    End Property

    ''' <summary>
    ''' Gives direct access to the relationship rows reached through the row's association, without
    ''' copying them into a list.
    ''' </summary>
    Public ReadOnly Property RelationTable As EntitySet(Of tblWorkCodeGroupRelationship)
        Get
            Return Me._valtblWorkCodeGroupsTable.tblWorkCodeGroupRelationships
        End Get
    End Property

    Public ReadOnly Property AssociatedWorkCodes As WorkCodeManager
        Get
            ' A WorkCodeManager built with 0 is filled with one WorkCode for each relationship
            ' whose work code row is present; relationships with no work code row are skipped.
            Dim mgr As New WorkCodeManager(0)
            If Me._valtblWorkCodeGroupsTable.tblWorkCodeGroupRelationships IsNot Nothing Then
                For Each reltbl As tblWorkCodeGroupRelationship In Me._valtblWorkCodeGroupsTable.tblWorkCodeGroupRelationships
                    If reltbl.valTblWorkCode IsNot Nothing Then
                        mgr.Add(New WorkCode(reltbl.valTblWorkCode))
                    End If
                Next
            End If
            Return mgr
        End Get
    End Property

    ''' <summary>
    ''' Uses the same filter as AssociatedWorkCodes, so both return the same work codes in the same
    ''' order.
    ''' </summary>
    Public ReadOnly Property AssociatedWorkCodeIDs As List(Of Integer)
        Get
            Dim lst As New List(Of Integer)

            If Me._valtblWorkCodeGroupsTable.tblWorkCodeGroupRelationships IsNot Nothing Then
                For Each reltbl As tblWorkCodeGroupRelationship In Me._valtblWorkCodeGroupsTable.tblWorkCodeGroupRelationships
                    If reltbl.valTblWorkCode IsNot Nothing Then
                        lst.Add(reltbl.fldWorkCodeID)
                    End If
                Next
            End If
            Return lst
        End Get
    End Property

    Public ReadOnly Property NonAssociatedWorkCodes As WorkCodeManager
        Get
            ' Starts from a WorkCodeManager built with True and False, then removes every work
            ' code that appears in any relationship row, whatever its group. For example, if code
            ' 7 is linked to group A, it is missing from this list for group B as well.
            Dim mgr As New WorkCodeManager(True, False)

            Dim codelist As New List(Of Integer)
            Using db As New PelriNorDataContext(GetSQLConnectionString(120))
                Dim qry = From Relation In db.tblWorkCodeGroupRelationships
                          Select Relation.fldWorkCodeID

                For Each x In qry
                    codelist.Add(x)
                Next
            End Using

            mgr.RemoveAll(Function(itm) codelist.Contains(itm.WorkCodeID))

            Return mgr
        End Get
    End Property

    ''' <summary>
    ''' Uses the current WorkCodeGroupID, which is 0 until the group row has been stored.
    ''' </summary>
    Public Sub AddRelation(wcID As Integer)
        Using db As New PelriNorDataContext(GetSQLConnectionString(120))
            ' The existence check means calling this twice with the same ID inserts only one
            ' relationship row.
            If (From x In db.tblWorkCodeGroupRelationships
                Where x.fldWorkCodeGroupID = Me.WorkCodeGroupID And
                                 x.fldWorkCodeID = wcID).Count = 0 Then
                Dim rel As New tblWorkCodeGroupRelationship
                rel.fldWorkCodeID = wcID
                rel.fldWorkCodeGroupID = Me.WorkCodeGroupID
                db.tblWorkCodeGroupRelationships.InsertOnSubmit(rel)
                SubmitChanges(db)
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Deletes every row matching this group and work code, including duplicates; if none match,
    ''' SubmitChanges has nothing queued.
    ''' </summary>
    Public Sub DeleteRelation(wcID As Integer)
        Using db As New PelriNorDataContext(GetSQLConnectionString(120))
            For Each rel In From x In db.tblWorkCodeGroupRelationships Where x.fldWorkCodeGroupID = Me.WorkCodeGroupID And
                                         x.fldWorkCodeID = wcID
                db.tblWorkCodeGroupRelationships.DeleteOnSubmit(rel)
            Next
            SubmitChanges(db)
        End Using
    End Sub
End Class
#End Region
#End Region
