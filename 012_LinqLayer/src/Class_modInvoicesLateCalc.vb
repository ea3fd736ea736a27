''' <summary>
''' Manages the late charges attached to one invoice, which are computed from the same contact's
''' other overdue invoices, and wraps each charge row so its fee can be calculated. The manager's
''' constructor loads any stored charge rows. ReCalculateInvoicesLateCharges queues those stored
''' rows for deletion and empties the list. It then checks whether late charges are enabled and
''' whether a late fee was billed recently, filters the late invoices through GetLateInvoices and
''' builds new charges through GetLateCalcsForInvoice. Finally it applies either a minimum total or
''' a flat fee. Queued deletions and inserts reach the database only when Save, DeleteAll or
''' Save(item) submits the changes. Each setting comes from the contact record when its source flag
''' is 2 (or not 1 for period settings), and otherwise from the company cache.
''' </summary>
Public Class InvoiceLateChargeManager
    Inherits IRefreshableList(Of InvoiceLateCharge)

    ''' <summary>
    ''' Copies the invoice's IDs and flat-fee flag. The flat amount is read only when the invoice is
    ''' flagged as flat fee, so otherwise FlatFeeAmount stays 0.
    ''' </summary>
    Sub New(invoice As Invoice)
        InvoiceID = invoice.InvoiceID
        ContactID = invoice.ContactID
        CompanyID = invoice.ContactCompanyID
        IsFlatFeeCalculated = invoice.FinanceChargeIsFlatFee

        If IsFlatFeeCalculated Then
            FlatFeeAmount = Utility.nz(invoice.InvoiceTable.fldFinanceChargeAmount, 0)
        End If

        ' The query uses the InvoiceID field assigned above, so that assignment must come first.
        ' Every stored row is wrapped as an InvoiceLateCharge that shares the loaded row.
        For Each lc In From x In db.tblInvoiceLateCharges Where x.InvoiceID = InvoiceID
            Add(New InvoiceLateCharge(lc))
        Next
    End Sub

    ''' <summary>
    ''' Builds a manager with InvoiceID 0 and no rows loaded. Save() does nothing while InvoiceID is
    ''' 0, and HasRecentLateFee then excludes no invoice.
    ''' </summary>
    Sub New(ContactID As Integer, CompanyID As Integer)
        InvoiceID = 0
        Me.ContactID = ContactID
        Me.CompanyID = CompanyID
    End Sub

    ''' <summary>
    ''' Only queues the row for deletion; nothing reaches the database until changes are submitted,
    ''' and the item stays in this list.
    ''' </summary>
    Public Overrides Sub Delete(itm As InvoiceLateCharge)
        db.tblInvoiceLateCharges.DeleteOnSubmit(itm.DataSource)
    End Sub

    Sub DeleteAll()
        ' Rows with ID 0 were never inserted, so only stored rows are queued for deletion before
        ' the list is emptied and everything is submitted.
        For Each itm As InvoiceLateCharge In Me
            If itm.ID <> 0 Then
                Delete(itm)
            End If
        Next

        Clear()

        SubmitChanges(db)
    End Sub

    Public Overrides Sub Save()
        ' With no target invoice there is nothing to attach rows to, so nothing is inserted or
        ' submitted, including deletions queued by a recalculation.
        If InvoiceID <> 0 Then
            For Each itm As InvoiceLateCharge In Me
                ' Only new rows (ID 0) are inserted; stored rows are not inserted again.
                If itm.ID = 0 Then
                    db.tblInvoiceLateCharges.InsertOnSubmit(itm.DataSource)
                End If
            Next
            SubmitChanges(db)
        End If
    End Sub

    ''' <summary>
    ''' Submits every pending change on the context, not just this item, so deletions queued earlier
    ''' go through here as well.
    ''' </summary>
    Public Overrides Sub Save(itm As InvoiceLateCharge)
        If itm.ID = 0 Then
            db.tblInvoiceLateCharges.InsertOnSubmit(itm.DataSource)
        End If

        SubmitChanges(db)
    End Sub


    ''' <summary>
    ''' Charges must be built from an overdue invoice through GetLateCalcsForInvoice, so a blank
    ''' item is refused.
    ''' </summary>
    <Obsolete>
    Public Overrides Function AddNew() As InvoiceLateCharge
        Throw New NotImplementedException("Do not use this for invoice late charges")
    End Function

    ''' <summary>
    ''' Returns the late-fee total for AssessDate and leaves the list holding the new charges. When
    ''' charges are disabled or a recent fee exists, it returns 0 with the list empty and the old
    ''' rows still queued for deletion.
    ''' </summary>
    Public Function ReCalculateInvoicesLateCharges(AssessDate As Date) As Double
        ' mark everything for deletion and then if must have late charges add them back in
        For Each lateCharge In Me
            If lateCharge.ID <> 0 Then
                Delete(lateCharge)
            End If
        Next

        Clear()
        ' Resetting flat-fee state here means a disabled contact falls through to the final
        ' return, which sums an empty list and yields 0.
        Me.FlatFeeAmount = 0
        Me.IsFlatFeeCalculated = False

        ' Enable source 1 (the default) turns charges on regardless of the contact's own flag;
        ' source 2 defers to the contact's fldLateChargeEnable, which defaults to True.
        If LateChargeEnableSource(ContactID) = 1 OrElse (LateChargeEnableSource(ContactID) = 2 AndAlso ContactLateChargeEnable(ContactID)) Then ' are there any changes
            If HasRecentLateFee(AssessDate) Then    ' if none are due do not do anything
                Return 0
            End If

            Dim calcs As List(Of InvoiceLateCharge)
            ' The Using block disposes the invoice list once charges are built; each charge keeps
            ' the values it copied into its own row.
            Using im = GetLateInvoices(ContactID, AssessDate)
                calcs = GetLateCalcsForInvoice(AssessDate, im)
                AddRange(calcs)
            End Using

            If Me.Any() Then
                ' AndAlso binds tighter than OrElse, so this reads as (company source and company
                ' type 1) or (contact source and contact type 1). A contact type of 3 arrives here
                ' as 1; a company type of 3 matches neither branch and reaches the final return.
                If LateChargeSource(ContactID) = 1 AndAlso MyCompany.Cache(CompanyID).MyCompany1.LateChargeType = 1 OrElse LateChargeSource(ContactID) = 2 AndAlso ContactLateChargeType(ContactID) = 1 Then
                    Me.IsFlatFeeCalculated = False
                    ' The minimum is looked up through the contact's company rather than the
                    ' CompanyID field.
                    Dim minLF = MyCompany.Cache(Utility.GetContactCompanyID(ContactID)).MyCompany2.MinimumLateFeeAmount

                    ' if the minimum late fee has been set over null and the total late fees are above zero but under the minimum then bump
                    ' the amount to the minimum
                    If Me.TotalLateFees > 0 AndAlso Me.TotalLateFees < minLF Then
                        ' Example: charges of 2.00 and 3.00 with a minimum of 10 are scaled by
                        ' their shares (0.4 and 0.6) to 4.00 and 6.00.
                        Me.AdjustLateChargesToAmount(minLF)
                    End If
                    Return Me.TotalLateFees
                ElseIf LateChargeSource(ContactID) = 1 AndAlso MyCompany.Cache(CompanyID).MyCompany1.LateChargeType = 2 OrElse LateChargeSource(ContactID) = 2 AndAlso ContactLateChargeType(ContactID) = 2 Then
                    ' IsFlatFeeCalculated is set first so that AdjustLateChargesToAmount takes its
                    ' flat branch: every row amount is zeroed and the rows are kept, then the real
                    ' flat fee replaces the 0.
                    Me.IsFlatFeeCalculated = True
                    Me.AdjustLateChargesToAmount(0)
                    Me.FlatFeeAmount = GetLateFeeFlatRateAmount()

                    Return Me.FlatFeeAmount
                End If
            Else
                ' No overdue invoice produced a charge, so flat-fee state is cleared and the sum
                ' of the empty list (0) is returned.
                Me.FlatFeeAmount = 0
                Me.IsFlatFeeCalculated = False
            End If
        End If

        Return Me.TotalLateFees
    End Function

    ''' <summary>
    ''' Redistributes the charges so they total amount. In flat mode, or with no rows, each row is
    ''' zeroed and amount becomes the flat fee. Otherwise each row is scaled by its share of the
    ''' current total.
    ''' </summary>
    Sub AdjustLateChargesToAmount(amount As Double)
        If Me.IsFlatFeeCalculated OrElse Me.Count = 0 Then
            For Each x As InvoiceLateCharge In Me
                x.LateFeeAmount = 0
            Next

            IsFlatFeeCalculated = True
            Me.FlatFeeAmount = amount
        Else
            ' The starting total is captured before the loop because TotalLateFees changes as rows
            ' are overwritten.
            Dim start = Me.TotalLateFees

            For Each lc As InvoiceLateCharge In Me
                Dim percent As Double = 0

                ' When every row is 0, the rows share equally: with 3 rows and an amount of 10,
                ' each row gets 3.33.
                If start = 0 Then
                    percent = (1 / Me.Count)
                Else

                    percent = lc.LateFeeAmount / start

                End If

                lc.LateFeeAmount = Math.Round(amount * percent, 2)
            Next

            Dim newTotal = Me.TotalLateFees

            ' The rounding remainder goes to the last row. In the example above, 3 × 3.33 = 9.99,
            ' so the last row gets +0.01 and becomes 3.34.
            If newTotal <> amount Then
                With Me.Last
                    .LateFeeAmount += Math.Round(amount - newTotal, 2)
                End With
            End If
        End If
    End Sub

    ''' <summary>
    ''' In flat mode the row amounts are ignored and the stored flat fee is returned; otherwise the
    ''' rows are summed and rounded to 2 decimals.
    ''' </summary>
    ReadOnly Property TotalLateFees As Double
        Get
            If IsFlatFeeCalculated Then
                Return FlatFeeAmount
            Else
                Return Math.Round((Aggregate x In Me Into Sum(x.LateFeeAmount)), 2)
            End If
        End Get
    End Property

    ''' <summary>
    ''' Builds one charge per late invoice using a rate looked up once. Each charge's InvoiceID is
    ''' this manager's invoice, the one carrying the fee, while LateInvoiceID is the overdue
    ''' invoice.
    ''' </summary>
    Public Function GetLateCalcsForInvoice(AssessDate As Date, im As InvoiceManager) As List(Of InvoiceLateCharge)
        Dim invoiceLateCharges As New List(Of InvoiceLateCharge)

        Dim accrualRate = GetLateFeeInterestRate(ContactID)

        For Each i In im
            If IsInvoiceLate(i, AssessDate) Then
                Dim ilc As New InvoiceLateCharge(i, accrualRate, GetGracePeriodValue, GetGracePeriodUnit, GetInterestPeriodValue, GetInterestPeriodUnit)

                ' InvoiceContactID and LateFeeAssessDate must be set before the calculation
                ' because DaysLate and DaysSinceLastCharge read them.
                ilc.InvoiceID = InvoiceID
                ilc.InvoiceContactID = ContactID
                ilc.LateFeeAssessDate = AssessDate
                ilc.CalculateAnnualLateFeeAmount()

                ' Charges with neither a positive balance nor a fee are disposed, so invoices that
                ' are fully paid or in credit add nothing.
                If ilc.LateInvoiceChargeableAmount > 0 OrElse ilc.LateFeeAmount > 0 Then
                    invoiceLateCharges.Add(ilc)
                Else
                    ilc.Dispose()
                End If
            End If
        Next

        Return invoiceLateCharges
    End Function

    ''' <summary>
    ''' Keeps only the contact's invoices whose status lies from Final to Partial_Paid inclusive,
    ''' dated on or before the assess date, other than this invoice and not credit memos.
    ''' </summary>
    Overridable Function GetLateInvoices(_contactId As Integer, _assessDate As Date) As InvoiceManager
        Dim im As New InvoiceManager(_contactId)

        im.RemoveAll(Function(i) i.InvoiceStatus < InvoiceManager.InvoiceStatus.Final OrElse ' remove any invoice that is not posted
                        i.InvoiceStatus > InvoiceManager.InvoiceStatus.Partial_Paid OrElse
                        i.InvoiceDate > _assessDate OrElse      ' remove any invoice in the future
                        i.InvoiceID = InvoiceID OrElse          ' remove self from list
                        i.IsCreditMemo)                         ' don't accrue credit memos

        Return im
    End Function

    ''' <summary>
    ''' The flat fee comes from the contact record when the type source is 2, and otherwise from the
    ''' company cache.
    ''' </summary>
    Private Function GetLateFeeFlatRateAmount() As Double
        Dim FlatRateAmount As Double

        If LateChargeSource(ContactID) = 2 Then
            FlatRateAmount = Utility.nz(Utility.DLookup("fldLateChargeFlatFee", "tblContacts", "fldContactID = " & ContactID), 0)
        Else
            FlatRateAmount = Convert.ToDouble(MyCompany.Cache(CompanyID).MyCompany1.LateChargeFlatFee)
        End If

        Return FlatRateAmount
    End Function

    ''' <summary>
    ''' An invoice is late once AssessDate is at least one day past its grace end. Example: dated
    ''' Jan 1 with 30 grace days, the test date is Feb 1. Dated Jan 15 with 1 grace month, it is Feb
    ''' 16. The grace unit always comes from the company, while the value may come from the contact.
    ''' </summary>
    Private Function IsInvoiceLate(i As Invoice, AssessDate As Date) As Boolean
        Dim invDate, testDate As Date
        If GetGracePeriodUnit() = InvoiceLateCharge.Unit.Days Then
            invDate = i.InvoiceDate
            testDate = invDate.AddDays(GetGracePeriodValue() + 1)
        Else
            invDate = i.InvoiceDate
            invDate = invDate.AddMonths(GetGracePeriodValue)
            testDate = invDate.AddDays(1)
        End If

        Return testDate <= AssessDate
    End Function

    Function GetGracePeriodUnit() As InvoiceLateCharge.Unit
        Return MyCompany.Cache(CompanyID).MyCompany2.LateFeeGracePeriodUnit
    End Function

    ''' <summary>
    ''' Source 1 (the default) uses the company's grace period; any other value uses the contact's.
    ''' </summary>
    Function GetGracePeriodValue() As Integer
        If ContactGracePeriodSource(ContactID) = 1 Then
            Return MyCompany.Cache(CompanyID).MyCompany2.LateFeeGracePeriod
        Else
            Return ContactGracePeriodValue(ContactID)
        End If
    End Function

    Function GetInterestPeriodUnit() As Integer
        Return MyCompany.Cache(CompanyID).MyCompany2.LateFeeInterestPeriodUnit
    End Function

    Function GetInterestPeriodValue() As Integer
        If ContactInterestPeriodSource(ContactID) = 1 Then
            Return MyCompany.Cache(CompanyID).MyCompany2.LateFeeInterestPeriod
        Else
            Return ContactInterestPeriodValue(ContactID)
        End If
    End Function

    ''' <summary>
    ''' Looks for another invoice of this contact flagged fldHasLateCharge and dated from testDate
    ''' to AssessDate inclusive. EveryThirty starts the window on the first of the assess month (Mar
    ''' 20 gives Mar 1). PeriodDays goes back the interval in days (30 days from Mar 20 gives Feb
    ''' 18).
    ''' </summary>
    Private Function HasRecentLateFee(AssessDate As Date) As Boolean
        Dim sql As String
        Dim testDate As Date
        ' Source 1 (the default) uses the company option. Otherwise the contact's option and day
        ' count are used, with the company values as the defaults passed.
        If Utility.nz(Utility.DLookup("LateFeeDoNotCalcOptionSource", "ContactInformation", "ContactID = " & Me.ContactID), 1) = 1 Then
            Select Case MyCompany.Cache(CompanyID).MyCompany2.NewLateFeeDoNotCalcOption
                Case otsLateFeeDoNotCalcOption.EveryThirty
                    testDate = New Date(AssessDate.Year, AssessDate.Month, 1)
                Case otsLateFeeDoNotCalcOption.PeriodDays
                    testDate = AssessDate.AddDays(MyCompany.Cache(CompanyID).MyCompany1.LateChargeInterval * -1)
            End Select
        Else
            Select Case Utility.nz(Utility.DLookup("LateFeeDoNotCalcOption", "ContactInformation", "ContactID = " & Me.ContactID), MyCompany.Cache(CompanyID).MyCompany2.NewLateFeeDoNotCalcOption)
                Case otsLateFeeDoNotCalcOption.EveryThirty
                    testDate = New Date(AssessDate.Year, AssessDate.Month, 1)
                Case otsLateFeeDoNotCalcOption.PeriodDays
                    testDate = AssessDate.AddDays(Utility.nz(Utility.DLookup("LateFeeDoNotCalcDays", "ContactInformation", "ContactID = " & Me.ContactID), MyCompany.Cache(CompanyID).MyCompany1.LateChargeInterval) * -1)
            End Select
        End If
        sql = "fldInvoiceContactID = " & ContactID & " And fldHasLateCharge = 1 " &
              "And fldInvoiceDate >= '" & testDate.ToString("MM-dd-yyyy HH:mm:ss") & "' and fldInvoiceDate <= '" & AssessDate.ToString("MM-dd-yyyy HH:mm:ss") & "'"
        ' The invoice being calculated is excluded so that its own late-charge flag does not block
        ' its recalculation.
        If InvoiceID > 0 Then
            sql = sql & " and fldinvoiceid <> " & InvoiceID
        End If

        Return Utility.nz(Utility.DCount("fldInvoiceID", "tblInvoice", sql), 0) > 0
    End Function

    ''' <summary>
    ''' Type 1 reads the plain interest-rate field and type 3 reads the monthly rate; any other type
    ''' yields 0. Contact types pass through ContactLateChargeType first.
    ''' </summary>
    Private Function GetLateFeeInterestRate(contactID) As Double
        If LateChargeSource(contactID) = 2 Then
            If ContactLateChargeType(contactID) = 1 Then
                Return Utility.nz(Utility.DLookup("fldLateChargeInterestRate", "tblContacts", "fldContactId = " & contactID), 0)
            ElseIf ContactLateChargeType(contactID) = 3 Then
                Return Utility.nz(Utility.DLookup("MonthlyInterestRate", "ContactInformation", "contactID = " & contactID), 0)
            Else
                Return 0
            End If
        Else
            If MyCompany.Cache(CompanyID).MyCompany1.LateChargeType = 1 Then
                Return MyCompany.Cache(CompanyID).MyCompany1.LateChargeInterestRate
            ElseIf MyCompany.Cache(CompanyID).MyCompany1.LateChargeType = 3 Then
                Return MyCompany.Cache(CompanyID).MyCompany2.MonthlyInterestRate
            Else
                Return 0
            End If
        End If
    End Function

    ''' <summary>
    ''' A value of 1 (the default) means the company setting applies and 2 means the contact's, as
    ''' tested by the callers.
    ''' </summary>
    Private Function LateChargeEnableSource(ContactID As Integer) As Integer
        Return Utility.nz(Utility.DLookup("fldLateChargeEnableSource", "tblContacts", "fldContactID = @p0", New Data.SqlClient.SqlParameter("@p0", ContactID)), 1)
    End Function

    Private Function ContactLateChargeEnable(ContactID As Integer) As Boolean
        Return Utility.nz(Utility.DLookup("fldLateChargeEnable", "tblContacts", "fldContactID = @p0", New Data.SqlClient.SqlParameter("@p0", ContactID)), True)
    End Function

    Private Function LateChargeSource(ContactID As Integer) As Integer
        Return Utility.nz(Utility.DLookup("fldLateChargeTypeSource", "tblContacts", "fldContactID = @p0", New Data.SqlClient.SqlParameter("@p0", ContactID)), 1)
    End Function

    Private Function ContactLateChargeType(ContactID) As Integer
        Dim ct = Utility.nz(Utility.DLookup("fldLateChargeType", "tblContacts", "fldContactID = @p0", New Data.SqlClient.SqlParameter("@p0", ContactID)), 1)
        ' As a result, every contact-level rate lookup behaves as type 1.
        If ct = 3 Then ct = 1 ' monthly interest is only allowed on companies not on contacts 
        Return ct
    End Function

    Function ContactGracePeriodSource(contactID As Integer) As Integer
        Return Utility.nz(Utility.DLookup("LateFeeGracePeriodSource", "ContactInformation", "ContactID = @p0", New Data.SqlClient.SqlParameter("@p0", contactID)), 1)
    End Function

    Private Function ContactGracePeriodValue(contactID As Integer) As Integer
        Return Utility.nz(Utility.DLookup("LateFeeGracePeriod", "ContactInformation", "ContactID = @p0", New Data.SqlClient.SqlParameter("@p0", contactID)), 0)
    End Function

    Private Function ContactInterestPeriodSource(contactID As Integer) As Integer
        Return Utility.nz(Utility.DLookup("LateFeeInterestPeriodSoruce", "ContactInformation", "ContactID = @p0", New Data.SqlClient.SqlParameter("@p0", contactID)), 1)
    End Function

    Private Function ContactInterestPeriodValue(contactID As Integer) As Integer
        Return Utility.nz(Utility.DLookup("LateFeeInterestPeriod", "ContactInformation", "ContactID = @p0", New Data.SqlClient.SqlParameter("@p0", contactID)), 0)
    End Function

    ''' <summary>
    ''' InvoiceID 0 means no target invoice yet. IsFlatFeeCalculated switches TotalLateFees between
    ''' the flat amount and the sum of the rows.
    ''' </summary>
    Public InvoiceID As Integer
    Public ContactID As Integer
    Private CompanyID As Integer
    Public IsFlatFeeCalculated As Boolean = False
    Private FlatFeeAmount As Double

End Class

''' <summary>
''' Wraps one tblInvoiceLateCharge row; each property reads or writes that row directly.
''' </summary>
Public Class InvoiceLateCharge : Inherits ManagedDTO

    Public Enum Unit
        Days = 0
        Months
    End Enum

    ''' <summary>
    ''' Creates a charge for one overdue invoice. gracePeriodDays holds the grace value in whichever
    ''' unit gracePeriodUnit gives.
    ''' </summary>
    Sub New(invoice As Invoice, LateFeeInterestRate As Double, gracePeriodDays As Integer, gracePeriodUnit As Integer, LateFeeInterestPeriodValue As Integer, LateFeeInterestPeriodUnit As Integer)
        ' Initialize new DTO
        tbl = New tblInvoiceLateCharge
        LateInvoiceID = invoice.InvoiceID
        LateInvoiceNumber = invoice.InvoiceNumber
        LateInvoiceDate = invoice.InvoiceDate
        ' Example: an amount of 1000, a discount of 0 and payments of 400 give 600. When the
        ' company allows interest on interest, the finance charge is added, so a finance charge of
        ' 12 gives 612.
        LateInvoiceChargeableAmount = GetInvoiceBalanceExcludingLateFees(invoice) + If(MyCompany.Cache(invoice.ContactCompanyID).MyCompany1.LateChargeInterestOnInterest, invoice.FinanceChargeAmount, 0)
        GracePeriodValue = gracePeriodDays
        Me.GracePeriodUnit = gracePeriodUnit
        Me.LateFeeInterestPeriodValue = LateFeeInterestPeriodValue
        Me.LateFeeInterestPeriodUnit = LateFeeInterestPeriodUnit
        Me.LateFeeInterestRate = LateFeeInterestRate
    End Sub

    ''' <summary>
    ''' Wraps a stored row, as the manager does when loading an invoice's charges.
    ''' </summary>
    Sub New(tbl As tblInvoiceLateCharge)
        Me.tbl = tbl
    End Sub

    Private tbl As tblInvoiceLateCharge

    Property ID As Integer
        Get
            Return tbl.ID
        End Get
        Set(ByVal Value As Integer)
            tbl.ID = Value
        End Set
    End Property

    Property InvoiceID As Integer
        Get
            Return tbl.InvoiceID
        End Get
        Set(ByVal Value As Integer)
            tbl.InvoiceID = Value
        End Set
    End Property

    Property InvoiceContactID As Integer
        Get
            Return tbl.InvoiceContactID
        End Get
        Set(value As Integer)
            tbl.InvoiceContactID = value
        End Set
    End Property

    Property LateFeeAmount As Double
        Get
            Return tbl.LateFeeAmount
        End Get
        Set(ByVal Value As Double)
            tbl.LateFeeAmount = Value
        End Set
    End Property

    Property LateFeeAssessDate As Date
        Get
            Return tbl.LateFeeAssessDate
        End Get
        Set(value As Date)
            tbl.LateFeeAssessDate = value
        End Set
    End Property

    Property LateFeeInterestRate As Double
        Get
            Return tbl.LateFeeInterestRate
        End Get
        Set(value As Double)
            tbl.LateFeeInterestRate = value
        End Set
    End Property

    Property LateInvoiceID As Integer
        Get
            Return tbl.LateInvoiceID
        End Get
        Set(ByVal Value As Integer)
            tbl.LateInvoiceID = Value
        End Set
    End Property

    Property LateInvoiceNumber As Integer
        Get
            Return tbl.LateInvoiceNumber
        End Get
        Set(ByVal Value As Integer)
            tbl.LateInvoiceNumber = Value
        End Set
    End Property

    Property LateInvoiceChargeableAmount As Double
        Get
            Return tbl.LateInvoiceChargeableAmount
        End Get
        Set(ByVal Value As Double)
            tbl.LateInvoiceChargeableAmount = Value
        End Set
    End Property

    Property LateInvoiceDate As DateTime
        Get
            Return tbl.LateInvoiceDate
        End Get
        Set(ByVal Value As DateTime)
            tbl.LateInvoiceDate = Value
        End Set
    End Property

    Property GracePeriodValue As Integer
        Get
            Return tbl.GracePeriodValue
        End Get
        Set(ByVal Value As Integer)
            tbl.GracePeriodValue = Value
        End Set
    End Property

    Property GracePeriodUnit As Integer
        Get
            Return tbl.GracePeriodUnit
        End Get
        Set(ByVal Value As Integer)
            tbl.GracePeriodUnit = Value
        End Set
    End Property

    Property LateFeeInterestPeriodValue As Integer
        Get
            ' Rows stored without an interest period fall back to the grace period value; the unit
            ' property below does the same.
            If Not tbl.LateFeeInterestPeriod.HasValue Then
                Return tbl.GracePeriodValue
            Else
                Return tbl.LateFeeInterestPeriod
            End If
        End Get
        Set(ByVal Value As Integer)
            tbl.LateFeeInterestPeriod = Value
        End Set
    End Property

    Property LateFeeInterestPeriodUnit As Integer
        Get
            If Not tbl.LateFeeInterestPeriodUnit.HasValue Then
                Return tbl.GracePeriodUnit
            Else
                Return tbl.LateFeeInterestPeriodUnit
            End If
        End Get
        Set(ByVal Value As Integer)
            tbl.LateFeeInterestPeriodUnit = Value
        End Set
    End Property

    ''' <summary>
    ''' The grace end date: the invoice date plus the grace period in its unit.
    ''' </summary>
    Public ReadOnly Property LateInvoiceLateDate As Date
        Get
            If GracePeriodUnit = Unit.Months Then
                Return LateInvoiceDate.AddMonths(GracePeriodValue)
            Else
                Return LateInvoiceDate.AddDays(GracePeriodValue)
            End If
        End Get
    End Property

    ''' <summary>
    ''' The invoice date plus the interest period; DaysLate counts from this date.
    ''' </summary>
    Public ReadOnly Property DaysLateDate As Date
        Get
            If LateFeeInterestPeriodUnit = Unit.Months Then
                Return LateInvoiceDate.AddMonths(LateFeeInterestPeriodValue)
            Else
                Return LateInvoiceDate.AddDays(LateFeeInterestPeriodValue)
            End If
        End Get
    End Property

    ''' <summary>
    ''' First tries the latest earlier assessment of this same late invoice recorded on a different
    ''' invoice. Failing that, it takes the latest date of another late-charged invoice of the
    ''' contact strictly between the grace end and the assess date.
    ''' </summary>
    Public Function GetInvoiceLastChargeDate()
        Dim lcDate, invDate As Object

        lcDate = Utility.DLookup("max(LateFeeAssessDate)", "tblInvoiceLateCharge", $"LateInvoiceID = {LateInvoiceID} and InvoiceID <> {InvoiceID} and LateFeeAssessDate < '{Utility.ToSQLLongDateFormat(LateFeeAssessDate)}'")

        If lcDate Is DBNull.Value Then
            invDate = Utility.DLookup("max(fldInvoiceDate)", "tblInvoice", $"fldInvoiceContactID = {InvoiceContactID} and fldHasLateCharge = 1 And fldInvoiceID <> {InvoiceID} and fldInvoiceDate > '{Utility.ToSQLLongDateFormat(LateInvoiceLateDate)}' and fldInvoiceDate < '{Utility.ToSQLLongDateFormat(LateFeeAssessDate)}'")
        Else
            invDate = lcDate
        End If

        Return invDate
    End Function

    Public ReadOnly Property DaysLate As Integer
        Get
            ' Days from DaysLateDate to the assess date, capped by the company's MaxLateFeeDays
            ' when that is positive; the result is negative if assessed before DaysLateDate.
            Dim value = DateDiff(DateInterval.Day, DaysLateDate, LateFeeAssessDate)
            Dim maxDays = MyCompany.Cache(Utility.GetContactCompanyID(InvoiceContactID)).MyCompany2.MaxLateFeeDays

            If maxDays > 0 AndAlso value > maxDays Then
                value = maxDays
            End If

            Return value
        End Get
    End Property

    Public ReadOnly Property DaysSinceLastCharge As Integer
        Get
            Dim lcDate = GetInvoiceLastChargeDate()

            ' A result of 0 means no earlier charge, which CalculateAnnualLateFeeAmount reads as
            ' "bill the full DaysLate".
            If lcDate Is DBNull.Value OrElse lcDate Is Nothing Then
                Return 0
            Else
                Dim value = DateDiff(DateInterval.Day, CDate(lcDate), LateFeeAssessDate)
                Dim maxDays = MyCompany.Cache(Utility.GetContactCompanyID(InvoiceContactID)).MyCompany2.MaxLateFeeDays

                If maxDays > 0 AndAlso value > maxDays Then
                    value = maxDays
                End If

                Return value
            End If
        End Get
    End Property

    ''' <summary>
    ''' The identity is ID, which stays 0 until the row is inserted.
    ''' </summary>
    Public Overrides ReadOnly Property Identity As Integer
        Get
            Return ID
        End Get
    End Property

    ''' <summary>
    ''' Exposes the raw row so the manager can pass it to InsertOnSubmit and DeleteOnSubmit.
    ''' </summary>
    Public Overrides Property DataSource As Object
        Get
            Return tbl
        End Get
        Set(value As Object)
            tbl = value
        End Set
    End Property

    Private Function GetInvoiceBalanceExcludingLateFees(Invoice As Invoice) As Double
        Return Invoice.Amount + Invoice.Discount - Invoice.AppliedPaymentsAmount
    End Function

    Sub CalculateAnnualLateFeeAmount()
        ' The days billed are the days since the last charge, or DaysLate when there is no earlier
        ' charge.
        Dim DaysLateSinceLastCharge = DaysSinceLastCharge
        If DaysLateSinceLastCharge = 0 Then
            DaysLateSinceLastCharge = DaysLate
        End If

        ' The billed days never exceed DaysLate, so an old prior charge cannot bill more days than
        ' the invoice has been late.
        If DaysLate < DaysLateSinceLastCharge Then
            DaysLateSinceLastCharge = DaysLate
        End If

        ' changed assessing late fees to a simple interest calculation from compound interest behavior
        ' normally daily interest is calculated as an annual interest divided by the number of days assumed in a year
        ' if the payment term is based on 30 days / month then you would expect the period to be constant based on 30 days / month
        ' but in our case the rate is usually fixed on a 365 day year. so we apply the same interest rate but do not consider skipping
        ' interest periods and do not apply any interest on interst
        If DaysLateSinceLastCharge > 0 Then
            ' Example: 30 days × 600 × 0.18 / 365 = 8.8767, rounded to 8.88.
            Dim FeeAmount = Math.Round(DaysLateSinceLastCharge * Me.LateInvoiceChargeableAmount * Me.LateFeeInterestRate / 365, 2)
            LateFeeAmount = FeeAmount
        Else
            LateFeeAmount = 0
        End If
    End Sub

    ''' <summary>
    ''' Only drops the reference to the row; the row itself is untouched.
    ''' </summary>
    Protected Overrides Sub Dispose(disposing As Boolean)
        tbl = Nothing
    End Sub

    Overrides Function ToString() As String
        Return $"{ID}: InvoiceNumer:{LateInvoiceNumber} FEE:${LateFeeAmount}"
    End Function
End Class
