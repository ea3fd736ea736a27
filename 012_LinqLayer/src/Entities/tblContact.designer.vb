Option Strict On
Option Explicit On

''' <summary>
''' Row of dbo.tblContacts. Columns are the ones LinqLayer and the other parts read or write.
''' </summary>
<Global.System.Data.Linq.Mapping.TableAttribute(Name:="dbo.tblContacts")>  _
Partial Public Class tblContact
    Implements System.ComponentModel.INotifyPropertyChanging, System.ComponentModel.INotifyPropertyChanged
    
    Private Shared emptyChangingEventArgs As System.ComponentModel.PropertyChangingEventArgs = New System.ComponentModel.PropertyChangingEventArgs(String.Empty)
    
    Private _fldContactID As Integer
    
    Private _APXPayerID As String
    
    Private _APXSurchargeAlwaysAsk As System.Nullable(Of Boolean)
    
    Private _APXSurchargeClient As System.Nullable(Of Boolean)
    
    Private _fldAccountNumber As String
    
    Private _fldAddressLine1 As String
    
    Private _fldAddressLine2 As String
    
    Private _fldAddressLine3 As String
    
    Private _fldAssignedEmpID As System.Nullable(Of Integer)
    
    Private _fldBillingContactID As System.Nullable(Of Integer)
    
    Private _fldBillingManagerID As System.Nullable(Of Integer)
    
    Private _fldBillingTierID As System.Nullable(Of Integer)
    
    Private _fldCity As String
    
    Private _fldClientSince As System.Nullable(Of Date)
    
    Private _fldCompanyID As System.Nullable(Of Integer)
    
    Private _fldCompanyName As String
    
    Private _fldContactMiddleInitial As String
    
    Private _fldContactTypeID As System.Nullable(Of Integer)
    
    Private _fldContactWorkAddress As String
    
    Private _fldCountry As String
    
    Private _fldCreatedBy As System.Nullable(Of Integer)
    
    Private _fldCreatedDate As System.Nullable(Of Date)
    
    Private _fldCurrent As System.Nullable(Of Boolean)
    
    Private _fldCustom1 As String
    
    Private _fldCustom2 As String
    
    Private _fldCustom3 As String
    
    Private _fldCustom4 As String
    
    Private _fldCustom5 As String
    
    Private _fldCustomerNumber As String
    
    Private _fldCustServPhone As String
    
    Private _fldDOB As System.Nullable(Of Date)
    
    Private _fldDOI As System.Nullable(Of Date)
    
    Private _fldEDDNumber As String
    
    Private _fldEmailAddress As String
    
    Private _fldEntityTypeID As System.Nullable(Of Integer)
    
    Private _fldExchangeExternalID As String
    
    Private _fldExtraPhone1 As String
    
    Private _fldExtraPhone1Desc As String
    
    Private _fldExtraPhone2 As String
    
    Private _fldExtraPhone2Desc As String
    
    Private _fldFaxPhone As String
    
    Private _fldFEIN As String
    
    Private _fldFirstName As String
    
    Private _fldFYEnding As System.Nullable(Of Date)
    
    Private _fldHomePhone As String
    
    Private _fldIndustryID As System.Nullable(Of Integer)
    
    Private _fldIntPhone As String
    
    Private _fldInvoiceBalanceDueDescSource As System.Nullable(Of Integer)
    
    Private _fldInvoiceBillingAddress As String
    
    Private _fldInvoiceBillingAddressSource As System.Nullable(Of Integer)
    
    Private _fldInvoiceClosingSource As System.Nullable(Of Integer)
    
    Private _fldinvoiceDefaultBalanceDueDesc As String
    
    Private _fldInvoiceDefaultClosingParagraph As String
    
    Private _fldInvoiceDefaultDescParagraph As String
    
    Private _fldInvoiceDefaultDiscountDesc As String
    
    Private _fldInvoiceDefaultEmailFormat As System.Nullable(Of Integer)
    
    Private _fldInvoiceDefaultEmailSource As System.Nullable(Of Integer)
    
    Private _fldInvoiceDefaultHeaderParagraph As String
    
    Private _fldInvoiceDefaultIncludeExpense As System.Nullable(Of Boolean)
    
    Private _fldInvoiceDefaultIncludeExpenseNotes As System.Nullable(Of Boolean)
    
    Private _fldInvoiceDefaultIncludeExpenseNotesSource As System.Nullable(Of Integer)
    
    Private _fldInvoiceDefaultLevelofDetail As System.Nullable(Of Integer)
    
    Private _fldInvoiceDefaultLongWorkCodes As System.Nullable(Of Boolean)
    
    Private _fldInvoiceDefaultPaymentDesc As String
    
    Private _fldInvoiceDefaultPrevBalanceDesc As String
    
    Private _fldInvoiceDefaultPrintAging As System.Nullable(Of Boolean)
    
    Private _fldInvoiceDefaultPrintColumns As System.Nullable(Of Boolean)
    
    Private _fldInvoiceDefaultPrintHours As System.Nullable(Of Boolean)
    
    Private _fldInvoiceDefaultPrintPrevBalancePayment As System.Nullable(Of Boolean)
    
    Private _fldInvoiceDefaultPrintRates As System.Nullable(Of Boolean)
    
    Private _fldInvoiceDefaultShowSubtotal As System.Nullable(Of Boolean)
    
    Private _fldInvoiceDefaultToBeEmailed As System.Nullable(Of Boolean)
    
    Private _fldInvoiceDefaultToBePrinted As System.Nullable(Of Boolean)
    
    Private _fldInvoiceDefaultTotalLineDesc As String
    
    Private _fldInvoiceDefaultTotalLineDescExp As String
    
    Private _fldInvoiceDefaultTypeNew As System.Nullable(Of Integer)
    
    Private _fldInvoiceDefaultUseClosing As System.Nullable(Of Boolean)
    
    Private _fldInvoiceDefaultUseHeader As System.Nullable(Of Boolean)
    
    Private _fldInvoiceDefaultUseLetterHead As System.Nullable(Of Boolean)
    
    Private _fldInvoiceDefaultUseLetterheadGraphic As System.Nullable(Of Boolean)
    
    Private _fldinvoiceDefaultZeroAmountDesc As String
    
    Private _fldInvoiceDescSource As System.Nullable(Of Integer)
    
    Private _fldinvoiceDiscountDescSource As System.Nullable(Of Integer)
    
    Private _fldInvoiceHeaderSource As System.Nullable(Of Integer)
    
    Private _fldInvoiceIncludeExpenseSource As System.Nullable(Of Integer)
    
    Private _fldInvoiceInlineExpenses As System.Nullable(Of Boolean)
    
    Private _fldInvoiceInlineExpensesSource As System.Nullable(Of Integer)
    
    Private _fldInvoiceLongWorkCodesSource As System.Nullable(Of Integer)
    
    Private _fldInvoicePaymentDescSource As System.Nullable(Of Integer)
    
    Private _fldInvoicePrevBalanceDescSource As System.Nullable(Of Integer)
    
    Private _fldInvoicePrintAgingSource As System.Nullable(Of Integer)
    
    Private _fldInvoicePrintAmounts As System.Nullable(Of Boolean)
    
    Private _fldInvoicePrintAmountsSource As System.Nullable(Of Integer)
    
    Private _fldInvoicePrintColumnsSource As System.Nullable(Of Integer)
    
    Private _fldInvoicePrintHoursSource As System.Nullable(Of Integer)
    
    Private _fldInvoicePrintInvoiceNumberSource As System.Nullable(Of Integer)
    
    Private _fldInvoicePrintPrevBalancePaymentSource As System.Nullable(Of Integer)
    
    Private _fldInvoicePrintRatesSource As System.Nullable(Of Integer)
    
    Private _fldInvoicePrintTimeCardNotes As System.Nullable(Of Boolean)
    
    Private _fldInvoicePrintTimeCardNotesSource As System.Nullable(Of Integer)
    
    Private _fldInvoicePrintWorkCodes As System.Nullable(Of Boolean)
    
    Private _fldInvoicePrintWorkCodesSource As System.Nullable(Of Integer)
    
    Private _fldInvoiceShowSubtotalSource As System.Nullable(Of Integer)
    
    Private _fldInvoiceToBePrintedSource As System.Nullable(Of Integer)
    
    Private _fldInvoiceTotalLineDescExpSource As System.Nullable(Of Integer)
    
    Private _fldInvoiceTotalLineDescSource As System.Nullable(Of Integer)
    
    Private _fldInvoiceTypeSource As System.Nullable(Of Integer)
    
    Private _fldInvoiceUseClosingSource As System.Nullable(Of Integer)
    
    Private _fldInvoiceUseHeaderSource As System.Nullable(Of Integer)
    
    Private _fldInvoiceUseLetterheadGraphicSource As System.Nullable(Of Integer)
    
    Private _fldInvoiceUseLetterheadSource As System.Nullable(Of Integer)
    
    Private _fldInvoiceZeroAmountDescSource As System.Nullable(Of Integer)
    
    Private _fldLastName As String
    
    Private _fldLateChargeDescription As String
    
    Private _fldLateChargeDescriptionSource As System.Nullable(Of Integer)
    
    Private _fldLateChargeEnable As System.Nullable(Of Boolean)
    
    Private _fldLateChargeEnableSource As System.Nullable(Of Integer)
    
    Private _fldLateChargeFlatFee As System.Nullable(Of Double)
    
    Private _fldLateChargeInterestRate As System.Nullable(Of Double)
    
    Private _fldLateChargeType As System.Nullable(Of Integer)
    
    Private _fldLateChargeTypeSource As System.Nullable(Of Integer)
    
    Private _fldMainExtension As String
    
    Private _fldMainPhone As String
    
    Private _fldMobilePhone As String
    
    Private _fldModifiedBy As System.Nullable(Of Integer)
    
    Private _fldModifiedDate As System.Nullable(Of Date)
    
    Private _fldNotes As String
    
    Private _fldOfficeID As System.Nullable(Of Integer)
    
    Private _fldOwnerID As System.Nullable(Of Integer)
    
    Private _fldPager As String
    
    Private _fldPrintAs As String
    
    Private _fldPrintInvoiceNumber As System.Nullable(Of Boolean)
    
    Private _fldProductLine1ID As System.Nullable(Of Integer)
    
    Private _fldProductLine2ID As System.Nullable(Of Integer)
    
    Private _fldProductLine3ID As System.Nullable(Of Integer)
    
    Private _fldProfessionID As System.Nullable(Of Integer)
    
    Private _fldQBHide As System.Nullable(Of Boolean)
    
    Private _fldQBID As String
    
    Private _fldReferredBy As System.Nullable(Of Integer)
    
    Private _fldSalesPhone As String
    
    Private _fldSalutation As String
    
    Private _fldSendDemo As System.Nullable(Of Boolean)
    
    Private _fldSocialSecurityNum As String
    
    Private _fldSpeedDial As String
    
    Private _fldSpouseID As System.Nullable(Of Integer)
    
    Private _fldState As System.Nullable(Of Integer)
    
    Private _fldStateBoardNumber As String
    
    Private _fldStateID As String
    
    Private _fldSyncEmployeeID As System.Nullable(Of Integer)
    
    Private _fldSyncToOutlook As System.Nullable(Of Boolean)
    
    Private _fldSyncToQuickBooks As System.Nullable(Of Boolean)
    
    Private _fldTaxLabel As System.Nullable(Of Boolean)
    
    Private _fldTaxPrepFee As System.Nullable(Of Double)
    
    Private _fldTaxRegionID As System.Nullable(Of Integer)
    
    Private _fldTechSupportPhone As String
    
    Private _fldTitle As String
    
    Private _fldUD1Label As System.Nullable(Of Boolean)
    
    Private _fldUD2Label As System.Nullable(Of Boolean)
    
    Private _fldUD3Label As System.Nullable(Of Boolean)
    
    Private _fldUD4Label As System.Nullable(Of Boolean)
    
    Private _fldUD5Label As System.Nullable(Of Boolean)
    
    Private _fldUD6Label As System.Nullable(Of Boolean)
    
    Private _fldUD7Label As System.Nullable(Of Boolean)
    
    Private _fldUD8Label As System.Nullable(Of Boolean)
    
    Private _fldWebAddress As String
    
    Private _fldWorkExtension As String
    
    Private _fldWorkPhone As String
    
    Private _fldZipCode As String
    
    Private _LacerteID As String
    
    Private _PaymentCouponLocation As System.Nullable(Of Integer)
    
    Private _PaymentCouponLocationSource As System.Nullable(Of Integer)
    
    Private _TaxEntityID As System.Nullable(Of Integer)
    
    Private _UniqueID As System.Nullable(Of Integer)
    
    Private _tblPayments As System.Data.Linq.EntitySet(Of tblPayment)
    
    Private _ContactInformations As System.Data.Linq.EntitySet(Of ContactInformation)
    
    Private _tblNotes As System.Data.Linq.EntitySet(Of tblNote)
    
    Private _tblAltContacts As System.Data.Linq.EntitySet(Of tblAltContact)
    
    Private _tblFamilyInfos As System.Data.Linq.EntitySet(Of tblFamilyInfo)
    
    Private _fly As System.Data.Linq.EntityRef(Of tblContact)
    
    Public Sub New()
        MyBase.New
        Me._tblPayments = New System.Data.Linq.EntitySet(Of tblPayment)(AddressOf Me.attach_tblPayments, AddressOf Me.detach_tblPayments)
        Me._ContactInformations = New System.Data.Linq.EntitySet(Of ContactInformation)(AddressOf Me.attach_ContactInformations, AddressOf Me.detach_ContactInformations)
        Me._tblNotes = New System.Data.Linq.EntitySet(Of tblNote)(AddressOf Me.attach_tblNotes, AddressOf Me.detach_tblNotes)
        Me._tblAltContacts = New System.Data.Linq.EntitySet(Of tblAltContact)(AddressOf Me.attach_tblAltContacts, AddressOf Me.detach_tblAltContacts)
        Me._tblFamilyInfos = New System.Data.Linq.EntitySet(Of tblFamilyInfo)(AddressOf Me.attach_tblFamilyInfos, AddressOf Me.detach_tblFamilyInfos)
        Me._fly = CType(Nothing, System.Data.Linq.EntityRef(Of tblContact))
    End Sub
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldContactID", AutoSync:=Global.System.Data.Linq.Mapping.AutoSync.OnInsert, DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=true, IsDbGenerated:=true, UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldContactID() As Integer
        Get
            Return Me._fldContactID
        End Get
        Set
            If ((Me._fldContactID = value)  _
                        = false) Then
                Me.SendPropertyChanging
                Me._fldContactID = value
                Me.SendPropertyChanged("fldContactID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_APXPayerID", DbType:="NVarChar(MAX)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property APXPayerID() As String
        Get
            Return Me._APXPayerID
        End Get
        Set
            If (String.Equals(Me._APXPayerID, value) = false) Then
                Me.SendPropertyChanging
                Me._APXPayerID = value
                Me.SendPropertyChanged("APXPayerID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_APXSurchargeAlwaysAsk", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property APXSurchargeAlwaysAsk() As System.Nullable(Of Boolean)
        Get
            Return Me._APXSurchargeAlwaysAsk
        End Get
        Set
            If (Me._APXSurchargeAlwaysAsk.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._APXSurchargeAlwaysAsk = value
                Me.SendPropertyChanged("APXSurchargeAlwaysAsk")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_APXSurchargeClient", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property APXSurchargeClient() As System.Nullable(Of Boolean)
        Get
            Return Me._APXSurchargeClient
        End Get
        Set
            If (Me._APXSurchargeClient.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._APXSurchargeClient = value
                Me.SendPropertyChanged("APXSurchargeClient")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldAccountNumber", DbType:="NVarChar(50)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldAccountNumber() As String
        Get
            Return Me._fldAccountNumber
        End Get
        Set
            If (String.Equals(Me._fldAccountNumber, value) = false) Then
                Me.SendPropertyChanging
                Me._fldAccountNumber = value
                Me.SendPropertyChanged("fldAccountNumber")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldAddressLine1", DbType:="NVarChar(45)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldAddressLine1() As String
        Get
            Return Me._fldAddressLine1
        End Get
        Set
            If (String.Equals(Me._fldAddressLine1, value) = false) Then
                Me.SendPropertyChanging
                Me._fldAddressLine1 = value
                Me.SendPropertyChanged("fldAddressLine1")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldAddressLine2", DbType:="NVarChar(45)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldAddressLine2() As String
        Get
            Return Me._fldAddressLine2
        End Get
        Set
            If (String.Equals(Me._fldAddressLine2, value) = false) Then
                Me.SendPropertyChanging
                Me._fldAddressLine2 = value
                Me.SendPropertyChanged("fldAddressLine2")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldAddressLine3", DbType:="NVarChar(255)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldAddressLine3() As String
        Get
            Return Me._fldAddressLine3
        End Get
        Set
            If (String.Equals(Me._fldAddressLine3, value) = false) Then
                Me.SendPropertyChanging
                Me._fldAddressLine3 = value
                Me.SendPropertyChanged("fldAddressLine3")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldAssignedEmpID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldAssignedEmpID() As System.Nullable(Of Integer)
        Get
            Return Me._fldAssignedEmpID
        End Get
        Set
            If (Me._fldAssignedEmpID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldAssignedEmpID = value
                Me.SendPropertyChanged("fldAssignedEmpID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldBillingContactID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldBillingContactID() As System.Nullable(Of Integer)
        Get
            Return Me._fldBillingContactID
        End Get
        Set
            If (Me._fldBillingContactID.Equals(value) = false) Then
                If Me._fly.HasLoadedOrAssignedValue Then
                    Throw New System.Data.Linq.ForeignKeyReferenceAlreadyHasValueException()
                End If
                Me.SendPropertyChanging
                Me._fldBillingContactID = value
                Me.SendPropertyChanged("fldBillingContactID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldBillingManagerID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldBillingManagerID() As System.Nullable(Of Integer)
        Get
            Return Me._fldBillingManagerID
        End Get
        Set
            If (Me._fldBillingManagerID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldBillingManagerID = value
                Me.SendPropertyChanged("fldBillingManagerID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldBillingTierID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldBillingTierID() As System.Nullable(Of Integer)
        Get
            Return Me._fldBillingTierID
        End Get
        Set
            If (Me._fldBillingTierID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldBillingTierID = value
                Me.SendPropertyChanged("fldBillingTierID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldCity", DbType:="NVarChar(50)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldCity() As String
        Get
            Return Me._fldCity
        End Get
        Set
            If (String.Equals(Me._fldCity, value) = false) Then
                Me.SendPropertyChanging
                Me._fldCity = value
                Me.SendPropertyChanged("fldCity")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldClientSince", DbType:="DateTime", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldClientSince() As System.Nullable(Of Date)
        Get
            Return Me._fldClientSince
        End Get
        Set
            If (Me._fldClientSince.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldClientSince = value
                Me.SendPropertyChanged("fldClientSince")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldCompanyID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldCompanyID() As System.Nullable(Of Integer)
        Get
            Return Me._fldCompanyID
        End Get
        Set
            If (Me._fldCompanyID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldCompanyID = value
                Me.SendPropertyChanged("fldCompanyID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldCompanyName", DbType:="NVarChar(60)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldCompanyName() As String
        Get
            Return Me._fldCompanyName
        End Get
        Set
            If (String.Equals(Me._fldCompanyName, value) = false) Then
                Me.SendPropertyChanging
                Me._fldCompanyName = value
                Me.SendPropertyChanged("fldCompanyName")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldContactMiddleInitial", DbType:="NVarChar(50)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldContactMiddleInitial() As String
        Get
            Return Me._fldContactMiddleInitial
        End Get
        Set
            If (String.Equals(Me._fldContactMiddleInitial, value) = false) Then
                Me.SendPropertyChanging
                Me._fldContactMiddleInitial = value
                Me.SendPropertyChanged("fldContactMiddleInitial")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldContactTypeID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldContactTypeID() As System.Nullable(Of Integer)
        Get
            Return Me._fldContactTypeID
        End Get
        Set
            If (Me._fldContactTypeID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldContactTypeID = value
                Me.SendPropertyChanged("fldContactTypeID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldContactWorkAddress", DbType:="NVarChar(255)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldContactWorkAddress() As String
        Get
            Return Me._fldContactWorkAddress
        End Get
        Set
            If (String.Equals(Me._fldContactWorkAddress, value) = false) Then
                Me.SendPropertyChanging
                Me._fldContactWorkAddress = value
                Me.SendPropertyChanged("fldContactWorkAddress")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldCountry", DbType:="NVarChar(50)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldCountry() As String
        Get
            Return Me._fldCountry
        End Get
        Set
            If (String.Equals(Me._fldCountry, value) = false) Then
                Me.SendPropertyChanging
                Me._fldCountry = value
                Me.SendPropertyChanged("fldCountry")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldCreatedBy", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldCreatedBy() As System.Nullable(Of Integer)
        Get
            Return Me._fldCreatedBy
        End Get
        Set
            If (Me._fldCreatedBy.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldCreatedBy = value
                Me.SendPropertyChanged("fldCreatedBy")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldCreatedDate", DbType:="DateTime", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldCreatedDate() As System.Nullable(Of Date)
        Get
            Return Me._fldCreatedDate
        End Get
        Set
            If (Me._fldCreatedDate.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldCreatedDate = value
                Me.SendPropertyChanged("fldCreatedDate")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldCurrent", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldCurrent() As System.Nullable(Of Boolean)
        Get
            Return Me._fldCurrent
        End Get
        Set
            If (Me._fldCurrent.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldCurrent = value
                Me.SendPropertyChanged("fldCurrent")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldCustom1", DbType:="NVarChar(50)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldCustom1() As String
        Get
            Return Me._fldCustom1
        End Get
        Set
            If (String.Equals(Me._fldCustom1, value) = false) Then
                Me.SendPropertyChanging
                Me._fldCustom1 = value
                Me.SendPropertyChanged("fldCustom1")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldCustom2", DbType:="NVarChar(50)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldCustom2() As String
        Get
            Return Me._fldCustom2
        End Get
        Set
            If (String.Equals(Me._fldCustom2, value) = false) Then
                Me.SendPropertyChanging
                Me._fldCustom2 = value
                Me.SendPropertyChanged("fldCustom2")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldCustom3", DbType:="NVarChar(50)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldCustom3() As String
        Get
            Return Me._fldCustom3
        End Get
        Set
            If (String.Equals(Me._fldCustom3, value) = false) Then
                Me.SendPropertyChanging
                Me._fldCustom3 = value
                Me.SendPropertyChanged("fldCustom3")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldCustom4", DbType:="NVarChar(50)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldCustom4() As String
        Get
            Return Me._fldCustom4
        End Get
        Set
            If (String.Equals(Me._fldCustom4, value) = false) Then
                Me.SendPropertyChanging
                Me._fldCustom4 = value
                Me.SendPropertyChanged("fldCustom4")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldCustom5", DbType:="NVarChar(50)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldCustom5() As String
        Get
            Return Me._fldCustom5
        End Get
        Set
            If (String.Equals(Me._fldCustom5, value) = false) Then
                Me.SendPropertyChanging
                Me._fldCustom5 = value
                Me.SendPropertyChanged("fldCustom5")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldCustomerNumber", DbType:="NVarChar(50)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldCustomerNumber() As String
        Get
            Return Me._fldCustomerNumber
        End Get
        Set
            If (String.Equals(Me._fldCustomerNumber, value) = false) Then
                Me.SendPropertyChanging
                Me._fldCustomerNumber = value
                Me.SendPropertyChanged("fldCustomerNumber")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldCustServPhone", DbType:="NVarChar(50)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldCustServPhone() As String
        Get
            Return Me._fldCustServPhone
        End Get
        Set
            If (String.Equals(Me._fldCustServPhone, value) = false) Then
                Me.SendPropertyChanging
                Me._fldCustServPhone = value
                Me.SendPropertyChanged("fldCustServPhone")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldDOB", DbType:="DateTime", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldDOB() As System.Nullable(Of Date)
        Get
            Return Me._fldDOB
        End Get
        Set
            If (Me._fldDOB.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldDOB = value
                Me.SendPropertyChanged("fldDOB")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldDOI", DbType:="DateTime", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldDOI() As System.Nullable(Of Date)
        Get
            Return Me._fldDOI
        End Get
        Set
            If (Me._fldDOI.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldDOI = value
                Me.SendPropertyChanged("fldDOI")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldEDDNumber", DbType:="NVarChar(50)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldEDDNumber() As String
        Get
            Return Me._fldEDDNumber
        End Get
        Set
            If (String.Equals(Me._fldEDDNumber, value) = false) Then
                Me.SendPropertyChanging
                Me._fldEDDNumber = value
                Me.SendPropertyChanged("fldEDDNumber")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldEmailAddress", DbType:="NVarChar(255)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldEmailAddress() As String
        Get
            Return Me._fldEmailAddress
        End Get
        Set
            If (String.Equals(Me._fldEmailAddress, value) = false) Then
                Me.SendPropertyChanging
                Me._fldEmailAddress = value
                Me.SendPropertyChanged("fldEmailAddress")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldEntityTypeID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldEntityTypeID() As System.Nullable(Of Integer)
        Get
            Return Me._fldEntityTypeID
        End Get
        Set
            If (Me._fldEntityTypeID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldEntityTypeID = value
                Me.SendPropertyChanged("fldEntityTypeID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldExchangeExternalID", DbType:="NVarChar(MAX)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldExchangeExternalID() As String
        Get
            Return Me._fldExchangeExternalID
        End Get
        Set
            If (String.Equals(Me._fldExchangeExternalID, value) = false) Then
                Me.SendPropertyChanging
                Me._fldExchangeExternalID = value
                Me.SendPropertyChanged("fldExchangeExternalID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldExtraPhone1", DbType:="NVarChar(50)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldExtraPhone1() As String
        Get
            Return Me._fldExtraPhone1
        End Get
        Set
            If (String.Equals(Me._fldExtraPhone1, value) = false) Then
                Me.SendPropertyChanging
                Me._fldExtraPhone1 = value
                Me.SendPropertyChanged("fldExtraPhone1")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldExtraPhone1Desc", DbType:="NVarChar(255)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldExtraPhone1Desc() As String
        Get
            Return Me._fldExtraPhone1Desc
        End Get
        Set
            If (String.Equals(Me._fldExtraPhone1Desc, value) = false) Then
                Me.SendPropertyChanging
                Me._fldExtraPhone1Desc = value
                Me.SendPropertyChanged("fldExtraPhone1Desc")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldExtraPhone2", DbType:="NVarChar(50)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldExtraPhone2() As String
        Get
            Return Me._fldExtraPhone2
        End Get
        Set
            If (String.Equals(Me._fldExtraPhone2, value) = false) Then
                Me.SendPropertyChanging
                Me._fldExtraPhone2 = value
                Me.SendPropertyChanged("fldExtraPhone2")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldExtraPhone2Desc", DbType:="NVarChar(255)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldExtraPhone2Desc() As String
        Get
            Return Me._fldExtraPhone2Desc
        End Get
        Set
            If (String.Equals(Me._fldExtraPhone2Desc, value) = false) Then
                Me.SendPropertyChanging
                Me._fldExtraPhone2Desc = value
                Me.SendPropertyChanged("fldExtraPhone2Desc")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldFaxPhone", DbType:="NVarChar(50)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldFaxPhone() As String
        Get
            Return Me._fldFaxPhone
        End Get
        Set
            If (String.Equals(Me._fldFaxPhone, value) = false) Then
                Me.SendPropertyChanging
                Me._fldFaxPhone = value
                Me.SendPropertyChanged("fldFaxPhone")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldFEIN", DbType:="NVarChar(60)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldFEIN() As String
        Get
            Return Me._fldFEIN
        End Get
        Set
            If (String.Equals(Me._fldFEIN, value) = false) Then
                Me.SendPropertyChanging
                Me._fldFEIN = value
                Me.SendPropertyChanged("fldFEIN")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldFirstName", DbType:="NVarChar(50)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldFirstName() As String
        Get
            Return Me._fldFirstName
        End Get
        Set
            If (String.Equals(Me._fldFirstName, value) = false) Then
                Me.SendPropertyChanging
                Me._fldFirstName = value
                Me.SendPropertyChanged("fldFirstName")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldFYEnding", DbType:="DateTime", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldFYEnding() As System.Nullable(Of Date)
        Get
            Return Me._fldFYEnding
        End Get
        Set
            If (Me._fldFYEnding.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldFYEnding = value
                Me.SendPropertyChanged("fldFYEnding")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldHomePhone", DbType:="NVarChar(50)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldHomePhone() As String
        Get
            Return Me._fldHomePhone
        End Get
        Set
            If (String.Equals(Me._fldHomePhone, value) = false) Then
                Me.SendPropertyChanging
                Me._fldHomePhone = value
                Me.SendPropertyChanged("fldHomePhone")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldIndustryID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldIndustryID() As System.Nullable(Of Integer)
        Get
            Return Me._fldIndustryID
        End Get
        Set
            If (Me._fldIndustryID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldIndustryID = value
                Me.SendPropertyChanged("fldIndustryID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldIntPhone", DbType:="NVarChar(50)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldIntPhone() As String
        Get
            Return Me._fldIntPhone
        End Get
        Set
            If (String.Equals(Me._fldIntPhone, value) = false) Then
                Me.SendPropertyChanging
                Me._fldIntPhone = value
                Me.SendPropertyChanged("fldIntPhone")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldInvoiceBalanceDueDescSource", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldInvoiceBalanceDueDescSource() As System.Nullable(Of Integer)
        Get
            Return Me._fldInvoiceBalanceDueDescSource
        End Get
        Set
            If (Me._fldInvoiceBalanceDueDescSource.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldInvoiceBalanceDueDescSource = value
                Me.SendPropertyChanged("fldInvoiceBalanceDueDescSource")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldInvoiceBillingAddress", DbType:="NVarChar(255)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldInvoiceBillingAddress() As String
        Get
            Return Me._fldInvoiceBillingAddress
        End Get
        Set
            If (String.Equals(Me._fldInvoiceBillingAddress, value) = false) Then
                Me.SendPropertyChanging
                Me._fldInvoiceBillingAddress = value
                Me.SendPropertyChanged("fldInvoiceBillingAddress")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldInvoiceBillingAddressSource", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldInvoiceBillingAddressSource() As System.Nullable(Of Integer)
        Get
            Return Me._fldInvoiceBillingAddressSource
        End Get
        Set
            If (Me._fldInvoiceBillingAddressSource.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldInvoiceBillingAddressSource = value
                Me.SendPropertyChanged("fldInvoiceBillingAddressSource")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldInvoiceClosingSource", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldInvoiceClosingSource() As System.Nullable(Of Integer)
        Get
            Return Me._fldInvoiceClosingSource
        End Get
        Set
            If (Me._fldInvoiceClosingSource.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldInvoiceClosingSource = value
                Me.SendPropertyChanged("fldInvoiceClosingSource")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldinvoiceDefaultBalanceDueDesc", DbType:="NVarChar(255)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldinvoiceDefaultBalanceDueDesc() As String
        Get
            Return Me._fldinvoiceDefaultBalanceDueDesc
        End Get
        Set
            If (String.Equals(Me._fldinvoiceDefaultBalanceDueDesc, value) = false) Then
                Me.SendPropertyChanging
                Me._fldinvoiceDefaultBalanceDueDesc = value
                Me.SendPropertyChanged("fldinvoiceDefaultBalanceDueDesc")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldInvoiceDefaultClosingParagraph", DbType:="NVarChar(MAX)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldInvoiceDefaultClosingParagraph() As String
        Get
            Return Me._fldInvoiceDefaultClosingParagraph
        End Get
        Set
            If (String.Equals(Me._fldInvoiceDefaultClosingParagraph, value) = false) Then
                Me.SendPropertyChanging
                Me._fldInvoiceDefaultClosingParagraph = value
                Me.SendPropertyChanged("fldInvoiceDefaultClosingParagraph")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldInvoiceDefaultDescParagraph", DbType:="NVarChar(MAX)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldInvoiceDefaultDescParagraph() As String
        Get
            Return Me._fldInvoiceDefaultDescParagraph
        End Get
        Set
            If (String.Equals(Me._fldInvoiceDefaultDescParagraph, value) = false) Then
                Me.SendPropertyChanging
                Me._fldInvoiceDefaultDescParagraph = value
                Me.SendPropertyChanged("fldInvoiceDefaultDescParagraph")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldInvoiceDefaultDiscountDesc", DbType:="NVarChar(255)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldInvoiceDefaultDiscountDesc() As String
        Get
            Return Me._fldInvoiceDefaultDiscountDesc
        End Get
        Set
            If (String.Equals(Me._fldInvoiceDefaultDiscountDesc, value) = false) Then
                Me.SendPropertyChanging
                Me._fldInvoiceDefaultDiscountDesc = value
                Me.SendPropertyChanged("fldInvoiceDefaultDiscountDesc")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldInvoiceDefaultEmailFormat", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldInvoiceDefaultEmailFormat() As System.Nullable(Of Integer)
        Get
            Return Me._fldInvoiceDefaultEmailFormat
        End Get
        Set
            If (Me._fldInvoiceDefaultEmailFormat.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldInvoiceDefaultEmailFormat = value
                Me.SendPropertyChanged("fldInvoiceDefaultEmailFormat")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldInvoiceDefaultEmailSource", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldInvoiceDefaultEmailSource() As System.Nullable(Of Integer)
        Get
            Return Me._fldInvoiceDefaultEmailSource
        End Get
        Set
            If (Me._fldInvoiceDefaultEmailSource.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldInvoiceDefaultEmailSource = value
                Me.SendPropertyChanged("fldInvoiceDefaultEmailSource")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldInvoiceDefaultHeaderParagraph", DbType:="NVarChar(MAX)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldInvoiceDefaultHeaderParagraph() As String
        Get
            Return Me._fldInvoiceDefaultHeaderParagraph
        End Get
        Set
            If (String.Equals(Me._fldInvoiceDefaultHeaderParagraph, value) = false) Then
                Me.SendPropertyChanging
                Me._fldInvoiceDefaultHeaderParagraph = value
                Me.SendPropertyChanged("fldInvoiceDefaultHeaderParagraph")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldInvoiceDefaultIncludeExpense", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldInvoiceDefaultIncludeExpense() As System.Nullable(Of Boolean)
        Get
            Return Me._fldInvoiceDefaultIncludeExpense
        End Get
        Set
            If (Me._fldInvoiceDefaultIncludeExpense.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldInvoiceDefaultIncludeExpense = value
                Me.SendPropertyChanged("fldInvoiceDefaultIncludeExpense")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldInvoiceDefaultIncludeExpenseNotes", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldInvoiceDefaultIncludeExpenseNotes() As System.Nullable(Of Boolean)
        Get
            Return Me._fldInvoiceDefaultIncludeExpenseNotes
        End Get
        Set
            If (Me._fldInvoiceDefaultIncludeExpenseNotes.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldInvoiceDefaultIncludeExpenseNotes = value
                Me.SendPropertyChanged("fldInvoiceDefaultIncludeExpenseNotes")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldInvoiceDefaultIncludeExpenseNotesSource", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldInvoiceDefaultIncludeExpenseNotesSource() As System.Nullable(Of Integer)
        Get
            Return Me._fldInvoiceDefaultIncludeExpenseNotesSource
        End Get
        Set
            If (Me._fldInvoiceDefaultIncludeExpenseNotesSource.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldInvoiceDefaultIncludeExpenseNotesSource = value
                Me.SendPropertyChanged("fldInvoiceDefaultIncludeExpenseNotesSource")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldInvoiceDefaultLevelofDetail", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldInvoiceDefaultLevelofDetail() As System.Nullable(Of Integer)
        Get
            Return Me._fldInvoiceDefaultLevelofDetail
        End Get
        Set
            If (Me._fldInvoiceDefaultLevelofDetail.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldInvoiceDefaultLevelofDetail = value
                Me.SendPropertyChanged("fldInvoiceDefaultLevelofDetail")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldInvoiceDefaultLongWorkCodes", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldInvoiceDefaultLongWorkCodes() As System.Nullable(Of Boolean)
        Get
            Return Me._fldInvoiceDefaultLongWorkCodes
        End Get
        Set
            If (Me._fldInvoiceDefaultLongWorkCodes.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldInvoiceDefaultLongWorkCodes = value
                Me.SendPropertyChanged("fldInvoiceDefaultLongWorkCodes")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldInvoiceDefaultPaymentDesc", DbType:="NVarChar(255)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldInvoiceDefaultPaymentDesc() As String
        Get
            Return Me._fldInvoiceDefaultPaymentDesc
        End Get
        Set
            If (String.Equals(Me._fldInvoiceDefaultPaymentDesc, value) = false) Then
                Me.SendPropertyChanging
                Me._fldInvoiceDefaultPaymentDesc = value
                Me.SendPropertyChanged("fldInvoiceDefaultPaymentDesc")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldInvoiceDefaultPrevBalanceDesc", DbType:="NVarChar(255)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldInvoiceDefaultPrevBalanceDesc() As String
        Get
            Return Me._fldInvoiceDefaultPrevBalanceDesc
        End Get
        Set
            If (String.Equals(Me._fldInvoiceDefaultPrevBalanceDesc, value) = false) Then
                Me.SendPropertyChanging
                Me._fldInvoiceDefaultPrevBalanceDesc = value
                Me.SendPropertyChanged("fldInvoiceDefaultPrevBalanceDesc")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldInvoiceDefaultPrintAging", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldInvoiceDefaultPrintAging() As System.Nullable(Of Boolean)
        Get
            Return Me._fldInvoiceDefaultPrintAging
        End Get
        Set
            If (Me._fldInvoiceDefaultPrintAging.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldInvoiceDefaultPrintAging = value
                Me.SendPropertyChanged("fldInvoiceDefaultPrintAging")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldInvoiceDefaultPrintColumns", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldInvoiceDefaultPrintColumns() As System.Nullable(Of Boolean)
        Get
            Return Me._fldInvoiceDefaultPrintColumns
        End Get
        Set
            If (Me._fldInvoiceDefaultPrintColumns.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldInvoiceDefaultPrintColumns = value
                Me.SendPropertyChanged("fldInvoiceDefaultPrintColumns")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldInvoiceDefaultPrintHours", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldInvoiceDefaultPrintHours() As System.Nullable(Of Boolean)
        Get
            Return Me._fldInvoiceDefaultPrintHours
        End Get
        Set
            If (Me._fldInvoiceDefaultPrintHours.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldInvoiceDefaultPrintHours = value
                Me.SendPropertyChanged("fldInvoiceDefaultPrintHours")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldInvoiceDefaultPrintPrevBalancePayment", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldInvoiceDefaultPrintPrevBalancePayment() As System.Nullable(Of Boolean)
        Get
            Return Me._fldInvoiceDefaultPrintPrevBalancePayment
        End Get
        Set
            If (Me._fldInvoiceDefaultPrintPrevBalancePayment.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldInvoiceDefaultPrintPrevBalancePayment = value
                Me.SendPropertyChanged("fldInvoiceDefaultPrintPrevBalancePayment")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldInvoiceDefaultPrintRates", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldInvoiceDefaultPrintRates() As System.Nullable(Of Boolean)
        Get
            Return Me._fldInvoiceDefaultPrintRates
        End Get
        Set
            If (Me._fldInvoiceDefaultPrintRates.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldInvoiceDefaultPrintRates = value
                Me.SendPropertyChanged("fldInvoiceDefaultPrintRates")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldInvoiceDefaultShowSubtotal", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldInvoiceDefaultShowSubtotal() As System.Nullable(Of Boolean)
        Get
            Return Me._fldInvoiceDefaultShowSubtotal
        End Get
        Set
            If (Me._fldInvoiceDefaultShowSubtotal.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldInvoiceDefaultShowSubtotal = value
                Me.SendPropertyChanged("fldInvoiceDefaultShowSubtotal")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldInvoiceDefaultToBeEmailed", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldInvoiceDefaultToBeEmailed() As System.Nullable(Of Boolean)
        Get
            Return Me._fldInvoiceDefaultToBeEmailed
        End Get
        Set
            If (Me._fldInvoiceDefaultToBeEmailed.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldInvoiceDefaultToBeEmailed = value
                Me.SendPropertyChanged("fldInvoiceDefaultToBeEmailed")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldInvoiceDefaultToBePrinted", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldInvoiceDefaultToBePrinted() As System.Nullable(Of Boolean)
        Get
            Return Me._fldInvoiceDefaultToBePrinted
        End Get
        Set
            If (Me._fldInvoiceDefaultToBePrinted.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldInvoiceDefaultToBePrinted = value
                Me.SendPropertyChanged("fldInvoiceDefaultToBePrinted")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldInvoiceDefaultTotalLineDesc", DbType:="NVarChar(255)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldInvoiceDefaultTotalLineDesc() As String
        Get
            Return Me._fldInvoiceDefaultTotalLineDesc
        End Get
        Set
            If (String.Equals(Me._fldInvoiceDefaultTotalLineDesc, value) = false) Then
                Me.SendPropertyChanging
                Me._fldInvoiceDefaultTotalLineDesc = value
                Me.SendPropertyChanged("fldInvoiceDefaultTotalLineDesc")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldInvoiceDefaultTotalLineDescExp", DbType:="NVarChar(50)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldInvoiceDefaultTotalLineDescExp() As String
        Get
            Return Me._fldInvoiceDefaultTotalLineDescExp
        End Get
        Set
            If (String.Equals(Me._fldInvoiceDefaultTotalLineDescExp, value) = false) Then
                Me.SendPropertyChanging
                Me._fldInvoiceDefaultTotalLineDescExp = value
                Me.SendPropertyChanged("fldInvoiceDefaultTotalLineDescExp")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldInvoiceDefaultTypeNew", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldInvoiceDefaultTypeNew() As System.Nullable(Of Integer)
        Get
            Return Me._fldInvoiceDefaultTypeNew
        End Get
        Set
            If (Me._fldInvoiceDefaultTypeNew.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldInvoiceDefaultTypeNew = value
                Me.SendPropertyChanged("fldInvoiceDefaultTypeNew")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldInvoiceDefaultUseClosing", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldInvoiceDefaultUseClosing() As System.Nullable(Of Boolean)
        Get
            Return Me._fldInvoiceDefaultUseClosing
        End Get
        Set
            If (Me._fldInvoiceDefaultUseClosing.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldInvoiceDefaultUseClosing = value
                Me.SendPropertyChanged("fldInvoiceDefaultUseClosing")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldInvoiceDefaultUseHeader", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldInvoiceDefaultUseHeader() As System.Nullable(Of Boolean)
        Get
            Return Me._fldInvoiceDefaultUseHeader
        End Get
        Set
            If (Me._fldInvoiceDefaultUseHeader.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldInvoiceDefaultUseHeader = value
                Me.SendPropertyChanged("fldInvoiceDefaultUseHeader")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldInvoiceDefaultUseLetterHead", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldInvoiceDefaultUseLetterHead() As System.Nullable(Of Boolean)
        Get
            Return Me._fldInvoiceDefaultUseLetterHead
        End Get
        Set
            If (Me._fldInvoiceDefaultUseLetterHead.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldInvoiceDefaultUseLetterHead = value
                Me.SendPropertyChanged("fldInvoiceDefaultUseLetterHead")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldInvoiceDefaultUseLetterheadGraphic", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldInvoiceDefaultUseLetterheadGraphic() As System.Nullable(Of Boolean)
        Get
            Return Me._fldInvoiceDefaultUseLetterheadGraphic
        End Get
        Set
            If (Me._fldInvoiceDefaultUseLetterheadGraphic.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldInvoiceDefaultUseLetterheadGraphic = value
                Me.SendPropertyChanged("fldInvoiceDefaultUseLetterheadGraphic")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldinvoiceDefaultZeroAmountDesc", DbType:="NVarChar(255)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldinvoiceDefaultZeroAmountDesc() As String
        Get
            Return Me._fldinvoiceDefaultZeroAmountDesc
        End Get
        Set
            If (String.Equals(Me._fldinvoiceDefaultZeroAmountDesc, value) = false) Then
                Me.SendPropertyChanging
                Me._fldinvoiceDefaultZeroAmountDesc = value
                Me.SendPropertyChanged("fldinvoiceDefaultZeroAmountDesc")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldInvoiceDescSource", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldInvoiceDescSource() As System.Nullable(Of Integer)
        Get
            Return Me._fldInvoiceDescSource
        End Get
        Set
            If (Me._fldInvoiceDescSource.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldInvoiceDescSource = value
                Me.SendPropertyChanged("fldInvoiceDescSource")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldinvoiceDiscountDescSource", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldinvoiceDiscountDescSource() As System.Nullable(Of Integer)
        Get
            Return Me._fldinvoiceDiscountDescSource
        End Get
        Set
            If (Me._fldinvoiceDiscountDescSource.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldinvoiceDiscountDescSource = value
                Me.SendPropertyChanged("fldinvoiceDiscountDescSource")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldInvoiceHeaderSource", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldInvoiceHeaderSource() As System.Nullable(Of Integer)
        Get
            Return Me._fldInvoiceHeaderSource
        End Get
        Set
            If (Me._fldInvoiceHeaderSource.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldInvoiceHeaderSource = value
                Me.SendPropertyChanged("fldInvoiceHeaderSource")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldInvoiceIncludeExpenseSource", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldInvoiceIncludeExpenseSource() As System.Nullable(Of Integer)
        Get
            Return Me._fldInvoiceIncludeExpenseSource
        End Get
        Set
            If (Me._fldInvoiceIncludeExpenseSource.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldInvoiceIncludeExpenseSource = value
                Me.SendPropertyChanged("fldInvoiceIncludeExpenseSource")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldInvoiceInlineExpenses", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldInvoiceInlineExpenses() As System.Nullable(Of Boolean)
        Get
            Return Me._fldInvoiceInlineExpenses
        End Get
        Set
            If (Me._fldInvoiceInlineExpenses.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldInvoiceInlineExpenses = value
                Me.SendPropertyChanged("fldInvoiceInlineExpenses")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldInvoiceInlineExpensesSource", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldInvoiceInlineExpensesSource() As System.Nullable(Of Integer)
        Get
            Return Me._fldInvoiceInlineExpensesSource
        End Get
        Set
            If (Me._fldInvoiceInlineExpensesSource.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldInvoiceInlineExpensesSource = value
                Me.SendPropertyChanged("fldInvoiceInlineExpensesSource")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldInvoiceLongWorkCodesSource", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldInvoiceLongWorkCodesSource() As System.Nullable(Of Integer)
        Get
            Return Me._fldInvoiceLongWorkCodesSource
        End Get
        Set
            If (Me._fldInvoiceLongWorkCodesSource.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldInvoiceLongWorkCodesSource = value
                Me.SendPropertyChanged("fldInvoiceLongWorkCodesSource")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldInvoicePaymentDescSource", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldInvoicePaymentDescSource() As System.Nullable(Of Integer)
        Get
            Return Me._fldInvoicePaymentDescSource
        End Get
        Set
            If (Me._fldInvoicePaymentDescSource.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldInvoicePaymentDescSource = value
                Me.SendPropertyChanged("fldInvoicePaymentDescSource")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldInvoicePrevBalanceDescSource", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldInvoicePrevBalanceDescSource() As System.Nullable(Of Integer)
        Get
            Return Me._fldInvoicePrevBalanceDescSource
        End Get
        Set
            If (Me._fldInvoicePrevBalanceDescSource.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldInvoicePrevBalanceDescSource = value
                Me.SendPropertyChanged("fldInvoicePrevBalanceDescSource")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldInvoicePrintAgingSource", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldInvoicePrintAgingSource() As System.Nullable(Of Integer)
        Get
            Return Me._fldInvoicePrintAgingSource
        End Get
        Set
            If (Me._fldInvoicePrintAgingSource.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldInvoicePrintAgingSource = value
                Me.SendPropertyChanged("fldInvoicePrintAgingSource")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldInvoicePrintAmounts", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldInvoicePrintAmounts() As System.Nullable(Of Boolean)
        Get
            Return Me._fldInvoicePrintAmounts
        End Get
        Set
            If (Me._fldInvoicePrintAmounts.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldInvoicePrintAmounts = value
                Me.SendPropertyChanged("fldInvoicePrintAmounts")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldInvoicePrintAmountsSource", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldInvoicePrintAmountsSource() As System.Nullable(Of Integer)
        Get
            Return Me._fldInvoicePrintAmountsSource
        End Get
        Set
            If (Me._fldInvoicePrintAmountsSource.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldInvoicePrintAmountsSource = value
                Me.SendPropertyChanged("fldInvoicePrintAmountsSource")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldInvoicePrintColumnsSource", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldInvoicePrintColumnsSource() As System.Nullable(Of Integer)
        Get
            Return Me._fldInvoicePrintColumnsSource
        End Get
        Set
            If (Me._fldInvoicePrintColumnsSource.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldInvoicePrintColumnsSource = value
                Me.SendPropertyChanged("fldInvoicePrintColumnsSource")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldInvoicePrintHoursSource", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldInvoicePrintHoursSource() As System.Nullable(Of Integer)
        Get
            Return Me._fldInvoicePrintHoursSource
        End Get
        Set
            If (Me._fldInvoicePrintHoursSource.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldInvoicePrintHoursSource = value
                Me.SendPropertyChanged("fldInvoicePrintHoursSource")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldInvoicePrintInvoiceNumberSource", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldInvoicePrintInvoiceNumberSource() As System.Nullable(Of Integer)
        Get
            Return Me._fldInvoicePrintInvoiceNumberSource
        End Get
        Set
            If (Me._fldInvoicePrintInvoiceNumberSource.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldInvoicePrintInvoiceNumberSource = value
                Me.SendPropertyChanged("fldInvoicePrintInvoiceNumberSource")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldInvoicePrintPrevBalancePaymentSource", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldInvoicePrintPrevBalancePaymentSource() As System.Nullable(Of Integer)
        Get
            Return Me._fldInvoicePrintPrevBalancePaymentSource
        End Get
        Set
            If (Me._fldInvoicePrintPrevBalancePaymentSource.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldInvoicePrintPrevBalancePaymentSource = value
                Me.SendPropertyChanged("fldInvoicePrintPrevBalancePaymentSource")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldInvoicePrintRatesSource", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldInvoicePrintRatesSource() As System.Nullable(Of Integer)
        Get
            Return Me._fldInvoicePrintRatesSource
        End Get
        Set
            If (Me._fldInvoicePrintRatesSource.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldInvoicePrintRatesSource = value
                Me.SendPropertyChanged("fldInvoicePrintRatesSource")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldInvoicePrintTimeCardNotes", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldInvoicePrintTimeCardNotes() As System.Nullable(Of Boolean)
        Get
            Return Me._fldInvoicePrintTimeCardNotes
        End Get
        Set
            If (Me._fldInvoicePrintTimeCardNotes.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldInvoicePrintTimeCardNotes = value
                Me.SendPropertyChanged("fldInvoicePrintTimeCardNotes")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldInvoicePrintTimeCardNotesSource", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldInvoicePrintTimeCardNotesSource() As System.Nullable(Of Integer)
        Get
            Return Me._fldInvoicePrintTimeCardNotesSource
        End Get
        Set
            If (Me._fldInvoicePrintTimeCardNotesSource.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldInvoicePrintTimeCardNotesSource = value
                Me.SendPropertyChanged("fldInvoicePrintTimeCardNotesSource")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldInvoicePrintWorkCodes", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldInvoicePrintWorkCodes() As System.Nullable(Of Boolean)
        Get
            Return Me._fldInvoicePrintWorkCodes
        End Get
        Set
            If (Me._fldInvoicePrintWorkCodes.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldInvoicePrintWorkCodes = value
                Me.SendPropertyChanged("fldInvoicePrintWorkCodes")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldInvoicePrintWorkCodesSource", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldInvoicePrintWorkCodesSource() As System.Nullable(Of Integer)
        Get
            Return Me._fldInvoicePrintWorkCodesSource
        End Get
        Set
            If (Me._fldInvoicePrintWorkCodesSource.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldInvoicePrintWorkCodesSource = value
                Me.SendPropertyChanged("fldInvoicePrintWorkCodesSource")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldInvoiceShowSubtotalSource", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldInvoiceShowSubtotalSource() As System.Nullable(Of Integer)
        Get
            Return Me._fldInvoiceShowSubtotalSource
        End Get
        Set
            If (Me._fldInvoiceShowSubtotalSource.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldInvoiceShowSubtotalSource = value
                Me.SendPropertyChanged("fldInvoiceShowSubtotalSource")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldInvoiceToBePrintedSource", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldInvoiceToBePrintedSource() As System.Nullable(Of Integer)
        Get
            Return Me._fldInvoiceToBePrintedSource
        End Get
        Set
            If (Me._fldInvoiceToBePrintedSource.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldInvoiceToBePrintedSource = value
                Me.SendPropertyChanged("fldInvoiceToBePrintedSource")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldInvoiceTotalLineDescExpSource", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldInvoiceTotalLineDescExpSource() As System.Nullable(Of Integer)
        Get
            Return Me._fldInvoiceTotalLineDescExpSource
        End Get
        Set
            If (Me._fldInvoiceTotalLineDescExpSource.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldInvoiceTotalLineDescExpSource = value
                Me.SendPropertyChanged("fldInvoiceTotalLineDescExpSource")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldInvoiceTotalLineDescSource", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldInvoiceTotalLineDescSource() As System.Nullable(Of Integer)
        Get
            Return Me._fldInvoiceTotalLineDescSource
        End Get
        Set
            If (Me._fldInvoiceTotalLineDescSource.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldInvoiceTotalLineDescSource = value
                Me.SendPropertyChanged("fldInvoiceTotalLineDescSource")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldInvoiceTypeSource", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldInvoiceTypeSource() As System.Nullable(Of Integer)
        Get
            Return Me._fldInvoiceTypeSource
        End Get
        Set
            If (Me._fldInvoiceTypeSource.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldInvoiceTypeSource = value
                Me.SendPropertyChanged("fldInvoiceTypeSource")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldInvoiceUseClosingSource", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldInvoiceUseClosingSource() As System.Nullable(Of Integer)
        Get
            Return Me._fldInvoiceUseClosingSource
        End Get
        Set
            If (Me._fldInvoiceUseClosingSource.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldInvoiceUseClosingSource = value
                Me.SendPropertyChanged("fldInvoiceUseClosingSource")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldInvoiceUseHeaderSource", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldInvoiceUseHeaderSource() As System.Nullable(Of Integer)
        Get
            Return Me._fldInvoiceUseHeaderSource
        End Get
        Set
            If (Me._fldInvoiceUseHeaderSource.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldInvoiceUseHeaderSource = value
                Me.SendPropertyChanged("fldInvoiceUseHeaderSource")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldInvoiceUseLetterheadGraphicSource", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldInvoiceUseLetterheadGraphicSource() As System.Nullable(Of Integer)
        Get
            Return Me._fldInvoiceUseLetterheadGraphicSource
        End Get
        Set
            If (Me._fldInvoiceUseLetterheadGraphicSource.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldInvoiceUseLetterheadGraphicSource = value
                Me.SendPropertyChanged("fldInvoiceUseLetterheadGraphicSource")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldInvoiceUseLetterheadSource", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldInvoiceUseLetterheadSource() As System.Nullable(Of Integer)
        Get
            Return Me._fldInvoiceUseLetterheadSource
        End Get
        Set
            If (Me._fldInvoiceUseLetterheadSource.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldInvoiceUseLetterheadSource = value
                Me.SendPropertyChanged("fldInvoiceUseLetterheadSource")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldInvoiceZeroAmountDescSource", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldInvoiceZeroAmountDescSource() As System.Nullable(Of Integer)
        Get
            Return Me._fldInvoiceZeroAmountDescSource
        End Get
        Set
            If (Me._fldInvoiceZeroAmountDescSource.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldInvoiceZeroAmountDescSource = value
                Me.SendPropertyChanged("fldInvoiceZeroAmountDescSource")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldLastName", DbType:="NVarChar(50)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldLastName() As String
        Get
            Return Me._fldLastName
        End Get
        Set
            If (String.Equals(Me._fldLastName, value) = false) Then
                Me.SendPropertyChanging
                Me._fldLastName = value
                Me.SendPropertyChanged("fldLastName")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldLateChargeDescription", DbType:="NVarChar(MAX)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldLateChargeDescription() As String
        Get
            Return Me._fldLateChargeDescription
        End Get
        Set
            If (String.Equals(Me._fldLateChargeDescription, value) = false) Then
                Me.SendPropertyChanging
                Me._fldLateChargeDescription = value
                Me.SendPropertyChanged("fldLateChargeDescription")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldLateChargeDescriptionSource", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldLateChargeDescriptionSource() As System.Nullable(Of Integer)
        Get
            Return Me._fldLateChargeDescriptionSource
        End Get
        Set
            If (Me._fldLateChargeDescriptionSource.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldLateChargeDescriptionSource = value
                Me.SendPropertyChanged("fldLateChargeDescriptionSource")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldLateChargeEnable", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldLateChargeEnable() As System.Nullable(Of Boolean)
        Get
            Return Me._fldLateChargeEnable
        End Get
        Set
            If (Me._fldLateChargeEnable.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldLateChargeEnable = value
                Me.SendPropertyChanged("fldLateChargeEnable")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldLateChargeEnableSource", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldLateChargeEnableSource() As System.Nullable(Of Integer)
        Get
            Return Me._fldLateChargeEnableSource
        End Get
        Set
            If (Me._fldLateChargeEnableSource.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldLateChargeEnableSource = value
                Me.SendPropertyChanged("fldLateChargeEnableSource")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldLateChargeFlatFee", DbType:="Float", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldLateChargeFlatFee() As System.Nullable(Of Double)
        Get
            Return Me._fldLateChargeFlatFee
        End Get
        Set
            If (Me._fldLateChargeFlatFee.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldLateChargeFlatFee = value
                Me.SendPropertyChanged("fldLateChargeFlatFee")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldLateChargeInterestRate", DbType:="Float", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldLateChargeInterestRate() As System.Nullable(Of Double)
        Get
            Return Me._fldLateChargeInterestRate
        End Get
        Set
            If (Me._fldLateChargeInterestRate.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldLateChargeInterestRate = value
                Me.SendPropertyChanged("fldLateChargeInterestRate")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldLateChargeType", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldLateChargeType() As System.Nullable(Of Integer)
        Get
            Return Me._fldLateChargeType
        End Get
        Set
            If (Me._fldLateChargeType.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldLateChargeType = value
                Me.SendPropertyChanged("fldLateChargeType")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldLateChargeTypeSource", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldLateChargeTypeSource() As System.Nullable(Of Integer)
        Get
            Return Me._fldLateChargeTypeSource
        End Get
        Set
            If (Me._fldLateChargeTypeSource.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldLateChargeTypeSource = value
                Me.SendPropertyChanged("fldLateChargeTypeSource")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldMainExtension", DbType:="NVarChar(50)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldMainExtension() As String
        Get
            Return Me._fldMainExtension
        End Get
        Set
            If (String.Equals(Me._fldMainExtension, value) = false) Then
                Me.SendPropertyChanging
                Me._fldMainExtension = value
                Me.SendPropertyChanged("fldMainExtension")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldMainPhone", DbType:="NVarChar(50)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldMainPhone() As String
        Get
            Return Me._fldMainPhone
        End Get
        Set
            If (String.Equals(Me._fldMainPhone, value) = false) Then
                Me.SendPropertyChanging
                Me._fldMainPhone = value
                Me.SendPropertyChanged("fldMainPhone")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldMobilePhone", DbType:="NVarChar(50)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldMobilePhone() As String
        Get
            Return Me._fldMobilePhone
        End Get
        Set
            If (String.Equals(Me._fldMobilePhone, value) = false) Then
                Me.SendPropertyChanging
                Me._fldMobilePhone = value
                Me.SendPropertyChanged("fldMobilePhone")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldModifiedBy", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldModifiedBy() As System.Nullable(Of Integer)
        Get
            Return Me._fldModifiedBy
        End Get
        Set
            If (Me._fldModifiedBy.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldModifiedBy = value
                Me.SendPropertyChanged("fldModifiedBy")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldModifiedDate", DbType:="DateTime", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldModifiedDate() As System.Nullable(Of Date)
        Get
            Return Me._fldModifiedDate
        End Get
        Set
            If (Me._fldModifiedDate.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldModifiedDate = value
                Me.SendPropertyChanged("fldModifiedDate")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldNotes", DbType:="NVarChar(MAX)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldNotes() As String
        Get
            Return Me._fldNotes
        End Get
        Set
            If (String.Equals(Me._fldNotes, value) = false) Then
                Me.SendPropertyChanging
                Me._fldNotes = value
                Me.SendPropertyChanged("fldNotes")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldOfficeID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldOfficeID() As System.Nullable(Of Integer)
        Get
            Return Me._fldOfficeID
        End Get
        Set
            If (Me._fldOfficeID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldOfficeID = value
                Me.SendPropertyChanged("fldOfficeID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldOwnerID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldOwnerID() As System.Nullable(Of Integer)
        Get
            Return Me._fldOwnerID
        End Get
        Set
            If (Me._fldOwnerID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldOwnerID = value
                Me.SendPropertyChanged("fldOwnerID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldPager", DbType:="NVarChar(50)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldPager() As String
        Get
            Return Me._fldPager
        End Get
        Set
            If (String.Equals(Me._fldPager, value) = false) Then
                Me.SendPropertyChanging
                Me._fldPager = value
                Me.SendPropertyChanged("fldPager")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldPrintAs", DbType:="NVarChar(60)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldPrintAs() As String
        Get
            Return Me._fldPrintAs
        End Get
        Set
            If (String.Equals(Me._fldPrintAs, value) = false) Then
                Me.SendPropertyChanging
                Me._fldPrintAs = value
                Me.SendPropertyChanged("fldPrintAs")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldPrintInvoiceNumber", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldPrintInvoiceNumber() As System.Nullable(Of Boolean)
        Get
            Return Me._fldPrintInvoiceNumber
        End Get
        Set
            If (Me._fldPrintInvoiceNumber.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldPrintInvoiceNumber = value
                Me.SendPropertyChanged("fldPrintInvoiceNumber")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldProductLine1ID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldProductLine1ID() As System.Nullable(Of Integer)
        Get
            Return Me._fldProductLine1ID
        End Get
        Set
            If (Me._fldProductLine1ID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldProductLine1ID = value
                Me.SendPropertyChanged("fldProductLine1ID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldProductLine2ID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldProductLine2ID() As System.Nullable(Of Integer)
        Get
            Return Me._fldProductLine2ID
        End Get
        Set
            If (Me._fldProductLine2ID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldProductLine2ID = value
                Me.SendPropertyChanged("fldProductLine2ID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldProductLine3ID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldProductLine3ID() As System.Nullable(Of Integer)
        Get
            Return Me._fldProductLine3ID
        End Get
        Set
            If (Me._fldProductLine3ID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldProductLine3ID = value
                Me.SendPropertyChanged("fldProductLine3ID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldProfessionID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldProfessionID() As System.Nullable(Of Integer)
        Get
            Return Me._fldProfessionID
        End Get
        Set
            If (Me._fldProfessionID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldProfessionID = value
                Me.SendPropertyChanged("fldProfessionID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldQBHide", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldQBHide() As System.Nullable(Of Boolean)
        Get
            Return Me._fldQBHide
        End Get
        Set
            If (Me._fldQBHide.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldQBHide = value
                Me.SendPropertyChanged("fldQBHide")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldQBID", DbType:="NVarChar(255)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldQBID() As String
        Get
            Return Me._fldQBID
        End Get
        Set
            If (String.Equals(Me._fldQBID, value) = false) Then
                Me.SendPropertyChanging
                Me._fldQBID = value
                Me.SendPropertyChanged("fldQBID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldReferredBy", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldReferredBy() As System.Nullable(Of Integer)
        Get
            Return Me._fldReferredBy
        End Get
        Set
            If (Me._fldReferredBy.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldReferredBy = value
                Me.SendPropertyChanged("fldReferredBy")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldSalesPhone", DbType:="NVarChar(50)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldSalesPhone() As String
        Get
            Return Me._fldSalesPhone
        End Get
        Set
            If (String.Equals(Me._fldSalesPhone, value) = false) Then
                Me.SendPropertyChanging
                Me._fldSalesPhone = value
                Me.SendPropertyChanged("fldSalesPhone")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldSalutation", DbType:="NVarChar(50)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldSalutation() As String
        Get
            Return Me._fldSalutation
        End Get
        Set
            If (String.Equals(Me._fldSalutation, value) = false) Then
                Me.SendPropertyChanging
                Me._fldSalutation = value
                Me.SendPropertyChanged("fldSalutation")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldSendDemo", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldSendDemo() As System.Nullable(Of Boolean)
        Get
            Return Me._fldSendDemo
        End Get
        Set
            If (Me._fldSendDemo.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldSendDemo = value
                Me.SendPropertyChanged("fldSendDemo")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldSocialSecurityNum", DbType:="NVarChar(50)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldSocialSecurityNum() As String
        Get
            Return Me._fldSocialSecurityNum
        End Get
        Set
            If (String.Equals(Me._fldSocialSecurityNum, value) = false) Then
                Me.SendPropertyChanging
                Me._fldSocialSecurityNum = value
                Me.SendPropertyChanged("fldSocialSecurityNum")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldSpeedDial", DbType:="NVarChar(50)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldSpeedDial() As String
        Get
            Return Me._fldSpeedDial
        End Get
        Set
            If (String.Equals(Me._fldSpeedDial, value) = false) Then
                Me.SendPropertyChanging
                Me._fldSpeedDial = value
                Me.SendPropertyChanged("fldSpeedDial")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldSpouseID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldSpouseID() As System.Nullable(Of Integer)
        Get
            Return Me._fldSpouseID
        End Get
        Set
            If (Me._fldSpouseID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldSpouseID = value
                Me.SendPropertyChanged("fldSpouseID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldState", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldState() As System.Nullable(Of Integer)
        Get
            Return Me._fldState
        End Get
        Set
            If (Me._fldState.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldState = value
                Me.SendPropertyChanged("fldState")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldStateBoardNumber", DbType:="NVarChar(50)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldStateBoardNumber() As String
        Get
            Return Me._fldStateBoardNumber
        End Get
        Set
            If (String.Equals(Me._fldStateBoardNumber, value) = false) Then
                Me.SendPropertyChanging
                Me._fldStateBoardNumber = value
                Me.SendPropertyChanged("fldStateBoardNumber")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldStateID", DbType:="NVarChar(50)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldStateID() As String
        Get
            Return Me._fldStateID
        End Get
        Set
            If (String.Equals(Me._fldStateID, value) = false) Then
                Me.SendPropertyChanging
                Me._fldStateID = value
                Me.SendPropertyChanged("fldStateID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldSyncEmployeeID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldSyncEmployeeID() As System.Nullable(Of Integer)
        Get
            Return Me._fldSyncEmployeeID
        End Get
        Set
            If (Me._fldSyncEmployeeID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldSyncEmployeeID = value
                Me.SendPropertyChanged("fldSyncEmployeeID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldSyncToOutlook", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldSyncToOutlook() As System.Nullable(Of Boolean)
        Get
            Return Me._fldSyncToOutlook
        End Get
        Set
            If (Me._fldSyncToOutlook.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldSyncToOutlook = value
                Me.SendPropertyChanged("fldSyncToOutlook")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldSyncToQuickBooks", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldSyncToQuickBooks() As System.Nullable(Of Boolean)
        Get
            Return Me._fldSyncToQuickBooks
        End Get
        Set
            If (Me._fldSyncToQuickBooks.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldSyncToQuickBooks = value
                Me.SendPropertyChanged("fldSyncToQuickBooks")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldTaxLabel", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldTaxLabel() As System.Nullable(Of Boolean)
        Get
            Return Me._fldTaxLabel
        End Get
        Set
            If (Me._fldTaxLabel.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldTaxLabel = value
                Me.SendPropertyChanged("fldTaxLabel")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldTaxPrepFee", DbType:="Float", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldTaxPrepFee() As System.Nullable(Of Double)
        Get
            Return Me._fldTaxPrepFee
        End Get
        Set
            If (Me._fldTaxPrepFee.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldTaxPrepFee = value
                Me.SendPropertyChanged("fldTaxPrepFee")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldTaxRegionID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldTaxRegionID() As System.Nullable(Of Integer)
        Get
            Return Me._fldTaxRegionID
        End Get
        Set
            If (Me._fldTaxRegionID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldTaxRegionID = value
                Me.SendPropertyChanged("fldTaxRegionID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldTechSupportPhone", DbType:="NVarChar(50)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldTechSupportPhone() As String
        Get
            Return Me._fldTechSupportPhone
        End Get
        Set
            If (String.Equals(Me._fldTechSupportPhone, value) = false) Then
                Me.SendPropertyChanging
                Me._fldTechSupportPhone = value
                Me.SendPropertyChanged("fldTechSupportPhone")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldTitle", DbType:="NVarChar(255)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldTitle() As String
        Get
            Return Me._fldTitle
        End Get
        Set
            If (String.Equals(Me._fldTitle, value) = false) Then
                Me.SendPropertyChanging
                Me._fldTitle = value
                Me.SendPropertyChanged("fldTitle")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldUD1Label", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldUD1Label() As System.Nullable(Of Boolean)
        Get
            Return Me._fldUD1Label
        End Get
        Set
            If (Me._fldUD1Label.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldUD1Label = value
                Me.SendPropertyChanged("fldUD1Label")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldUD2Label", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldUD2Label() As System.Nullable(Of Boolean)
        Get
            Return Me._fldUD2Label
        End Get
        Set
            If (Me._fldUD2Label.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldUD2Label = value
                Me.SendPropertyChanged("fldUD2Label")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldUD3Label", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldUD3Label() As System.Nullable(Of Boolean)
        Get
            Return Me._fldUD3Label
        End Get
        Set
            If (Me._fldUD3Label.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldUD3Label = value
                Me.SendPropertyChanged("fldUD3Label")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldUD4Label", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldUD4Label() As System.Nullable(Of Boolean)
        Get
            Return Me._fldUD4Label
        End Get
        Set
            If (Me._fldUD4Label.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldUD4Label = value
                Me.SendPropertyChanged("fldUD4Label")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldUD5Label", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldUD5Label() As System.Nullable(Of Boolean)
        Get
            Return Me._fldUD5Label
        End Get
        Set
            If (Me._fldUD5Label.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldUD5Label = value
                Me.SendPropertyChanged("fldUD5Label")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldUD6Label", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldUD6Label() As System.Nullable(Of Boolean)
        Get
            Return Me._fldUD6Label
        End Get
        Set
            If (Me._fldUD6Label.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldUD6Label = value
                Me.SendPropertyChanged("fldUD6Label")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldUD7Label", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldUD7Label() As System.Nullable(Of Boolean)
        Get
            Return Me._fldUD7Label
        End Get
        Set
            If (Me._fldUD7Label.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldUD7Label = value
                Me.SendPropertyChanged("fldUD7Label")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldUD8Label", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldUD8Label() As System.Nullable(Of Boolean)
        Get
            Return Me._fldUD8Label
        End Get
        Set
            If (Me._fldUD8Label.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldUD8Label = value
                Me.SendPropertyChanged("fldUD8Label")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldWebAddress", DbType:="NVarChar(MAX)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldWebAddress() As String
        Get
            Return Me._fldWebAddress
        End Get
        Set
            If (String.Equals(Me._fldWebAddress, value) = false) Then
                Me.SendPropertyChanging
                Me._fldWebAddress = value
                Me.SendPropertyChanged("fldWebAddress")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldWorkExtension", DbType:="NVarChar(50)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldWorkExtension() As String
        Get
            Return Me._fldWorkExtension
        End Get
        Set
            If (String.Equals(Me._fldWorkExtension, value) = false) Then
                Me.SendPropertyChanging
                Me._fldWorkExtension = value
                Me.SendPropertyChanged("fldWorkExtension")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldWorkPhone", DbType:="NVarChar(50)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldWorkPhone() As String
        Get
            Return Me._fldWorkPhone
        End Get
        Set
            If (String.Equals(Me._fldWorkPhone, value) = false) Then
                Me.SendPropertyChanging
                Me._fldWorkPhone = value
                Me.SendPropertyChanged("fldWorkPhone")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldZipCode", DbType:="NVarChar(50)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldZipCode() As String
        Get
            Return Me._fldZipCode
        End Get
        Set
            If (String.Equals(Me._fldZipCode, value) = false) Then
                Me.SendPropertyChanging
                Me._fldZipCode = value
                Me.SendPropertyChanged("fldZipCode")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_LacerteID", DbType:="NVarChar(255)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property LacerteID() As String
        Get
            Return Me._LacerteID
        End Get
        Set
            If (String.Equals(Me._LacerteID, value) = false) Then
                Me.SendPropertyChanging
                Me._LacerteID = value
                Me.SendPropertyChanged("LacerteID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_PaymentCouponLocation", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property PaymentCouponLocation() As System.Nullable(Of Integer)
        Get
            Return Me._PaymentCouponLocation
        End Get
        Set
            If (Me._PaymentCouponLocation.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._PaymentCouponLocation = value
                Me.SendPropertyChanged("PaymentCouponLocation")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_PaymentCouponLocationSource", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property PaymentCouponLocationSource() As System.Nullable(Of Integer)
        Get
            Return Me._PaymentCouponLocationSource
        End Get
        Set
            If (Me._PaymentCouponLocationSource.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._PaymentCouponLocationSource = value
                Me.SendPropertyChanged("PaymentCouponLocationSource")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_TaxEntityID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property TaxEntityID() As System.Nullable(Of Integer)
        Get
            Return Me._TaxEntityID
        End Get
        Set
            If (Me._TaxEntityID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._TaxEntityID = value
                Me.SendPropertyChanged("TaxEntityID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_UniqueID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property UniqueID() As System.Nullable(Of Integer)
        Get
            Return Me._UniqueID
        End Get
        Set
            If (Me._UniqueID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._UniqueID = value
                Me.SendPropertyChanged("UniqueID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.AssociationAttribute(Name:="tblContact_tblPayment", Storage:="_tblPayments", ThisKey:="fldContactID", OtherKey:="fldPaymentContactID")>  _
    Public Property tblPayments() As System.Data.Linq.EntitySet(Of tblPayment)
        Get
            Return Me._tblPayments
        End Get
        Set
            Me._tblPayments.Assign(value)
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.AssociationAttribute(Name:="tblContact_ContactInformation", Storage:="_ContactInformations", ThisKey:="fldContactID", OtherKey:="ContactID")>  _
    Public Property ContactInformations() As System.Data.Linq.EntitySet(Of ContactInformation)
        Get
            Return Me._ContactInformations
        End Get
        Set
            Me._ContactInformations.Assign(value)
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.AssociationAttribute(Name:="tblContact_tblNote", Storage:="_tblNotes", ThisKey:="fldContactID", OtherKey:="fldContactID")>  _
    Public Property tblNotes() As System.Data.Linq.EntitySet(Of tblNote)
        Get
            Return Me._tblNotes
        End Get
        Set
            Me._tblNotes.Assign(value)
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.AssociationAttribute(Name:="tblContact_tblAltContact", Storage:="_tblAltContacts", ThisKey:="fldContactID", OtherKey:="fldContactID")>  _
    Public Property tblAltContacts() As System.Data.Linq.EntitySet(Of tblAltContact)
        Get
            Return Me._tblAltContacts
        End Get
        Set
            Me._tblAltContacts.Assign(value)
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.AssociationAttribute(Name:="tblContact_tblFamilyInfo", Storage:="_tblFamilyInfos", ThisKey:="fldContactID", OtherKey:="fldContactID")>  _
    Public Property tblFamilyInfos() As System.Data.Linq.EntitySet(Of tblFamilyInfo)
        Get
            Return Me._tblFamilyInfos
        End Get
        Set
            Me._tblFamilyInfos.Assign(value)
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.AssociationAttribute(Name:="tblContact_tblContact", Storage:="_fly", ThisKey:="fldBillingContactID", OtherKey:="fldContactID", IsForeignKey:=true)>  _
    Public Property fly() As tblContact
        Get
            Return Me._fly.Entity
        End Get
        Set
            Dim previousValue As tblContact = Me._fly.Entity
            If ((Object.Equals(previousValue, value) = false)  _
                        OrElse (Me._fly.HasLoadedOrAssignedValue = false)) Then
                Me.SendPropertyChanging
                Me._fly.Entity = value
                If ((value Is Nothing)  _
                            = false) Then
                    Me._fldBillingContactID = value.fldContactID
                Else
                    Me._fldBillingContactID = CType(Nothing, System.Nullable(Of Integer))
                End If
                Me.SendPropertyChanged("fly")
            End If
        End Set
    End Property
    
    Public Event PropertyChanging As System.ComponentModel.PropertyChangingEventHandler Implements System.ComponentModel.INotifyPropertyChanging.PropertyChanging
    
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    
    Protected Overridable Sub SendPropertyChanging()
        If ((Not (Me.PropertyChangingEvent) Is Nothing)  _
                    = true) Then
            RaiseEvent PropertyChanging(Me, tblContact.emptyChangingEventArgs)
        End If
    End Sub
    
    Protected Overridable Sub SendPropertyChanged(ByVal propertyName As String)
        If ((Not (Me.PropertyChangedEvent) Is Nothing)  _
                    = true) Then
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End If
    End Sub
    
    Private Sub attach_tblPayments(ByVal entity As tblPayment)
        Me.SendPropertyChanging
        entity.tblContact = Me
    End Sub
    
    Private Sub detach_tblPayments(ByVal entity As tblPayment)
        Me.SendPropertyChanging
        entity.tblContact = Nothing
    End Sub
    
    Private Sub attach_ContactInformations(ByVal entity As ContactInformation)
        Me.SendPropertyChanging
        entity.tblContact = Me
    End Sub
    
    Private Sub detach_ContactInformations(ByVal entity As ContactInformation)
        Me.SendPropertyChanging
        entity.tblContact = Nothing
    End Sub
    
    Private Sub attach_tblNotes(ByVal entity As tblNote)
        Me.SendPropertyChanging
        entity.tblContact = Me
    End Sub
    
    Private Sub detach_tblNotes(ByVal entity As tblNote)
        Me.SendPropertyChanging
        entity.tblContact = Nothing
    End Sub
    
    Private Sub attach_tblAltContacts(ByVal entity As tblAltContact)
        Me.SendPropertyChanging
        entity.tblContact = Me
    End Sub
    
    Private Sub detach_tblAltContacts(ByVal entity As tblAltContact)
        Me.SendPropertyChanging
        entity.tblContact = Nothing
    End Sub
    
    Private Sub attach_tblFamilyInfos(ByVal entity As tblFamilyInfo)
        Me.SendPropertyChanging
        entity.tblContact = Me
    End Sub
    
    Private Sub detach_tblFamilyInfos(ByVal entity As tblFamilyInfo)
        Me.SendPropertyChanging
        entity.tblContact = Nothing
    End Sub
End Class
