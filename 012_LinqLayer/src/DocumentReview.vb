' Wraps one tblDocumentReview row as an editable review and exposes its columns as typed
' properties read through nz. Almost every setter marks HasChanged so a caller can tell whether
' the row needs saving, and IsNew records whether the wrapper was built around a fresh row.
' Setting Completed to a different value also raises ReviewCompleted. Several read-only properties
' derive display text or query other tables: staff names, a short date, whether a relationship row
' exists, and a cached check for time cards.
Imports System.Windows.Controls.Primitives

Public Class DocumentReview
    Implements IDisposable
    ' This sub will be run when the Completed property is set.
    ' This allows it to be passes to other classes.
    Public Event ReviewCompleted(ByRef review As DocumentReview)
    ''' <summary>
    ''' A new empty row starts as both new and changed.
    ''' </summary>
    Public Sub New()
        DocumentReviewsTable = New tblDocumentReview
        HasChanged = True
        IsNew = True

    End Sub
    Public Sub New(ByVal d As tblDocumentReview)
        ' Setting the local variable directly - no change recorded
        DocumentReviewsTable = d
        IsNew = False
    End Sub

    ''' <summary>
    ''' Set True only by the parameterless constructor, and no member of this class sets it back to
    ''' False.
    ''' </summary>
    Public Property IsNew As Boolean = False
    Private _HasChanged = False
    Private _DocumentReviewsTable As tblDocumentReview

    Public Property DocumentReviewsTable As tblDocumentReview
        Get
            Return _DocumentReviewsTable
        End Get
        Set(value As tblDocumentReview)
            _DocumentReviewsTable = value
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

    Public Property DocumentReviewID As Integer
        Get
            ' Passes -1 to nz where the other ID getters pass 0, and unlike the other setters this
            ' one does not mark HasChanged.
            Return nz(_DocumentReviewsTable.fldDocumentReviewID, -1)
        End Get
        Set(value As Integer)
            _DocumentReviewsTable.fldDocumentReviewID = value
        End Set
    End Property

    Public Property DocumentID As Integer
        Get
            Return nz(_DocumentReviewsTable.fldDocumentID, 0)
        End Get
        Set(value As Integer)
            _DocumentReviewsTable.fldDocumentID = value
            HasChanged = True
        End Set
    End Property

    Public Property EmployeeID As Integer
        Get
            Return nz(_DocumentReviewsTable.fldEmployeeID, 0)
        End Get
        Set(value As Integer)
            _DocumentReviewsTable.fldEmployeeID = value
            HasChanged = True
        End Set
    End Property

    Public Property ReviewDate As Nullable(Of Date)
        Get
            Return _DocumentReviewsTable.fldDate
        End Get
        Set(value As Nullable(Of Date))
            _DocumentReviewsTable.fldDate = value
            HasChanged = True
        End Set
    End Property

    Public Property Subject As String
        Get
            Return nz(_DocumentReviewsTable.fldSubject, "")
        End Get
        Set(value As String)
            _DocumentReviewsTable.fldSubject = value
            HasChanged = True
        End Set
    End Property

    Public Property Notes As String
        Get
            Return nz(_DocumentReviewsTable.fldNotes, "")
        End Get
        Set(value As String)
            _DocumentReviewsTable.fldNotes = value
            HasChanged = True
        End Set
    End Property

    Public Property Completed As Boolean
        Get
            Return nz(_DocumentReviewsTable.fldCompleted, False)
        End Get
        Set(value As Boolean)
            ' Because the new value is compared with the current one, setting the same value
            ' neither marks the row changed nor raises ReviewCompleted; for example, setting True
            ' on a review that is already completed does nothing.
            If value <> Completed Then
                _DocumentReviewsTable.fldCompleted = value
                HasChanged = True
                RaiseEvent ReviewCompleted(Me)

            End If

        End Set
    End Property

    Public Property Priority As Integer
        Get
            Return nz(_DocumentReviewsTable.fldPriority, 0)
        End Get
        Set(value As Integer)
            _DocumentReviewsTable.fldPriority = value
            HasChanged = True
        End Set
    End Property

    Public Property From As Integer
        Get
            Return nz(_DocumentReviewsTable.fldFrom, 0)
        End Get
        Set(value As Integer)
            _DocumentReviewsTable.fldFrom = value
            HasChanged = True
        End Set
    End Property

    Public Property ActivityListOn As Boolean
        Get
            Return nz(_DocumentReviewsTable.fldActivityListOn, False)
        End Get
        Set(value As Boolean)
            _DocumentReviewsTable.fldActivityListOn = value
            HasChanged = True
        End Set
    End Property

    Public Property ActivityListUnit As Integer
        Get
            Return nz(_DocumentReviewsTable.fldActivityListUnit, 0)
        End Get
        Set(value As Integer)
            _DocumentReviewsTable.fldActivityListUnit = value
            HasChanged = True
        End Set
    End Property

    Public Property ActivityListValue As Integer
        Get
            Return nz(_DocumentReviewsTable.fldActivityListValue, 0)
        End Get
        Set(value As Integer)
            _DocumentReviewsTable.fldActivityListValue = value
            HasChanged = True
        End Set
    End Property

    Public Property PopupOn As Boolean
        Get
            Return nz(_DocumentReviewsTable.fldPopupOn, False)
        End Get
        Set(value As Boolean)
            _DocumentReviewsTable.fldPopupOn = value
            HasChanged = True
        End Set
    End Property

    Public Property PopupUnit As Integer
        Get
            Return nz(_DocumentReviewsTable.fldPopupUnit, 0)
        End Get
        Set(value As Integer)
            _DocumentReviewsTable.fldPopupUnit = value
            HasChanged = True
        End Set
    End Property

    Public Property PopupValue As Integer
        Get
            Return nz(_DocumentReviewsTable.fldPopupValue, 0)
        End Get
        Set(value As Integer)
            _DocumentReviewsTable.fldPopupValue = value
            HasChanged = True
        End Set
    End Property
    Public Property SentToTimeCard As Boolean
        get
            Return nz(_DocumentReviewsTable.fldSentToTimeCard, false)
        End get
        Set(value As Boolean)
            _DocumentReviewsTable.fldSentToTimeCard = value
            HasChanged = True
        End Set
    End Property

    Public ReadOnly Property EmployeeName As String
        Get
            ' The name is looked up on every read and is not cached.
            Return Utility.GetStaffFullName(EmployeeID)
        End Get

    End Property
    Public ReadOnly Property FromName As String
        Get
            Return Utility.GetStaffFullName(From)
        End Get

    End Property
    Public ReadOnly Property DateString As String
        Get
            ' A missing date gives an empty string rather than Nothing; ToShortDateString follows
            ' the current culture.
            If ReviewDate.HasValue Then Return CType(ReviewDate, Date).ToShortDateString
            Return ""
        End Get

    End Property

    Public ReadOnly Property RelationshipExists As Boolean
        Get
            ' Matches on this review's ID and document ID by a database lookup, so when
            ' DocumentReviewID yields -1 the ReviewID condition uses -1.
            Return nz(DLookup("ID", "DocumentReviewRelationships", "ReviewID = " & DocumentReviewID & " AND DocumentID = " & DocumentID), 0) > 0
        End Get

    End Property
    Public Property BudgetHours As Double
        Get
            Return nz(_DocumentReviewsTable.BudgetHours, 0.0)
        End Get
        Set(value As Double)

            _DocumentReviewsTable.BudgetHours = value
            HasChanged = True
        End Set
    End Property

    Public Property BudgetHoursString As String
        Get
            ' Formats with grouping and two decimals, so 1234.5 reads as 1,234.50 in a culture
            ' that groups with commas and uses a point for decimals.
            Return BudgetHours.ToString("#,##0.00")
        End Get
        Set(value As String)
            Dim res As Double = 0
            ' Text that fails to parse leaves BudgetHours and HasChanged untouched; parsing
            ' follows the current culture and allows group separators, so 1,234.50 round-trips.
            If Double.TryParse(value, res) Then
                BudgetHours = res
            End If

        End Set
    End Property

    Public Property BudgetDollars As Double
        Get
            Return nz(_DocumentReviewsTable.BudgetDollars, 0.0)
        End Get
        Set(value As Double)

            _DocumentReviewsTable.BudgetDollars = value
            HasChanged = True
        End Set
    End Property

    Public Property BudgetDollarsString As String
        Get
            ' The c2 format gives currency with two decimals, including the culture's currency
            ' symbol.
            Return BudgetDollars.ToString("c2")
        End Get
        Set(value As String)
            Dim res As Double = 0
            ' The default style of Double.TryParse does not accept a currency symbol, so text as
            ' produced by the getter leaves BudgetDollars unchanged, while a plain number such as
            ' 250.75 is stored and marks the row changed.
            If Double.TryParse(value, res) Then
                BudgetDollars = res
            End If

        End Set
    End Property
    Public Property ActualHours As Double
        Get
            Return nz(_DocumentReviewsTable.ActualHours, 0.0)
        End Get
        Set(value As Double)

            _DocumentReviewsTable.ActualHours = value
            HasChanged = True
        End Set
    End Property

    Public Property ActualDollars As Double
        Get
            Return nz(_DocumentReviewsTable.ActualDollars, 0.0)
        End Get
        Set(value As Double)

            _DocumentReviewsTable.ActualDollars = value
            HasChanged = True
        End Set
    End Property
    ''' <summary>
    ''' Stays Nothing until HasTimeCards is first read; after that the stored answer is returned
    ''' even if DocumentReviewID changes.
    ''' </summary>
    Private _HasTimeCards As Nullable(Of Boolean) = Nothing
    Public ReadOnly Property HasTimeCards As Boolean
        Get
            If _HasTimeCards Is Nothing Then
                ' Counts time cards whose source ID is this review's ID and whose source type is
                ' the review-forms activity log value, and any count above zero gives True.
                _HasTimeCards = DCount("fldTimeCardID", "tblTimeCard", String.Format("fldTimeCardSourceID = {0} AND fldTimeCardSource = {1}", DocumentReviewID, Convert.ToInt32(ActivityLogType.eReviewForms))) > 0

            End If
            Return _HasTimeCards
        End Get
    End Property

    ' To detect redundant calls
    Private disposedValue As Boolean

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                ' Only the row reference is dropped, and after that the column-backed properties
                ' have no row to read.
                If DocumentReviewsTable IsNot Nothing Then
                    DocumentReviewsTable = Nothing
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
End Class
