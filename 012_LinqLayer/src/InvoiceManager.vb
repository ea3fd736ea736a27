Imports System.Data.SqlClient
Imports System.Net.Mail
Imports otp.schd
Imports PortalServiceModel

Partial Public Class InvoiceManager
    Inherits IRefreshableList(Of Invoice)
    Implements IDisposable

    ''' <summary>
    ''' Add and Remove attach and detach this one delegate, so each invoice in the list has its
    ''' SaveRequested event routed to Inv_SaveRequested.
    ''' </summary>
    Private OnSaveRequested As Invoice.SaveRequestedEventHandler = AddressOf Inv_SaveRequested

#Region "Public Subs"

#Region "Constructors"

#Region "Public"
    Sub New(Optional optimizations As Optimization_Type = Optimization_Type.None)
        Call Load(optimizations)
    End Sub
    Sub New(ContactID As Integer)
        Call Load(ContactID)
    End Sub
    Sub New(IsPortal2ID As Boolean, PortalID As Integer)
        Call Load(IsPortal2ID, PortalID)
    End Sub
    Sub New(invoiceIDs As IEnumerable(Of Integer), Optional optimizations As Optimization_Type = Optimization_Type.None)
        Call Load(invoiceIDs, optimizations)
    End Sub
    Sub New(ContactID As Integer, OrderBy As String)
        Call Load(ContactID, OrderBy)
    End Sub
    Sub New(ContactID As Integer, ID As Object, IDType As ID_Type, Optional Remove As Boolean = False)
        Call Load(ContactID, ID, IDType, Remove)
    End Sub
    Sub New(ContactID As Integer, InvoiceID As Integer)
        Call Load(ContactID, InvoiceID)
    End Sub
    Sub New(ContactID As Integer, InvoiceIDs As List(Of Integer), Optional Remove As Boolean = False)
        Call Load(ContactID, InvoiceIDs, Remove)
    End Sub
    Sub New(ContactID As Integer, ProgressBillID As Integer, UseProgressBill As Boolean)
        Call Load(ContactID, ProgressBillID, UseProgressBill)
    End Sub
    Sub New(ContactID As Integer, InvoiceNumber As String, useInvoiceNum As Boolean)
        Call Load(ContactID, InvoiceNumber, useInvoiceNum)
    End Sub
    Sub New(ContactID As Integer, InvoiceNumbers As List(Of String), useInvoiceNum As Boolean)
        Call Load(ContactID, InvoiceNumbers, useInvoiceNum)
    End Sub
    Sub New(InvoiceNumbers As List(Of String))
        Call Load(InvoiceNumbers)
    End Sub
    Sub New(ContactID As Integer, Paid As Boolean)
        Call Load(ContactID, Paid)
    End Sub
    Sub New(ContactID As Integer, Paid As Boolean, NonCreditMemo As Boolean)
        Call Load(ContactID, Paid, NonCreditMemo)
    End Sub
    Sub New(ContactID As Integer, ShowAll As Boolean, StatusFilter As Integer)
        Call Load(ContactID, ShowAll, StatusFilter)
    End Sub
    Sub New(ContactID As Integer, StartDate As DateTime, EndDate As DateTime)
        Call Load(ContactID, StartDate, EndDate)
    End Sub
    Sub New(ContactID As Integer, StartDate As DateTime, EndDate As DateTime, Paid As Boolean)
        Call Load(ContactID, StartDate, EndDate, Paid)
    End Sub
    Sub New(statusIDs As List(Of Integer), dt As DateTime)
        Call Load(statusIDs, dt)
    End Sub
    Sub New(contactID As Integer, beginDate As Date, endDate As Date, toBePrinted As Boolean,
            statusID As InvoiceStatus, accountManagerID As Integer, billingManagerID As Integer, hasLateCharge As Boolean)
        Call Load(contactID, beginDate, endDate, toBePrinted, statusID, accountManagerID, billingManagerID, hasLateCharge)
    End Sub
    Sub New(allWithPayNow As Boolean, startDate As Date, endDate As Date, Optional includeCanceled As Boolean = False)
        Call Load(allWithPayNow, startDate, endDate, includeCanceled)
    End Sub
    Sub New(query As Func(Of PelriNorDataContext, IQueryable(Of tblInvoice)))
        ' The caller's function builds its query against this manager's db context.
        LoadQuery(query(db))
    End Sub
#End Region

#End Region

#Region "Actual Load Xubs"
    ''' <summary>
    ''' Fully load up all Invoices
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Load(Optional optimizations As Optimization_Type = Optimization_Type.None)

        ' The loader is kept in client, so the field always holds the criteria of the most
        ' recent Load. Clear comes first so a reload replaces the contents instead of appending.
        client = Function() As List(Of Invoice)
                             Return LoadInvoices(db.tblInvoices)
                         End Function

        Clear()
        ' Runs before the loader is invoked, so the invoices loaded here already carry the updated
        ' discount and finance charge values.
        FixNullDiscounts()
        AddRange(client())
    End Sub
    ''' <summary>
    ''' Fully load up Invoice by principal contact ID
    ''' </summary>
    ''' <param name="ContactID">Contact ID of the contact the Invoice is attached to</param>
    ''' <remarks></remarks>
    Public Sub Load(ContactID As Integer)
        client = Function() As List(Of Invoice)
                             Return LoadInvoices(From x In db.tblInvoices Where x.fldInvoiceContactID = ContactID)
                         End Function

        Clear()
        FixNullDiscounts()
        AddRange(client())
    End Sub
    ''' <summary>
    ''' Portal2 Only: Fully load up Invoice based on given Portal ID
    ''' </summary>
    ''' <param name="IsPortal2ID">Is portal2ID</param>
    ''' <param name="PortalID">Portal ID of the portal the Invoice is attached to</param>
    ''' <remarks></remarks>
    Public Sub Load(IsPortal2ID As Boolean, PortalID As Integer)
        client = Function() As List(Of Invoice)
                             Return LoadInvoices(From x In db.tblInvoices Where If(IsPortal2ID, x.Portal2ID, x.PortalID) = PortalID)
                         End Function

        Clear()
        FixNullDiscounts()
        AddRange(client())
    End Sub
#End Region

#Region "Load Xubs"
    ''' <summary>
    ''' Lighter Load based on list of Invoice IDs
    ''' </summary>
    ''' <param name="invoiceIDs">List of invoices IDs we want to grab</param>
    ''' <remarks></remarks>
    Public Sub Load(invoiceIDs As IEnumerable(Of Integer), Optional optimizations As Optimization_Type = Optimization_Type.None)
        client = Function() As List(Of Invoice)
                             Return LoadInvoices(From x In db.tblInvoices Where invoiceIDs.Contains(x.fldInvoiceID))
                         End Function

        Clear()
        AddRange(client())
    End Sub
    ''' <summary>
    ''' Special ordered Load based on given contact ID
    ''' </summary>
    ''' <param name="ContactID">Principal contact ID of this Invoice</param>
    ''' <param name="OrderBy">String for order by clause. This is trusted, so no
    ''' effort is made to sanitize it here</param>
    ''' <remarks></remarks>
    Public Sub Load(ContactID As Integer, OrderBy As String)
        client = Function() As List(Of Invoice)
                             Return LoadInvoices(db.ExecuteQuery(Of tblInvoice)("SELECT * FROM tblInvoice WHERE fldInvoiceContactID = {0} ORDER BY " & OrderBy, ContactID))
                         End Function

        Clear()
        AddRange(client())
    End Sub
    ''' <summary>
    ''' Lighter Load based on a specified list of Invoice IDs, ProgressBillIDs, or Invoice Numbers.
    ''' </summary>
    ''' <param name="ContactID">The ContactID of the account that's linked to the invoices you 
    ''' want load.</param>
    ''' <param name="ID">For IDTypes InvoiceID And ProgBillID, list of IDs or single ID is permitted.
    ''' For IDType InvoiceNumber, a single Invoice Number is opermitted</param>
    ''' <param name="IDType">The type of ID you are passing in.</param>
    ''' <remarks></remarks>
    Public Sub Load(ContactID As Integer, ID As Object, IDType As ID_Type, Optional Remove As Boolean = False)
        client = Function() As List(Of Invoice)
                             Return LoadInvoices(ByIDType(ContactID, ID, IDType))
                         End Function

        Clear()
        AddRange(client())
        If Remove Then DeleteLoaded()
    End Sub

#Region "Specialized Load Routines"
    ''' <summary>
    ''' Load based on Invoice ID
    ''' </summary>
    ''' <param name="ContactID">Principal Contact ID</param>
    ''' <param name="InvoiceID">Invoice ID</param>
    ''' <remarks></remarks>
    Public Sub Load(ContactID As Integer, InvoiceID As Integer)
        client = Function() As List(Of Invoice)
                             Return LoadInvoices(From x In db.tblInvoices Where x.fldInvoiceID = InvoiceID)
                         End Function

        Clear()
        AddRange(client())
    End Sub
    ''' <summary>
    ''' Load Invoices based on contact ID and Invoice IDs
    ''' </summary>
    ''' <param name="ContactID">Principal Contact ID</param>
    ''' <param name="InvoiceIDs">List of Invoice IDs</param>
    ''' <param name="Remove">If True is passed, remove the invoice from the
    ''' database</param>
    ''' <remarks>This is only really used by the Master Accounting invoice sync
    ''' process. Don' use it otherwise</remarks>
    Public Sub Load(ContactID As Integer, InvoiceIDs As List(Of Integer), Optional Remove As Boolean = False)
        client = Function() As List(Of Invoice)
                             Return LoadInvoices(From x In db.tblInvoices Where (ContactID = 0 OrElse x.fldInvoiceContactID = ContactID) AndAlso InvoiceIDs.Contains(x.fldInvoiceID))
                         End Function

        Clear()
        AddRange(client())
        If Remove Then DeleteLoaded()
    End Sub

    ''' <summary>
    ''' Load invoices based on progress bill ID
    ''' </summary>
    ''' <param name="ProgressBillID">Progress Bill ID the invoice is attached to</param>
    ''' <remarks></remarks>
    Public Sub Load(ContactID As Integer, ProgressBillID As Integer, UseProgressBill As Boolean)
        client = Function() As List(Of Invoice)
                             Return LoadInvoices(ByIDType(ContactID, ProgressBillID, ID_Type.ProgressBillID))
                         End Function

        Clear()
        AddRange(client())
    End Sub
    ''' <summary>
    ''' Load Invoice based on contact ID and invoice number
    ''' </summary>
    ''' <param name="ContactID">ContactID of the Invoice</param>
    ''' <param name="InvoiceNumber">Invoice number of the invoice</param>
    ''' <remarks></remarks>
    Public Sub Load(ContactID As Integer, InvoiceNumber As String, useInvoiceNum As Boolean)
        client = Function() As List(Of Invoice)
                             Return LoadInvoices(ByIDType(ContactID, InvoiceNumber, ID_Type.InvoiceNumber))
                         End Function

        Clear()
        AddRange(client())
    End Sub
    ''' <summary>
    ''' Load Invoices based on contact ID and invoice numbers
    ''' </summary>
    ''' <param name="ContactID">ContactID of the Invoice</param>
    ''' <param name="InvoiceNumbers">Invoice numbers of the invoices</param>
    ''' <remarks></remarks>
    Public Sub Load(ContactID As Integer, InvoiceNumbers As List(Of String), useInvoiceNum As Boolean)
        client = Function() As List(Of Invoice)
                             Return LoadInvoices(ByIDType(ContactID, InvoiceNumbers, ID_Type.InvoiceNumbers))
                         End Function

        Clear()
        AddRange(client())
    End Sub

    Public Sub Load(InvoiceNumbers As List(Of String))
        client = Function() As List(Of Invoice)
                             Return LoadInvoices(ByIDType(0, InvoiceNumbers, ID_Type.InvoiceNumbers))
                         End Function

        Clear()
        AddRange(client())
    End Sub

    ''' <summary>
    ''' Load Paid or UnPaid Invoices
    ''' </summary>
    ''' <param name="ContactID">Contact ID of the Invoice key contact</param>
    ''' <param name="Paid">Whether Paid or Unpaid Invoices are desired</param>
    ''' <remarks></remarks>
    Public Sub Load(ContactID As Integer, Paid As Boolean)
        client = Function() As List(Of Invoice)
                             Return LoadInvoices(From x In db.tblInvoices Where x.fldInvoiceContactID = ContactID AndAlso (If(x.fldInvoiceStatusID, 0) >= InvoiceStatus.Paid_In_Full) = Paid)
                         End Function

        Clear()
        AddRange(client())
    End Sub
    ''' <summary>
    ''' Load Paid or UnPaid Invoices, excluding Credit Memos in either case.
    ''' </summary>
    ''' <param name="ContactID">Contact ID of the Invoice key contact</param>
    ''' <param name="Paid">Whether Paid or Unpaid Invoices are desired</param>
    ''' <param name="NonCreditMemo">Whether or not we want to exclude Credit Memos</param>
    ''' <remarks></remarks>
    Public Sub Load(ContactID As Integer, Paid As Boolean, NonCreditMemo As Boolean)
        client = Function() As List(Of Invoice)
                             Return LoadInvoices(From x In db.tblInvoices Where x.fldInvoiceContactID = ContactID AndAlso (If(x.fldInvoiceStatusID, 0) >= InvoiceStatus.Paid_In_Full) = Paid AndAlso
                                                 (Not NonCreditMemo OrElse (If(x.fldInvoiceTypeNewID, 0) <> InvoiceType.Credit_Memo AndAlso If(x.fldInvoiceSummaryAmount, 0) >= 0)))
                         End Function

        Clear()
        AddRange(client())
    End Sub

    ''' <summary>
    ''' Load All Invoices or Load All Invoices with specific Status
    ''' </summary>
    ''' <param name="ContactID">ContactID</param>
    ''' <param name="ShowAll">If True is passed, import all Invoices</param>
    ''' <param name="StatusFilter">Filter Invoices to this specific Status</param>
    ''' <remarks></remarks>
    Public Sub Load(ContactID As Integer, ShowAll As Boolean, StatusFilter As Integer)
        client = Function() As List(Of Invoice)
Return LoadInvoices(From x In db.tblInvoices Where x.fldInvoiceContactID = ContactID AndAlso (ShowAll OrElse x.fldInvoiceStatusID = StatusFilter))
                         End Function

        Clear()
        AddRange(client())
    End Sub
    ''' <summary>
    ''' Load invoices that are attached to the given contact ID and that occurred during
    ''' the given StartDate And EndDate
    ''' </summary>
    ''' <param name="ContactID">Contact ID of account invoice is attached to</param>
    ''' <param name="StartDate">First date of invoices that should be loaded</param>
    ''' <param name="EndDate">Last date of invoices that should be loaded</param>
    ''' <remarks></remarks>
    Public Sub Load(ContactID As Integer, StartDate As DateTime, EndDate As DateTime)
        client = Function() As List(Of Invoice)
' Both ends are whole days and inclusive.
                             Return LoadInvoices(From x In db.tblInvoices Where x.fldInvoiceContactID = ContactID AndAlso
                                                 x.fldInvoiceDate >= StartDate.Date AndAlso x.fldInvoiceDate < EndDate.Date.AddDays(1))
                         End Function

        Clear()
        AddRange(client())
    End Sub
    ''' <summary>
    ''' Load invoices that are attached to the given contact ID and that occurred during
    ''' the given StartDate And EndDate &amp; based on their Paid status
    ''' </summary>
    ''' <param name="ContactID">Contact ID of account invoice is attached to</param>
    ''' <param name="StartDate">First date of invoices that should be loaded</param>
    ''' <param name="EndDate">Last date of invoices that should be loaded</param>
    ''' <param name="Paid">Whether Paid or Unpaid Invoices are desired</param>
    ''' <remarks></remarks>
    Public Sub Load(ContactID As Integer, StartDate As DateTime, EndDate As DateTime, Paid As Boolean)
        client = Function() As List(Of Invoice)
' Same whole-day range as the plain date-range Load.
                             Return LoadInvoices(From x In db.tblInvoices Where x.fldInvoiceContactID = ContactID AndAlso
                                                 x.fldInvoiceDate >= StartDate.Date AndAlso x.fldInvoiceDate < EndDate.Date.AddDays(1) AndAlso (If(x.fldInvoiceStatusID, 0) >= InvoiceStatus.Paid_In_Full) = Paid)
                         End Function

        Clear()
        AddRange(client())
    End Sub
    ''' <summary>
    ''' Load invoices based on their status updated date and IDs of a specific status
    ''' </summary>
    ''' <param name="statusIDs">StatusIDs we want to grab Invoices for</param>
    ''' <param name="dt">Date that we minimally want invoice status's updated on</param>
    ''' <remarks></remarks>
    Public Sub Load(statusIDs As List(Of Integer), dt As DateTime)
        client = Function() As List(Of Invoice)
                             Return LoadInvoices(From x In db.tblInvoices Where statusIDs.Contains(If(x.fldInvoiceStatusID, 0)) AndAlso x.fldInvoiceDate <= dt)
                         End Function

        Clear()
        AddRange(client())
    End Sub
    ''' <summary>
    ''' Load invoices based on multiple conditions, Used by "Special Execs" Report.
    ''' </summary>
    ''' <param name="beginDate">The date last updated</param>
    ''' <param name="endDate">The ending date</param>
    ''' <param name="toBePrinted">The to be printed field</param>
    ''' <param name="statusID">The status of the documents</param>
    ''' <param name="accountManagerID">The ID of the contact for the Account Manager field 
    ''' in the master company</param>
    ''' <param name="billingManagerID">The ID of the contact for the Billing Manager field 
    ''' in the master company</param>
    ''' <remarks></remarks>
    Public Sub Load(contactID As Integer, beginDate As Date, endDate As Date, toBePrinted As Boolean,
                    statusID As InvoiceStatus, accountManagerID As Integer, billingManagerID As Integer, hasLateCharge As Boolean)
        client = Function() As List(Of Invoice)
' A zero ID or status and a False flag leave that filter out.
                             Return LoadInvoices(From x In db.tblInvoices Join c In db.tblContacts On x.fldInvoiceContactID Equals c.fldContactID
                                                 Where (contactID = 0 OrElse x.fldInvoiceContactID = contactID) AndAlso
                                                       x.fldInvoiceDate >= beginDate.Date AndAlso x.fldInvoiceDate < endDate.Date.AddDays(1) AndAlso
                                                       (Not toBePrinted OrElse If(x.fldInvoiceToBePrinted, False)) AndAlso
                                                       (statusID = 0 OrElse x.fldInvoiceStatusID = statusID) AndAlso
                                                       (accountManagerID = 0 OrElse c.fldAssignedEmpID = accountManagerID) AndAlso
                                                       (billingManagerID = 0 OrElse c.fldBillingManagerID = billingManagerID) AndAlso
                                                       (Not hasLateCharge OrElse If(x.fldHasLateCharge, False))
                                                 Select x)
                         End Function

        Clear()
        AddRange(client())
    End Sub

    Public Sub Load(allWithPayNow As Boolean, startDate As Date, endDate As Date, includeCanceled As Boolean)
        client = Function() As List(Of Invoice)
                             Return LoadInvoices(From x In db.tblInvoices Where x.fldPayNowToken IsNot Nothing AndAlso
                                                 x.PayNowIssueDate >= startDate.Date AndAlso x.PayNowIssueDate < endDate.Date.AddDays(1) AndAlso
                                                 (includeCanceled OrElse Not If(x.PayNowIsCanceled, False)))
                         End Function

        Clear()
        AddRange(client())
    End Sub
#End Region

    ''' <summary>
    ''' Nothing is cleared here. It is only called from the query constructor, where the list starts
    ''' empty.
    ''' </summary>
    Private Sub LoadQuery(query As IEnumerable(Of tblInvoice))
        ' Set before AddRange so it already applies to every invoice that comes from the caller's
        ' query.
        DisposeOnRemove = False
        client = Function() As List(Of Invoice)
                             Return LoadInvoices(query)
                         End Function

        AddRange(client())
    End Sub

    ''' <summary>
    ''' Wraps the tblInvoice rows of a query for this manager; every Load keeps such a call in client,
    ''' so a refresh runs the query again.
    ''' </summary>
    Private Function LoadInvoices(ByVal rows As IEnumerable(Of tblInvoice)) As List(Of Invoice)
        Return (From x In rows Select New Invoice(x, Me)).ToList
    End Function

    ''' <summary>
    ''' The invoices an ID of the given kind names (a single ID or number, or a list of them), limited
    ''' to the contact when ContactID is above 0.
    ''' </summary>
    Private Function ByIDType(ByVal ContactID As Integer, ByVal ID As Object, ByVal IDType As ID_Type) As IQueryable(Of tblInvoice)
        Dim rows = From x In db.tblInvoices Where ContactID <= 0 OrElse x.fldInvoiceContactID = ContactID
        If IDType = ID_Type.InvoiceNumber OrElse IDType = ID_Type.InvoiceNumbers Then
            Dim numbers As List(Of Integer) = If(TypeOf ID Is IEnumerable(Of String), DirectCast(ID, IEnumerable(Of String)).Select(Function(n) CInt(n)).ToList, New List(Of Integer) From {CInt(ID)})
            Return rows.Where(Function(x) numbers.Contains(If(x.fldInvoiceNumber, 0)))
        End If
        Dim ids As List(Of Integer) = If(TypeOf ID Is IEnumerable(Of Integer), DirectCast(ID, IEnumerable(Of Integer)).ToList, New List(Of Integer) From {CInt(ID)})
        Select Case IDType
            Case ID_Type.ProgressBillID
                Return rows.Where(Function(x) db.ProgressBillingInvoices.Any(Function(p) ids.Contains(If(p.ProgressBillID, 0)) AndAlso p.InvoiceID = x.fldInvoiceID))
            Case ID_Type.ProFileID
                Dim proFileIDs = ids.Select(Function(i) CStr(i)).ToList
                Return rows.Where(Function(x) proFileIDs.Contains(x.ProFileID))
            Case ID_Type.ProjectID
                Return rows.Where(Function(x) ids.Contains(If(x.fldInvoiceProjectID, 0)))
            Case Else
                Return rows.Where(Function(x) ids.Contains(x.fldInvoiceID))
        End Select
    End Function

    ''' <summary>
    ''' Deletes every invoice this manager holds (the Remove option of the invoice ID loads).
    ''' </summary>
    Private Sub DeleteLoaded()
        For Each inv In Me.ToList
            Delete(inv)
        Next
    End Sub
#End Region
#End Region

#Region "IList Replacement Members"
    ''' <summary>
    ''' Shadows, not Overrides: the handler is only attached when Add is called through an
    ''' InvoiceManager reference. A call through the base type skips it.
    ''' </summary>
    Public Shadows Sub Add(i As Invoice)
        MyBase.Add(i)
        AddHandler i.SaveRequested, OnSaveRequested
    End Sub
    Public Shadows Sub Remove(i As Invoice)
        ' Detach before removing, so the list stops receiving SaveRequested from this invoice.
        RemoveHandler i.SaveRequested, OnSaveRequested
        MyBase.Remove(i)
    End Sub
#End Region

#Region "Private Subs"

    ''' <summary>
    ''' Both UPDATEs cover every row of tblInvoice, not only this contact's invoices. A NULL
    ''' discount becomes 0. A discount of 25 with a NULL or zero finance charge copies 25 into
    ''' fldFinanceChargeAmount.
    ''' </summary>
    Private Sub FixNullDiscounts()
        Utility.RunSQL("UPDATE tblInvoice SET fldInvoiceDiscount = 0 WHERE fldInvoiceDiscount Is Null")
        Utility.RunSQL("UPDATE tblInvoice SET fldFinanceChargeAmount = fldInvoiceDiscount WHERE fldInvoiceDiscount > 0 AND ISNULL(fldFinanceChargeAmount,0) = 0")
    End Sub
#End Region

#Region "Invoice Routines"

#Region "Create New Invoice - Obsolete (see below)"

    ''' <summary>
    ''' Items added through AddNew get the same zeroed amounts and ExpenseOverride value as
    ''' CreateNewInvoice.
    ''' </summary>
    Public Overrides Function AddNew() As Invoice
        Return CreateNewInvoice()
    End Function

    ''' <summary>
    ''' Add comes before the field assignments, so the SaveRequested handler is already attached
    ''' while the amounts are set.
    ''' </summary>
    Public Function CreateNewInvoice() As Invoice
        Dim i As Invoice

        i = New Invoice
        Add(i)
        i.Amount = 0
        i.Discount = 0
        i.FinanceChargeAmount = 0
        i.ExpenseOverrideAmount = 0
        i.ExpenseOverride = 1

        Return i
    End Function

    Public Function CreateNewInvoice(ContactID As Integer) As Invoice
        Dim i As Invoice

        i = New Invoice(ContactID)
        Add(i)
        i.Amount = 0
        i.Discount = 0
        i.FinanceChargeAmount = 0
        i.ExpenseOverrideAmount = 0
        i.ExpenseOverride = 1

        Return i
    End Function

    ''' <summary>
    ''' InvoiceAmount only takes effect together with time cards or as the summary amount.
    ''' LevelOfDetail and a non-credit InvoiceTypeID only take effect when time cards are given.
    ''' </summary>
    Public Function CreateNewInvoice(ContactID As Integer, ToBePrinted As Boolean, Optional timeCards As TimeCardManager = Nothing, Optional ProjectID As Integer = 0, Optional InitialStatus As InvoiceStatus = InvoiceStatus.In_Process, Optional InvoiceAmount As Double? = Nothing, Optional InvoiceTypeID As InvoiceType = InvoiceType.Summary_Invoice, Optional LevelOfDetail As InvoiceDetailLevel = InvoiceDetailLevel.Summary_Detail) As Invoice
        ' Checks that the contact exists before any invoice is created. An unknown ContactID
        ' throws here, and nothing is added to the list.
        Dim cm As New ContactManager(ContactID, ContactManager.ID_Type.ContactID, -1)
        Dim contactFound As Boolean = cm.Count > 0
        cm.Dispose()
        If Not contactFound Then Throw New Exception($"ContactID {ContactID} does not reference an actual contact")
        Dim i As New Invoice(ContactID)
        MyBase.Add(i)
        ' The invoice is saved once straight after Add, before the project expense time card is
        ' created and time cards are attached. It is saved again after every field is set.
        Save(i)
        AddHandler i.SaveRequested, OnSaveRequested

        ' Create the time card and expense time card if they do not exist.
        CreateProjectExpenseTimeCard(ProjectID, timeCards, InvoiceAmount)

        'Check if the passed in TimeCards is not nothing
        If timeCards IsNot Nothing AndAlso timeCards.Count > 0 Then
            ' With no InvoiceAmount, the time cards keep their own amounts.
            If InvoiceAmount.HasValue Then
                ' The company setting decides between spreading the amount and overriding it. When
                ' the setting lookup gives no value, nz returns False and the amount is
                ' overridden.
                If CBool(nz(DLookup("AlwaysApportionTimeCards", "tblMyCompanyInfo2", "fldCompanyID = " & GetContactCompanyID(ContactID)), False)) Then
                    timeCards.ApportionAllTimeCards(InvoiceAmount.Value)
                Else
                    timeCards.OverRideAllTimeCards(InvoiceAmount.Value)
                End If
            End If
            i.InvoiceTimeCards = timeCards
        Else
            ' Without time cards the whole amount goes to SummaryAmount. A missing InvoiceAmount
            ' gives 0.
            i.SummaryAmount = CDbl(nz(InvoiceAmount, 0.0))
        End If
        i.Discount = 0
        i.ExpenseOverrideAmount = 0
        i.ExpenseOverride = 1

        ' A credit memo is always summary detail, whatever LevelOfDetail was passed and whether or
        ' not time cards were given.
        If InvoiceTypeID = InvoiceType.Credit_Memo Then
            i.InvoiceTypeNew = InvoiceType.Credit_Memo
            i.LevelOfDetail = InvoiceDetailLevel.Summary_Detail
        Else
            If timeCards IsNot Nothing AndAlso timeCards.Count > 0 Then
                i.InvoiceTypeNew = InvoiceTypeID
                i.LevelOfDetail = LevelOfDetail
            Else
                ' Without time cards the requested type is ignored. The type becomes
                ' Summary_Invoice unless the new Invoice already holds Custom_Invoice.
                If i.InvoiceTypeNew <> InvoiceType.Custom_Invoice Then i.InvoiceTypeNew = InvoiceType.Summary_Invoice
                i.LevelOfDetail = InvoiceDetailLevel.Summary_Detail
            End If
        End If
        i.InvoiceStatus = InitialStatus
        i.ProjectID = ProjectID
        i.ToBePrinted = ToBePrinted

        ' Must follow the type and detail-level assignments, because the sort order chosen depends
        ' on both.
        SortLineItems(i)

        Save(i)
        Return i
    End Function

    ''' <summary>
    ''' A Nothing tcManager leaves the invoice without time cards. Amounts are zeroed before Add,
    ''' unlike the other overloads.
    ''' </summary>
    Public Function CreateNewInvoice(ContactID As Integer, tcManager As TimeCardManager) As Invoice
        Dim i As Invoice

        i = New Invoice(ContactID)
        i.Amount = 0
        i.Discount = 0
        i.FinanceChargeAmount = 0
        i.ExpenseOverrideAmount = 0
        i.ExpenseOverride = 1
        ' Added before the first Save, so the SaveRequested handler is attached before anything is
        ' persisted.
        Add(i)
        Save(i)
        If tcManager IsNot Nothing Then
            i.InvoiceTimeCards = tcManager
        End If

        ' Line items are sorted using whatever type and detail level the new Invoice starts with,
        ' since this overload sets neither.
        SortLineItems(i)

        Save(i)
        Return i
    End Function

    ''' <summary>
    ''' With no line items nothing is sorted, the note is untouched and the line items are not
    ''' saved.
    ''' </summary>
    Private Sub SortLineItems(inv As Invoice)
        If inv.InvoiceLineItems.Count > 0 Then
            inv.InvoiceLineItems.SortItems()
            ' SortItems runs first, so the note comes from the first item in that order. The note
            ' is only replaced when ProjectID is 0, and the RTF is converted to plain text.
            If inv.ProjectID = 0 Then inv.Note = inv.InvoiceLineItems(0).Description.FromRTF

            ' Date and Legal invoices are always regrouped. Department, Group, Staff, Project and
            ' WorkCode invoices are only regrouped at Partial or Full detail. Every other type or
            ' level keeps the SortItems order.
            Select Case inv.InvoiceTypeNew
                Case InvoiceType.Date_Invoice
                    SortByDate(inv.InvoiceLineItems)
                ' Department and Group invoices both group by GroupByID.
                Case InvoiceType.Department_Invoice
                    Select Case inv.LevelOfDetail
                        Case InvoiceDetailLevel.Partial_Detail, InvoiceDetailLevel.Full_Detail
                            SortByGroupByID(inv.InvoiceLineItems)
                    End Select
                Case InvoiceType.Group_Invoice
                    Select Case inv.LevelOfDetail
                        Case InvoiceDetailLevel.Partial_Detail, InvoiceDetailLevel.Full_Detail
                            SortByGroupByID(inv.InvoiceLineItems)
                    End Select
                Case InvoiceType.Legal_Invoice
                    SortByEmployeeID(inv.InvoiceLineItems)
                Case InvoiceType.Staff_Invoice
                    Select Case inv.LevelOfDetail
                        Case InvoiceDetailLevel.Partial_Detail, InvoiceDetailLevel.Full_Detail
                            SortByEmployeeID(inv.InvoiceLineItems)
                    End Select
                Case InvoiceType.Project_Invoice
                    Select Case inv.LevelOfDetail
                        Case InvoiceDetailLevel.Partial_Detail, InvoiceDetailLevel.Full_Detail
                            SortByProjectID(inv.InvoiceLineItems)
                    End Select
                Case InvoiceType.WorkCode_Invoice
                    Select Case inv.LevelOfDetail
                        Case InvoiceDetailLevel.Partial_Detail, InvoiceDetailLevel.Full_Detail
                            SortByWorkCodeID(inv.InvoiceLineItems)
                    End Select
            End Select
            inv.InvoiceLineItems.Save()
        End If
    End Sub

    ''' <summary>
    ''' Groups follow the order in which each date first appears, not calendar order. Within a date,
    ''' items keep their current order. SortOrder is renumbered from 1 with no gaps. For service
    ''' dates B, A, B, the items get 1, 3, 2. Time of day is ignored because only .Date is compared.
    ''' </summary>
    Private Sub SortByDate(lineItems As InvLineItemManager)

        Dim lstDates As New List(Of Date)
        For Each itm As InvLineItem In lineItems
            If Not lstDates.Contains(itm.ServiceDate.Date) Then
                lstDates.Add(itm.ServiceDate.Date)
            End If
        Next
        Dim sortOrder As Integer = 1
        For Each dt As Date In lstDates
            For Each itm As InvLineItem In (From l As InvLineItem In lineItems Where l.ServiceDate.Date = dt)
                itm.SortOrder = sortOrder
                sortOrder += 1
            Next
        Next
    End Sub

    ''' <summary>
    ''' Same first-appearance grouping and 1-based renumbering as SortByDate, keyed on GroupByID.
    ''' </summary>
    Private Sub SortByGroupByID(lineItems As InvLineItemManager)

        Dim lstIDs As New List(Of Integer)
        For Each itm As InvLineItem In lineItems
            If Not lstIDs.Contains(itm.GroupByID) Then
                lstIDs.Add(itm.GroupByID)
            End If
        Next
        Dim sortOrder As Integer = 1
        For Each ID As Integer In lstIDs
            For Each itm As InvLineItem In (From l As InvLineItem In lineItems Where l.GroupByID = ID)
                itm.SortOrder = sortOrder
                sortOrder += 1
            Next
        Next
    End Sub

    ''' <summary>
    ''' Same first-appearance grouping and 1-based renumbering as SortByDate, keyed on EmployeeID.
    ''' </summary>
    Private Sub SortByEmployeeID(lineItems As InvLineItemManager)

        Dim lstIDs As New List(Of Integer)
        For Each itm As InvLineItem In lineItems
            If Not lstIDs.Contains(itm.EmployeeID) Then
                lstIDs.Add(itm.EmployeeID)
            End If
        Next
        Dim sortOrder As Integer = 1
        For Each ID As Integer In lstIDs
            For Each itm As InvLineItem In (From l As InvLineItem In lineItems Where l.EmployeeID = ID)
                itm.SortOrder = sortOrder
                sortOrder += 1
            Next
        Next
    End Sub

    ''' <summary>
    ''' Same first-appearance grouping and 1-based renumbering as SortByDate, keyed on ProjectID.
    ''' </summary>
    Private Sub SortByProjectID(lineItems As InvLineItemManager)

        Dim lstIDs As New List(Of Integer)
        For Each itm As InvLineItem In lineItems
            If Not lstIDs.Contains(itm.ProjectID) Then
                lstIDs.Add(itm.ProjectID)
            End If
        Next
        Dim sortOrder As Integer = 1
        For Each ID As Integer In lstIDs
            For Each itm As InvLineItem In (From l As InvLineItem In lineItems Where l.ProjectID = ID)
                itm.SortOrder = sortOrder
                sortOrder += 1
            Next
        Next
    End Sub

    ''' <summary>
    ''' Same first-appearance grouping and 1-based renumbering as SortByDate, keyed on WorkCodeID.
    ''' </summary>
    Private Sub SortByWorkCodeID(lineItems As InvLineItemManager)

        Dim lstIDs As New List(Of Integer)
        For Each itm As InvLineItem In lineItems
            If Not lstIDs.Contains(itm.WorkCodeID) Then
                lstIDs.Add(itm.WorkCodeID)
            End If
        Next
        Dim sortOrder As Integer = 1
        For Each ID As Integer In lstIDs
            For Each itm As InvLineItem In (From l As InvLineItem In lineItems Where l.WorkCodeID = ID)
                itm.SortOrder = sortOrder
                sortOrder += 1
            Next
        Next
    End Sub

#End Region

#End Region

End Class
