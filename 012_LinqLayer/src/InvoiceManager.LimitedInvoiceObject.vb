' Holds a lightweight invoice record for listing and syncing with QB and QBO, plus two comparers
' that order full Invoice objects by date. Most members are plain cached values. Two read-only
' flags are derived from the stored QB and QBO ids. The SetQBOId, QBOSyncToken and QBOHide setters
' also write straight to tblInvoice, keyed by LimitedInvoiceID, so that id must be set before any
' of them is assigned.
Imports System.Data.Linq
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Linq.Expressions
Imports System.Runtime.CompilerServices
Imports DevExpress.Spreadsheet
Imports QuickBooksLayer
Imports Telerik.WinControls.UI
Imports Telerik.Windows.Documents.Model

Partial Public Class InvoiceManager
    Inherits IRefreshableList(Of Invoice)
    Implements IDisposable

    Partial Public Class LimitedInvoiceObject

        Property InvoiceContactName As String
            Get
                Return _InvoiceContactName
            End Get
            Set(value As String)
                _InvoiceContactName = value
            End Set
        End Property
        Property LimitedInvoiceNumber As Integer
        Property LimitedInvoiceDate As Date
        ''' <summary>
        ''' True only when QBId holds text. Both Nothing and an empty string count as not synced.
        ''' The flag has no setter and always follows QBId.
        ''' </summary>
        ReadOnly Property LimitedInvoiceSyncdToQB As Boolean
            Get
                Return QBId IsNot Nothing AndAlso QBId <> String.Empty
            End Get
        End Property
        ''' <summary>
        ''' Same rule as the QB flag, applied to QBOId. Because it reads QBOId, assigning SetQBOId
        ''' alone does not change this flag.
        ''' </summary>
        ReadOnly Property LimitedInvoiceSyncdToQBO As Boolean
            Get
                Return QBOId IsNot Nothing AndAlso QBOId <> String.Empty
            End Get
        End Property
        Property LimitedHiddenInvoice As Boolean
            Get
                Return _LimitedHiddenInvoice
            End Get
            Set(value As Boolean)
                _LimitedHiddenInvoice = value
            End Set
        End Property
        Property LimitedHiddenQBOInvoice As Boolean
            Get
                Return _LimitedHiddenQBOInvoice
            End Get
            Set(value As Boolean)
                _LimitedHiddenQBOInvoice = value
            End Set
        End Property
        Property LimitedInvoiceID As Integer
            Get
                Return _LimitedInvoiceID
            End Get
            Set(value As Integer)
                _LimitedInvoiceID = value
            End Set
        End Property
        Property LimitedInvoiceSelected As Boolean
            Get
                Return _LimitedInvoiceSelected
            End Get
            Set(value As Boolean)
                _LimitedInvoiceSelected = value
            End Set
        End Property
        Property LimitedInvoiceAddedToQB As Boolean
            Get
                Return _LimitedInvoiceAddedToQB
            End Get
            Set(value As Boolean)
                _LimitedInvoiceAddedToQB = value
            End Set
        End Property
        Property LimitedInvoiceAmount As Double
            Get
                Return _LimitedInvoiceAmount
            End Get
            Set(value As Double)
                _LimitedInvoiceAmount = value
            End Set
        End Property
        Property LimitedInvoiceAmountString As String
            Get
                Return _LimitedInvoiceAmountString
            End Get
            Set(value As String)
                _LimitedInvoiceAmountString = value
            End Set
        End Property
        Property LimitedInvoiceQBListId As String
            Get
                Return _LimitedInvoiceQBListId
            End Get
            Set(value As String)
                _LimitedInvoiceQBListId = value
            End Set
        End Property
        Property InvoiceException As Exception
            Get
                Return _InvoiceException
            End Get
            Set(value As Exception)
                _InvoiceException = value
            End Set
        End Property

        Property QBOId As String
            Get
                Return _QBOId
            End Get
            Set(value As String)
                _QBOId = value
            End Set
        End Property
        Property QBId As String
            Get
                Return _QBId
            End Get
            Set(value As String)
                _QBId = value
            End Set
        End Property
        ''' <summary>
        ''' The getter only returns the cached value and never reads the database. The setter caches
        ''' the value, then immediately updates the QBOId column of the tblInvoice row whose
        ''' fldInvoiceID equals LimitedInvoiceID. If LimitedInvoiceID is still its default of 0, the
        ''' update targets id 0.
        ''' </summary>
        Public Property SetQBOId As String
            Get
                Return _setQBOId
            End Get
            Set(value As String)
                _setQBOId = value
                ' Both values are passed as SQL parameters rather than built into the statement
                ' text, so any string, including Nothing, is sent as data.
                Utility.RunSQL("UPDATE tblInvoice SET QBOId = @p0 WHERE fldInvoiceID = @p1",
                           New SqlParameter("@p0", value),
                           New SqlParameter("@p1", LimitedInvoiceID))

            End Set
        End Property
        ''' <summary>
        ''' Persists on every assignment, the same way as SetQBOId, but writes the QBOSyncToken
        ''' column. Assigning the same token twice still runs the UPDATE twice.
        ''' </summary>
        Public Property QBOSyncToken As String
            Get
                Return _QBOSyncToken
            End Get
            Set(value As String)
                _QBOSyncToken = value
                Utility.RunSQL("UPDATE tblInvoice SET QBOSyncToken = @p0 WHERE fldInvoiceID = @p1",
                                          New SqlParameter("@p0", value),
                                          New SqlParameter("@p1", LimitedInvoiceID))
            End Set

        End Property
        ''' <summary>
        ''' Writes the QBOHide column on every set. It is separate from LimitedHiddenQBOInvoice,
        ''' which only caches a value and never touches the database.
        ''' </summary>
        Public Property QBOHide As Boolean
            Get
                Return _QBOHide
            End Get
            Set(value As Boolean)
                _QBOHide = value
                Utility.RunSQL("UPDATE tblInvoice SET QBOHide = @p0 WHERE fldInvoiceID = @p1",
                                          New SqlParameter("@p0", value),
                                          New SqlParameter("@p1", LimitedInvoiceID))
            End Set
        End Property

    End Class

#Region "Rewritten Get for Invoices"
    ''' <summary>
    ''' Ascending date comparer for sorting lists of Invoice, for example with List.Sort.
    ''' </summary>
    Public Class SortByInvoiceDate
        Implements System.Collections.Generic.IComparer(Of Invoice)


        Public Function Compare(x As Invoice, y As Invoice) As Integer Implements IComparer(Of Invoice).Compare
            ' Nothing sorts before any invoice, and two Nothing values compare equal, so null
            ' entries do not throw during a sort.
            If x Is Nothing Then
                If y Is Nothing Then
                    Return 0
                Else
                    Return -1
                End If
            Else
                If y Is Nothing Then
                    Return 1
                Else
                    ' Compares InvoiceDate values only. Invoices on the same date compare as 0, so
                    ' their relative order is not fixed by this comparer.
                    Return x.InvoiceDate.CompareTo(y.InvoiceDate)
                End If
            End If
        End Function
    End Class

    ''' <summary>
    ''' Descending counterpart of SortByInvoiceDate, with the null handling reversed as well.
    ''' </summary>
    Public Class SortByInvoiceDateDesc

        Implements System.Collections.Generic.IComparer(Of Invoice)


        Public Function Compare(x As Invoice, y As Invoice) As Integer Implements IComparer(Of Invoice).Compare
            ' Here Nothing sorts after every invoice, so null entries end up at the end of a
            ' descending list.
            If x Is Nothing Then
                If y Is Nothing Then
                    Return 0
                Else
                    Return 1
                End If
            Else
                If y Is Nothing Then
                    Return -1
                Else
                    ' Negating the ascending result flips the order. If x is earlier than y,
                    ' CompareTo gives -1, and times -1 that becomes 1, so y is placed first.
                    Return (x.InvoiceDate.CompareTo(y.InvoiceDate)) * -1
                End If
            End If
        End Function
    End Class
#End Region

End Class
