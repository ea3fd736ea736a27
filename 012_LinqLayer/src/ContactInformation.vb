' Maps one row of the dbo.ContactInformation table onto a LINQ to SQL entity. The row holds
' per-contact settings: link texts, images, invoice print options with their paired Source
' columns, late fee and interest values, and a foreign key to tblContact. Every column property's
' setter first compares the new value with the stored one and returns early when they match.
' Otherwise it raises PropertyChanging, assigns the field, and raises PropertyChanged with the
' property name. That fixed order lets a change tracker listening on the two events record the old
' state before the field is overwritten. The tblContact association keeps the ContactID key and
' the parent's ContactInformations collection in step with the referenced entity.
Imports System.Data.Linq.Mapping
Imports System.Data.Linq
Imports System.ComponentModel
Imports System.Xml.Linq

''' <summary>
''' The TableAttribute binds the class to dbo.ContactInformation, and each ColumnAttribute below
''' names its backing field through Storage. LINQ to SQL therefore reads and writes the private
''' fields directly when it materializes rows, so loading data raises no change notifications.
''' </summary>
<Global.System.Data.Linq.Mapping.TableAttribute(Name:="dbo.ContactInformation")>
Public Class ContactInformation
  Implements System.ComponentModel.INotifyPropertyChanging, System.ComponentModel.INotifyPropertyChanged

  ''' <summary>
  ''' One shared instance with an empty property name is reused for every PropertyChanging event, so
  ''' raising it allocates nothing. A listener cannot tell from it which property is about to
  ''' change; only the later PropertyChanged event carries the name.
  ''' </summary>
  Private Shared emptyChangingEventArgs As PropertyChangingEventArgs = New PropertyChangingEventArgs(String.Empty)
  ''' <summary>
  ''' Holds the identity key generated by the database; it stays 0 on a new object until an insert
  ''' is submitted and the value is synced back.
  ''' </summary>
  Private _ContactInfoID As Integer
  ''' <summary>
  ''' Foreign key to tblContact.fldContactID. It is set either through ContactID, before the
  ''' reference is loaded or assigned, or as a side effect of the tblContact setter.
  ''' </summary>
  Private _ContactID As System.Nullable(Of Integer)
  Private _TwitterPageLink As String
  Private _FacebookPageLink As String
  Private _LinkedInPageLink As String
  ''' <summary>
  ''' Wrapped in Link(Of Binary), so the getter and setter go through Link.Value rather than the raw
  ''' field. MapImage, by contrast, stores its Binary directly.
  ''' </summary>
  Private _ContactImage As Link(Of Binary)
  Private _ImageSource As System.Nullable(Of Integer)
  ''' <summary>
  ''' Plain Binary storage; the varbinary(max) content is held in memory with the rest of the row.
  ''' </summary>
  Private _MapImage As Binary
  Private _MapSource As Global.System.Nullable(Of Integer)
  Private _fldInvoicePrintStaffSource As System.Nullable(Of Integer)
  Private _fldInvoiceDefaultPrintStaff As System.Nullable(Of Boolean)
  Private _fldSalesTaxDesc As String
  Private _fldSalesTaxDescSource As System.Nullable(Of Integer)
  Private _fldInvoiceDefaultPrintStaffOptions As Global.System.Nullable(Of Integer)
  Private _fldInvoicePrintStaffOptionsSource As Global.System.Nullable(Of Integer)
  Private _PortalID As Global.System.Nullable(Of Integer)
  Private _PortalUserID As Global.System.Nullable(Of Long)
  Private _HideZeroTimeCards As Global.System.Nullable(Of Boolean)
  Private _HideZeroTimeCardsSource As Global.System.Nullable(Of Integer)
  Private _ContactMessage As String
  Private _PageMargin As Global.System.Nullable(Of Integer)
  Private _PageMarginSource As Global.System.Nullable(Of Integer)
  Private _PrintGrandSubtotal As Global.System.Nullable(Of Boolean)
  Private _PrintGrandSubtotalSource As Global.System.Nullable(Of Integer)
  Private _PrintSecondPageHeader As Global.System.Nullable(Of Boolean)
  Private _PrintSecondPageHeaderSource As Global.System.Nullable(Of Integer)
  Private _AlwaysPrintAmountInTotals As System.Nullable(Of Boolean)
  Private _AlwaysPrintAmountInTotalsSource As System.Nullable(Of Integer)
  Private _SummarizeExpense As System.Nullable(Of Boolean)
  Private _SummarizeExpenseSource As System.Nullable(Of Integer)
  Private _PrintAccountNumber As System.Nullable(Of Boolean)
  Private _PrintAccountNumberSource As System.Nullable(Of Integer)
  Private _PrintExpense As System.Nullable(Of Boolean)
  Private _PrintExpenseSource As System.Nullable(Of Integer)
  Private _GrandSubtotalDesc As String
  Private _GrandSubtotalDescSource As System.Nullable(Of Integer)
  Private _TopMargin As System.Nullable(Of Integer)
  Private _TopMarginSource As System.Nullable(Of Integer)
  Private _IncludeInFormLetters As Global.System.Nullable(Of Boolean)
  ''' <summary>
  ''' The XML column is kept in a Link(Of XElement) and reached through Link.Value, in the same way
  ''' as ContactImage.
  ''' </summary>
  Private _SensitiveInfo As Link(Of XElement)
  Private _ProFileID As String
  Private _TaxRegionID As System.Nullable(Of Integer)
  Private _fldSalesTaxDesc2 As String
  Private _fldSalesTaxDescSource2 As System.Nullable(Of Integer)
  Private _LacerteSyncDate As System.Nullable(Of Date)
  Private _LacerteAttemptedSyncDate As System.Nullable(Of Date)
  Private _InvoiceFooterSize As Nullable(Of Integer)
  Private _InvoiceFooterSource As Nullable(Of Integer)
  Private _fldAllowAutoreminderEmails As System.Nullable(Of Boolean)
  Private _fldAutoreminderTextSetting As String
  Private _PrintProgressBillTitleSource As System.Nullable(Of Integer)
  Private _PrintProgressBillTitle As System.Nullable(Of Boolean)
  Private _BillingEmailAddresses As String
  Private _IncludeInvoiceReportsSource As Nullable(Of Integer)
  Private _IncludeStatementOnInvoice As Nullable(Of Boolean)
  Private _IncludeWipReportOnInvoice As Nullable(Of Boolean)
  Private _LateFeeGracePeriodSource As Nullable(Of Integer)
  Private _LateFeeGracePeriod As Nullable(Of Integer)
  Private _MonthlyInterestRate As Nullable(Of Double)
  Private _LateFeeGracePeriodUnit As Nullable(Of Integer)
  Private _LateFeeDoNotCalcOptionSource As Nullable(Of Integer)
  Private _LateFeeDoNotCalcOption As Nullable(Of Integer)
  Private _LateFeeDoNotCalcDays As Nullable(Of Integer)
  Private _LateFeeInterestPeriod As System.Nullable(Of Integer)
  Private _LateFeeInterestPeriodUnit As System.Nullable(Of Integer)
  Private _LateFeeInterestPeriodSoruce As System.Nullable(Of Integer)

  ''' <summary>
  ''' Holds the related tblContact entity. Its HasLoadedOrAssignedValue flag decides whether
  ''' ContactID may still be written directly.
  ''' </summary>
  Private _tblContact As EntityRef(Of tblContact)

  ''' <summary>
  ''' Only the EntityRef is set up here. All other fields keep their language defaults: Nothing for
  ''' strings, Binary and nullables, and 0 for ContactInfoID.
  ''' </summary>
  Public Sub New()
    MyBase.New
    ' A fresh EntityRef reports HasLoadedOrAssignedValue as False, so the ContactID setter accepts
    ' values until tblContact is loaded or assigned.
    Me._tblContact = New EntityRef(Of tblContact)
  End Sub

  ''' <summary>
  ''' IsDbGenerated with AutoSync.OnInsert means the value is produced by the IDENTITY column and
  ''' copied back into _ContactInfoID after the insert is submitted. This column and the other
  ''' columns without UpdateCheck:=Never keep the default update check, so their original values
  ''' take part in the optimistic concurrency comparison when the row is updated.
  ''' </summary>
  <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_ContactInfoID", AutoSync:=AutoSync.OnInsert, DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=true, IsDbGenerated:=true)>  _
Public Property ContactInfoID() As Integer
    Get
      Return Me._ContactInfoID
    End Get
    Set
      ' The Integer comparison uses the = operator. Assigning the current value, for example 42
      ' over 42, raises no events, so the change tracker does not see the property as touched.
      If ((Me._ContactInfoID = value)  _
                  = false) Then
        Me.SendPropertyChanging
        Me._ContactInfoID = value
        Me.SendPropertyChanged("ContactInfoID")
      End If
    End Set
  End Property

  ''' <summary>
  ''' Nullable foreign key column. Nothing stores NULL, which leaves the row without a related
  ''' tblContact.
  ''' </summary>
  <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_ContactID", DbType:="Int")>  _
Public Property ContactID() As Global.System.Nullable(Of Integer)
    Get
      Return Me._ContactID
    End Get
    Set
      ' Nullable.Equals treats two empty values as equal and an empty value against a number as
      ' different. Going from Nothing to 5 therefore proceeds, while Nothing over Nothing does
      ' nothing.
      If (Me._ContactID.Equals(value) = false) Then
        ' Once the tblContact reference has been loaded or assigned, a differing key can no longer
        ' be written here and the exception is thrown before any event fires. The key must then
        ' change through the tblContact property so that the key and the entity cannot disagree.
        ' Writing the same value is still allowed, because the equality check comes first.
        If Me._tblContact.HasLoadedOrAssignedValue Then
          Throw New Global.System.Data.Linq.ForeignKeyReferenceAlreadyHasValueException
        End If
        Me.SendPropertyChanging
        Me._ContactID = value
        Me.SendPropertyChanged("ContactID")
      End If
    End Set
  End Property

  ''' <summary>
  ''' The three NVarChar(255) link columns share one pattern: the setter checks no length or format,
  ''' so limits are met only when the database receives the value.
  ''' </summary>
  <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_TwitterPageLink", DbType:="NVarChar(255)")>  _
  Public Property TwitterPageLink() As String
    Get
      Return Me._TwitterPageLink
    End Get
    Set(ByVal value As String)
      ' Shared String.Equals is ordinal, case-sensitive and accepts Nothing on either side.
      ' Replacing "abc" with "ABC" raises both events, and so does replacing Nothing with "",
      ' since the two are not equal.
      If (String.Equals(Me._TwitterPageLink, value) = False) Then
        Me.SendPropertyChanging()
        Me._TwitterPageLink = value
        Me.SendPropertyChanged("TwitterPageLink")
      End If
    End Set
  End Property

  <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_FacebookPageLink", DbType:="NVarChar(255)")>  _
  Public Property FacebookPageLink() As String
    Get
      Return Me._FacebookPageLink
    End Get
    Set(ByVal value As String)
      If (String.Equals(Me._FacebookPageLink, value) = False) Then
        Me.SendPropertyChanging()
        Me._FacebookPageLink = value
        Me.SendPropertyChanged("FacebookPageLink")
      End If
    End Set
  End Property

  <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_LinkedInPageLink", DbType:="NVarChar(255)")>  _
  Public Property LinkedInPageLink() As String
    Get
      Return Me._LinkedInPageLink
    End Get
    Set(ByVal value As String)
      If (String.Equals(Me._LinkedInPageLink, value) = False) Then
        Me.SendPropertyChanging()
        Me._LinkedInPageLink = value
        Me.SendPropertyChanged("LinkedInPageLink")
      End If
    End Set
  End Property

  ''' <summary>
  ''' UpdateCheck.Never keeps this large binary column out of the concurrency comparison, so a
  ''' concurrent edit of the image alone does not make an update of this row fail.
  ''' </summary>
  <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_ContactImage", DbType:="varbinary(max)", UpdateCheck:=UpdateCheck.Never)>
  Public Property ContactImage() As Binary
    Get
      ' The getter returns whatever Link.Value holds, which is Nothing for a new object that was
      ' never assigned an image.
      Return Me._ContactImage.Value
    End Get
    Set(ByVal value As Binary)
      ' Object.Equals returns True for Nothing against Nothing and False for Nothing against an
      ' instance. Otherwise it defers to Binary's own Equals, so a new Binary with the same bytes
      ' as the stored one raises no events.
      If (Object.Equals(Me._ContactImage.Value, value) = False) Then
        Me.SendPropertyChanging
        Me._ContactImage.Value = value
        Me.SendPropertyChanged("ContactImage")
      End If
    End Set
  End Property

  ''' <summary>
  ''' Int column paired with the image setting; like most columns from here on it is excluded from
  ''' the concurrency check by UpdateCheck.Never.
  ''' </summary>
  <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_ImageSource", DbType:="Int", UpdateCheck:=UpdateCheck.Never)>  _
  Public Property ImageSource() As Global.System.Nullable(Of Integer)
    Get
      Return Me._ImageSource
    End Get
    Set
      If (Me._ImageSource.Equals(value) = false) Then
        Me.SendPropertyChanging
        Me._ImageSource = value
        Me.SendPropertyChanged("ImageSource")
      End If
    End Set
  End Property

  ''' <summary>
  ''' Same binary comparison rules as ContactImage, but the value is kept directly in _MapImage
  ''' rather than inside a Link.
  ''' </summary>
  <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_MapImage", DbType:="varbinary(max)", UpdateCheck:=UpdateCheck.Never)>
  Public Property MapImage() As Binary
    Get
      Return Me._MapImage
    End Get
    Set(ByVal value As Binary)
      ' Object.Equals handles a Nothing value on either side without throwing, so clearing the map
      ' to Nothing is detected as a change when an image was stored.
      If (Object.Equals(Me._MapImage, value) = False) Then
        Me.SendPropertyChanging
        Me._MapImage = value
        Me.SendPropertyChanged("MapImage")
      End If
    End Set
  End Property

  <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_MapSource", DbType:="Int", UpdateCheck:=UpdateCheck.Never)>
  Public Property MapSource() As Global.System.Nullable(Of Integer)
    Get
      Return Me._MapSource
    End Get
    Set
      If (Me._MapSource.Equals(value) = false) Then
        Me.SendPropertyChanging
        Me._MapSource = value
        Me.SendPropertyChanged("MapSource")
      End If
    End Set
  End Property

  ''' <summary>
  ''' First of the invoice print settings. Each setting is stored as a value column plus an Int
  ''' Source column, and both are tracked independently.
  ''' </summary>
  <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldInvoicePrintStaffSource", DbType:="Int", UpdateCheck:=UpdateCheck.Never)> _
  Public Property fldInvoicePrintStaffSource() As Global.System.Nullable(Of Integer)
    Get
      Return Me._fldInvoicePrintStaffSource
    End Get
    Set
      If (Me._fldInvoicePrintStaffSource.Equals(value) = False) Then
        Me.SendPropertyChanging
        Me._fldInvoicePrintStaffSource = value
        Me.SendPropertyChanged("fldInvoicePrintStaffSource")
      End If
    End Set
  End Property

  ''' <summary>
  ''' Nullable Bit column, so three states can be stored: True, False and NULL.
  ''' </summary>
  <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldInvoiceDefaultPrintStaff", DbType:="Bit", UpdateCheck:=UpdateCheck.Never)> _
Public Property fldInvoiceDefaultPrintStaff() As Global.System.Nullable(Of Boolean)
    Get
      Return Me._fldInvoiceDefaultPrintStaff
    End Get
    Set
      ' Nullable(Of Boolean).Equals treats Nothing and False as different. Setting False on a row
      ' that holds NULL raises both events and writes 0 on submit.
      If (Me._fldInvoiceDefaultPrintStaff.Equals(value) = False) Then
        Me.SendPropertyChanging
        Me._fldInvoiceDefaultPrintStaff = value
        Me.SendPropertyChanged("fldInvoiceDefaultPrintStaff")
      End If
    End Set
  End Property

  ''' <summary>
  ''' NVarChar(50) description; the setter accepts longer strings, and the length limit only applies
  ''' when the value reaches the database.
  ''' </summary>
  <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldSalesTaxDesc", DbType:="NVarChar(50)", UpdateCheck:=UpdateCheck.Never)> _
  Public Property fldSalesTaxDesc() As String
    Get
      Return Me._fldSalesTaxDesc
    End Get
    Set(ByVal value As String)
      ' Ordinal comparison, as with the other string columns, so trailing spaces or a change in
      ' letter case count as a change.
      If (String.Equals(Me._fldSalesTaxDesc, value) = False) Then
        Me.SendPropertyChanging()
        Me._fldSalesTaxDesc = value
        Me.SendPropertyChanged("fldSalesTaxDesc")
      End If
    End Set
  End Property

  <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldSalesTaxDescSource", DbType:="Int", UpdateCheck:=UpdateCheck.Never)> _
  Public Property fldSalesTaxDescSource() As Global.System.Nullable(Of Integer)
    Get
      Return Me._fldSalesTaxDescSource
    End Get
    Set
      If (Me._fldSalesTaxDescSource.Equals(value) = False) Then
        Me.SendPropertyChanging
        Me._fldSalesTaxDescSource = value
        Me.SendPropertyChanged("fldSalesTaxDescSource")
      End If
    End Set
  End Property

  ''' <summary>
  ''' This setter and the next three write the test as Not (...Equals(value)) rather than comparing
  ''' with False; the two forms behave the same.
  ''' </summary>
  <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldInvoiceDefaultPrintStaffOptions", DbType:="Int", UpdateCheck:=UpdateCheck.Never)>
  Public Property fldInvoiceDefaultPrintStaffOptions() As Global.System.Nullable(Of Integer)
    Get
      Return Me._fldInvoiceDefaultPrintStaffOptions
    End Get
    Set
      ' Nothing against Nothing counts as equal here too, so clearing an already empty option
      ' raises no events.
      If Not (Me._fldInvoiceDefaultPrintStaffOptions.Equals(value)) Then
        Me.SendPropertyChanging
        Me._fldInvoiceDefaultPrintStaffOptions = value
        Me.SendPropertyChanged("fldInvoiceDefaultPrintStaffOptions")
      End If
    End Set
  End Property

  <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldInvoicePrintStaffOptionsSource", DbType:="Int", UpdateCheck:=UpdateCheck.Never)>
  Public Property fldInvoicePrintStaffOptionsSource() As Global.System.Nullable(Of Integer)
    Get
      Return Me._fldInvoicePrintStaffOptionsSource
    End Get
    Set
      If Not (Me._fldInvoicePrintStaffOptionsSource.Equals(value)) Then
        Me.SendPropertyChanging
        Me._fldInvoicePrintStaffOptionsSource = value
        Me.SendPropertyChanged("fldInvoicePrintStaffOptionsSource")
      End If
    End Set
  End Property

  ''' <summary>
  ''' Nullable Int column with no association in this class; only the value itself is tracked.
  ''' </summary>
  <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_PortalID", DbType:="Int", UpdateCheck:=UpdateCheck.Never)>
  Public Property PortalID() As Global.System.Nullable(Of Integer)
    Get
      Return Me._PortalID
    End Get
    Set
      If Not (Me._PortalID.Equals(value)) Then
        Me.SendPropertyChanging
        Me._PortalID = value
        Me.SendPropertyChanged("PortalID")
      End If
    End Set
  End Property

  ''' <summary>
  ''' The property type is Nullable(Of Long) while the mapping declares DbType Int; the equality
  ''' test compares Long values.
  ''' </summary>
  <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_PortalUserID", DbType:="Int", UpdateCheck:=UpdateCheck.Never)>
  Public Property PortalUserID() As Global.System.Nullable(Of Long)
    Get
      Return Me._PortalUserID
    End Get
    Set
      If Not (Me._PortalUserID.Equals(value)) Then
        Me.SendPropertyChanging
        Me._PortalUserID = value
        Me.SendPropertyChanged("PortalUserID")
      End If
    End Set
  End Property

  ''' <summary>
  ''' Bit column paired with HideZeroTimeCardsSource below; the two are read and written separately.
  ''' </summary>
  <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_HideZeroTimeCards", DbType:="Bit", UpdateCheck:=UpdateCheck.Never)> _
  Public Property HideZeroTimeCards() As Global.System.Nullable(Of Boolean)
    Get
      Return Me._HideZeroTimeCards
    End Get
    Set
      ' Same tri-state comparison as the other nullable Booleans: True, False and Nothing are all
      ' distinct.
      If (Me._HideZeroTimeCards.Equals(value) = false) Then
        Me.SendPropertyChanging
        Me._HideZeroTimeCards = value
        Me.SendPropertyChanged("HideZeroTimeCards")
      End If
    End Set
  End Property

  <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_HideZeroTimeCardsSource", DbType:="Int", UpdateCheck:=UpdateCheck.Never)>
  Public Property HideZeroTimeCardsSource() As Global.System.Nullable(Of Integer)
    Get
      Return Me._HideZeroTimeCardsSource
    End Get
    Set
      If (Me._HideZeroTimeCardsSource.Equals(value) = false) Then
        Me.SendPropertyChanging
        Me._HideZeroTimeCardsSource = value
        Me.SendPropertyChanged("HideZeroTimeCardsSource")
      End If
    End Set
  End Property

  ''' <summary>
  ''' NVarChar(MAX) message text; it is excluded from the concurrency check, so edits here do not
  ''' conflict with concurrent edits of other columns.
  ''' </summary>
  <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_ContactMessage", DbType:="NVarChar(MAX)", UpdateCheck:=UpdateCheck.Never)> _
  Public Property ContactMessage() As String
    Get
      Return Me._ContactMessage
    End Get
    Set(ByVal value As String)
      If (String.Equals(Me._ContactMessage, value) = False) Then
        Me.SendPropertyChanging()
        Me._ContactMessage = value
        Me.SendPropertyChanged("ContactMessage")
      End If
    End Set
  End Property

  ''' <summary>
  ''' PageMargin and PageMarginSource carry no UpdateCheck setting. Their original values are
  ''' therefore compared during optimistic concurrency checks on update, unlike the neighbouring
  ''' print settings.
  ''' </summary>
  <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_PageMargin", DbType:="Int")>  _
  Public Property PageMargin() As Global.System.Nullable(Of Integer)
    Get
      Return Me._PageMargin
    End Get
    Set
      If (Me._PageMargin.Equals(value) = false) Then
        Me.SendPropertyChanging
        Me._PageMargin = value
        Me.SendPropertyChanged("PageMargin")
      End If
    End Set
  End Property

  ''' <summary>
  ''' Source column for PageMargin; it also keeps the default update check.
  ''' </summary>
  <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_PageMarginSource", DbType:="Int")>
  Public Property PageMarginSource() As Global.System.Nullable(Of Integer)
    Get
      Return Me._PageMarginSource
    End Get
    Set
      If (Me._PageMarginSource.Equals(value) = false) Then
        Me.SendPropertyChanging
        Me._PageMarginSource = value
        Me.SendPropertyChanged("PageMarginSource")
      End If
    End Set
  End Property

  ''' <summary>
  ''' Start of the Bit and Source pairs for totals and expense printing, running down to
  ''' PrintExpenseSource. Every pair follows the same compare, notify, assign and notify sequence.
  ''' </summary>
  <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_PrintGrandSubtotal", DbType:="Bit", UpdateCheck:=UpdateCheck.Never)> _
  Public Property PrintGrandSubtotal() As Global.System.Nullable(Of Boolean)
    Get
      Return Me._PrintGrandSubtotal
    End Get
    Set
      If (Me._PrintGrandSubtotal.Equals(value) = False) Then
        Me.SendPropertyChanging
        Me._PrintGrandSubtotal = value
        Me.SendPropertyChanged("PrintGrandSubtotal")
      End If
    End Set
  End Property

  <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_PrintGrandSubtotalSource", DbType:="Int", UpdateCheck:=UpdateCheck.Never)> _
  Public Property PrintGrandSubtotalSource() As Global.System.Nullable(Of Integer)
    Get
      Return Me._PrintGrandSubtotalSource
    End Get
    Set
      If (Me._PrintGrandSubtotalSource.Equals(value) = False) Then
        Me.SendPropertyChanging
        Me._PrintGrandSubtotalSource = value
        Me.SendPropertyChanged("PrintGrandSubtotalSource")
      End If
    End Set
  End Property

  <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_PrintSecondPageHeader", DbType:="Bit", UpdateCheck:=UpdateCheck.Never)> _
  Public Property PrintSecondPageHeader() As Global.System.Nullable(Of Boolean)
    Get
      Return Me._PrintSecondPageHeader
    End Get
    Set
      If (Me._PrintSecondPageHeader.Equals(value) = False) Then
        Me.SendPropertyChanging
        Me._PrintSecondPageHeader = value
        Me.SendPropertyChanged("PrintSecondPageHeader")
      End If
    End Set
  End Property

  <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_PrintSecondPageHeaderSource", DbType:="Int", UpdateCheck:=UpdateCheck.Never)> _
  Public Property PrintSecondPageHeaderSource() As Global.System.Nullable(Of Integer)
    Get
      Return Me._PrintSecondPageHeaderSource
    End Get
    Set
      If (Me._PrintSecondPageHeaderSource.Equals(value) = False) Then
        Me.SendPropertyChanging
        Me._PrintSecondPageHeaderSource = value
        Me.SendPropertyChanged("PrintSecondPageHeaderSource")
      End If
    End Set
  End Property

  <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_AlwaysPrintAmountInTotals", DbType:="Bit", UpdateCheck:=UpdateCheck.Never)>
  Public Property AlwaysPrintAmountInTotals() As System.Nullable(Of Boolean)
    Get
      Return Me._AlwaysPrintAmountInTotals
    End Get
    Set
      If (Me._AlwaysPrintAmountInTotals.Equals(value) = False) Then
        Me.SendPropertyChanging
        Me._AlwaysPrintAmountInTotals = value
        Me.SendPropertyChanged("AlwaysPrintAmountInTotals")
      End If
    End Set
  End Property

  <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_AlwaysPrintAmountInTotalsSource", DbType:="Int", UpdateCheck:=UpdateCheck.Never)>
  Public Property AlwaysPrintAmountInTotalsSource() As System.Nullable(Of Integer)
    Get
      Return Me._AlwaysPrintAmountInTotalsSource
    End Get
    Set
      If (Me._AlwaysPrintAmountInTotalsSource.Equals(value) = False) Then
        Me.SendPropertyChanging
        Me._AlwaysPrintAmountInTotalsSource = value
        Me.SendPropertyChanged("AlwaysPrintAmountInTotalsSource")
      End If
    End Set
  End Property

  <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_SummarizeExpense", DbType:="Bit", UpdateCheck:=UpdateCheck.Never)>
  Public Property SummarizeExpense() As System.Nullable(Of Boolean)
    Get
      Return Me._SummarizeExpense
    End Get
    Set
      If (Me._SummarizeExpense.Equals(value) = False) Then
        Me.SendPropertyChanging
        Me._SummarizeExpense = value
        Me.SendPropertyChanged("SummarizeExpense")
      End If
    End Set
  End Property

  <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_SummarizeExpenseSource", DbType:="Int", UpdateCheck:=UpdateCheck.Never)>
  Public Property SummarizeExpenseSource() As System.Nullable(Of Integer)
    Get
      Return Me._SummarizeExpenseSource
    End Get
    Set
      If (Me._SummarizeExpenseSource.Equals(value) = False) Then
        Me.SendPropertyChanging
        Me._SummarizeExpenseSource = value
        Me.SendPropertyChanged("SummarizeExpenseSource")
      End If
    End Set
  End Property

  <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_PrintAccountNumber", DbType:="Bit", UpdateCheck:=UpdateCheck.Never)>
  Public Property PrintAccountNumber() As System.Nullable(Of Boolean)
    Get
      Return Me._PrintAccountNumber
    End Get
    Set
      If (Me._PrintAccountNumber.Equals(value) = False) Then
        Me.SendPropertyChanging
        Me._PrintAccountNumber = value
        Me.SendPropertyChanged("PrintAccountNumber")
      End If
    End Set
  End Property

  <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_PrintAccountNumberSource", DbType:="Int", UpdateCheck:=UpdateCheck.Never)>
  Public Property PrintAccountNumberSource() As System.Nullable(Of Integer)
    Get
      Return Me._PrintAccountNumberSource
    End Get
    Set
      If (Me._PrintAccountNumberSource.Equals(value) = False) Then
        Me.SendPropertyChanging
        Me._PrintAccountNumberSource = value
        Me.SendPropertyChanged("PrintAccountNumberSource")
      End If
    End Set
  End Property

  <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_PrintExpense", DbType:="Bit", UpdateCheck:=UpdateCheck.Never)>
  Public Property PrintExpense() As System.Nullable(Of Boolean)
    Get
      Return Me._PrintExpense
    End Get
    Set
      If (Me._PrintExpense.Equals(value) = False) Then
        Me.SendPropertyChanging
        Me._PrintExpense = value
        Me.SendPropertyChanged("PrintExpense")
      End If
    End Set
  End Property

  <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_PrintExpenseSource", DbType:="Int", UpdateCheck:=UpdateCheck.Never)>
  Public Property PrintExpenseSource() As System.Nullable(Of Integer)
    Get
      Return Me._PrintExpenseSource
    End Get
    Set
      If (Me._PrintExpenseSource.Equals(value) = False) Then
        Me.SendPropertyChanging
        Me._PrintExpenseSource = value
        Me.SendPropertyChanged("PrintExpenseSource")
      End If
    End Set
  End Property

  ''' <summary>
  ''' The type name is written as Nvarchar(50) in this mapping; SQL Server type names are
  ''' case-insensitive, so it matches the NVarChar(50) used elsewhere.
  ''' </summary>
  <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_GrandSubtotalDesc", DbType:="Nvarchar(50)", UpdateCheck:=UpdateCheck.Never)> _
  Public Property GrandSubtotalDesc() As String
    Get
      Return Me._GrandSubtotalDesc
    End Get
    Set(ByVal value As String)
      If (String.Equals(Me._GrandSubtotalDesc, value) = False) Then
        Me.SendPropertyChanging()
        Me._GrandSubtotalDesc = value
        Me.SendPropertyChanged("GrandSubtotalDesc")
      End If
    End Set
  End Property

  <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_GrandSubtotalDescSource", DbType:="Int", UpdateCheck:=UpdateCheck.Never)>
  Public Property GrandSubtotalDescSource() As Global.System.Nullable(Of Integer)
    Get
      Return Me._GrandSubtotalDescSource
    End Get
    Set
      If (Me._GrandSubtotalDescSource.Equals(value) = False) Then
        Me.SendPropertyChanging
        Me._GrandSubtotalDescSource = value
        Me.SendPropertyChanged("GrandSubtotalDescSource")
      End If
    End Set
  End Property

  ''' <summary>
  ''' Nullable Int column, mapped separately from PageMargin and paired with TopMarginSource.
  ''' </summary>
  <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_TopMargin", DbType:="Int", UpdateCheck:=UpdateCheck.Never)>
  Public Property TopMargin() As Global.System.Nullable(Of Integer)
    Get
      Return Me._TopMargin
    End Get
    Set
      If (Me._TopMargin.Equals(value) = False) Then
        Me.SendPropertyChanging
        Me._TopMargin = value
        Me.SendPropertyChanged("TopMargin")
      End If
    End Set
  End Property

  <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_TopMarginSource", DbType:="Int", UpdateCheck:=UpdateCheck.Never)>
  Public Property TopMarginSource() As Global.System.Nullable(Of Integer)
    Get
      Return Me._TopMarginSource
    End Get
    Set
      If (Me._TopMarginSource.Equals(value) = False) Then
        Me.SendPropertyChanging
        Me._TopMarginSource = value
        Me.SendPropertyChanged("TopMarginSource")
      End If
    End Set
  End Property

  ''' <summary>
  ''' Bit column that has no paired Source column in this class.
  ''' </summary>
  <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_IncludeInFormLetters", DbType:="Bit", UpdateCheck:=UpdateCheck.Never)>
  Public Property IncludeInFormLetters() As Global.System.Nullable(Of Boolean)
    Get
      Return Me._IncludeInFormLetters
    End Get
    Set
      If (Me._IncludeInFormLetters.Equals(value) = false) Then
        Me.SendPropertyChanging
        Me._IncludeInFormLetters = value
        Me.SendPropertyChanged("IncludeInFormLetters")
      End If
    End Set
  End Property

  ''' <summary>
  ''' UpdateCheck.Never is needed for the XML column, because SQL Server cannot compare xml values
  ''' with the equality used in a concurrency WHERE clause.
  ''' </summary>
  <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_SensitiveInfo", DbType:="XML", UpdateCheck:=UpdateCheck.Never)> _
  Public Property SensitiveInfo() As XElement
    Get
      Return Me._SensitiveInfo.Value
    End Get
    Set(ByVal value As XElement)
      ' XElement does not override Equals, so Object.Equals compares references here. Assigning a
      ' different XElement with identical content still raises both events, while editing the
      ' stored XElement in place bypasses this setter and raises no notification from this class.
      If (Object.Equals(Me._SensitiveInfo.Value, value) = False) Then
        Me.SendPropertyChanging
        Me._SensitiveInfo.Value = value
        Me.SendPropertyChanged("SensitiveInfo")
      End If
    End Set
  End Property

  ''' <summary>
  ''' NVarChar(MAX) string compared ordinally like the other text columns.
  ''' </summary>
  <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_ProFileID", DbType:="NVarChar(MAX)", UpdateCheck:=UpdateCheck.Never)> _
Public Property ProFileID() As String
    Get
      Return Me._ProFileID
    End Get
    Set(ByVal value As String)
      If (String.Equals(Me._ProFileID, value) = False) Then
        Me.SendPropertyChanging()
        Me._ProFileID = value
        Me.SendPropertyChanged("ProFileID")
      End If
    End Set
  End Property

  ''' <summary>
  ''' Nullable Int column with no association declared in this class; only the number is tracked.
  ''' </summary>
  <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_TaxRegionID", DbType:="int", UpdateCheck:=UpdateCheck.Never)> _
Public Property TaxRegionID() As Global.System.Nullable(Of Integer)
    Get
      Return Me._TaxRegionID
    End Get
    Set
      If (Me._TaxRegionID.Equals(value) = False) Then
        Me.SendPropertyChanging
        Me._TaxRegionID = value
        Me.SendPropertyChanged("TaxRegionID")
      End If
    End Set
  End Property

  ''' <summary>
  ''' NVarChar(100) description paired with fldSalesTaxDescSource2 below.
  ''' </summary>
  <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldSalesTaxDesc2", DbType:="Nvarchar(100)", UpdateCheck:=UpdateCheck.Never)> _
  Public Property fldSalesTaxDesc2() As String
    Get
      Return Me._fldSalesTaxDesc2
    End Get
    Set(ByVal value As String)
      If (String.Equals(Me._fldSalesTaxDesc2, value) = False) Then
        Me.SendPropertyChanging()
        Me._fldSalesTaxDesc2 = value
        Me.SendPropertyChanged("fldSalesTaxDesc2")
      End If
    End Set
  End Property

  <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldSalesTaxDescSource2", DbType:="int", UpdateCheck:=UpdateCheck.Never)> _
Public Property fldSalesTaxDescSource2() As Global.System.Nullable(Of Integer)
    Get
      Return Me._fldSalesTaxDescSource2
    End Get
    Set
      If (Me._fldSalesTaxDescSource2.Equals(value) = False) Then
        Me.SendPropertyChanging
        Me._fldSalesTaxDescSource2 = value
        Me.SendPropertyChanged("fldSalesTaxDescSource2")
      End If
    End Set
  End Property

  ''' <summary>
  ''' Nullable DateTime column; a value that was never set stays Nothing and is written as NULL.
  ''' </summary>
  <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_LacerteSyncDate", DbType:="DateTime", UpdateCheck:=UpdateCheck.Never)>
  Public Property LacerteSyncDate() As System.Nullable(Of Date)
    Get
      Return Me._LacerteSyncDate
    End Get
    Set
      ' Nullable(Of Date).Equals compares the stored ticks. Two times that differ by a single tick
      ' count as a change, so assigning the current time again raises both events.
      If (Me._LacerteSyncDate.Equals(value) = False) Then
        Me.SendPropertyChanging
        Me._LacerteSyncDate = value
        Me.SendPropertyChanged("LacerteSyncDate")
      End If
    End Set
  End Property

  <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_LacerteAttemptedSyncDate", DbType:="DateTime", UpdateCheck:=UpdateCheck.Never)>
  Public Property LacerteAttemptedSyncDate() As System.Nullable(Of Date)
    Get
      Return Me._LacerteAttemptedSyncDate
    End Get
    Set
      If (Me._LacerteAttemptedSyncDate.Equals(value) = False) Then
        Me.SendPropertyChanging
        Me._LacerteAttemptedSyncDate = value
        Me.SendPropertyChanged("LacerteAttemptedSyncDate")
      End If
    End Set
  End Property

  ''' <summary>
  ''' Nullable Int column paired with InvoiceFooterSource below.
  ''' </summary>
  <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_InvoiceFooterSize", DbType:="int", UpdateCheck:=UpdateCheck.Never)>
  Public Property InvoiceFooterSize() As Global.System.Nullable(Of Integer)
    Get
      Return Me._InvoiceFooterSize
    End Get
    Set
      If (Me._InvoiceFooterSize.Equals(value) = False) Then
        Me.SendPropertyChanging
        Me._InvoiceFooterSize = value
        Me.SendPropertyChanged("InvoiceFooterSize")
      End If
    End Set
  End Property

  <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_InvoiceFooterSource", DbType:="int", UpdateCheck:=UpdateCheck.Never)>
  Public Property InvoiceFooterSource() As Global.System.Nullable(Of Integer)
    Get
      Return Me._InvoiceFooterSource
    End Get
    Set
      If (Me._InvoiceFooterSource.Equals(value) = False) Then
        Me.SendPropertyChanging
        Me._InvoiceFooterSource = value
        Me.SendPropertyChanged("InvoiceFooterSource")
      End If
    End Set
  End Property

  ''' <summary>
  ''' Lower-case bit in DbType is the same SQL type as Bit used elsewhere.
  ''' </summary>
  <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldAllowAutoreminderEmails", DbType:="bit", UpdateCheck:=UpdateCheck.Never)>
  Public Property fldAllowAutoreminderEmails() As System.Nullable(Of Boolean)
    Get
      Return Me._fldAllowAutoreminderEmails
    End Get
    Set
      If (Me._fldAllowAutoreminderEmails.Equals(value) = False) Then
        Me.SendPropertyChanging
        Me._fldAllowAutoreminderEmails = value
        Me.SendPropertyChanged("fldAllowAutoreminderEmails")
      End If
    End Set
  End Property

  ''' <summary>
  ''' Column limited to three characters; the setter enforces no length, so a longer value is only
  ''' rejected or cut when it reaches the database.
  ''' </summary>
  <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldAutoreminderTextSetting", DbType:="nvarchar(3)", UpdateCheck:=UpdateCheck.Never)> _
  Public Property fldAutoreminderTextSetting() As String
    Get
      Return Me._fldAutoreminderTextSetting
    End Get
    Set(ByVal value As String)
      If (String.Equals(Me._fldAutoreminderTextSetting, value) = False) Then
        Me.SendPropertyChanging()
        Me._fldAutoreminderTextSetting = value
        Me.SendPropertyChanged("fldAutoreminderTextSetting")
      End If
    End Set
  End Property

  ''' <summary>
  ''' No DbType is given for this column or the next, so LINQ to SQL infers the SQL type from the
  ''' property type: Int here and Bit for PrintProgressBillTitle.
  ''' </summary>
  <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_PrintProgressBillTitleSource", UpdateCheck:=UpdateCheck.Never)> _
  Public Property PrintProgressBillTitleSource() As Global.System.Nullable(Of Integer)
    Get
      Return Me._PrintProgressBillTitleSource
    End Get
    Set
      If (Me._PrintProgressBillTitleSource.Equals(value) = False) Then
        Me.SendPropertyChanging
        Me._PrintProgressBillTitleSource = value
        Me.SendPropertyChanged("PrintProgressBillTitleSource")
      End If
    End Set
  End Property

  ''' <summary>
  ''' Tri-state flag with an inferred Bit column type; Nothing and False are treated as different
  ''' values.
  ''' </summary>
  <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_PrintProgressBillTitle", UpdateCheck:=UpdateCheck.Never)> _
  Public Property PrintProgressBillTitle() As Global.System.Nullable(Of Boolean)
    Get
      Return Me._PrintProgressBillTitle
    End Get
    Set
      If (Me._PrintProgressBillTitle.Equals(value) = False) Then
        Me.SendPropertyChanging
        Me._PrintProgressBillTitle = value
        Me.SendPropertyChanged("PrintProgressBillTitle")
      End If
    End Set
  End Property

  ''' <summary>
  ''' NVarChar(MAX) text stored as one string; this class does not split or parse it.
  ''' </summary>
  <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_BillingEmailAddresses", DbType:="nvarchar(max)", UpdateCheck:=UpdateCheck.Never)> _
  Public Property BillingEmailAddresses() As String
    Get
      Return Me._BillingEmailAddresses
    End Get
    Set(ByVal value As String)
      If (String.Equals(Me._BillingEmailAddresses, value) = False) Then
        Me.SendPropertyChanging()
        Me._BillingEmailAddresses = value
        Me.SendPropertyChanged("BillingEmailAddresses")
      End If
    End Set
  End Property

  ''' <summary>
  ''' One Source column shared by the two invoice report flags that follow.
  ''' </summary>
  <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_IncludeInvoiceReportsSource", DbType:="int", UpdateCheck:=UpdateCheck.Never)> _
  Public Property IncludeInvoiceReportsSource() As Global.System.Nullable(Of Integer)
    Get
      Return Me._IncludeInvoiceReportsSource
    End Get
    Set
      If (Me._IncludeInvoiceReportsSource.Equals(value) = False) Then
        Me.SendPropertyChanging
        Me._IncludeInvoiceReportsSource = value
        Me.SendPropertyChanged("IncludeInvoiceReportsSource")
      End If
    End Set
  End Property

  <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_IncludeStatementOnInvoice", DbType:="bit", UpdateCheck:=UpdateCheck.Never)> _
  Public Property IncludeStatementOnInvoice() As Global.System.Nullable(Of Boolean)
    Get
      Return Me._IncludeStatementOnInvoice
    End Get
    Set
      If (Me._IncludeStatementOnInvoice.Equals(value) = False) Then
        Me.SendPropertyChanging
        Me._IncludeStatementOnInvoice = value
        Me.SendPropertyChanged("IncludeStatementOnInvoice")
      End If
    End Set
  End Property

  <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_IncludeWipReportOnInvoice", DbType:="bit", UpdateCheck:=UpdateCheck.Never)>
  Public Property IncludeWipReportOnInvoice() As Global.System.Nullable(Of Boolean)
    Get
      Return Me._IncludeWipReportOnInvoice
    End Get
    Set
      If (Me._IncludeWipReportOnInvoice.Equals(value) = False) Then
        Me.SendPropertyChanging
        Me._IncludeWipReportOnInvoice = value
        Me.SendPropertyChanged("IncludeWipReportOnInvoice")
      End If
    End Set
  End Property

  ''' <summary>
  ''' The late fee columns from here to LateFeeDoNotCalcDays are all Int apart from
  ''' MonthlyInterestRate. Each is tracked on its own, so changing one raises events only for that
  ''' property.
  ''' </summary>
  <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_LateFeeGracePeriodSource", DbType:="int", UpdateCheck:=UpdateCheck.Never)>
  Public Property LateFeeGracePeriodSource() As Global.System.Nullable(Of Integer)
    Get
      Return Me._LateFeeGracePeriodSource
    End Get
    Set
      If (Me._LateFeeGracePeriodSource.Equals(value) = False) Then
        Me.SendPropertyChanging
        Me._LateFeeGracePeriodSource = value
        Me.SendPropertyChanged("LateFeeGracePeriodSource")
      End If
    End Set
  End Property

  <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_LateFeeGracePeriod", DbType:="int", UpdateCheck:=UpdateCheck.Never)>
  Public Property LateFeeGracePeriod() As Global.System.Nullable(Of Integer)
    Get
      Return Me._LateFeeGracePeriod
    End Get
    Set
      If (Me._LateFeeGracePeriod.Equals(value) = False) Then
        Me.SendPropertyChanging
        Me._LateFeeGracePeriod = value
        Me.SendPropertyChanged("LateFeeGracePeriod")
      End If
    End Set
  End Property

  ''' <summary>
  ''' float in SQL Server maps to Double. The setter stores the value as given, without rounding or
  ''' range checks.
  ''' </summary>
  <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_MonthlyInterestRate", DbType:="float", UpdateCheck:=UpdateCheck.Never)>
  Public Property MonthlyInterestRate() As Global.System.Nullable(Of Double)
    Get
      Return Me._MonthlyInterestRate
    End Get
    Set
      ' Double equality is exact. Moving from 1.5 to 1.5000001 raises both events, while writing
      ' 1.5 again raises none; Double.Equals also treats NaN as equal to NaN.
      If (Me._MonthlyInterestRate.Equals(value) = False) Then
        Me.SendPropertyChanging
        Me._MonthlyInterestRate = value
        Me.SendPropertyChanged("MonthlyInterestRate")
      End If
    End Set
  End Property

  ''' <summary>
  ''' Unit column for LateFeeGracePeriod; the two are separate columns and no conversion between
  ''' them happens here.
  ''' </summary>
  <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_LateFeeGracePeriodUnit", DbType:="int", UpdateCheck:=UpdateCheck.Never)>
  Public Property LateFeeGracePeriodUnit() As Global.System.Nullable(Of Integer)
    Get
      Return Me._LateFeeGracePeriodUnit
    End Get
    Set
      If (Me._LateFeeGracePeriodUnit.Equals(value) = False) Then
        Me.SendPropertyChanging
        Me._LateFeeGracePeriodUnit = value
        Me.SendPropertyChanged("LateFeeGracePeriodUnit")
      End If
    End Set
  End Property

  <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_LateFeeDoNotCalcOptionSource", DbType:="int", UpdateCheck:=UpdateCheck.Never)>
  Public Property LateFeeDoNotCalcOptionSource() As Global.System.Nullable(Of Integer)
    Get
      Return Me._LateFeeDoNotCalcOptionSource
    End Get
    Set
      If (Me._LateFeeDoNotCalcOptionSource.Equals(value) = False) Then
        Me.SendPropertyChanging
        Me._LateFeeDoNotCalcOptionSource = value
        Me.SendPropertyChanged("LateFeeDoNotCalcOptionSource")
      End If
    End Set
  End Property

  ''' <summary>
  ''' Int option column, paired with LateFeeDoNotCalcOptionSource above and LateFeeDoNotCalcDays
  ''' below.
  ''' </summary>
  <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_LateFeeDoNotCalcOption", DbType:="int", UpdateCheck:=UpdateCheck.Never)>
  Public Property LateFeeDoNotCalcOption() As Global.System.Nullable(Of Integer)
    Get
      Return Me._LateFeeDoNotCalcOption
    End Get
    Set
      If (Me._LateFeeDoNotCalcOption.Equals(value) = False) Then
        Me.SendPropertyChanging
        Me._LateFeeDoNotCalcOption = value
        Me.SendPropertyChanged("LateFeeDoNotCalcOption")
      End If
    End Set
  End Property

  <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_LateFeeDoNotCalcDays", DbType:="int", UpdateCheck:=UpdateCheck.Never)>
  Public Property LateFeeDoNotCalcDays() As Global.System.Nullable(Of Integer)
    Get
      Return Me._LateFeeDoNotCalcDays
    End Get
    Set
      If (Me._LateFeeDoNotCalcDays.Equals(value) = False) Then
        Me.SendPropertyChanging
        Me._LateFeeDoNotCalcDays = value
        Me.SendPropertyChanged("LateFeeDoNotCalcDays")
      End If
    End Set
  End Property

  ''' <summary>
  ''' LateFeeInterestPeriod, its Unit, and the following Source column are tracked as three separate
  ''' values.
  ''' </summary>
  <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_LateFeeInterestPeriod", DbType:="Int", UpdateCheck:=UpdateCheck.Never)> _
  Public Property LateFeeInterestPeriod() As System.Nullable(Of Integer)
    Get
      Return Me._LateFeeInterestPeriod
    End Get
    Set
      If (Me._LateFeeInterestPeriod.Equals(value) = False) Then
        Me.SendPropertyChanging
        Me._LateFeeInterestPeriod = value
        Me.SendPropertyChanged("LateFeeInterestPeriod")
      End If
    End Set
  End Property

  <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_LateFeeInterestPeriodUnit", DbType:="Int", UpdateCheck:=UpdateCheck.Never)> _
  Public Property LateFeeInterestPeriodUnit() As System.Nullable(Of Integer)
    Get
      Return Me._LateFeeInterestPeriodUnit
    End Get
    Set
      If (Me._LateFeeInterestPeriodUnit.Equals(value) = False) Then
        Me.SendPropertyChanging
        Me._LateFeeInterestPeriodUnit = value
        Me.SendPropertyChanged("LateFeeInterestPeriodUnit")
      End If
    End Set
  End Property

  ''' <summary>
  ''' The property name and its Storage field are spelled LateFeeInterestPeriodSoruce, and the
  ''' column name is taken from the property. Renaming either side alone breaks the mapping.
  ''' </summary>
  <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_LateFeeInterestPeriodSoruce", DbType:="Int", UpdateCheck:=UpdateCheck.Never)>
  Public Property LateFeeInterestPeriodSoruce() As System.Nullable(Of Integer)
    Get
      Return Me._LateFeeInterestPeriodSoruce
    End Get
    Set
      If (Me._LateFeeInterestPeriodSoruce.Equals(value) = False) Then
        Me.SendPropertyChanging
        Me._LateFeeInterestPeriodSoruce = value
        Me.SendPropertyChanged("LateFeeInterestPeriodSoruce")
      End If
    End Set
  End Property


  ''' <summary>
  ''' Declares the foreign key relationship: ThisKey ContactID matches tblContact.fldContactID, and
  ''' the setter below keeps both sides in sync.
  ''' </summary>
  <Global.System.Data.Linq.Mapping.AssociationAttribute(Name:="tblContact_ContactInformation", Storage:="_tblContact", ThisKey:="ContactID", OtherKey:="fldContactID", IsForeignKey:=true)>
  Public Property tblContact() As tblContact
    Get
      Return Me._tblContact.Entity
    End Get
    Set
      ' The current entity is read before any change so it can be detached from its collection
      ' afterwards.
      Dim previousValue As tblContact = Me._tblContact.Entity
      ' The block runs when the new value differs from the current one. It also runs when the
      ' reference has never been loaded or assigned, so assigning Nothing to an untouched
      ' reference still marks it as assigned. After that, the ContactID setter no longer accepts a
      ' new key.
      If (((Object.Equals(previousValue, value) = false)  _
                  OrElse (Me._tblContact.HasLoadedOrAssignedValue = false)) _
                  = true) Then
        Me.SendPropertyChanging
        ' Detaching only happens when there was a previous parent; a first assignment skips it.
        If (previousValue Is Nothing) = false Then
          ' The entity is cleared before Remove is called. If the collection removal comes back
          ' into this setter, it reads Nothing as the previous value and skips another Remove.
          Me._tblContact.Entity = Nothing
          previousValue.ContactInformations.Remove(Me)
        End If
        ' The new parent is stored before it is added to its collection. An Add that reads this
        ' reference back therefore sees the final value and takes the equality early exit.
        Me._tblContact.Entity = value
        If (value Is Nothing) = false Then
          value.ContactInformations.Add(Me)
          ' The key is copied into the field directly rather than through ContactID, whose setter
          ' would throw now that the reference is assigned. For example, moving the row from a
          ' contact with fldContactID 7 to one with 12 removes it from the first collection, adds
          ' it to the second, and leaves _ContactID at 12.
          Me._ContactID = value.fldContactID
        Else
          ' Clearing the reference also clears the foreign key, so a row with no parent is written
          ' with a NULL ContactID.
          Me._ContactID = Nothing
        End If
        ' Only one pair of events is raised, both for tblContact; the ContactID change made above
        ' does not raise its own notification.
        Me.SendPropertyChanged("tblContact")
      End If
    End Set
  End Property

  ''' <summary>
  ''' These two events are what a change tracker such as a DataContext subscribes to.
  ''' PropertyChanging must fire before each field write so that the original values can be
  ''' recorded.
  ''' </summary>
  Public Event PropertyChanging As PropertyChangingEventHandler Implements INotifyPropertyChanging.PropertyChanging
  Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

  ''' <summary>
  ''' Overridable, so a derived class can add work before every column change; each setter calls it
  ''' after the equality check and before the assignment.
  ''' </summary>
  Protected Overridable Sub SendPropertyChanging()
    ' PropertyChangingEvent is the hidden backing field that VB generates for the event; it is
    ' Nothing while no handler is attached.
    If (Me.PropertyChangingEvent IsNot Nothing) Then
      RaiseEvent PropertyChanging(Me, emptyChangingEventArgs)
    End If
  End Sub

  ''' <summary>
  ''' Called after the field has been updated, so handlers that read the property see the new value.
  ''' </summary>
  Protected Overridable Sub SendPropertyChanged(ByVal propertyName As String)
    If (Me.PropertyChangedEvent IsNot Nothing) Then
      ' A new PropertyChangedEventArgs is made for every call because each one carries a different
      ' property name, unlike the shared args used for PropertyChanging.
      RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
    End If
  End Sub

End Class
