' Turns payments received through an external portal into local payment records and invoice
' allocations, and flags conflicts before that happens. SetPaymentInfo builds one PaymentInfo per
' portal payment. It resolves each application's portal invoice id to a local Invoice through
' GetInvoiceFromPortalID, then scores the payment with GetConflictTypes, which calls
' LinkConflictChecking and GetMatchingOTPayments to look for an existing local payment with
' identical allocations. CreateOTPayment creates and allocates a new payment,
' CreateOTPaymentAsRetainer creates an unallocated one for a given contact, and LinkPortalPayment
' stamps portal ids onto an existing payment and its allocations. Throughout, IsPortal2Payment
' decides whether Portal2ID or PortalID is compared and written.
Imports Newtonsoft.Json

Public Module PortalPaymentUtility
    ''' <summary>
    ''' A payment as received from the portal. Applications says how much of Amount goes to each
    ''' portal invoice, and IsPortal2Payment chooses which portal id column those ids are matched
    ''' against.
    ''' </summary>
    Public Class PortalPayment
        Public Property Id As Integer
        Public Property InvoiceId As Integer
        Public Property UserId As Integer
        Public Property Amount As Decimal
        Public Property Source As String
        Public Property Info As String
        Public Property CreatedAt As DateTime
        ''' <summary>
        ''' Starts as an empty list so that Any, FirstOrDefault and For Each over Applications work
        ''' on a payment that has no applications.
        ''' </summary>
        Public Property Applications As List(Of PaymentInvoiceResponse) = New List(Of PaymentInvoiceResponse)
        Public Property IsPortal2Payment As Boolean = False
    End Class
    ''' <summary>
    ''' One application of a portal payment. InvoiceId holds a portal invoice id, matched against
    ''' Invoice.PortalID or Invoice.Portal2ID rather than Invoice.InvoiceID.
    ''' </summary>
    Public Class PaymentInvoiceResponse

        Public Property Id As Integer
        Public Property PaymentId As Integer
        Public Property InvoiceId As Integer
        Public Property Amount As Decimal
    End Class
    ''' <summary>
    ''' Shape of the JSON held in PortalPayment.Info for APX sources. JsonConvert fills these
    ''' properties from the matching keys, so the names are kept as they stand.
    ''' </summary>
    Public Class APXPortalPaymentInfo
        Public Property merchant_profile_id As String
        Public Property payment_method_id As String
        Public Property transaction_history_id As String
        Public Property confirmation_number As String
        ''' <summary>
        ''' transferSurcharge and surchargeFee together decide whether CreateOTPayment writes a
        ''' surcharge note. The fee itself is copied either way.
        ''' </summary>
        Public Property transferSurcharge As Boolean
        Public Property amount As Decimal
        Public Property surchargeFee As Decimal
    End Class

    Public Enum PortalPaymentResolutions
        Create = 0
        CreateNewPaymentAsRetainer = 1
        ApplyWithRetainer = 2
        LinkPayment = 3
        MarkInvoiceFinal = 4
        Multiple = 5
        Ignore = 6
    End Enum
    ''' <summary>
    ''' Each member is a separate bit, so several conflicts combine with Or into one value. For
    ''' example, OverApplication Or NoLink gives 17, and GetFlags splits such a value back into its
    ''' members.
    ''' </summary>
    <Flags()> Public Enum PortalPaymentConflictType
        None = 0
        OverApplication = 1
        InvoiceStatus = 2
        PotentialLink = 4
        NoAppliedInvoice = 8
        NoLink = 16
        PaidInFull = 32
    End Enum

    ''' <summary>
    ''' An empty invoice list returns NoAppliedInvoice alone and skips the link check. Otherwise
    ''' each invoice adds at most one of InvoiceStatus, PaidInFull or OverApplication, tested in
    ''' that order, and then exactly one of PotentialLink or NoLink is added. Example: one invoice
    ''' in a normal status with balance 50 and an application of 80 gives OverApplication, and with
    ''' no matching payment the result is 17.
    ''' </summary>
    Function GetConflictTypes(PortalPayment As PortalPayment, OTInvoicesLinkedToPortalPayment As List(Of Invoice)) As PortalPaymentConflictType


        Dim ConflictStatuses As PortalPaymentConflictType = PortalPaymentConflictType.None

            ' Invoices in these two statuses count as a status conflict whatever their balance.
            Dim statusList As List(Of InvoiceManager.InvoiceStatus) = New List(Of InvoiceManager.InvoiceStatus) From {InvoiceManager.InvoiceStatus.In_Process, InvoiceManager.InvoiceStatus.Review}
            If Not OTInvoicesLinkedToPortalPayment.Any Then
                GetConflictTypes = PortalPaymentConflictType.NoAppliedInvoice
            Else
                For Each inv As Invoice In OTInvoicesLinkedToPortalPayment
                    Dim portalRefID As Integer
                    If PortalPayment.IsPortal2Payment Then
                        portalRefID = inv.Portal2ID
                    Else
                        portalRefID = inv.PortalID
                    End If
                    If statusList.Contains(inv.InvoiceStatus) Then
                        ConflictStatuses = ConflictStatuses Or PortalPaymentConflictType.InvoiceStatus
                    ElseIf inv.Balance = 0 Then
                        ConflictStatuses = ConflictStatuses Or PortalPaymentConflictType.PaidInFull
                    ElseIf inv.Balance < CDbl(Math.Round(PortalPayment.Applications.FirstOrDefault(Function(x) x.InvoiceId = portalRefID).Amount, 2)) Then
                        ConflictStatuses = ConflictStatuses Or PortalPaymentConflictType.OverApplication
                    End If
                Next
                If OTInvoicesLinkedToPortalPayment.Any Then
                    Dim LinkConflictStatus As PortalPaymentConflictType
                    ' The link check only sees the invoices passed in, so its result depends on
                    ' which applications were resolved to local invoices.
                    LinkConflictStatus = LinkConflictChecking(PortalPayment, OTInvoicesLinkedToPortalPayment)
                    ConflictStatuses = ConflictStatuses Or LinkConflictStatus
                End If
            GetConflictTypes = ConflictStatuses
        End If


    End Function
    ''' <summary>
    ''' Returns PotentialLink when GetMatchingOTPayments finds at least one existing payment whose
    ''' allocations mirror this portal payment, and NoLink otherwise.
    ''' </summary>
    Function LinkConflictChecking(PortalPayment As PortalPayment, OTInvoicesLinkedToPortalPayment As List(Of Invoice)) As PortalPaymentConflictType
        Dim matchingPayments = GetMatchingOTPayments(PortalPayment, OTInvoicesLinkedToPortalPayment)
        If matchingPayments.Any Then
            LinkConflictChecking = PortalPaymentConflictType.PotentialLink
        Else
            LinkConflictChecking = PortalPaymentConflictType.NoLink
        End If
    End Function
    ''' <summary>
    ''' The contact comes from the first linked invoice, so the list must have at least one entry.
    ''' Returns the new PaymentID, or -1 after HandleExceptionXML logs any exception, including an
    ''' empty list.
    ''' </summary>
    Function CreateOTPayment(PortalPayment As PortalPayment, OTInvoicesLinkedToPortalPayment As List(Of Invoice)) As Integer
        Try
            ' create payments from the application/portal applications 
            Dim SelectedPortalPayment As PortalPayment = PortalPayment
            Using m = New PaymentManager(-1)
                Dim o = m.AddNew
                o.ContactID = OTInvoicesLinkedToPortalPayment(0).ContactID
                ' Only the calendar date is kept, as an MM/dd/yyyy string. The allocation dates
                ' below are compared against this value.
                o.PaymentDate = Format(SelectedPortalPayment.CreatedAt, "MM/dd/yyyy")
                o.Amount = CDbl(Math.Round(SelectedPortalPayment.Amount, 2))
                ' Default reference such as "Portal-APX". For APX sources it is replaced with the
                ' confirmation number further down.
                o.CheckCreditCardNumber = ExtensionMethods.FormatA("Portal-{0}", SelectedPortalPayment.Source)
                If SelectedPortalPayment.IsPortal2Payment = True Then
                    o.AddPortal2LinkID(SelectedPortalPayment.Id)
                Else
                    o.AddPortalLinkID(SelectedPortalPayment.Id)
                End If

                Using ptm = New PaymentTypeManager(True)
                    ' The payment type is taken from the type whose description equals Source. If
                    ' none matches, PaymentTypeID is left as AddNew set it.
                    If ptm.Any(Function(x) x.PaymentTypeDesc = SelectedPortalPayment.Source) Then
                        o.PaymentTypeID = (From x In ptm Where x.PaymentTypeDesc = SelectedPortalPayment.Source Select x.PaymentTypeID).FirstOrDefault
                    End If
                    ' Any source containing APX has Info parsed as JSON. This block runs after the
                    ' description match, so the type derived from the method id wins here.
                    If SelectedPortalPayment.Source.Contains("APX") Then
                        Dim pp = JsonConvert.DeserializeObject(Of APXPortalPaymentInfo)(SelectedPortalPayment.Info)
                        o.APXMerchantProfileID = pp.merchant_profile_id
                        o.APXPaymentMethodID = pp.payment_method_id
                        o.APXTransactionHistoryID = pp.transaction_history_id
                        o.CheckCreditCardNumber = pp.confirmation_number
                        o.APXVoidableLastCheck = SelectedPortalPayment.CreatedAt
                        o.PaymentTypeID = Utility.GetPaymentTypeFromPaymentMethodID(pp.payment_method_id)

                        ' The note is written only when the surcharge is transferred and positive.
                        ' Example: transferSurcharge True, surchargeFee 3 and amount 103 gives
                        ' "Surcharge applied: Total $103".
                        If pp.transferSurcharge AndAlso pp.surchargeFee > 0 Then
                            o.Note = $"Surcharge applied: Total ${pp.amount}"
                        End If
                        o.surchargeFee = pp.surchargeFee

                    End If

                End Using
                ' Runs before Save so that nothing is stored when any application lacks a matching
                ' local invoice. The exception lands in the Catch and the function returns -1.
                If SelectedPortalPayment.Applications.Any(Function(a) Not OTInvoicesLinkedToPortalPayment.Any(Function(x) If(SelectedPortalPayment.IsPortal2Payment, x.Portal2ID, x.PortalID) = a.InvoiceId)) Then
                    Throw New InvalidOperationException("A portal application has no matching invoice.")
                End If
                m.Save(o)

                For Each i In SelectedPortalPayment.Applications
                    Dim inv As Invoice
                    If SelectedPortalPayment.IsPortal2Payment Then
                        inv = OTInvoicesLinkedToPortalPayment.Where(Function(x) x.Portal2ID = i.InvoiceId).FirstOrDefault
                    Else
                        inv = OTInvoicesLinkedToPortalPayment.Where(Function(x) x.PortalID = i.InvoiceId).FirstOrDefault
                    End If

                    ' Each application gets its own manager scoped to one invoice and this
                    ' payment, and AddNew creates one allocation row in it.
                    Using pi = New PaymentInvoiceManager(inv.InvoiceID, o.PaymentID, PaymentInvoiceManager.PaymentTypeID.Payment)
                        Dim z = pi.AddNew

                        z.PIPaymentID = o.PaymentID
                        z.PIInvoiceID = inv.InvoiceID
                        ' The allocation is capped at the invoice balance. Example: balance 30
                        ' with an application of 50 allocates 30, not 50.
                        If inv.Balance < i.Amount Then
                            z.PIAmount = inv.Balance
                        Else
                            z.PIAmount = i.Amount
                        End If

                        ' The allocation date is the later of the payment date and the invoice
                        ' date, so it never falls before the invoice.
                        If o.PaymentDate < inv.InvoiceDate Then
                            z.PIDate = inv.InvoiceDate
                        Else
                            z.PIDate = o.PaymentDate
                        End If
                        If SelectedPortalPayment.IsPortal2Payment Then
                            z.Portal2ID = SelectedPortalPayment.Id
                        Else
                            z.PortalID = SelectedPortalPayment.Id
                        End If

                        pi.Save(z)
                    End Using
                Next
                Return o.PaymentID
            End Using
        Catch ex As Exception
            HandleExceptionXML(ex)
            Return -1
        End Try

    End Function

    ''' <summary>
    ''' Writes the same header fields as CreateOTPayment but for the given contact and with no
    ''' allocations, so the whole amount stays unapplied. Returns the new PaymentID, or -1 after
    ''' logging any exception.
    ''' </summary>
    Function CreateOTPaymentAsRetainer(PortalPayment As PortalPayment, ContactID As Integer) As Integer
        Try
            Dim SelectedPortalPayment = PortalPayment
            Using m = New PaymentManager(-1)
                Dim o = m.AddNew
                o.ContactID = ContactID
                o.PaymentDate = Format(SelectedPortalPayment.CreatedAt, "MM/dd/yyyy")
                o.Amount = CDbl(Math.Round(SelectedPortalPayment.Amount, 2))
                o.CheckCreditCardNumber = ExtensionMethods.FormatA("Portal-{0}", SelectedPortalPayment.Source)
                If SelectedPortalPayment.IsPortal2Payment = True Then
                    o.AddPortal2LinkID(SelectedPortalPayment.Id)
                Else
                    o.AddPortalLinkID(SelectedPortalPayment.Id)
                End If

                Using ptm = New PaymentTypeManager(True)
                    ' Here Source must equal "APX" exactly, while CreateOTPayment accepts any
                    ' source containing APX. No surcharge or APXVoidableLastCheck is set on this
                    ' path.
                    If SelectedPortalPayment.Source = "APX" Then
                        Dim pp = JsonConvert.DeserializeObject(Of APXPortalPaymentInfo)(SelectedPortalPayment.Info)
                        o.APXMerchantProfileID = pp.merchant_profile_id
                        o.APXPaymentMethodID = pp.payment_method_id
                        o.APXTransactionHistoryID = pp.transaction_history_id
                        o.CheckCreditCardNumber = pp.confirmation_number
                        o.PaymentTypeID = Utility.GetPaymentTypeFromPaymentMethodID(pp.payment_method_id)
                    End If
                    ' Runs after the APX block, so a description match here replaces the type
                    ' derived from the payment method id.
                    If ptm.Any(Function(x) x.PaymentTypeDesc = SelectedPortalPayment.Source) Then
                        o.PaymentTypeID = (From x In ptm Where x.PaymentTypeDesc = SelectedPortalPayment.Source Select x.PaymentTypeID).FirstOrDefault
                    End If
                End Using

                m.Save(o)
                CreateOTPaymentAsRetainer = o.PaymentID
            End Using
        Catch ex As Exception
            HandleExceptionXML(ex)
            Return -1
        End Try

    End Function

    ''' <summary>
    ''' Loads invoices by portal id, using Portal2 ids when isPortal2ID is True. Returns the first
    ''' one, or Nothing when none is found.
    ''' </summary>
    Function GetInvoiceFromPortalID(isPortal2ID As Boolean, invoiceID As Integer) As Invoice
        Dim im As New InvoiceManager(isPortal2ID, invoiceID)
        If im IsNot Nothing Then
            GetInvoiceFromPortalID = im.FirstOrDefault
        Else
            Return Nothing
        End If
    End Function
    ''' <summary>
    ''' Returns one PaymentInfo per entry of NewContactPayments, in the same order. Every row starts
    ''' with action index 6 in both SelectedActionIndex and PreviousSelectedActionIndex, no payment
    ''' selected, and AssociatedOTPaymentID -1.
    ''' </summary>
    Function SetPaymentInfo(NewContactPayments As List(Of PortalPayment), PassedInContact As Contact) As List(Of PaymentInfo)
        Dim nc As List(Of PaymentInfo) = New List(Of PaymentInfo)
        Using cm = New ContactManager
            For Each np In NewContactPayments

                Dim tmp = New PaymentInfo
                ' There is one entry per application whose invoice is found; an invoice that is
                ' not found is left out.
                tmp.OTInvoicesLinkedToPortalPayment = (From x In np.Applications Select inv = GetInvoiceFromPortalID(np.IsPortal2Payment, x.InvoiceId) Where inv IsNot Nothing Select inv).ToList
                Dim ContactInfo As Contact
                If PassedInContact IsNot Nothing Then
                    ContactInfo = PassedInContact
                Else
                    ' Without a passed contact, the contact is taken from the first linked
                    ' invoice, or is Nothing when there is no linked invoice.
                    ContactInfo = tmp.OTInvoicesLinkedToPortalPayment.FirstOrDefault()?.ContactObject
                End If
                tmp.PortalPayment = np
                tmp.PortalPaymentCreatedDate = Format(np.CreatedAt, "MM/dd/yyyy")
                tmp.PortalPaymentContact = ContactInfo
                ' When ShowAccountNumber is set, the label is the account number, a dash, then the
                ' full name. For example, account "A12" and name "Smith" give "A12-Smith". An
                ' empty or missing account number leaves out the prefix and the dash.
                tmp.PortalPaymentContactAccountNumberCompanyName = If(RegistrySettings.ShowAccountNumber,
                                                                            $"{If(ContactInfo?.AccountNumber <> String.Empty, $"{ContactInfo?.AccountNumber}-", "")}{ContactInfo?.FullName}", ContactInfo?.FullName)

                ' The amount is rounded to 2 places before it is stored as a Double, and the
                ' string is formatted as currency in the current culture.
                tmp.PortalPaymentAmount = CDbl(Math.Round(np.Amount, 2))
                tmp.PortalPaymentAmountString = tmp.PortalPaymentAmount.ToString("c2")
                tmp.PortalPaymentMethod = np.Source
                ' Several applications on one invoice show its number only once in this
                ' comma-separated list.
                tmp.OTInvoiceNumbers = String.Join(", ", tmp.OTInvoicesLinkedToPortalPayment.Select(Function(x) x.InvoiceNumber).Distinct.ToList)
                tmp.SelectedActionIndex = 6
                tmp.PreviousSelectedActionIndex = 6
                ' Conflicts are computed once here from invoice data as loaded, and are not
                ' refreshed by anything in this module.
                tmp.ConflictStatus = GetConflictTypes(tmp.PortalPayment, tmp.OTInvoicesLinkedToPortalPayment)
                tmp.SelectedOTPaymentToLink = Nothing
                tmp.AssociatedOTPaymentID = -1
                nc.Add(tmp)
            Next
        End Using
        Return nc
    End Function

    ''' <summary>
    ''' For each application, it loads the allocation between the matched invoice and the selected
    ''' payment and stamps the portal id on it, using Item(0). It then marks the payment itself with
    ''' the portal link, reference and APX details. Returns the selected PaymentID, or -1 after
    ''' logging any exception.
    ''' </summary>
    Function LinkPortalPayment(PortalPayment As PortalPayment, OTInvoicesLinkedToPortalPayment As List(Of Invoice), SelectedOTPaymentToLink As Payment) As Integer
        Try
            For Each i In PortalPayment.Applications
                Dim inv As Invoice

                If PortalPayment.IsPortal2Payment Then
                    inv = OTInvoicesLinkedToPortalPayment.Where(Function(x) x.Portal2ID = i.InvoiceId).FirstOrDefault
                Else
                    inv = OTInvoicesLinkedToPortalPayment.Where(Function(x) x.PortalID = i.InvoiceId).FirstOrDefault
                End If

                Using pim = New PaymentInvoiceManager(inv.InvoiceID, SelectedOTPaymentToLink.PaymentID, PaymentInvoiceManager.PaymentTypeID.Payment)
                    Dim pi = pim.Item(0)
                    If PortalPayment.IsPortal2Payment Then
                        pi.Portal2ID = PortalPayment.Id
                    Else
                        pi.PortalID = PortalPayment.Id
                    End If
                    pim.Save(pi)
                End Using
            Next

            ' update portalid on the selected ot payment
            Using pm = New PaymentManager(SelectedOTPaymentToLink.ContactID, SelectedOTPaymentToLink.PaymentID)
                Dim p = pm.FirstOrDefault
                p.CheckCreditCardNumber = ExtensionMethods.FormatA("Portal-{0}", PortalPayment.Source)
                If PortalPayment.IsPortal2Payment = True Then
                    p.AddPortal2LinkID(PortalPayment.Id)
                Else
                    p.AddPortalLinkID(PortalPayment.Id)
                End If

                ' APX identifiers and the confirmation number are copied, but this path leaves the
                ' payment type and surcharge fields as they were.
                If PortalPayment.Source.Contains("APX") Then
                    Dim pp = JsonConvert.DeserializeObject(Of APXPortalPaymentInfo)(PortalPayment.Info)
                    p.APXMerchantProfileID = pp.merchant_profile_id
                    p.APXPaymentMethodID = pp.payment_method_id
                    p.APXTransactionHistoryID = pp.transaction_history_id
                    p.APXVoidableLastCheck = PortalPayment.CreatedAt
                    p.CheckCreditCardNumber = pp.confirmation_number
                End If
                pm.Save(p)
            End Using
            LinkPortalPayment = SelectedOTPaymentToLink.PaymentID
        Catch ex As Exception
            HandleExceptionXML(ex)
            Return -1
        End Try
    End Function

    ''' <summary>
    ''' Looks for existing payments whose allocations mirror the portal applications exactly. Each
    ''' result holds the payment id, the full list of invoice ids passed in (not only that
    ''' payment's), and the portal amount. Example: a portal payment of 100 split 60 to invoice A
    ''' and 40 to B matches a payment with exactly those two allocations. A payment with a third
    ''' allocation fails the count test.
    ''' </summary>
    Function GetMatchingOTPayments(PortalPayment As PortalPayment, OTInvoices As List(Of Invoice)) As List(Of Tuple(Of Integer, List(Of Integer), Double))
        Dim retvalue As List(Of Tuple(Of Integer, List(Of Integer), Double)) = New List(Of Tuple(Of Integer, List(Of Integer), Double))

        ' get all allocations for portal invoices that have already been applied - start with a set of OT payments (paymentID list)

        Dim PayInvIds As List(Of Integer) = (From x In OTInvoices Select x.InvoiceID).Distinct.ToList
        Using PIM As PaymentInvoiceManager = New PaymentInvoiceManager(PayInvIds, PaymentInvoiceManager.IDType.InvoiceID, False)
            ' Allocations tied to a credit or debit memo are left out, with nz treating a missing
            ' memo id as 0.
            Dim PIs = (From x In PIM Where Utility.nz(x.PICreditMemoID, 0) = 0 AndAlso Utility.nz(x.DebitMemoID, 0) = 0).ToList
            If PIs.Any Then
                Dim PaymentIDS As List(Of Integer) = (From x In PIs Select x.PIPaymentID).Distinct.ToList
                ' look at each OT payment and see if there are enough allocations - and hows amount for a match?? 
                For Each p In PaymentIDS
                    Dim paMatchCount As Integer = 0

                    ' Loads the candidate payment's allocations across all invoices, so
                    ' allocations outside OTInvoices still count toward PIMPAY.Count.
                    Using PIMPAY = New PaymentInvoiceManager(p, PaymentInvoiceManager.IDType.PaymentID, False)
                        For Each pia In PortalPayment.Applications
                            Dim pa = pia
                            Dim tmpInvoiceID As Integer
                            If PortalPayment.IsPortal2Payment = True Then
                                ' A portal id with no local invoice yields 0 from FirstOrDefault,
                                ' so that application matches only an allocation to invoice 0.
                                tmpInvoiceID = (From x In OTInvoices Where x.Portal2ID = pa.InvoiceId Select x.InvoiceID).FirstOrDefault
                            Else
                                tmpInvoiceID = (From x In OTInvoices Where x.PortalID = pa.InvoiceId Select x.InvoiceID).FirstOrDefault
                            End If
                            ' An allocation counts when its invoice matches and its amount equals
                            ' the application amount after both are rounded to 2 places.
                            Dim paInvCount = (From x In PIMPAY Where Math.Round(x.PIAmount, 2) = Math.Round(pa.Amount, 2) AndAlso x.PIInvoiceID = tmpInvoiceID).Count
                            paMatchCount += paInvCount
                        Next

                        ' unique amounts?
                        If (PIMPAY.Count = PortalPayment.Applications.Count AndAlso paMatchCount = PortalPayment.Applications.Count) Then
                            ' one more check, total up the PIamounts and make sure of the total pa amount again? 
                            ' is that enough, or do we need to compare each pi to each pa? 

                            If PIMPAY.Sum(Function(x) Math.Round(x.PIAmount, 2)) = PortalPayment.Amount Then
                                ' The third item is the portal amount converted to Double.
                                retvalue.Add(New Tuple(Of Integer, List(Of Integer), Double)(p, PayInvIds, CDbl(PortalPayment.Amount)))
                            End If
                        End If
                    End Using
                Next
            End If
        End Using
        Return retvalue
    End Function

    ''' <summary>
    ''' Carries one portal payment with its resolved invoices, display strings, conflict flags and
    ''' the chosen action. SetPaymentInfo fills it, and the Create and Link functions take their
    ''' inputs from it.
    ''' </summary>
    Public Class PaymentInfo
        Public Property AssociatedOTPaymentID As Integer
        Public Property PortalPayment As PortalPayment
        Public Property PortalPaymentCreatedDate As String
        Public Property PortalPaymentContact As Contact
        Public Property PortalPaymentContactAccountNumberCompanyName As String
        Public Property PortalPaymentAmountString As String
        Public Property PortalPaymentAmount As Double
        Public Property PortalPaymentMethod As String
        Public Property OTInvoicesLinkedToPortalPayment As List(Of Invoice)
        Public Property OTInvoiceNumbers As String
        Public Property ActionList As List(Of String) = New List(Of String) From {"Create", "Ignore", "Link"}
        Public Property SelectedActionIndex As Integer
        Public Property PreviousSelectedActionIndex As Integer
        Public Property ConflictStatusImagePath As String
        Public Property ConflictStatusString As String
        Public Property ConflictStatus As PortalPaymentConflictType
        Public Property PotentialOTPaymentsToLink As List(Of Tuple(Of Integer, List(Of Integer), Double)) = New List(Of Tuple(Of Integer, List(Of Integer), Double))
        Public Property SelectedOTPaymentToLink As Payment
    End Class

    ''' <summary>
    ''' Yields each non-zero member of the enum that is set in input, in the order GetValues returns
    ''' them (ascending value). The zero member is yielded only when nothing else is set. Example:
    ''' 17 yields OverApplication then NoLink, and 0 yields None.
    ''' </summary>
    Public Iterator Function GetFlags(ByVal input As [Enum]) As IEnumerable(Of [Enum])
        Dim isNoneFlag As Boolean = False
        Dim noneFlag As [Enum] = Nothing
        For Each value As [Enum] In [Enum].GetValues(input.GetType())
            ' The zero member is set aside rather than tested, because HasFlag with a zero value
            ' is always True.
            If Convert.ToInt32(value) = 0 Then
                noneFlag = value
                Continue For
            End If
            If input.HasFlag(value) Then
                isNoneFlag = True
                Yield value
            End If
        Next
        If Not isNoneFlag AndAlso noneFlag IsNot Nothing Then
            Yield noneFlag
        End If
    End Function

End Module
