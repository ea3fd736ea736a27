Option Strict On
Option Explicit On


<Global.System.Data.Linq.Mapping.TableAttribute(Name:="dbo.tblPayment")>  _
Public Class tblPayment
    Implements System.ComponentModel.INotifyPropertyChanging, System.ComponentModel.INotifyPropertyChanged
    
    Private Shared emptyChangingEventArgs As System.ComponentModel.PropertyChangingEventArgs = New System.ComponentModel.PropertyChangingEventArgs(String.Empty)
    
    Private _fldPaymentID As Integer
    
    Private _fldPaymentContactID As System.Nullable(Of Integer)
    
    Private _fldPaymentAmount As System.Nullable(Of Decimal)
    
    Private _fldPaymentCheckCreditCardNumber As String
    
    Private _fldPaymentTypeID As System.Nullable(Of Integer)
    
    Private _fldPaymentDate As System.Nullable(Of Date)
    
    Private _fldPaymentNote As String
    
    Private _fldPaymentDeposited As System.Nullable(Of Boolean)
    
    Private _fldPaymentProjectID As System.Nullable(Of Integer)
    
    Private _fldPaymentCredit As System.Nullable(Of Boolean)
    
    Private _fldPaymentRetainer As System.Nullable(Of Boolean)
    
    Private _fldAddedToQB As System.Nullable(Of Boolean)
    
    Private _fldQBID As String
    
    Private _fldQBHide As System.Nullable(Of Boolean)
    
    Private _fldQBErrorDescription As String
    
    Private _fldAudit As String
    
    Private _auth_code As String
    
    Private _auth_response As String
    
    Private _avs_code As String
    
    Private _order_id As String
    
    Private _reference_number As String
    
    Private _error As String
    
    Private _Last4 As String
    
    Private _ReturnedCheck As System.Nullable(Of Boolean)
    
    Private _PortalID As System.Nullable(Of Integer)
    
    Private _APXTransactionHistoryID As String
    
    Private _APXVoidable As System.Nullable(Of Boolean)
    
    Private _APXVoidableLastCheck As System.Nullable(Of Date)
    
    Private _APXPaymentMethodID As String
    
    Private _APXMerchantProfileID As String
    
    Private _PortalLinkIDs As String
    
    Private _isPayNow As System.Nullable(Of Boolean)
    
    Private _QBOId As String
    
    Private _QBOSyncToken As String
    
    Private _Portal2LinkIDs As String
    
    Private _APXScheduleIdentifier As String
    
    Private _QBOHide As System.Nullable(Of Boolean)
    
    Private _surchargeFee As System.Nullable(Of Decimal)
    
    Private _tblPaymentInvoices As System.Data.Linq.EntitySet(Of tblPaymentInvoice)
    
    Private _tblDepositPayments As System.Data.Linq.EntitySet(Of tblDepositPayment)
    
    Private _tblContact As System.Data.Linq.EntityRef(Of tblContact)
    
    Public Sub New()
        MyBase.New
        Me._tblPaymentInvoices = New System.Data.Linq.EntitySet(Of tblPaymentInvoice)(AddressOf Me.attach_tblPaymentInvoices, AddressOf Me.detach_tblPaymentInvoices)
        Me._tblDepositPayments = New System.Data.Linq.EntitySet(Of tblDepositPayment)(AddressOf Me.attach_tblDepositPayments, AddressOf Me.detach_tblDepositPayments)
        Me._tblContact = CType(Nothing, System.Data.Linq.EntityRef(Of tblContact))
    End Sub
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldPaymentID", AutoSync:=Global.System.Data.Linq.Mapping.AutoSync.OnInsert, DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=true, IsDbGenerated:=true, UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldPaymentID() As Integer
        Get
            Return Me._fldPaymentID
        End Get
        Set
            If ((Me._fldPaymentID = value)  _
                        = false) Then
                Me.SendPropertyChanging
                Me._fldPaymentID = value
                Me.SendPropertyChanged("fldPaymentID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldPaymentContactID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldPaymentContactID() As System.Nullable(Of Integer)
        Get
            Return Me._fldPaymentContactID
        End Get
        Set
            If (Me._fldPaymentContactID.Equals(value) = false) Then
                If Me._tblContact.HasLoadedOrAssignedValue Then
                    Throw New System.Data.Linq.ForeignKeyReferenceAlreadyHasValueException
                End If
                Me.SendPropertyChanging
                Me._fldPaymentContactID = value
                Me.SendPropertyChanged("fldPaymentContactID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldPaymentAmount", DbType:="Money", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldPaymentAmount() As System.Nullable(Of Decimal)
        Get
            Return Me._fldPaymentAmount
        End Get
        Set
            If (Me._fldPaymentAmount.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldPaymentAmount = value
                Me.SendPropertyChanged("fldPaymentAmount")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldPaymentCheckCreditCardNumber", DbType:="NVarChar(50)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldPaymentCheckCreditCardNumber() As String
        Get
            Return Me._fldPaymentCheckCreditCardNumber
        End Get
        Set
            If (String.Equals(Me._fldPaymentCheckCreditCardNumber, value) = false) Then
                Me.SendPropertyChanging
                Me._fldPaymentCheckCreditCardNumber = value
                Me.SendPropertyChanged("fldPaymentCheckCreditCardNumber")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldPaymentTypeID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldPaymentTypeID() As System.Nullable(Of Integer)
        Get
            Return Me._fldPaymentTypeID
        End Get
        Set
            If (Me._fldPaymentTypeID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldPaymentTypeID = value
                Me.SendPropertyChanged("fldPaymentTypeID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldPaymentDate", DbType:="DateTime", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldPaymentDate() As System.Nullable(Of Date)
        Get
            Return Me._fldPaymentDate
        End Get
        Set
            If (Me._fldPaymentDate.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldPaymentDate = value
                Me.SendPropertyChanged("fldPaymentDate")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldPaymentNote", DbType:="NVarChar(MAX)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldPaymentNote() As String
        Get
            Return Me._fldPaymentNote
        End Get
        Set
            If (String.Equals(Me._fldPaymentNote, value) = false) Then
                Me.SendPropertyChanging
                Me._fldPaymentNote = value
                Me.SendPropertyChanged("fldPaymentNote")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldPaymentDeposited", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldPaymentDeposited() As System.Nullable(Of Boolean)
        Get
            Return Me._fldPaymentDeposited
        End Get
        Set
            If (Me._fldPaymentDeposited.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldPaymentDeposited = value
                Me.SendPropertyChanged("fldPaymentDeposited")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldPaymentProjectID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldPaymentProjectID() As System.Nullable(Of Integer)
        Get
            Return Me._fldPaymentProjectID
        End Get
        Set
            If (Me._fldPaymentProjectID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldPaymentProjectID = value
                Me.SendPropertyChanged("fldPaymentProjectID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldPaymentCredit", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldPaymentCredit() As System.Nullable(Of Boolean)
        Get
            Return Me._fldPaymentCredit
        End Get
        Set
            If (Me._fldPaymentCredit.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldPaymentCredit = value
                Me.SendPropertyChanged("fldPaymentCredit")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldPaymentRetainer", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldPaymentRetainer() As System.Nullable(Of Boolean)
        Get
            Return Me._fldPaymentRetainer
        End Get
        Set
            If (Me._fldPaymentRetainer.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldPaymentRetainer = value
                Me.SendPropertyChanged("fldPaymentRetainer")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldAddedToQB", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldAddedToQB() As System.Nullable(Of Boolean)
        Get
            Return Me._fldAddedToQB
        End Get
        Set
            If (Me._fldAddedToQB.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldAddedToQB = value
                Me.SendPropertyChanged("fldAddedToQB")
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
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldQBErrorDescription", DbType:="NVarChar(MAX)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldQBErrorDescription() As String
        Get
            Return Me._fldQBErrorDescription
        End Get
        Set
            If (String.Equals(Me._fldQBErrorDescription, value) = false) Then
                Me.SendPropertyChanging
                Me._fldQBErrorDescription = value
                Me.SendPropertyChanged("fldQBErrorDescription")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldAudit", DbType:="NVarChar(MAX)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldAudit() As String
        Get
            Return Me._fldAudit
        End Get
        Set
            If (String.Equals(Me._fldAudit, value) = false) Then
                Me.SendPropertyChanging
                Me._fldAudit = value
                Me.SendPropertyChanged("fldAudit")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_auth_code", DbType:="NVarChar(MAX)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property auth_code() As String
        Get
            Return Me._auth_code
        End Get
        Set
            If (String.Equals(Me._auth_code, value) = false) Then
                Me.SendPropertyChanging
                Me._auth_code = value
                Me.SendPropertyChanged("auth_code")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_auth_response", DbType:="NVarChar(MAX)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property auth_response() As String
        Get
            Return Me._auth_response
        End Get
        Set
            If (String.Equals(Me._auth_response, value) = false) Then
                Me.SendPropertyChanging
                Me._auth_response = value
                Me.SendPropertyChanged("auth_response")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_avs_code", DbType:="NVarChar(50)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property avs_code() As String
        Get
            Return Me._avs_code
        End Get
        Set
            If (String.Equals(Me._avs_code, value) = false) Then
                Me.SendPropertyChanging
                Me._avs_code = value
                Me.SendPropertyChanged("avs_code")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_order_id", DbType:="NVarChar(50)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property order_id() As String
        Get
            Return Me._order_id
        End Get
        Set
            If (String.Equals(Me._order_id, value) = false) Then
                Me.SendPropertyChanging
                Me._order_id = value
                Me.SendPropertyChanged("order_id")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_reference_number", DbType:="NVarChar(50)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property reference_number() As String
        Get
            Return Me._reference_number
        End Get
        Set
            If (String.Equals(Me._reference_number, value) = false) Then
                Me.SendPropertyChanging
                Me._reference_number = value
                Me.SendPropertyChanged("reference_number")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Name:="error", Storage:="_error", DbType:="NVarChar(MAX)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property [error]() As String
        Get
            Return Me._error
        End Get
        Set
            If (String.Equals(Me._error, value) = false) Then
                Me.SendPropertyChanging
                Me._error = value
                Me.SendPropertyChanged("[error]")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_Last4", DbType:="NVarChar(4)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property Last4() As String
        Get
            Return Me._Last4
        End Get
        Set
            If (String.Equals(Me._Last4, value) = false) Then
                Me.SendPropertyChanging
                Me._Last4 = value
                Me.SendPropertyChanged("Last4")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_ReturnedCheck", DbType:="bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property ReturnedCheck() As System.Nullable(Of Boolean)
        Get
            Return Me._ReturnedCheck
        End Get
        Set
            If (Me._ReturnedCheck.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._ReturnedCheck = value
                Me.SendPropertyChanged("ReturnedCheck")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_PortalID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property PortalID() As System.Nullable(Of Integer)
        Get
            Return Me._PortalID
        End Get
        Set
            If (Me._PortalID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._PortalID = value
                Me.SendPropertyChanged("PortalID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_APXTransactionHistoryID", DbType:="nvarchar(50)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property APXTransactionHistoryID() As String
        Get
            Return Me._APXTransactionHistoryID
        End Get
        Set
            If (String.Equals(Me._APXTransactionHistoryID, value) = false) Then
                Me.SendPropertyChanging
                Me._APXTransactionHistoryID = value
                Me.SendPropertyChanged("APXTransactionHistoryID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_APXVoidable", DbType:="bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property APXVoidable() As System.Nullable(Of Boolean)
        Get
            Return Me._APXVoidable
        End Get
        Set
            If (Me._APXVoidable.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._APXVoidable = value
                Me.SendPropertyChanged("APXVoidable")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_APXVoidableLastCheck", DbType:="DateTime", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property APXVoidableLastCheck() As System.Nullable(Of Date)
        Get
            Return Me._APXVoidableLastCheck
        End Get
        Set
            If (Me._APXVoidableLastCheck.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._APXVoidableLastCheck = value
                Me.SendPropertyChanged("APXVoidableLastCheck")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_APXPaymentMethodID", DbType:="nvarchar(50)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property APXPaymentMethodID() As String
        Get
            Return Me._APXPaymentMethodID
        End Get
        Set
            If (String.Equals(Me._APXPaymentMethodID, value) = false) Then
                Me.SendPropertyChanging
                Me._APXPaymentMethodID = value
                Me.SendPropertyChanged("APXPaymentMethodID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_APXMerchantProfileID", DbType:="nvarchar(50)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property APXMerchantProfileID() As String
        Get
            Return Me._APXMerchantProfileID
        End Get
        Set
            If (String.Equals(Me._APXMerchantProfileID, value) = false) Then
                Me.SendPropertyChanging
                Me._APXMerchantProfileID = value
                Me.SendPropertyChanged("APXMerchantProfileID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_PortalLinkIDs", DbType:="nvarchar(max)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property PortalLinkIDs() As String
        Get
            Return Me._PortalLinkIDs
        End Get
        Set
            If (String.Equals(Me._PortalLinkIDs, value) = false) Then
                Me.SendPropertyChanging
                Me._PortalLinkIDs = value
                Me.SendPropertyChanged("PortalLinkIDs")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_isPayNow", DbType:="bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property isPayNow() As System.Nullable(Of Boolean)
        Get
            Return Me._isPayNow
        End Get
        Set
            If (Me._isPayNow.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._isPayNow = value
                Me.SendPropertyChanged("isPayNow")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_QBOId", DbType:="nvarchar(100)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property QBOId() As String
        Get
            Return Me._QBOId
        End Get
        Set
            If (String.Equals(Me._QBOId, value) = false) Then
                Me.SendPropertyChanging
                Me._QBOId = value
                Me.SendPropertyChanged("QBOId")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_QBOSyncToken", DbType:="nvarchar(100)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property QBOSyncToken() As String
        Get
            Return Me._QBOSyncToken
        End Get
        Set
            If (String.Equals(Me._QBOSyncToken, value) = false) Then
                Me.SendPropertyChanging
                Me._QBOSyncToken = value
                Me.SendPropertyChanged("QBOSyncToken")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_Portal2LinkIDs", DbType:="nvarchar(max)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property Portal2LinkIDs() As String
        Get
            Return Me._Portal2LinkIDs
        End Get
        Set
            If (String.Equals(Me._Portal2LinkIDs, value) = false) Then
                Me.SendPropertyChanging
                Me._Portal2LinkIDs = value
                Me.SendPropertyChanged("Portal2LinkIDs")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_APXScheduleIdentifier", DbType:="nvarchar(max)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property APXScheduleIdentifier() As String
        Get
            Return Me._APXScheduleIdentifier
        End Get
        Set
            If (String.Equals(Me._APXScheduleIdentifier, value) = false) Then
                Me.SendPropertyChanging
                Me._APXScheduleIdentifier = value
                Me.SendPropertyChanged("APXScheduleIdentifier")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_QBOHide", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property QBOHide() As System.Nullable(Of Boolean)
        Get
            Return Me._QBOHide
        End Get
        Set
            If (Me._QBOHide.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._QBOHide = value
                Me.SendPropertyChanged("QBOHide")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_surchargeFee", DbType:="Money", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property surchargeFee() As System.Nullable(Of Decimal)
        Get
            Return Me._surchargeFee
        End Get
        Set
            If (Me._surchargeFee.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._surchargeFee = value
                Me.SendPropertyChanged("surchargeFee")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.AssociationAttribute(Name:="tblPayment_tblPaymentInvoice", Storage:="_tblPaymentInvoices", ThisKey:="fldPaymentID", OtherKey:="fldPIPaymentID")>  _
    Public Property tblPaymentInvoices() As System.Data.Linq.EntitySet(Of tblPaymentInvoice)
        Get
            Return Me._tblPaymentInvoices
        End Get
        Set
            Me._tblPaymentInvoices.Assign(value)
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.AssociationAttribute(Name:="tblPayment_tblDepositPayment", Storage:="_tblDepositPayments", ThisKey:="fldPaymentID", OtherKey:="fldDPPaymentID")>  _
    Public Property tblDepositPayments() As System.Data.Linq.EntitySet(Of tblDepositPayment)
        Get
            Return Me._tblDepositPayments
        End Get
        Set
            Me._tblDepositPayments.Assign(value)
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.AssociationAttribute(Name:="tblContact_tblPayment", Storage:="_tblContact", ThisKey:="fldPaymentContactID", OtherKey:="fldContactID", IsForeignKey:=true)>  _
    Public Property tblContact() As tblContact
        Get
            Return Me._tblContact.Entity
        End Get
        Set
            Dim previousValue As tblContact = Me._tblContact.Entity
            If ((Object.Equals(previousValue, value) = false)  _
                        OrElse (Me._tblContact.HasLoadedOrAssignedValue = false)) Then
                Me.SendPropertyChanging
                If (Not (previousValue) Is Nothing) Then
                    Me._tblContact.Entity = Nothing
                    previousValue.tblPayments.Remove(Me)
                End If
                Me._tblContact.Entity = value
                If (Not (value) Is Nothing) Then
                    value.tblPayments.Add(Me)
                    Me._fldPaymentContactID = value.fldContactID
                Else
                    Me._fldPaymentContactID = CType(Nothing, Nullable(Of Integer))
                End If
                Me.SendPropertyChanged("tblContact")
            End If
        End Set
    End Property
    
    Public Event PropertyChanging As System.ComponentModel.PropertyChangingEventHandler Implements System.ComponentModel.INotifyPropertyChanging.PropertyChanging
    
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    
    Protected Overridable Sub SendPropertyChanging()
        If ((Not (Me.PropertyChangingEvent) Is Nothing)  _
                    = true) Then
            RaiseEvent PropertyChanging(Me, tblPayment.emptyChangingEventArgs)
        End If
    End Sub
    
    Protected Overridable Sub SendPropertyChanged(ByVal propertyName As String)
        If ((Not (Me.PropertyChangedEvent) Is Nothing)  _
                    = true) Then
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End If
    End Sub
    
    Private Sub attach_tblPaymentInvoices(ByVal entity As tblPaymentInvoice)
        Me.SendPropertyChanging
        entity.tblPayment = Me
    End Sub
    
    Private Sub detach_tblPaymentInvoices(ByVal entity As tblPaymentInvoice)
        Me.SendPropertyChanging
        entity.tblPayment = Nothing
    End Sub
    
    Private Sub attach_tblDepositPayments(ByVal entity As tblDepositPayment)
        Me.SendPropertyChanging
        entity.tblPayment = Me
    End Sub
    
    Private Sub detach_tblDepositPayments(ByVal entity As tblDepositPayment)
        Me.SendPropertyChanging
        entity.tblPayment = Nothing
    End Sub
End Class
