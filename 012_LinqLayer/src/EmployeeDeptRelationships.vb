' Wraps one tblEmployeeDeptRelationships row and exposes its ID, employee and department IDs as
' integers. It records edits in HasChanged. A wrapper built with New() creates a fresh row and
' starts flagged, so a later save will insert it. A wrapper built from an existing row starts
' unflagged. Every setter writes straight through to the row and sets the flag, and
' EmployeeDeptRelationshipsManager reads both when saving.
Imports System.Data.Linq
Imports System.Data.Linq.SqlClient


Public Class EmployeeDeptRelationships
    Implements IDisposable

#Region " Public Properties "
    ''' <summary>
    ''' Declared without a type, so the field is Object; the HasChanged property converts it to
    ''' Boolean.
    ''' </summary>
    Private _HasChanged = False
    Private _EmployeeDeptRelationTable As tblEmployeeDeptRelationships

    Public Sub New()
        Me.EmployeeDeptRelationTable = New tblEmployeeDeptRelationships
        Me.HasChanged = True
    End Sub

    Public Sub New(ByVal tbl As tblEmployeeDeptRelationships)
        Me.EmployeeDeptRelationTable = tbl
    End Sub

    Public Property ID As Integer
        Get
            ' An ID of 0 is what EmployeeDeptRelationshipsManager.Save takes to mean the row has
            ' not been inserted yet.
            Return nz(Me._EmployeeDeptRelationTable.fldID, 0)
        End Get
        Set(value As Integer)
            Me._EmployeeDeptRelationTable.fldID = value
            Me.HasChanged = True
        End Set
    End Property

    Public Property EmployeeID As Integer
        Get
            Return nz(Me._EmployeeDeptRelationTable.fldEmployeeID, 0)
        End Get
        Set(value As Integer)
            Me._EmployeeDeptRelationTable.fldEmployeeID = value
            Me.HasChanged = True
        End Set
    End Property

    Public Property DepartmentID As Integer
        Get
            Return nz(Me._EmployeeDeptRelationTable.fldDepartmentID, 0)
        End Get
        Set(value As Integer)
            Me._EmployeeDeptRelationTable.fldDepartmentID = value
            Me.HasChanged = True
        End Set
    End Property

    Public Property EmployeeDeptRelationTable As tblEmployeeDeptRelationships
        Get
            Return Me._EmployeeDeptRelationTable
        End Get
        Set(value As tblEmployeeDeptRelationships)
            Me._EmployeeDeptRelationTable = value
        End Set
    End Property

    Public Property HasChanged As Boolean
        Get
            Return Me._HasChanged
        End Get
        Set(value As Boolean)
            Me._HasChanged = value
        End Set
    End Property

#End Region


#Region "IDisposable Support"
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                ' Only the reference is cleared. After disposal every property reads through
                ' Nothing and throws a NullReferenceException.
                Me.EmployeeDeptRelationTable = Nothing
            End If
        End If
        Me.disposedValue = True
    End Sub

    ' This code is added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region


End Class
