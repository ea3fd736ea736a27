' Wraps one valTblProfession row as a Profession object, presenting its key, description and
' current flag as non-null values. The row can be swapped through DataSource, and HasData asks
' tblContacts whether any contact refers to this profession.
Imports System.ComponentModel
Imports System.Data.Linq
Imports System.Data.Linq.Mapping

Partial Public Class Profession
    Inherits ManagedDTO

#Region " Declarations "
    Private _ProfessionTable As valTblProfession
    Private _IsNew As Boolean
#End Region

    ''' <summary>
    ''' A new object gets an empty row and IsNew True; the row is not attached to any data context
    ''' here.
    ''' </summary>
    Public Sub New()
        Me.IsNew = False
        Me.IsNew = True
        Me.ProfessionTable = New valTblProfession
    End Sub

    ''' <summary>
    ''' Wraps an existing row, so IsNew stays False.
    ''' </summary>
    Public Sub New(ByVal Prof As valTblProfession)
        Me.IsNew = False
        Me.ProfessionTable = Prof
    End Sub

#Region " Properties "
    Public Overrides ReadOnly Property Identity As Integer
        Get
            Return Me.ProfessionID
        End Get
    End Property

    Public Property IsNew As Boolean
        Get
            Return _IsNew
        End Get
        Set(value As Boolean)
            _IsNew = value
        End Set
    End Property

    Public Overrides Property DataSource As Object
        Get
            Return ProfessionTable
        End Get
        Set(value As Object)
            ProfessionTable = CType(value, valTblProfession)
        End Set
    End Property

    Public Property ProfessionTable As valTblProfession
        Get
            Return _ProfessionTable
        End Get
        Set
            _ProfessionTable = Value
        End Set
    End Property

    Public Property ProfessionID As Integer
        Get
            ' Returns 0 when the key is null, and Identity passes that value on.
            Return Utility.nz(Me.ProfessionTable.fldProfessionID, 0)
        End Get
        Set
            Me.ProfessionTable.fldProfessionID = Value
        End Set
    End Property

    Public Property Description As String
        Get
            ' With no row attached, an empty string is returned instead of failing; a null column
            ' also becomes an empty string.
            If (ProfessionTable Is Nothing) Then
                Return String.Empty
            Else
                Return Utility.nz(ProfessionTable.fldProfession, "")
            End If
        End Get
        Set
            ProfessionTable.fldProfession = Value
        End Set
    End Property

    Public Property Current As Boolean
        Get
            Return Utility.nz(ProfessionTable.fldCurrent, False)
        End Get
        Set(value As Boolean)
            ProfessionTable.fldCurrent = value
        End Set
    End Property

    Public ReadOnly Property HasData As Boolean
        Get
            ' Counts contacts whose fldProfessionID equals this ID, so ID 4 gives the criteria
            ' fldProfessionID = 4. A null count becomes 0, and any count above 0 yields True.
            Return Utility.nz(Utility.DLookup("COUNT(fldContactID)", "tblContacts", "fldProfessionID = " & Me.ProfessionID), 0) > 0
        End Get
    End Property
#End Region

#Region "IDisposable Support"
    Protected Overrides Sub Dispose(disposing As Boolean)
        ' The row reference is released only on the first call; later calls just keep
        ' disposedValue True.
        If Not disposedValue Then
            ProfessionTable = Nothing
        End If
        disposedValue = True
    End Sub
#End Region

End Class
