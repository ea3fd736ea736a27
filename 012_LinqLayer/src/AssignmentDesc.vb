' Wraps one valTblProjectStatuse record as a ManagedDTO with typed properties. Getters pass
' nullable fields through Utility.nz, so a missing value reads as 0, an empty string or False,
' while setters write into the record and raise HasChanged. DataSource swaps the record as an
' untyped object, Identity keys it by ProjectStatusDescID, and HasData queries the database by
' that key.
Option Strict Off
Partial Public Class AssignmentDesc
    Inherits ManagedDTO

    ''' <summary>
    ''' Backing record read and written by every property; the parameterless constructor starts it
    ''' as a new empty record.
    ''' </summary>
    Private _table As valTblProjectStatuse

    Public Sub New()
        Me._table = New valTblProjectStatuse
    End Sub

    Public Sub New(ByVal tbl As valTblProjectStatuse)
        Me._table = tbl
    End Sub

    Public Property StatusTable As valTblProjectStatuse
        Get
            Return Me._table
        End Get
        Set(value As valTblProjectStatuse)
            Me._table = value
        End Set
    End Property

    Public Property ProjectStatusDescID As Integer
        Get
            Return CInt(Utility.nz(Me._table.fldProjectStatusDescID, 0))
        End Get
        Set(value As Integer)
        End Set
    End Property
    Public Property ProjectStatusDesc As String
        Get
            Return CStr(Utility.nz(Me._table.fldProjectStatusDesc, ""))
        End Get
        Set(value As String)
            Me._table.fldProjectStatusDesc = value
            HasChanged = True
        End Set
    End Property
    Public Property Current As Boolean
        Get
            Return CBool(Utility.nz(Me._table.fldCurrent, False))
        End Get
        Set(value As Boolean)
            Me._table.fldCurrent = value
            HasChanged = True
        End Set
    End Property
    ''' <summary>
    ''' Unlike the other getters, returns the nullable value untouched, so callers must handle
    ''' Nothing.
    ''' </summary>
    Public Property SortOrder As System.Nullable(Of Double)
        Get
            Return Me._table.fldSortOrder
        End Get
        Set(value As System.Nullable(Of Double))
            Me._table.fldSortOrder = value
            HasChanged = True
        End Set
    End Property
    Public Property DefaultStatusWorkCodeID As Integer
        Get
            Return CInt(Utility.nz(Me._table.fldDefaultStatusWorkCodeID, 0))
        End Get
        Set(value As Integer)
            Me._table.fldDefaultStatusWorkCodeID = value
            HasChanged = True
        End Set
    End Property

    Public Property AllowViewOnPortal As Boolean
        Get
            Return CBool(Utility.nz(Me._table.AllowViewOnPortal, False))
        End Get
        Set(value As Boolean)
            Me._table.AllowViewOnPortal = value
            HasChanged = True
        End Set
    End Property

    Public Property LacerteID As Integer
        Get
            Return CInt(Utility.nz(Me._table.LacerteID, 0))
        End Get
        Set(value As Integer)
            ' Compares against the null-defaulted value, so setting 0 on a record whose LacerteID
            ' is null leaves the field null and HasChanged unset; stored 5, set 5 also changes
            ' nothing.
            If value <> Me.LacerteID Then
                Me._table.LacerteID = value
                HasChanged = True
            End If
        End Set
    End Property

    Public Overrides Property DataSource As Object
        Get
            Return Me.StatusTable
        End Get
        Set(value As Object)
            ' DirectCast throws InvalidCastException for any object that is not a
            ' valTblProjectStatuse, while Nothing is accepted and stored.
            Me.StatusTable = DirectCast(value, valTblProjectStatuse)
        End Set
    End Property


    Public Overrides ReadOnly Property Identity As Integer
        Get
            Return Me.ProjectStatusDescID
        End Get
    End Property

    Public Function HasData() As Boolean
        ' Counts tblProjectStatus rows whose fldStatusDescriptionID equals this ID, with a null
        ' result read as 0; True means at least one status row uses this description.
        Return Utility.nz(Utility.DLookup("COUNT(fldStatusID)", "tblProjectStatus",
                                          "fldStatusDescriptionID = " & Me.ProjectStatusDescID), 0) > 0
    End Function

    Protected Overrides Sub Dispose(disposing As Boolean)

    End Sub
End Class
