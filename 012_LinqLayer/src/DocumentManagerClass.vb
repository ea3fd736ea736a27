' Declares the kinds of ID that DocumentManager can work with, and DocHistory, a wrapper around
' one document history row. DocHistory's getters turn null columns into 0 or Utility.NullDate, and
' each setter raises HasChanged. A DocHistory built empty starts as changed, while one wrapping an
' existing row starts unchanged, so code that saves only changed items treats the two differently.
Imports System.Data.SqlClient
Imports System.Data.Linq
Imports System.Runtime.CompilerServices

Partial Public Class DocumentManager
    Inherits IRefreshableList(Of Document)
    ''' <summary>
    ''' Names the kind of ID a value refers to: contact, category, project, document or event.
    ''' </summary>
    Enum IDType
        ContactID
        CategoryID
        ProjectID
        DocumentID
        EventID
    End Enum

End Class

Public Class DocHistory
    Implements IDisposable
#Region " IDisposable Support "
    Private disposedValue As Boolean     ' To detect redundant calls

    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                If _DocumentHistoryTable IsNot Nothing Then
                    _DocumentHistoryTable = Nothing
                End If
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
    Private _HasChanged As Object = False
    Private _DocumentHistoryTable As tblDocumentHistory

    Public Sub New()
        _DocumentHistoryTable = New tblDocumentHistory
        ' Unlike the wrapping constructor, a freshly created history entry counts as changed
        ' before any property is set.
        HasChanged = True
    End Sub

    ''' <summary>
    ''' The existing row is kept as given, and HasChanged stays False until a setter runs.
    ''' </summary>
    Public Sub New(ByVal tbl As tblDocumentHistory)
        _DocumentHistoryTable = tbl
    End Sub

    Public Property DocumentHistoryTable As tblDocumentHistory
        Get
            Return _DocumentHistoryTable
        End Get
        Set(value As tblDocumentHistory)
            _DocumentHistoryTable = value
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
    Public Property DocumentHistoryID As Integer
        Get
            Return Utility.nz(_DocumentHistoryTable.fldDocumentHistoryID, 0)
        End Get
        Set(value As Integer)
            _DocumentHistoryTable.fldDocumentHistoryID = value
            HasChanged = True
        End Set
    End Property

    Public Property DocumentID As Integer
        Get
            Return Utility.nz(_DocumentHistoryTable.fldDocumentID, 0)
        End Get
        Set(value As Integer)
            _DocumentHistoryTable.fldDocumentID = value
            HasChanged = True
        End Set
    End Property

    Public Property EmployeeID As Integer
        Get
            Return Utility.nz(_DocumentHistoryTable.fldEmployeeID, 0)
        End Get
        Set(value As Integer)
            _DocumentHistoryTable.fldEmployeeID = value
            HasChanged = True
        End Set
    End Property

    Public Property DateTime As DateTime
        Get
            ' A null timestamp reads as Utility.NullDate rather than throwing, so callers compare
            ' against that value to detect a missing date.
            Return Utility.nz(_DocumentHistoryTable.fldDateTime, Utility.NullDate)
        End Get
        Set(value As DateTime)
            _DocumentHistoryTable.fldDateTime = value
            HasChanged = True
        End Set
    End Property

    Public Property Type As Integer
        Get
            Return Utility.nz(_DocumentHistoryTable.fldType, 0)
        End Get
        Set(value As Integer)
            _DocumentHistoryTable.fldType = value
            HasChanged = True
        End Set
    End Property
End Class
