' Wraps tblAPXRecurringPaymentSchedule rows in change-tracked objects and keeps lists of those
' wrappers in step with db. Each column property of APXRecurringPaymentSchedule reads from and
' writes straight to the held row, and every setter marks the wrapper with HasChanged.
' APXRecurringPaymentScheduleManager builds wrappers from rows, either the whole of
' db.tblAPXRecurringPaymentSchedules or the result of a supplied query, and holds them in its
' list. Its Save and Delete queue an insert or delete on db and then submit, using an ID of 0 to
' pick out rows that still need inserting. Save() relies on HasChanged to find the items it
' writes.
Imports System.ServiceModel
Imports RestSharp
Imports System.Runtime.CompilerServices
Imports System.Windows.Interop
Imports System.Data.Linq
Imports System.Linq.Expressions
Partial Public Class APXRecurringPaymentSchedule : Inherits ManagedDTO
    ''' <summary>
    ''' Backing row for every column property. The wrapper keeps no column values of its own, so two
    ''' wrappers on the same row see each other's edits.
    ''' </summary>
    Private _APXRecurringPaymentScheduleTable As tblAPXRecurringPaymentSchedule

    ''' <summary>
    ''' Starts from a fresh row. Save on the manager queues it for insert only while its ID is still
    ''' 0.
    ''' </summary>
    Public Sub New()
        APXRecurringPaymentScheduleTable = New tblAPXRecurringPaymentSchedule()
    End Sub

    ''' <summary>
    ''' Wraps the given row itself rather than a copy, so edits through this object change that row.
    ''' </summary>
    Public Sub New(tbl As tblAPXRecurringPaymentSchedule)
        APXRecurringPaymentScheduleTable = tbl
    End Sub

    ''' <summary>
    ''' Swapping the row here does not set HasChanged, unlike every column setter below.
    ''' </summary>
    Public Property APXRecurringPaymentScheduleTable() As tblAPXRecurringPaymentSchedule
        Get
            Return _APXRecurringPaymentScheduleTable
        End Get
        Set(ByVal value As tblAPXRecurringPaymentSchedule)
            _APXRecurringPaymentScheduleTable = value
        End Set
    End Property

    ''' <summary>
    ''' Identity reads through ID, so it follows whichever row is current and changes if DataSource
    ''' is reassigned.
    ''' </summary>
    Public Overrides ReadOnly Property Identity() As Integer
        Get
            Return ID
        End Get
    End Property

    ''' <summary>
    ''' The setter casts with CType, so any value that is not a tblAPXRecurringPaymentSchedule
    ''' throws InvalidCastException. Nothing passes the cast and leaves the wrapper with no row,
    ''' after which property access fails.
    ''' </summary>
    Public Overrides Property DataSource() As Object
        Get
            Return APXRecurringPaymentScheduleTable
        End Get
        Set(ByVal value As Object)
            APXRecurringPaymentScheduleTable = CType(value, tblAPXRecurringPaymentSchedule)
        End Set
    End Property

    ''' <summary>
    ''' ID is read without nz. Manager Save and Delete both branch on whether it is 0.
    ''' </summary>
    Public Property ID As Integer
        Get
            Return _APXRecurringPaymentScheduleTable.ID
        End Get
        Set(value As Integer)
            _APXRecurringPaymentScheduleTable.ID = value
            ' Every setter raises HasChanged on each assignment, even when the value is unchanged,
            ' so Save() will resubmit such an item.
            HasChanged = True
        End Set
    End Property

    Public Property Description As String
        Get
            ' String getters pass String.Empty to nz as the fallback. The setter stores value as
            ' given, including Nothing.
            Return nz(_APXRecurringPaymentScheduleTable.Description, String.Empty)
        End Get
        Set(value As String)
            _APXRecurringPaymentScheduleTable.Description = value
            HasChanged = True
        End Set
    End Property

    Public Property ContactID As Integer
        Get
            Return _APXRecurringPaymentScheduleTable.ContactID
        End Get
        Set(value As Integer)
            _APXRecurringPaymentScheduleTable.ContactID = value
            HasChanged = True
        End Set
    End Property

    Public Property StartDate As Date
        Get
            ' Date columns use NullDate as their nz fallback.
            Return nz(_APXRecurringPaymentScheduleTable.StartDate, NullDate)
        End Get
        Set(value As Date)
            _APXRecurringPaymentScheduleTable.StartDate = value
            HasChanged = True
        End Set
    End Property

    Public Property PaymentAmount As Double
        Get
            Return nz(_APXRecurringPaymentScheduleTable.PaymentAmount, 0)
        End Get
        Set(value As Double)
            _APXRecurringPaymentScheduleTable.PaymentAmount = value
            HasChanged = True
        End Set
    End Property

    Public Property TotalAmount As Double
        Get
            Return nz(_APXRecurringPaymentScheduleTable.TotalAmount, 0)
        End Get
        Set(value As Double)
            _APXRecurringPaymentScheduleTable.TotalAmount = value
            HasChanged = True
        End Set
    End Property

    Public Property RecurrencePattern As APXRecurringScheduleType
        Get
            ' RecurrencePattern, like ID and ContactID, is read from the row without nz.
            Return _APXRecurringPaymentScheduleTable.RecurrencePattern
        End Get
        Set(value As APXRecurringScheduleType)
            _APXRecurringPaymentScheduleTable.RecurrencePattern = value
            HasChanged = True
        End Set
    End Property

    Public Property EndDate As Date
        Get
            Return nz(_APXRecurringPaymentScheduleTable.EndDate, NullDate)
        End Get
        Set(value As Date)
            _APXRecurringPaymentScheduleTable.EndDate = value
            HasChanged = True
        End Set
    End Property

    Public Property NumberOfPayments As Integer
        Get
            Return nz(_APXRecurringPaymentScheduleTable.NumberOfPayments, 0)
        End Get
        Set(value As Integer)
            _APXRecurringPaymentScheduleTable.NumberOfPayments = value
            HasChanged = True
        End Set
    End Property

    Public Property DayOfWeek As Integer
        Get
            ' DayOfWeek and DayOfMonth pass -1 rather than 0 to nz, so their fallback differs from
            ' a stored 0.
            Return nz(_APXRecurringPaymentScheduleTable.DayOfWeek, -1)
        End Get
        Set(value As Integer)
            _APXRecurringPaymentScheduleTable.DayOfWeek = value
            HasChanged = True
        End Set
    End Property

    Public Property IsPayOnLastDayOfMonth As Boolean
        Get
            Return nz(_APXRecurringPaymentScheduleTable.IsPayOnLastDayOfMonth, False)
        End Get
        Set(value As Boolean)
            _APXRecurringPaymentScheduleTable.IsPayOnLastDayOfMonth = value
            HasChanged = True
        End Set
    End Property

    Public Property DayOfMonth As Integer
        Get
            Return nz(_APXRecurringPaymentScheduleTable.DayOfMonth, -1)
        End Get
        Set(value As Integer)
            _APXRecurringPaymentScheduleTable.DayOfMonth = value
            HasChanged = True
        End Set
    End Property

    Public Property Month As Integer
        Get
            ' Month, unlike the two day fields, falls back to 0.
            Return nz(_APXRecurringPaymentScheduleTable.Month, 0)
        End Get
        Set(value As Integer)
            _APXRecurringPaymentScheduleTable.Month = value
            HasChanged = True
        End Set
    End Property

    Public Property APXScheduleIdentifier As String
        Get
            Return nz(_APXRecurringPaymentScheduleTable.APXScheduleIdentifier, String.Empty)
        End Get
        Set(value As String)
            _APXRecurringPaymentScheduleTable.APXScheduleIdentifier = value
            HasChanged = True
        End Set
    End Property

    Public Property Suspended As Boolean
        Get
            Return nz(_APXRecurringPaymentScheduleTable.Suspended, False)
        End Get
        Set(value As Boolean)
            _APXRecurringPaymentScheduleTable.Suspended = value
            HasChanged = True
        End Set
    End Property

    Public Property ExpireDate As Date
        Get
            Return nz(_APXRecurringPaymentScheduleTable.ExpireDate, NullDate)
        End Get
        Set(value As Date)
            _APXRecurringPaymentScheduleTable.ExpireDate = value
            HasChanged = True
        End Set
    End Property

    Public Property Expired As Boolean
        Get
            Return nz(_APXRecurringPaymentScheduleTable.Expired, False)
        End Get
        Set(value As Boolean)
            _APXRecurringPaymentScheduleTable.Expired = value
            HasChanged = True
        End Set
    End Property

    Public Property NextPaymentDate As Date
        Get
            Return nz(_APXRecurringPaymentScheduleTable.NextPaymentDate, NullDate)
        End Get
        Set(value As Date)
            _APXRecurringPaymentScheduleTable.NextPaymentDate = value
            HasChanged = True
        End Set
    End Property

    Public Property SelectedPaymentMethodID As String
        Get
            Return nz(_APXRecurringPaymentScheduleTable.SelectedPaymentMethodID, String.Empty)
        End Get
        Set(ByVal value As String)
            _APXRecurringPaymentScheduleTable.SelectedPaymentMethodID = value
            HasChanged = True
        End Set
    End Property

    Public Property SelectedPayerID As String
        Get
            Return nz(_APXRecurringPaymentScheduleTable.SelectedPayerID, String.Empty)
        End Get
        Set(ByVal value As String)
            _APXRecurringPaymentScheduleTable.SelectedPayerID = value
            HasChanged = True
        End Set
    End Property

    Public Property SelectedMerchantProfileID As String
        Get
            Return nz(_APXRecurringPaymentScheduleTable.SelectedMerchantProfileID, String.Empty)
        End Get
        Set(ByVal value As String)
            _APXRecurringPaymentScheduleTable.SelectedMerchantProfileID = value
            HasChanged = True
        End Set
    End Property

    Public Property SelectedMerchantID As String
        Get
            Return nz(_APXRecurringPaymentScheduleTable.SelectedMerchantID, String.Empty)
        End Get
        Set(ByVal value As String)
            _APXRecurringPaymentScheduleTable.SelectedMerchantID = value
            HasChanged = True
        End Set
    End Property

    Public Property StaffNotificationEmail As String
        Get
            Return nz(_APXRecurringPaymentScheduleTable.StaffNotificationEmail, String.Empty)
        End Get
        Set(ByVal value As String)
            _APXRecurringPaymentScheduleTable.StaffNotificationEmail = value
            HasChanged = True
        End Set
    End Property

    Public Property Completed As Boolean
        Get
            Return nz(_APXRecurringPaymentScheduleTable.Completed, False)
        End Get
        Set(ByVal value As Boolean)
            _APXRecurringPaymentScheduleTable.Completed = value
            HasChanged = True
        End Set
    End Property

    Public Property NumberOfSuccessfulPayments As Integer
        Get
            ' Counters and totals such as this one and TotalCharged pass 0 to nz.
            Return nz(_APXRecurringPaymentScheduleTable.NumberOfSuccessfulPayments, 0)
        End Get
        Set(ByVal value As Integer)
            _APXRecurringPaymentScheduleTable.NumberOfSuccessfulPayments = value
            HasChanged = True
        End Set
    End Property

    Public Property TotalCharged As Double
        Get
            Return nz(_APXRecurringPaymentScheduleTable.TotalCharged, 0)
        End Get
        Set(ByVal value As Double)
            _APXRecurringPaymentScheduleTable.TotalCharged = value
            HasChanged = True
        End Set
    End Property

    Public Property SuspensionPending As Boolean
        Get
            Return nz(_APXRecurringPaymentScheduleTable.SuspensionPending, False)
        End Get
        Set(ByVal value As Boolean)
            _APXRecurringPaymentScheduleTable.SuspensionPending = value
            HasChanged = True
        End Set
    End Property

    Public Property Failing As Boolean
        Get
            Return nz(_APXRecurringPaymentScheduleTable.Failing, False)
        End Get
        Set(ByVal value As Boolean)
            _APXRecurringPaymentScheduleTable.Failing = value
            HasChanged = True
        End Set
    End Property

    Public Property Failed As Boolean
        Get
            Return nz(_APXRecurringPaymentScheduleTable.Failed, False)
        End Get
        Set(ByVal value As Boolean)
            _APXRecurringPaymentScheduleTable.Failed = value
            HasChanged = True
        End Set
    End Property

    Public Property Migrated As Boolean
        Get
            Return nz(_APXRecurringPaymentScheduleTable.Migrated, False)
        End Get
        Set(ByVal value As Boolean)
            _APXRecurringPaymentScheduleTable.Migrated = value
            HasChanged = True
        End Set
    End Property

    Public Property FailedMigration As Boolean
        Get
            Return nz(_APXRecurringPaymentScheduleTable.FailedMigration, False)
        End Get
        Set(ByVal value As Boolean)
            _APXRecurringPaymentScheduleTable.FailedMigration = value
            HasChanged = True
        End Set
    End Property

    Public Property FailedMigrationMessage As String
        Get
            Return nz(_APXRecurringPaymentScheduleTable.FailedMigrationMessage, String.Empty)
        End Get
        Set(ByVal value As String)
            _APXRecurringPaymentScheduleTable.FailedMigrationMessage = value
            HasChanged = True
        End Set
    End Property

#Region " IDisposable Support "
    ''' <summary>
    ''' Only drops the reference to the row. The row is not removed from db. After this runs, any
    ''' column property throws because the field is Nothing.
    ''' </summary>
    Protected Overrides Sub Dispose(disposing As Boolean)
        If Not disposedValue Then
            If disposing Then
                If _APXRecurringPaymentScheduleTable IsNot Nothing Then
                    _APXRecurringPaymentScheduleTable = Nothing
                End If
            End If
        End If
        ' Set even when disposing is False, so a call from a finalizer marks the object disposed
        ' without clearing the row reference.
        disposedValue = True
    End Sub
#End Region

End Class

Partial Public Class APXRecurringPaymentScheduleManager : Inherits IRefreshableList(Of APXRecurringPaymentSchedule) : Implements IManagerObject(Of APXRecurringPaymentSchedule)

    Public Sub New(ByVal loadType As Load_Type)
        ' Any other load type leaves the list empty, with no client set.
        If loadType = Load_Type.LoadAll Then
            ' Each call to client enumerates the table again and returns new wrappers, not the
            ' objects already in the list.
            client = Function()
                           Dim lst As New List(Of APXRecurringPaymentSchedule)
                           For Each itm As tblAPXRecurringPaymentSchedule In db.tblAPXRecurringPaymentSchedules
                               lst.Add(New APXRecurringPaymentSchedule(itm))
                           Next
                           Return lst
                       End Function
            ' AddRange adds every wrapper without the ContainsKey check that the public LoadQuery
            ' makes.
            AddRange(client())
        End If
    End Sub

    Public Sub New(query As Func(Of PelriNorDataContext, IQueryable(Of tblAPXRecurringPaymentSchedule)))
        ' The query is built against the shared context and handed to the private LoadQuery, which
        ' sets client and fills the list.
        LoadQuery(query.Invoke(db))
    End Sub

    ''' <summary>
    ''' The new wrapper joins the list at once, but it reaches the table only when Save finds its ID
    ''' at 0 and queues the insert.
    ''' </summary>
    Public Overrides Function AddNew() As APXRecurringPaymentSchedule
        Dim itm As New APXRecurringPaymentSchedule()
        Add(itm)
        Return itm
    End Function

    ''' <summary>
    ''' Items with ID 0 were never queued for insert, so they are only taken out of the list and
    ''' nothing is submitted.
    ''' </summary>
    Public Overrides Sub Delete(ByVal itm As APXRecurringPaymentSchedule)
        If itm.ID <> 0 Then
            db.tblAPXRecurringPaymentSchedules.DeleteOnSubmit(itm.APXRecurringPaymentScheduleTable)
            ' A saved item leaves the list only after the delete has been submitted. If the submit throws,
            ' it stays in the list.
            SubmitChanges(db)
        End If
        ' Runs for both saved and unsaved items, and only after any submit has returned.
        DirectCast(Me, IRefreshableList(Of APXRecurringPaymentSchedule)).Remove(itm)
    End Sub

    ''' <summary>
    ''' Only an ID of 0 queues an insert. For other items nothing is queued here, and their edits go
    ''' out through the row already attached to db, as with rows loaded by a query on db.
    ''' </summary>
    Public Overrides Sub Save(ByVal itm As APXRecurringPaymentSchedule)
        If itm.ID = 0 Then
            db.tblAPXRecurringPaymentSchedules.InsertOnSubmit(itm.APXRecurringPaymentScheduleTable)
        End If
        SubmitChanges(db)
        ' Cleared only after SubmitChanges returns, so an item whose submit throws stays marked
        ' for the next Save().
        itm.HasChanged = False
    End Sub

    ''' <summary>
    ''' Saves changed items one at a time. Three changed items mean three SubmitChanges calls, and
    ''' an exception stops the loop with later items still marked.
    ''' </summary>
    Public Overrides Sub Save()
        For Each itm As APXRecurringPaymentSchedule In Me
            If itm.HasChanged Then
                Save(itm)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Compiles query, runs it on db and passes the result through applyAfterCompile. Rows are then
    ''' merged into this list by ID: a new ID gets a new wrapper, and an ID already present reuses
    ''' its existing wrapper. The returned list holds only this query's matches, in query order,
    ''' while this list keeps earlier items too. Example: the list holds IDs 1 and 2 and the query
    ''' yields 2 and 3. Wrapper 3 is added, the list becomes 1, 2, 3, and the result is the existing
    ''' 2 followed by the new 3.
    ''' </summary>
    Function LoadQuery(query As Expression(Of Func(Of PelriNorDataContext, IQueryable(Of tblAPXRecurringPaymentSchedule))), Optional applyAfterCompile As Func(Of IQueryable(Of tblAPXRecurringPaymentSchedule), IQueryable(Of tblAPXRecurringPaymentSchedule)) = Nothing, Optional options As System.Data.Linq.DataLoadOptions = Nothing) As IList(Of APXRecurringPaymentSchedule)
        Dim lst As New List(Of APXRecurringPaymentSchedule)
        If applyAfterCompile Is Nothing Then
            ' Identity function, so the loop below can invoke applyAfterCompile unconditionally.
            applyAfterCompile = Function(x) x
        End If
        ' A failure while setting LoadOptions goes to Utility.HandleExceptionXML and loading
        ' continues with the options db already had. A DataContext refuses a LoadOptions change
        ' once it has run a query.
        Try
            If options IsNot Nothing Then
                db.LoadOptions = options
            End If
        Catch ex As Exception
            Utility.HandleExceptionXML(ex)
        End Try
        ' The expression is compiled again on every call. applyAfterCompile composes on the
        ' compiled query's result and is not part of what gets compiled.
        Dim compiledFunc As Func(Of PelriNorDataContext, IQueryable(Of tblAPXRecurringPaymentSchedule)) = CompiledQuery.Compile(query)
        For Each entry In applyAfterCompile.Invoke(compiledFunc.Invoke(db))
            If Not ContainsKey(entry.ID) Then
                Dim itm As New APXRecurringPaymentSchedule(entry)
                Add(itm)
                lst.Add(itm)
            Else
                ' Looks up the wrapper already in the list by ID, so callers get the same object
                ' the list holds, with any unsaved edits on it.
                lst.Add(FirstOrDefault(entry.ID))
            End If
        Next
        Return lst
    End Function

    ''' <summary>
    ''' Unlike the public overload, this one adds wrappers without checking ContainsKey. It sets
    ''' DisposeOnRemove to False, whereas the LoadAll constructor leaves it at its default.
    ''' </summary>
    Private Sub LoadQuery(query As IEnumerable(Of tblAPXRecurringPaymentSchedule))
        DisposeOnRemove = False
        client = Function()
                       Dim lst As New List(Of APXRecurringPaymentSchedule)
                       ' The query runs when the list is filled, not when it is passed in, and
                       ' again each time client is invoked.
                       For Each itm In query
                           lst.Add(New APXRecurringPaymentSchedule(itm))
                       Next
                       Return lst
                   End Function
        AddRange(client())
    End Sub

End Class
