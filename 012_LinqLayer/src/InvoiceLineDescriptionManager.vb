Partial Public Class InvoiceLineDescriptionManager
    Implements IDisposable

    ''' <summary>
    ''' One data context serves every query in the class. It is opened when the instance is built
    ''' and released only through Dispose, so callers should wrap the manager in a Using block.
    ''' </summary>
    Private db As New PelriNorDataContext(Utility.GetSQLConnectionString(120))
    ''' <summary>
    ''' The constructor fixes this value, and every call to GetLineDetail and GetLineTotal branches
    ''' on it, so one instance serves a single invoice type.
    ''' </summary>
    Dim InvType As InvoiceManager.InvoiceType

    Sub New(ByVal InvoiceType As InvoiceManager.InvoiceType)
        InvType = InvoiceType
    End Sub

    ''' <summary>
    ''' Returns line key to description text for the invoice. The keys match those GetLineTotal
    ''' returns for the same type, so a caller can pair each description with its amount by key.
    ''' </summary>
    Function GetLineDetail(ByVal InvoiceID As Integer) As Dictionary(Of Integer, String)
        Select Case InvType
            Case InvoiceManager.InvoiceType.Date_Invoice
                Return GetDateLineDetail(InvoiceID)
            Case InvoiceManager.InvoiceType.Department_Invoice
                Return GetDepartmentLineDetail(InvoiceID)
            Case InvoiceManager.InvoiceType.Group_Invoice
                Return GetGroupLineDetail(InvoiceID)
            Case InvoiceManager.InvoiceType.Legal_Invoice
                Return GetLegalLineDetail(InvoiceID)
            Case InvoiceManager.InvoiceType.Project_Invoice
                Return GetProjectLineDetail(InvoiceID)
            Case InvoiceManager.InvoiceType.Staff_Invoice
                Return GetStaffLineDetail(InvoiceID)
            Case InvoiceManager.InvoiceType.WorkCode_Invoice
                Return GetWorkCodeLineDetail(InvoiceID)

            ' Any type not listed above falls to a one-line result keyed 1, built from the invoice
            ' header row.
            Case Else
                Return GetSummaryLineDetail(InvoiceID)
        End Select

    End Function

    ''' <summary>
    ''' Mirrors GetLineDetail branch for branch. A new invoice type must be added to both selects,
    ''' or its descriptions and totals will come from different sources.
    ''' </summary>
    Function GetLineTotal(ByVal InvoiceID As Integer) As Dictionary(Of Integer, Double)
        Select Case InvType
            Case InvoiceManager.InvoiceType.Date_Invoice
                Return GetDateLineTotal(InvoiceID)
            Case InvoiceManager.InvoiceType.Department_Invoice
                Return GetDepartmentLineTotal(InvoiceID)
            Case InvoiceManager.InvoiceType.Group_Invoice
                Return GetGroupLineTotal(InvoiceID)
            Case InvoiceManager.InvoiceType.Legal_Invoice
                Return GetLegalLineTotal(InvoiceID)
            Case InvoiceManager.InvoiceType.Project_Invoice
                Return GetProjectLineTotal(InvoiceID)
            Case InvoiceManager.InvoiceType.Staff_Invoice
                Return GetStaffLineTotal(InvoiceID)
            Case InvoiceManager.InvoiceType.WorkCode_Invoice
                Return GetWorkCodeLineTotal(InvoiceID)

            Case Else
                Return GetSummaryLineTotal(InvoiceID)
        End Select
    End Function
#Region "GetWorkCodeLineDetail"

    Private Function GetWorkCodeLineDetail(ByVal InvoiceID As Integer) As Dictionary(Of Integer, String)
        Dim l As New Dictionary(Of Integer, String)
        ' The query is deferred and runs only when the For Each enumerates it, so each Detail and
        ' Total pair reads the table twice.
        Dim lst = (From x In db.tblInvoiceWorkCodeDescriptions
                   Where x.fldIWCDInvoiceID = InvoiceID)
        For Each x In lst
            ' Dictionary.Add throws on a repeated key, so this relies on fldID being distinct
            ' across the matched rows.
            l.Add(x.fldID, nz(x.fldIWCDDescription, ""))
        Next
        Return l
    End Function
    Private Function GetWorkCodeLineTotal(ByVal InvoiceID As Integer) As Dictionary(Of Integer, Double)
        Dim l As New Dictionary(Of Integer, Double)
        Dim lst = (From x In db.tblInvoiceWorkCodeDescriptions
                   Where x.fldIWCDInvoiceID = InvoiceID)

        For Each x In lst
            ' Work-code lines take TotalBillableDollars, while the staff, group, project and
            ' department totals take an override column.
            l.Add(x.fldID, nz(x.TotalBillableDollars, 0D))
        Next
        Return l
    End Function
#End Region
#Region "GetStaffLineDetail"
    Private Function GetStaffLineDetail(ByVal InvoiceID As Integer) As Dictionary(Of Integer, String)
        Dim l As New Dictionary(Of Integer, String)
        Dim lst = (From x In db.tblInvoiceStaffDescriptions
                   Where x.fldInvoiceID = InvoiceID)
        For Each x In lst
            ' Staff lines are keyed by the staff description row ID, the same key
            ' GetStaffLineTotal uses.
            l.Add(x.fldInvoiceStaffDescriptionID, nz(x.fldStaffDescription, ""))
        Next
        Return l
    End Function
    Private Function GetStaffLineTotal(ByVal InvoiceID As Integer) As Dictionary(Of Integer, Double)
        Dim l As New Dictionary(Of Integer, Double)
        Dim lst = (From x In db.tblInvoiceStaffDescriptions
                   Where x.fldInvoiceID = InvoiceID)

        For Each x In lst
            ' The staff total is the override value stored on the description row; no underlying
            ' time is summed here.
            l.Add(x.fldInvoiceStaffDescriptionID, nz(x.fldStaffOverride, 0D))
        Next
        Return l
    End Function
#End Region
#Region "GetGroupLineDetail"
    Private Function GetGroupLineDetail(ByVal InvoiceID As Integer) As Dictionary(Of Integer, String)
        Dim l As New Dictionary(Of Integer, String)
        Dim lst = (From x In db.tblInvoiceGroupDescriptions
                   Where x.fldInvoiceID = InvoiceID)
        For Each x In lst
            l.Add(x.fldInvoiceGroupDescriptionID, nz(x.fldGroupDescription, ""))
        Next
        Return l
    End Function
    Private Function GetGroupLineTotal(ByVal InvoiceID As Integer) As Dictionary(Of Integer, Double)
        Dim l As New Dictionary(Of Integer, Double)
        Dim lst = (From x In db.tblInvoiceGroupDescriptions
                   Where x.fldInvoiceID = InvoiceID)

        For Each x In lst
            ' As with staff, the group amount is the override column of the description row.
            l.Add(x.fldInvoiceGroupDescriptionID, nz(x.fldGroupOverride, 0D))
        Next
        Return l
    End Function
#End Region
#Region "GetProjectLineDetail"
    Private Function GetProjectLineDetail(ByVal InvoiceID As Integer) As Dictionary(Of Integer, String)
        Dim l As New Dictionary(Of Integer, String)
        Dim lst = (From x In db.tblInvoiceProjectDescriptions
                   Where x.fldInvoiceID = InvoiceID)
        For Each x In lst
            l.Add(x.fldInvoiceProjectDescriptionID, nz(x.fldInvoiceProjectDescription, ""))
        Next
        Return l
    End Function
    Private Function GetProjectLineTotal(ByVal InvoiceID As Integer) As Dictionary(Of Integer, Double)
        Dim l As New Dictionary(Of Integer, Double)
        Dim lst = (From x In db.tblInvoiceProjectDescriptions
                   Where x.fldInvoiceID = InvoiceID)

        For Each x In lst
            ' Project totals likewise come from the override column, keyed by the project
            ' description row ID.
            l.Add(x.fldInvoiceProjectDescriptionID, nz(x.fldProjectOverride, 0D))
        Next
        Return l
    End Function
#End Region
#Region "GetDepartmentLineDetail"

    Private Function GetDepartmentLineDetail(ByVal InvoiceID As Integer) As Dictionary(Of Integer, String)
        Dim l As New Dictionary(Of Integer, String)
        Dim lst = (From x In db.tblInvoiceDepartmentDescriptions
                   Where x.fldInvoiceID = InvoiceID)
        For Each x In lst
            ' Department lines are keyed by the department description row ID, shared with
            ' GetDepartmentLineTotal.
            l.Add(x.fldInvoiceDepartmentDescriptionID, nz(x.fldDepartmentDescription, ""))
        Next
        Return l
    End Function
    Private Function GetDepartmentLineTotal(ByVal InvoiceID As Integer) As Dictionary(Of Integer, Double)
        Dim l As New Dictionary(Of Integer, Double)
        Dim lst = (From x In db.tblInvoiceDepartmentDescriptions
                   Where x.fldInvoiceID = InvoiceID)
        For Each x In lst
            l.Add(x.fldInvoiceDepartmentDescriptionID, nz(x.fldDepartmentOverride, 0D))
        Next
        Return l
    End Function
#End Region
#Region "Get Legal Line Detail"

    Private Function GetLegalLineDetail(ByVal InvoiceID As Integer) As Dictionary(Of Integer, String)
        Dim l As New Dictionary(Of Integer, String)
        ' Legal invoices read no description table. Each time card linked to the invoice is its
        ' own line, keyed by time card ID, with the time card note as its text.
        Dim lst = (From x In db.tblTimeCards
                   Where x.fldTimeCardInvoiceID = InvoiceID)
        For Each x In lst
            l.Add(x.fldTimeCardID, nz(x.fldTimeCardNote, ""))
        Next
        Return l
    End Function
    Private Function GetLegalLineTotal(ByVal InvoiceID As Integer) As Dictionary(Of Integer, Double)
        Dim l As New Dictionary(Of Integer, Double)
        Dim lst = (From x In db.tblTimeCards
                   Where x.fldTimeCardInvoiceID = InvoiceID)
        For Each x In lst
            ' The line amount is rate times time plus markup dollars. For rate 150, time 2.5 and
            ' markup 20, the line is 150 × 2.5 + 20 = 395.
            Dim Total = (nz(x.fldTimeCardBillableRate, 0.0) * nz(x.fldTimeCardBillableTime, 0.0) + nz(x.fldTimeCardMarkUpDollars, 0D))
            l.Add(x.fldTimeCardID, Total)
        Next
        Return l
    End Function
#End Region
#Region "GetDateLineDetail"
    ''' <summary>
    ''' A date-sorted invoice's lines are its Date_Invoice line items (built by
    ''' Invoice.CreateDatePartialLineItems / CreateDateFullLineItems), keyed by line item ID with
    ''' their description.
    ''' </summary>
    Private Function GetDateLineDetail(ByVal InvoiceID As Integer) As Dictionary(Of Integer, String)
        Dim l As New Dictionary(Of Integer, String)
        Dim lst = (From x In db.InvoiceLineItems
                   Where x.InvoiceID = InvoiceID AndAlso x.LineItemTypeID = InvoiceManager.InvoiceType.Date_Invoice)
        For Each x In lst
            l.Add(x.LineItemID, nz(x.Description, ""))
        Next
        Return l
    End Function
    Private Function GetDateLineTotal(ByVal InvoiceID As Integer) As Dictionary(Of Integer, Double)
        Dim l As New Dictionary(Of Integer, Double)
        Dim lst = (From x In db.InvoiceLineItems
                   Where x.InvoiceID = InvoiceID AndAlso x.LineItemTypeID = InvoiceManager.InvoiceType.Date_Invoice)
        For Each x In lst
            ' The stored Amount is taken as is; nothing here recomputes it from time or rates.
            l.Add(x.LineItemID, nz(x.Amount, 0.0))
        Next
        Return l
    End Function
#End Region
#Region "GetSummaryLineDetail"

    Private Function GetSummaryLineDetail(ByVal InvoiceID As Integer) As Dictionary(Of Integer, String)
        Dim l As New Dictionary(Of Integer, String)
        Dim lst = (From x In db.tblInvoices
                   Where x.fldInvoiceID = InvoiceID)
        Dim Description As String = ""
        ' Only the first matching row is read. With no invoice row, Description stays empty and
        ' the fallback below runs.
        For Each x In lst
            Description = nz(x.fldInvoiceBillingDesc, "")
            Exit For
        Next
        If Description = "" Then
            ' The fallback paragraph is chosen by the company of the current employee, not by
            ' anything tied to InvoiceID.
            Dim em = (From s In db.tblMyCompanyInfos
                      Where s.fldCompanyID = GetEmployeeCompanyID(GetEmployeeID()))
            For Each x In em
                Description = nz(x.fldInvoiceDefaultDescParagraph, "")
                Exit For
            Next
        End If
        ' Summary invoices always yield exactly one line with key 1, matching the single key from
        ' GetSummaryLineTotal.
        l.Add(1, Description)
        Return l
    End Function
    Private Function GetSummaryLineTotal(ByVal InvoiceID As Integer) As Dictionary(Of Integer, Double)
        Dim l As New Dictionary(Of Integer, Double)
        Dim lst = (From x In db.tblInvoices
                   Where x.fldInvoiceID = InvoiceID)
        Dim SummaryAmount As Double = 0D
        For Each x In lst
            ' Only the first row is read. When no invoice row matches, the loop never runs and the
            ' total stays 0.
            SummaryAmount = CDbl(x.fldInvoiceSummaryAmount)
            Exit For
        Next
        l.Add(1, SummaryAmount)
        Return l
    End Function
#End Region
#Region "    IDisposable Support"
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' The guard makes repeated Dispose calls harmless: the context is disposed at most once,
        ' and only on the disposing path.
        If Not Me.disposedValue Then
            If disposing Then
                db.Dispose()
            End If
        End If
        ' This is set even when disposing is False, so after such a call a later Dispose(True)
        ' does not reach db.Dispose.
        Me.disposedValue = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        ' Called after Dispose(True), so finalization is suppressed only once the context has been
        ' released.
        GC.SuppressFinalize(Me)
    End Sub
#End Region
End Class
