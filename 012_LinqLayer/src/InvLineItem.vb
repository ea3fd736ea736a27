' Wraps one invoice line item row (an InvoiceLineItem entity) so it can be handled as a
' ManagedDTO. Each stored property reads its field from the wrapped row through nz with a
' fallback. Most setters write and set HasChanged only when the value actually differs. Related
' data is loaded on first use and cached: the invoice, the work code, the associated time cards
' and several lookup values. Changes to time cards raise the private RefreshTimeCards event, whose
' handler RefreshAssociatedTimeCards rebuilds the time card collection and clears the caches
' derived from it. Dispose releases that collection and the row, so the row-backed properties
' cannot be read afterwards.
Imports System.ComponentModel
Imports DataStoreRepository
Partial Public Class InvLineItem
    Inherits ManagedDTO

    Private _HasChanged As Object = False

    ''' <summary>
    ''' The backing field for the InvoiceLineItemsTable Property
    ''' </summary>
    ''' <remarks></remarks>
    Public _InvoiceLineItemsTable As InvoiceLineItem
    ''' <summary>
    ''' Created lazily by RefreshAssociatedTimeCards and replaced on every refresh; owned by this
    ''' object, which disposes it.
    ''' </summary>
    Private _associatedTimeCards As TimeCardManager
    ''' <summary>
    ''' Set only by the constructor that receives the parent invoice; when present, LevelOfDetail
    ''' and GroupLabel read from it instead of querying tblInvoice.
    ''' </summary>
    Private _Invoice As Invoice
    ''' <summary>
    ''' Private event with a single handler, RefreshAssociatedTimeCards (wired with Handles), so
    ''' raising it reloads the time card collection synchronously.
    ''' </summary>
    Private Event RefreshTimeCards()


    ''' <summary>
    ''' Creates an instance of the InvoiceLineItem class
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        ' A blank row, which is not flagged as changed, unlike the InvoiceID overload.
        InvoiceLineItemsTable = New InvoiceLineItem
    End Sub

    ''' <summary>
    ''' Creates an instance of the InvoiceLineItem class
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New(InvoiceID As Integer)
        Me.InvoiceLineItemsTable = New InvoiceLineItem
        Me.InvoiceID = InvoiceID
        ' Forced because the InvoiceID setter flags a change only when the value differs: passing
        ' 0 into a blank row would otherwise leave the item unflagged.
        HasChanged = True
    End Sub

    ''' <summary>
    ''' Creates an instance of the InvoiceLineItem class
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New(itm As InvoiceLineItem)
        ' Wraps an existing row as-is, so HasChanged keeps its initial value.
        InvoiceLineItemsTable = itm
    End Sub

    ''' <summary>
    ''' creates an instance for the Invoice line item, attaching to the invoice
    ''' </summary>
    ''' <param name="itm"></param>
    ''' <param name="inv"></param>
    ''' <remarks></remarks>
    Public Sub New(itm As InvoiceLineItem, inv As Invoice)
        InvoiceLineItemsTable = itm
        ' Keeping the parent lets later property reads avoid database lookups for invoice-level
        ' settings.
        _Invoice = inv
    End Sub

    ''' <summary>
    ''' Lets the base class work with the raw row; the setter's CType throws InvalidCastException
    ''' for any object that is not an InvoiceLineItem.
    ''' </summary>
    Public Overrides Property DataSource As Object
        Get
            Return InvoiceLineItemsTable
        End Get
        Set(ByVal value As Object)
            InvoiceLineItemsTable = CType(value, InvoiceLineItem)
        End Set
    End Property

    ''' <summary>
    ''' The base identity is the row's LineItemID, which is 0 until the row has an ID.
    ''' </summary>
    Public Overrides ReadOnly Property Identity As Integer
        Get
            Return LineItemID
        End Get
    End Property

#Region "Properties"

    ''' <summary>
    ''' The Get and Set Table Adapters
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property InvoiceLineItemsTable As InvoiceLineItem
        Get
            Return _InvoiceLineItemsTable
        End Get
        Set(ByVal Value As InvoiceLineItem)
            _InvoiceLineItemsTable = Value
        End Set
    End Property

    ''' <summary>
    ''' Generates access to the Values within this datatable
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property LineItemID() As Integer
        Get
            Return nz(Me._InvoiceLineItemsTable.LineItemID, 0)
        End Get
        Set(ByVal Value As Integer)
            ' Unlike the other setters, this one has no equality check, so assigning the same ID
            ' still flags the item as changed.
            _InvoiceLineItemsTable.LineItemID = Value
            HasChanged = True
        End Set
    End Property


    ''' <summary>
    ''' Generates access to the Values within this datatable
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property InvoiceID As Integer
        Get
            Return nz(Me._InvoiceLineItemsTable.InvoiceID, 0)
        End Get
        Set(ByVal Value As Integer)
            ' Comparing through the getter means a change is flagged only for a real difference
            ' from the row's current value.
            If InvoiceID <> Value Then
                Me._InvoiceLineItemsTable.InvoiceID = Value
                HasChanged = True
            End If
        End Set
    End Property


    Private _invoiceObject As Invoice
    Public ReadOnly Property InvoiceObject As Invoice
        Get
            If _invoiceObject Is Nothing Then
                ' Loads through InvoiceManager with a one-element ID list and keeps the first
                ' result; if none is found, the field stays Nothing and the next read queries
                ' again. The InvoiceID setter does not clear this cache.
                _invoiceObject = (New InvoiceManager(New List(Of Integer) From {InvoiceID}, InvoiceManager.Optimization_Type.None)).FirstOrDefault
            End If
            Return _invoiceObject
        End Get
    End Property

    Public Property Description As String
        Get
            Return nz(Me._InvoiceLineItemsTable.Description, "")
        End Get

        Set(ByVal Value As String)
            ' In VB, Nothing and "" compare as equal, so setting Nothing on an empty description
            ' writes nothing and flags no change.
            If Description <> Value Then
                Me._InvoiceLineItemsTable.Description = Value
                HasChanged = True
            End If
        End Set
    End Property

    Public Property GroupHeaderName As String
        Get
            Return nz(Me._InvoiceLineItemsTable.GroupHeaderName, "")
        End Get

        Set(ByVal Value As String)
            If GroupHeaderName <> Value Then
                ' RTF text is stored as plain text via FromRTF. The equality check runs before
                ' that conversion, so RTF input whose plain text matches the current value still
                ' writes and flags a change.
                If Value.IsRTF Then
                    Value = Value.FromRTF
                End If
                Me._InvoiceLineItemsTable.GroupHeaderName = Value
                HasChanged = True
            End If
        End Set
    End Property

    Public Delegate Sub AmountHasChangedEventHandler()
    ''' <summary>
    ''' Raised only from the Amount setter, after the new value is stored, so handlers already see
    ''' the new amount.
    ''' </summary>
    Public Event AmountHasChanged As AmountHasChangedEventHandler

    Public Property Amount() As Double
        Get
            Return nz(Me._InvoiceLineItemsTable.Amount, 0)
        End Get
        Set(ByVal Value As Double)
            ' Setting an equal amount neither flags a change nor raises AmountHasChanged.
            If Amount <> Value Then
                Me._InvoiceLineItemsTable.Amount = Value
                HasChanged = True
                RaiseEvent AmountHasChanged()
            End If
        End Set
    End Property

    Public Property Quantity() As Double
        Get
            Return nz(Me._InvoiceLineItemsTable.Quantity, 0)
        End Get
        Set(ByVal Value As Double)
            If Quantity <> Value Then
                Me._InvoiceLineItemsTable.Quantity = Value
                HasChanged = True
            End If
        End Set
    End Property

    ''' <summary>
    ''' A line item kind beyond the invoice layouts that LineItemTypeID otherwise holds
    ''' (InvoiceManager.InvoiceType runs to 10): an expense line, which has no time card behind it.
    ''' </summary>
    Public Enum LineItemType
        Expense = 11
    End Enum

    ''' <summary>
    ''' Typed as InvoiceManager.InvoiceType, so GroupLabel and GroupID can switch on it; the Expense
    ''' value 11 falls outside their Select cases.
    ''' </summary>
    Public Property LineItemTypeID() As InvoiceManager.InvoiceType
        Get
            Return nz(Me._InvoiceLineItemsTable.LineItemTypeID, 0)
        End Get
        Set(ByVal Value As InvoiceManager.InvoiceType)
            If LineItemTypeID <> Value Then
                Me._InvoiceLineItemsTable.LineItemTypeID = Value
                HasChanged = True
            End If
        End Set
    End Property

    Public Property IsCustomLineItem() As Boolean
        Get
            Return nz(Me._InvoiceLineItemsTable.IsCustomLineItem, False)
        End Get
        Set(ByVal Value As Boolean)
            If IsCustomLineItem <> Value Then
                Me._InvoiceLineItemsTable.IsCustomLineItem = Value
                HasChanged = True
            End If
        End Set
    End Property

    Public Property ShowQuantity() As Boolean
        Get
            Return nz(Me._InvoiceLineItemsTable.ShowQuantity, False)
        End Get
        Set(ByVal Value As Boolean)
            If ShowQuantity <> Value Then
                Me._InvoiceLineItemsTable.ShowQuantity = Value
                HasChanged = True
            End If
        End Set
    End Property

    Public Property GroupByID() As Integer
        Get
            Return nz(Me._InvoiceLineItemsTable.GroupByID, 0)
        End Get
        Set(ByVal Value As Integer)
            If GroupByID <> Value Then
                Me._InvoiceLineItemsTable.GroupByID = Value
                HasChanged = True
            End If
        End Set
    End Property
    Public Property GroupByID2() As Integer
        Get
            Return nz(Me._InvoiceLineItemsTable.GroupByID2, 0)
        End Get
        Set(ByVal Value As Integer)
            If GroupByID2 <> Value Then
                Me._InvoiceLineItemsTable.GroupByID2 = Value
                HasChanged = True
            End If
        End Set
    End Property

    Public Property ServiceDate() As Date
        Get
            ' Falls back to NullDate rather than a zero date, so callers should compare against
            ' NullDate.
            Return nz(Me._InvoiceLineItemsTable.ServiceDate, NullDate)
        End Get
        Set(ByVal Value As Date)
            If ServiceDate <> Value Then
                Me._InvoiceLineItemsTable.ServiceDate = Value
                HasChanged = True
            End If
        End Set
    End Property

    Public Property EmployeeID() As Integer
        Get
            Return nz(Me._InvoiceLineItemsTable.EmployeeID, 0)
        End Get
        Set(ByVal Value As Integer)
            If EmployeeID <> Value Then
                Me._InvoiceLineItemsTable.EmployeeID = Value
                HasChanged = True
            End If
        End Set
    End Property

    Public Property ProjectID() As Integer
        Get
            Return nz(Me._InvoiceLineItemsTable.ProjectID, 0)
        End Get
        Set(ByVal Value As Integer)
            If ProjectID <> Value Then
                Me._InvoiceLineItemsTable.ProjectID = Value
                HasChanged = True
            End If
        End Set
    End Property

    Public Property WorkCodeID() As Integer
        Get
            Return nz(Me._InvoiceLineItemsTable.WorkCodeID, 0)
        End Get
        Set(ByVal Value As Integer)
            If WorkCodeID <> Value Then
                Me._InvoiceLineItemsTable.WorkCodeID = Value
                HasChanged = True
            End If
        End Set
    End Property

    Private _workCodeObject As WorkCode
    Public ReadOnly Property WorkCodeObject As WorkCode
        Get
            ' Queried only for a positive WorkCodeID; otherwise, or when nothing is found, the
            ' property returns Nothing and a later read tries again. The cache is not cleared when
            ' WorkCodeID changes.
            If _workCodeObject Is Nothing AndAlso WorkCodeID > 0 Then
                _workCodeObject = (New WorkCodeManager(WorkCodeID)).FirstOrDefault
            End If
            Return _workCodeObject
        End Get
    End Property

#Region "nonstored properties"

    ''' <summary>
    ''' Reading this property is what triggers the first load, so code that needs the collection
    ''' should go through it rather than the field.
    ''' </summary>
    Public ReadOnly Property AssociatedTimeCards() As TimeCardManager
        Get
            If _associatedTimeCards Is Nothing Then
                Me.RefreshAssociatedTimeCards()
            End If
            Return _associatedTimeCards
        End Get
    End Property

    Dim _HasTimeCards As Boolean?
    ''' <summary>
    ''' indicates if this line item has any associated time cards
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property HasTimeCards As Boolean
        Get
            ' An unsaved line (ID 0) cannot have time cards attached, so no query is made.
            If LineItemID = 0 Then
                Return False
            ElseIf _associatedTimeCards IsNot Nothing Then
                'if the time cards collection has been loaded, then return how many time cards it has...
                Return _associatedTimeCards.Count > 0
            Else
                'otherwise, we want to count the time cards, but checking against the DB
                'and then we want to store the value, so we won't have to check again
                If Not _HasTimeCards.HasValue Then
                    ' Counts tblTimeCard rows for this line once and caches the answer. The cache
                    ' is consulted only while the collection is unloaded, because a loaded
                    ' collection takes precedence in the branch above.
                    _HasTimeCards = nz(DCount("fldTimeCardID", "tblTimeCard", "LineItemID = " & LineItemID), 0) > 0
                End If
                Return _HasTimeCards
            End If
        End Get
    End Property


    ''' <summary>
    ''' Recomputed from the time cards on every read and loads them if needed; it is independent of
    ''' the stored Amount.
    ''' </summary>
    Public ReadOnly Property OriginalAmount As Double
        Get
            Dim total As Double = 0
            For Each tc As TimeCard In AssociatedTimeCards
                ' Each card is rounded to cents before summing, with halves rounded away from
                ' zero. A card at rate 0.25 for time 0.5 (0.125) contributes 0.13, so two such
                ' cards total 0.26, where rounding the sum would give 0.25.
                total += Math.Round(tc.BillableRate * tc.BillableTime, 2, MidpointRounding.AwayFromZero)
            Next
            Return total
        End Get
    End Property


    Public ReadOnly Property LevelOfDetail As InvoiceManager.InvoiceDetailLevel
        Get
            'retrieve the level of detail from the parent invoice object
            If _Invoice IsNot Nothing Then
                Return _Invoice.LevelOfDetail
            Else
                ' Without a parent invoice, reads the invoice's level-of-detail column and falls
                ' back to Summary_Detail.
                Return nz(DLookup("fldInvoiceLevelofDetail", "tblInvoice", "fldInvoiceID = " & InvoiceID), InvoiceManager.InvoiceDetailLevel.Summary_Detail)
            End If
        End Get
    End Property

    Dim _TimeCardIDs As String = Nothing
    ReadOnly Property TimeCardIDs As String
        Get
            If _TimeCardIDs Is Nothing Then
                ' IDs are sorted ascending and comma-joined: cards 42, 7 and 19 give "7,19,42",
                ' and no cards give "". The cache is cleared by RefreshAssociatedTimeCards.
                _TimeCardIDs = String.Join(",", AssociatedTimeCards.OrderBy(Function(x) x.TimeCardID).Select(Function(x) x.TimeCardID.ToString).ToArray)
            End If
            Return _TimeCardIDs
        End Get
    End Property

    Dim _SortOrder As Double = -1
    Public Property SortOrder As Double
        Get
            ' The field is overwritten from the row on every read, so its -1 initial value is
            ' never returned.
            _SortOrder = nz(Me._InvoiceLineItemsTable.SortOrder, 0)
            Return _SortOrder
        End Get
        Set(value As Double)
            ' No equality check here, so any assignment flags a change.
            Me._InvoiceLineItemsTable.SortOrder = value
            HasChanged = True
        End Set
    End Property

    ''' <summary>
    ''' retrieves the label for whatever this is grouped by
    ''' </summary>
    Dim _GroupLabel As String = ""
    Public ReadOnly Property GroupLabel As String
        Get
            ' "" marks the label as not yet looked up. It is preset to "Other", which remains the
            ' result for any type not handled below, including Expense. The cached label is not
            ' cleared when the IDs it depends on change.
            If _GroupLabel = "" Then 'if we've not had to look it up, look it up once only
                _GroupLabel = "Other"
                Select Case LineItemTypeID
                    Case InvoiceManager.InvoiceType.WorkCode_Invoice 'work code
                        ' Chooses the long or short work code description, following the parent
                        ' invoice's DefaultLongWorkCodes flag, or the same flag read from
                        ' tblInvoice when there is no parent.
                        If If(_Invoice Is Nothing, nz(DLookup("fldInvoiceDefaultLongWorkCodes", "tblInvoice", "fldInvoiceID = " & Me.InvoiceID), False), _Invoice.DefaultLongWorkCodes) Then
                            Dim sGroupLabel = GetWorkCodeLongDescription(Me.WorkCodeID)
                            If sGroupLabel.IsNullOrEmpty = True Then sGroupLabel = "Other"
                            _GroupLabel = sGroupLabel
                        Else
                            Dim sGroupLabel = GetWorkCodeDescription(Me.WorkCodeID)
                            If sGroupLabel.IsNullOrEmpty = True Then sGroupLabel = "Other"
                            _GroupLabel = sGroupLabel
                        End If
                    Case InvoiceManager.InvoiceType.Department_Invoice 'dept
                        ' Department lines are labelled from GroupByID, not from the work code.
                        _GroupLabel = nz(DLookup("fldWCDeptDesc", "valTblWorkCodeDepts", "fldWCDeptID = " & Me.GroupByID), "Other")
                    Case InvoiceManager.InvoiceType.Group_Invoice 'work code group
                        ' The SQL expression prefers a non-empty billing description and otherwise
                        ' uses the group's own description.
                        _GroupLabel = nz(DLookup("isnull(nullif( fldBillingDesc, '' ), fldWorkCodeGroupDescription )", "valtblWorkCodeGroups", "fldWorkCodeGroupID = " & Me.GroupByID), "Other")
                    Case InvoiceManager.InvoiceType.Staff_Invoice 'staff
                        Dim sGroupLabel = GetEmployeeName(Me.EmployeeID)
                        If sGroupLabel.IsNullOrEmpty = True Then sGroupLabel = "Other"
                        _GroupLabel = sGroupLabel
                    Case InvoiceManager.InvoiceType.Project_Invoice 'project or others
                        ' Labels come from the project's description tables, again preferring a
                        ' non-empty billing description; an unmatched project gives "Other".
                        _GroupLabel = nz(DLookup("isnull(nullif( v.fldBillingDesc, '' ), d.ProjectDesc )", "tblProject p left join tblProjectDescriptions d on d.fldProjectID = p.fldProjectID left join valTblProjectDescriptions v on v.fldProjectDescID = p.fldProjectDescriptionID", "p.fldProjectID = " & Me.ProjectID), "Other")
                End Select
            End If
            Return _GroupLabel
        End Get
    End Property


    ''' <summary>
    ''' retrieves the ID number for whatever this is grouped by
    ''' </summary>
    Private _GroupID As Integer = -1
    Public ReadOnly Property GroupID As Integer
        Get

            ' -1 marks the value as not yet computed; it becomes 0 for any type not handled below,
            ' so an Expense line groups under 0.
            If _GroupID = -1 Then
                _GroupID = 0
                Select Case LineItemTypeID
                    Case InvoiceManager.InvoiceType.WorkCode_Invoice 'work code
                        _GroupID = Me.WorkCodeID
                    ' Department and work code group lines both group by GroupByID; GroupByID2 is
                    ' not used here.
                    Case InvoiceManager.InvoiceType.Department_Invoice, InvoiceManager.InvoiceType.Group_Invoice 'dept and work code group
                        _GroupID = Me.GroupByID
                    Case InvoiceManager.InvoiceType.Staff_Invoice 'staff
                        _GroupID = Me.EmployeeID
                    Case InvoiceManager.InvoiceType.Project_Invoice 'project or others
                        _GroupID = Me.ProjectID
                End Select
            End If
            Return _GroupID
        End Get
    End Property


    Dim _TimeCardID As Integer? = Nothing
    ''' <summary>
    ''' gives access to an associated time card id for the associated invoice
    ''' 
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    ReadOnly Property TimeCardID As Integer
        Get
            If Not _TimeCardID.HasValue Then
                ' The lowest time card ID attached to this line, or 0 when the line is unsaved or
                ' has no cards. RefreshAssociatedTimeCards clears it.
                _TimeCardID = If(LineItemID = 0, 0, nz(DLookup("min( fldTimeCardID )", "tblTimeCard", "LineItemID = " & LineItemID), 0))
            End If
            Return _TimeCardID
        End Get
    End Property


#End Region


#End Region

#Region "Methods"

    ''' <summary>
    ''' This will associate time cards with invoices.
    ''' </summary>
    Sub AssociateTimeCards(tcm As TimeCardManager)

        ' Every card in the set is tied to this line and its invoice, marked invoiced, and has its
        ' note trimmed. This line is flagged as changed only if some card actually moves to it.
        For Each tc As TimeCard In tcm
            If tc.LineItemID <> Me.LineItemID Then
                tc.LineItemID = Me.LineItemID
                HasChanged = True
            End If
            tc.InvoiceID = Me.InvoiceID
            tc.Invoiced = True
            tc.Note = tc.Note.Trim
        Next
        ' The cards are saved before the refresh below, so the reloaded collection reflects the
        ' new links.
        tcm.Save()

        ' Rebuilds AssociatedTimeCards and clears TimeCardIDs and TimeCardID.
        RaiseEvent RefreshTimeCards()

    End Sub

    Public Sub Delete()
        ' Uses its own data context, opened with 120 passed to GetSQLConnectionString, so these
        ' edits are saved independently of any other unit of work.
        Using db As New PelriNorDataContext(GetSQLConnectionString(120))
            ' The LineItemID <> 0 condition makes the query match nothing for an unsaved line, so
            ' cards whose LineItemID is 0 are never touched.
            Dim tcs = db.tblTimeCards.Where(Function(x) x.LineItemID = Me.LineItemID AndAlso Me.LineItemID <> 0)
            For Each tc In tcs
                tc.LineItemID = 0
                ' Custom line items keep their cards' invoice link and invoiced flag; for other
                ' lines the cards are fully released from the invoice.
                If Not IsCustomLineItem Then
                    tc.fldTimeCardInvoiceID = 0
                    tc.fldTimeCardInvoiced = False
                End If
            Next
            ' The unlinked cards are saved before the refresh so the reloaded collection no longer
            ' contains them.
            Utility.SubmitChanges(db)
            RaiseEvent RefreshTimeCards()
        End Using
    End Sub

    Public Sub ApportionTimeCards()
        ' Reading the property first guarantees the collection is loaded, so the field is non-null
        ' when Save is called on the next line.
        AssociatedTimeCards.ApportionAllTimeCards(Me.Amount)
        _associatedTimeCards.Save()
    End Sub

    Public Sub OverRideTimeCards()
        ' Same order as ApportionTimeCards: load through the property, let the manager apply the
        ' line's Amount, then save the same instance.
        AssociatedTimeCards.OverRideAllTimeCards(Me.Amount)
        _associatedTimeCards.Save()
    End Sub

    Public Sub RefreshAssociatedTimeCards() Handles Me.RefreshTimeCards
        ' The previous collection is disposed before it is replaced, so no caller should keep a
        ' reference to it across a refresh.
        If _associatedTimeCards IsNot Nothing Then _associatedTimeCards.Dispose()
        ' After disposal no new collection is created, so an event raised late cannot revive
        ' resources.
        If Not IsDisposed Then
            If LineItemID = 0 Then
                ' An unsaved line passes -1 instead of querying by line item ID 0.
                _associatedTimeCards = New TimeCardManager(-1)
            Else
                _associatedTimeCards = New TimeCardManager(LineItemID, TimeCardManager.IDType.LineItemID)
            End If
            'reset our cached properties so they will re-retrieve the appropriate records when needed
            _TimeCardIDs = Nothing
            ' _HasTimeCards and _GroupLabel are not reset here; HasTimeCards does not need its
            ' cache once the collection is loaded.
            _TimeCardID = Nothing

        End If

    End Sub

#End Region

#Region "Disposing"

    ''' <summary>
    ''' Releases the time card collection and drops the row, after which row-backed properties
    ''' cannot be read.
    ''' </summary>
    Protected Overrides Sub Dispose(disposing As Boolean)
        If Not disposedValue Then
            If disposing Then
                If _associatedTimeCards IsNot Nothing Then
                    _associatedTimeCards.Dispose()
                    _associatedTimeCards = Nothing
                End If
                InvoiceLineItemsTable = Nothing
            End If
        End If
        ' Set even when disposing is False, so a second call does nothing.
        disposedValue = True
    End Sub

#End Region

End Class
