''' <summary>
''' Wraps one ProgressBilling row and exposes its columns as typed properties, each column value
''' read through nz with a fallback. Most print-layout getters pass a company setting as that
''' fallback, taken from the record that MyCompany loads on first use from MyCompany.Cache(-1).
''' Column setters write straight to the wrapped row, and most also set HasChanged so a caller can
''' tell the bill needs saving; nothing here writes to the database. ContactID and
''' ProgressBillAddress run DLookup queries against contact tables, and setting ContactID also
''' rewrites PrintProgressBillTitle. Dispose drops the row reference, so column properties throw
''' afterwards.
''' </summary>
Public Class ProgressBill : Implements IDisposable
    ''' <summary>
    ''' The wrapped row that every column property dereferences, so a Nothing row, whether passed in
    ''' or left by Dispose, makes them throw.
    ''' </summary>
    Private _ProgressBillingTable As ProgressBilling
    ''' <summary>
    ''' Company settings used as fallbacks; it stays Nothing until the MyCompany getter fills it or
    ''' a caller assigns it.
    ''' </summary>
    Private _MyCompany As MyCompany
    ''' <summary>
    ''' Set True by the parameterless constructor and by most column setters; the row-wrapping
    ''' constructor leaves it False, so a bill built from existing data starts out unchanged.
    ''' </summary>
    Private _HasChanged As Boolean = False
    Private disposedValue As Boolean = False
    ''' <summary>
    ''' Starts a fresh empty row and marks it changed, because it does not come from existing data.
    ''' </summary>
    Public Sub New()
        ProgressBillingTable = New ProgressBilling
        HasChanged = True
    End Sub
    ''' <summary>
    ''' Wraps the caller's row object itself, so edits made through this class show up on that same
    ''' instance; HasChanged stays False.
    ''' </summary>
    Public Sub New(ByVal tbl As ProgressBilling)
        ProgressBillingTable = tbl
    End Sub
#Region " Properties "
    Public Property HasChanged() As Boolean
        Get
            Return nz(_HasChanged, False)
        End Get
        Set(ByVal value As Boolean)
            _HasChanged = value
        End Set
    End Property
    Public Property ProgressBillingTable() As ProgressBilling
        Get
            Return _ProgressBillingTable
        End Get
        Set(ByVal value As ProgressBilling)
            _ProgressBillingTable = value
        End Set
    End Property
    Public Property Amount() As Double
        Get
            Return nz(_ProgressBillingTable.Amount, 0.0)
        End Get
        Set(ByVal value As Double)
            _ProgressBillingTable.Amount = value
            Me.HasChanged = True
        End Set
    End Property
    ''' <summary>
    ''' Formats Amount with the "c2" format, that is currency with two decimals in the current
    ''' culture; for example 1234.5 gives "$1,234.50" under en-US.
    ''' </summary>
    Public ReadOnly Property AmountString As String
        Get
            Return nz(Me.Amount.ToString("c2"), "")
        End Get
    End Property
    Public Property Complete() As Boolean
        Get
            Return nz(_ProgressBillingTable.Complete, False)
        End Get
        Set(ByVal value As Boolean)
            _ProgressBillingTable.Complete = value
        End Set
    End Property
    ''' <summary>
    ''' Storing a contact also recomputes PrintProgressBillTitle from that contact's settings, so
    ''' setting the title flag before ContactID has no lasting effect.
    ''' </summary>
    Public Property ContactID() As Integer
        Get
            Return nz(_ProgressBillingTable.ContactID, 0)
        End Get
        Set(ByVal value As Integer)
            _ProgressBillingTable.ContactID = value
            Me.HasChanged = True
            Me.PrintProgressBillTitle = True
            ' A PrintProgressBillTitleSource of 1 copies the company's MyCompany2 setting, and any
            ' other value copies the contact's own PrintProgressBillTitle column. For example, a
            ' source of 2 takes the contact's column.
            If CInt(nz(DLookup("PrintProgressBillTitleSource", "ContactInformation", "ContactID = " & value), 0)) = 1 Then
                Me.PrintProgressBillTitle = Me.MyCompany.MyCompany2.PrintProgressBillTitle
            Else
                Me.PrintProgressBillTitle = nz(DLookup("PrintProgressBillTitle", "ContactInformation", "ContactID = " & value), 0)
            End If
        End Set
    End Property
    Public Property Description() As String
        Get
            Return nz(_ProgressBillingTable.Description, "")
        End Get
        Set(ByVal value As String)
            _ProgressBillingTable.Description = value
            Me.HasChanged = True
        End Set
    End Property
    ''' <summary>
    ''' Loads the company from MyCompany.Cache(-1) on the first read and keeps it for later reads;
    ''' assigning a value first means the cache is never consulted.
    ''' </summary>
    Public Property MyCompany() As MyCompany
        Get
            If _MyCompany Is Nothing Then
                Me._MyCompany = MyCompany.Cache(-1)
            End If
            Return _MyCompany
        End Get
        Set(ByVal value As MyCompany)
            _MyCompany = value
        End Set
    End Property
    Public Property ProgressBillDate() As Date
        Get
            Return nz(_ProgressBillingTable.ProgressBillDate, NullDate)
        End Get
        Set(ByVal value As Date)
            _ProgressBillingTable.ProgressBillDate = value
            Me.HasChanged = True
        End Set
    End Property
    Public Property ProgressBillHeading() As String
        Get
            Return nz(_ProgressBillingTable.ProgressBillHeading, "")
        End Get
        Set(ByVal value As String)
            _ProgressBillingTable.ProgressBillHeading = value
            Me.HasChanged = True
        End Set
    End Property
    Public Property ProgressBillID() As Integer
        Get
            Return nz(_ProgressBillingTable.ProgressBillID, 0)
        End Get
        Set(ByVal value As Integer)
            _ProgressBillingTable.ProgressBillID = value
            Me.HasChanged = True
        End Set
    End Property
    ''' <summary>
    ''' Rebuilt on every read with no caching. When the contact's fldInvoiceBillingAddressSource is
    ''' 1 (1 is also the value passed to nz as the fallback), the address is assembled from the
    ''' first ContactNameManager entry for ContactID. Otherwise the contact's stored
    ''' fldInvoiceBillingAddress text is returned unchanged.
    ''' </summary>
    Public ReadOnly Property ProgressBillAddress() As String
        Get
            Dim strResult As String = ""
            If nz(DLookup("fldInvoiceBillingAddressSource", "tblContacts", "fldContactID = " & Me.ContactID), 1) = 1 Then
                ' Using disposes the manager even if building the string throws.
                Using c As New ContactNameManager(Me.ContactID)
                    If c.Count > 0 Then
                        ' The contact stores its state as an ID, so the display name comes from
                        ' valtblStates.
                        Dim tmpstate = nz(DLookup("[state/Province]", "valtblStates", "StateID = " & c(0).State), "")
                        strResult = c(0).PrintAs
                        ' Address lines follow the PrintAs name, each on its own line; for
                        ' example, AddressLine1 and AddressLine2 filled with AddressLine3 empty
                        ' gives the name, AddressLine1 and AddressLine2.
                        If (c(0).AddressLine2 <> "" And c(0).AddressLine3 <> "" And c(0).AddressLine1 <> "") Then
                            strResult = strResult & vbCrLf & c(0).AddressLine1 & vbCrLf & c(0).AddressLine2 & vbCrLf & c(0).AddressLine3
                        ElseIf (c(0).AddressLine2 <> "" And c(0).AddressLine3 = "" And c(0).AddressLine1 <> "") Then
                            strResult = strResult & vbCrLf & c(0).AddressLine1 & vbCrLf & c(0).AddressLine2
                        ElseIf (c(0).AddressLine2 = "" And c(0).AddressLine3 = "" And c(0).AddressLine1 <> "") Then
                            strResult = strResult & vbCrLf & c(0).AddressLine1
                        End If
                        ' The last line joins city, state and zip as "City, State Zip" and leaves
                        ' out the separators of missing parts; for example, a city and state with
                        ' no zip gives "City, State".
                        If c(0).City <> "" And tmpstate <> "" And c(0).ZipCode <> "" Then
                            strResult += vbCrLf & c(0).City & ", " & tmpstate & " " & c(0).ZipCode
                        ElseIf c(0).City <> "" And tmpstate <> "" And c(0).ZipCode = "" Then
                            strResult += vbCrLf & c(0).City & ", " & tmpstate
                        ElseIf c(0).City <> "" And tmpstate = "" And c(0).ZipCode = "" Then
                            strResult += vbCrLf & c(0).City
                        ElseIf c(0).City = "" And tmpstate <> "" And c(0).ZipCode <> "" Then
                            strResult += vbCrLf & tmpstate & " " & c(0).ZipCode
                        ElseIf c(0).City = "" And tmpstate <> "" And c(0).ZipCode = "" Then
                            strResult += vbCrLf & tmpstate
                        End If
                    End If
                End Using
            Else
                strResult = nz(DLookup("fldInvoiceBillingAddress", "tblContacts", "fldContactID = " & Me.ContactID), "")
            End If
            Return strResult
        End Get
    End Property
    Public Property ProgressBillNumber() As Integer
        Get
            Return nz(_ProgressBillingTable.ProgressBillNumber, 0)
        End Get
        Set(ByVal value As Integer)
            _ProgressBillingTable.ProgressBillNumber = value
            Me.HasChanged = True
        End Set
    End Property
    ''' <summary>
    ''' From here on, most getters fall back to MyCompany1's invoice defaults. Because VB evaluates
    ''' arguments before the call, reading any of them loads MyCompany even when the row has its own
    ''' value.
    ''' </summary>
    Public Property PrintProgressBillNumber() As Boolean
        Get
            Return nz(_ProgressBillingTable.PrintProgressBillNumber, Me.MyCompany.MyCompany1.PrintInvoiceNumber)
        End Get
        Set(ByVal value As Boolean)
            _ProgressBillingTable.PrintProgressBillNumber = value
            Me.HasChanged = True
        End Set
    End Property
    Public Property PrintAccountNumber() As Boolean
        Get
            Return nz(_ProgressBillingTable.PrintAccountNumber, Me.MyCompany.MyCompany1.InvoicePrintAccountNumber)
        End Get
        Set(ByVal value As Boolean)
            _ProgressBillingTable.PrintAccountNumber = value
            Me.HasChanged = True
        End Set
    End Property
    Public Property ToBePrinted() As Boolean
        Get
            Return nz(_ProgressBillingTable.ToBePrinted, Me.MyCompany.MyCompany1.InvoiceDefaultToBePrinted)
        End Get
        Set(ByVal value As Boolean)
            _ProgressBillingTable.ToBePrinted = value
            Me.HasChanged = True
        End Set
    End Property
    Public Property ToBeEmailed() As Boolean
        Get
            Return nz(_ProgressBillingTable.ToBeEmailed, Me.MyCompany.MyCompany1.InvoiceDefaultToBeEmailed)
        End Get
        Set(ByVal value As Boolean)
            _ProgressBillingTable.ToBeEmailed = value
            Me.HasChanged = True
        End Set
    End Property
    Public Property EmailFormat() As Integer
        Get
            Return nz(_ProgressBillingTable.EmailFormat, Me.MyCompany.MyCompany1.InvoiceDefaultEmailFormat)
        End Get
        Set(ByVal value As Integer)
            _ProgressBillingTable.EmailFormat = value
            Me.HasChanged = True
        End Set
    End Property
    Public Property FontType() As String
        Get
            Return nz(_ProgressBillingTable.FontType, Me.MyCompany.MyCompany1.InvoiceFontType)
        End Get
        Set(ByVal value As String)
            _ProgressBillingTable.FontType = value
            Me.HasChanged = True
        End Set
    End Property
    Public Property FontSize() As Integer
        Get
            Return nz(_ProgressBillingTable.FontSize, Me.MyCompany.MyCompany1.InvoiceFontSize)
        End Get
        Set(ByVal value As Integer)
            _ProgressBillingTable.FontSize = value
            Me.HasChanged = True
        End Set
    End Property
    Public Property PrintSeparatorLine() As Boolean
        Get
            Return nz(_ProgressBillingTable.PrintSeparatorLine, Me.MyCompany.MyCompany1.InvoiceIncludeLine)
        End Get
        Set(ByVal value As Boolean)
            _ProgressBillingTable.PrintSeparatorLine = value
            Me.HasChanged = True
        End Set
    End Property
    Public Property UnderlineTotals() As Boolean
        Get
            Return nz(_ProgressBillingTable.UnderlineTotals, Me.MyCompany.MyCompany1.InvoiceUnderlineTotal)
        End Get
        Set(ByVal value As Boolean)
            _ProgressBillingTable.UnderlineTotals = value
            Me.HasChanged = True
        End Set
    End Property
    Public Property DoubleUnderlineGrandTotal() As Boolean
        Get
            Return nz(_ProgressBillingTable.DoubleUnderlineGrandTotal, Me.MyCompany.MyCompany1.InvoiceDblUnderline)
        End Get
        Set(ByVal value As Boolean)
            _ProgressBillingTable.DoubleUnderlineGrandTotal = value
            Me.HasChanged = True
        End Set
    End Property
    ''' <summary>
    ''' Margins and the remittance slip location fall back to MyCompany2 rather than MyCompany1.
    ''' </summary>
    Public Property PageMargin() As Integer
        Get
            Return nz(_ProgressBillingTable.PageMargin, Me.MyCompany.MyCompany2.PageMargin)
        End Get
        Set(ByVal value As Integer)
            _ProgressBillingTable.PageMargin = value
            Me.HasChanged = True
        End Set
    End Property
    Public Property PrintOnLetterhead() As Boolean
        Get
            Return nz(_ProgressBillingTable.PrintOnLetterhead, Me.MyCompany.MyCompany1.InvoiceDefaultUseLetterHead)
        End Get
        Set(ByVal value As Boolean)
            _ProgressBillingTable.PrintOnLetterhead = value
            Me.HasChanged = True
        End Set
    End Property
    Public Property UseLetterheadGraphic() As Boolean
        Get
            Return nz(_ProgressBillingTable.UseLetterheadGraphic, Me.MyCompany.MyCompany1.InvoiceDefaultUseLetterheadGraphic)
        End Get
        Set(ByVal value As Boolean)
            _ProgressBillingTable.UseLetterheadGraphic = value
            Me.HasChanged = True
        End Set
    End Property
    ''' <summary>
    ''' Unlike its neighbours, it falls back to a fixed False instead of a company setting.
    ''' </summary>
    Public Property PrintRemittanceSlip() As Boolean
        Get
            Return nz(_ProgressBillingTable.PrintRemittanceSlip, False)
        End Get
        Set(ByVal value As Boolean)
            _ProgressBillingTable.PrintRemittanceSlip = value
            Me.HasChanged = True
        End Set
    End Property
    Public Property RemittanceSlipLocation() As Integer
        Get
            Return nz(_ProgressBillingTable.RemittanceSlipLocation, Me.MyCompany.MyCompany2.PaymentCouponLocation)
        End Get
        Set(ByVal value As Integer)
            _ProgressBillingTable.RemittanceSlipLocation = value
            Me.HasChanged = True
        End Set
    End Property
    Public Property TopMargin() As Integer
        Get
            Return nz(_ProgressBillingTable.TopMargin, Me.MyCompany.MyCompany2.TopMargin)
        End Get
        Set(ByVal value As Integer)
            _ProgressBillingTable.TopMargin = value
            Me.HasChanged = True
        End Set
    End Property
    Public Property ProjectID() As Integer
        Get
            Return nz(_ProgressBillingTable.ProjectID, 0)
        End Get
        Set(ByVal value As Integer)
            _ProgressBillingTable.ProjectID = value
            Me.HasChanged = True
        End Set
    End Property
    ''' <summary>
    ''' Normally filled by the ContactID setter; assigning it afterwards overrides the value taken
    ''' from the contact.
    ''' </summary>
    Public Property PrintProgressBillTitle() As Boolean
        Get
            Return nz(_ProgressBillingTable.PrintProgressBillTitle, 0)
        End Get
        Set(ByVal value As Boolean)
            _ProgressBillingTable.PrintProgressBillTitle = value
            Me.HasChanged = True
        End Set
    End Property
#End Region
    ''' <summary>
    ''' Clears the row reference on the first call only; afterwards HasChanged and MyCompany stay
    ''' readable, but every column property throws NullReferenceException.
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            Me.ProgressBillingTable = Nothing
        End If
        Me.disposedValue = True
    End Sub
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

End Class
