' Wraps one row of the archived invoice line items table, mapping its nullable columns to plain
' values with defaults of 0 or an empty string. Setting LineItemID, InvoiceID, Description or
' LineItemTypeID raises HasChanged. The remaining setters write the row without touching the flag,
' so code that saves only flagged items will not notice those edits on their own. Disposing
' releases the wrapped row, after which any property read fails.
Imports System.Data.SqlClient

Public Class InvLineItemArchive
    Implements IDisposable

#Region "class variable"
    Private _HasChanged As Boolean = False
    ''' <summary>
    ''' This public field and the InvoiceLineItemsArchiveTable property read and write the same row
    ''' reference.
    ''' </summary>
    Public _InvoiceLineItemsArchiveTable As InvoiceLineItemsArchive

#End Region


#Region "constructors/destructors/utility methods"

    ''' <summary>
    ''' Unlike the InvoiceID constructor, this one leaves HasChanged False. The blank row counts as
    ''' unchanged until a flagged setter runs.
    ''' </summary>
    Public Sub New()
        InvoiceLineItemsArchiveTable = New InvoiceLineItemsArchive()
    End Sub

    Public Sub New(InvoiceID As Integer)
        InvoiceLineItemsArchiveTable = New InvoiceLineItemsArchive()
        ' Goes through the property, so the ID lands in the row and raises HasChanged.
        Me.InvoiceID = InvoiceID
        HasChanged = True
    End Sub

    Public Sub New(ByVal itm As InvoiceLineItemsArchive)
        InvoiceLineItemsArchiveTable = itm
    End Sub

#End Region

#Region "properties"
    Public Property InvoiceLineItemsArchiveTable As InvoiceLineItemsArchive
        Get
            Return _InvoiceLineItemsArchiveTable
        End Get
        Set(value As InvoiceLineItemsArchive)
            _InvoiceLineItemsArchiveTable = value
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

    Public Property LineItemID As Integer
        Get
            Return nz(_InvoiceLineItemsArchiveTable.LineItemID, 0)
        End Get
        Set(value As Integer)
            _InvoiceLineItemsArchiveTable.LineItemID = value
            HasChanged = True
        End Set
    End Property

    Public Property InvoiceID As Integer
        Get
            Return nz(_InvoiceLineItemsArchiveTable.InvoiceID, 0)
        End Get
        Set(value As Integer)
            _InvoiceLineItemsArchiveTable.InvoiceID = value
            HasChanged = True
        End Set
    End Property

    Public Property Description As String
        Get
            Return nz(_InvoiceLineItemsArchiveTable.Description, "")
        End Get
        Set(value As String)
            _InvoiceLineItemsArchiveTable.Description = value
            HasChanged = True
        End Set
    End Property

    Public Property LineItemTypeID As InvoiceManager.InvoiceType
        Get
            ' A null column yields 0, which maps to the InvoiceType value whose underlying number
            ' is 0.
            Return nz(_InvoiceLineItemsArchiveTable.LineItemTypeID, 0)
        End Get
        Set(value As InvoiceManager.InvoiceType)
            _InvoiceLineItemsArchiveTable.LineItemTypeID = value
            HasChanged = True
        End Set
    End Property

    Public Property EmployeeID As Integer
        Get
            Return nz(_InvoiceLineItemsArchiveTable.EmployeeID, 0)
        End Get
        Set(value As Integer)
            ' This setter and the ones below it leave HasChanged as it was.
            _InvoiceLineItemsArchiveTable.EmployeeID = value
        End Set
    End Property

    Public Property ProjectID As Integer
        Get
            Return nz(_InvoiceLineItemsArchiveTable.ProjectID, 0)
        End Get
        Set(value As Integer)
            _InvoiceLineItemsArchiveTable.ProjectID = value
        End Set
    End Property

    Public Property WorkCodeID As Integer
        Get
            Return nz(_InvoiceLineItemsArchiveTable.WorkCodeID, 0)
        End Get
        Set(value As Integer)
            _InvoiceLineItemsArchiveTable.WorkCodeID = value
        End Set
    End Property

    Public Property LevelOfDetail As InvoiceManager.InvoiceDetailLevel
        Get
            ' Uses the same 0 fallback as LineItemTypeID, here for InvoiceDetailLevel.
            Return nz(_InvoiceLineItemsArchiveTable.LevelOfDetail, 0)
        End Get
        Set(value As InvoiceManager.InvoiceDetailLevel)
            _InvoiceLineItemsArchiveTable.LevelOfDetail = value
        End Set
    End Property

    Public Property LineID As Integer
        Get
            Return nz(_InvoiceLineItemsArchiveTable.LineID, 0)
        End Get
        Set(value As Integer)
            _InvoiceLineItemsArchiveTable.LineID = value
        End Set
    End Property

    Public Property TimeCardIDs As String
        Get
            ' Holds the time card IDs as one string; nothing here splits it or checks its format.
            Return nz(_InvoiceLineItemsArchiveTable.TimeCardIDs, "")
        End Get
        Set(ByVal value As String)
            _InvoiceLineItemsArchiveTable.TimeCardIDs = value
        End Set
    End Property

#End Region

#Region "IDisposable Support"
    Private disposedValue As Boolean ' To detect redundant calls


    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) below.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not disposedValue Then
            If disposing Then
                ' Drops the reference to the row, after which every property dereferences Nothing
                ' and throws NullReferenceException.
                InvoiceLineItemsArchiveTable = Nothing
            End If
        End If
        ' This is set even when disposing is False, so a second call does nothing.
        disposedValue = True
    End Sub
#End Region

End Class
