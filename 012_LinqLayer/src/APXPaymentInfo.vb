Public Class APXReportsUrlResponse
    Public Property code As Integer
    Public Property merchantReportsUrl As String
End Class

Public Class APXCreateRecurringPaymentRequest

    ''' <summary>
    ''' Created up front so callers can fill schedule fields without creating the nested object
    ''' first.
    ''' </summary>
    Public Property paymentSchedule As APXPaymentSchedule = New APXPaymentSchedule

    Public Class APXPaymentSchedule
        Public Property applicationId As String
        Public Property merchantId As String
        Public Property payerId As String
        Public Property payerName As String
        Public Property paymentMethodId As String
        Public Property applicationEntityId As String
        Public Property applicationEntityName As String
        Public Property firmName As String
        Public Property firmUserName As String
        Public Property notificationEmailTo As String
        Public Property description As String
        Public Property isBasedOnTotalAmount As Boolean
        Public Property recurringAmount As String
        Public Property totalAmount As String
        Public Property startDate As String
        Public Property isBasedOnEndDate As Boolean
        Public Property endDate As String
        Public Property scheduledNumberOfPayments As Integer
        Public Property scheduleType As String
        Public Property isPerpetual As Boolean
        Public Property isDepositToTrustAccount As Boolean
        Public Property paymentNotificationUrl As String
        Public Property transferSurcharge As Boolean
        Public Property surchargeForAllSchedules As Boolean
    End Class
End Class

Public Class APXCreateRecurringPaymentResponse
    Public Property code As Integer
End Class

Public Class APXCalculateSurchargeRequest
    Public Property amount As String
    Public Property paymentMethodId As String
    Public Property merchantId As String
    Public Property isTrustTransaction As Boolean
    Public Property transferSurcharge As Boolean
End Class

Public Class APXCalculateSurchargeResponse
    Public Property code As Integer
    Public Property payment As PaymentItem
    Public Class PaymentItem
        Public Property amount As String
        Public Property surchargeFee As String
        ''' <summary>
        ''' Nullable, so a reply that leaves the flag out stays distinct from one that says False.
        ''' </summary>
        Public Property isDebitCard As Boolean?
    End Class
End Class

''' <summary>
''' Wraps one tblAPXPayment row. Each property reads and writes that row directly, so edits land on
''' the row itself. HasChanged tracks edits only through the setters that set it.
''' </summary>
Public Class APXPaymentInfo

    Private _HasChanged As Boolean = False
    Private _isSelected As Boolean = False

    Public Event DefaultChanged(item As APXPaymentInfo, value As Boolean)

    Private _APXPaymentInfoTable As tblAPXPayment


    ''' <summary>
    ''' Combines all tables related to creating a APXPaymentInfo Class
    ''' </summary>
    ''' <remarks></remarks>
    Sub New()
        ' A new object starts with HasChanged True because its row has not been stored yet.
        APXPaymentInfoTable = New tblAPXPayment
        'Default constructor.
        HasChanged = True
    End Sub

    ''' <summary>
    ''' A loaded row starts with HasChanged False. The argument must not be Nothing, since every
    ''' field property dereferences the row.
    ''' </summary>
    Sub New(tbl As tblAPXPayment)
        APXPaymentInfoTable = tbl
    End Sub

    Property APXPaymentInfoTable() As tblAPXPayment
        Get
            Return Me._APXPaymentInfoTable
        End Get

        Set(ByVal value As tblAPXPayment)
            ' Swapping the backing row leaves HasChanged as it was.
            Me._APXPaymentInfoTable = value
        End Set
    End Property

    Property HasChanged() As Boolean
        Get
            Return Me._HasChanged
        End Get

        Set(ByVal value As Boolean)
            Me._HasChanged = value
        End Set
    End Property

    ''' <summary>
    ''' Not stored on the row, yet changing it still sets HasChanged.
    ''' </summary>
    Property isSelected() As Boolean
        Get
            Return _isSelected
        End Get

        Set(ByVal value As Boolean)
            _isSelected = value
            ' The flag is set on every assignment, even when the value is the same.
            HasChanged = True

        End Set
    End Property

    ''' <summary>
    ''' Record ID of the payment method
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>
    ''' SQL Field: ID  
    ''' Table: APXPayment
    ''' </remarks>
    Property ID() As Integer
        Get
            Return nz(Me._APXPaymentInfoTable.ID, Nothing)
        End Get

        Set(ByVal value As Integer)
            ' Like the PaymentMethodID, PaymentType, FourDigitNum, ExpirationDate and AccountName
            ' setters, this does not set HasChanged. Edits made only through these fields leave
            ' the flag unchanged.
            Me._APXPaymentInfoTable.ID = value
        End Set
    End Property


    ''' <summary>
    ''' PaymentMethodID of the payment method
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>
    ''' SQL Field: PaymentMethodID  
    ''' Table: APXPayment
    ''' </remarks>
    Property PaymentMethodID() As String
        Get
            Return nz(Me._APXPaymentInfoTable.PaymentMethodID, Nothing)
        End Get

        Set(ByVal value As String)
            Me._APXPaymentInfoTable.PaymentMethodID = value
        End Set
    End Property


    ''' <summary>
    ''' PaymentType of the payment method
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>
    ''' SQL Field: PaymentType  
    ''' Table: APXPayment
    ''' </remarks>
    Property PaymentType() As String
        Get
            Return nz(Me._APXPaymentInfoTable.PaymentType, Nothing)
        End Get

        Set(ByVal value As String)
            Me._APXPaymentInfoTable.PaymentType = value
        End Set
    End Property


    ''' <summary>
    ''' Last four digits of the payment method
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>
    ''' SQL Field: FourDigitNum  
    ''' Table: APXPayment
    ''' </remarks>
    Property FourDigitNum() As String
        Get
            Return nz(Me._APXPaymentInfoTable.FourDigitNum, Nothing)
        End Get

        Set(ByVal value As String)
            Me._APXPaymentInfoTable.FourDigitNum = value
        End Set
    End Property


    ''' <summary>
    ''' Expiration date of the payment method
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>
    ''' SQL Field: ExpirationDate  
    ''' Table: APXPayment
    ''' </remarks>
    Property ExpirationDate() As String
        Get
            Return nz(Me._APXPaymentInfoTable.ExpirationDate, Nothing)
        End Get

        Set(ByVal value As String)
            Me._APXPaymentInfoTable.ExpirationDate = value
        End Set
    End Property


    ''' <summary>
    ''' Account name of the payment method
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>
    ''' SQL Field: AccountName  
    ''' Table: APXPayment
    ''' </remarks>
    Property AccountName() As String
        Get
            Return nz(Me._APXPaymentInfoTable.AccountName, Nothing)
        End Get

        Set(ByVal value As String)
            Me._APXPaymentInfoTable.AccountName = value
        End Set
    End Property


    ''' <summary>
    ''' Whether this is the default payment method
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>
    ''' SQL Field: IsDefault  
    ''' Table: APXPayment
    ''' </remarks>
    Property IsDefault() As Boolean
        Get
            Return nz(Me._APXPaymentInfoTable.IsDefault, False)
        End Get

        Set(ByVal value As Boolean)
            Me._APXPaymentInfoTable.IsDefault = value
            ' From here on, each setter sets HasChanged, and it never clears it. Clearing the flag
            ' after a save is up to the caller. DefaultChanged is not raised here.
            Me.HasChanged = True
        End Set
    End Property


    ''' <summary>
    ''' Payer ID of the payment method
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>
    ''' SQL Field: PayerID  
    ''' Table: APXPayment
    ''' </remarks>
    Property PayerID() As String
        Get
            Return nz(Me._APXPaymentInfoTable.PayerID, Nothing)
        End Get

        Set(ByVal value As String)
            Me._APXPaymentInfoTable.PayerID = value
            Me.HasChanged = True
        End Set
    End Property


    ''' <summary>
    ''' Portal ID of the payment method
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>
    ''' SQL Field: PortalID  
    ''' Table: APXPayment
    ''' </remarks>
    Property PortalID() As Integer
        Get
            Return nz(Me._APXPaymentInfoTable.PortalID, Nothing)
        End Get

        Set(ByVal value As Integer)
            Me._APXPaymentInfoTable.PortalID = value
            Me.HasChanged = True
        End Set
    End Property


    ''' <summary>
    ''' Portal2 ID of the payment method
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>
    ''' SQL Field: Portal2ID  
    ''' Table: APXPayment
    ''' </remarks>
    Property Portal2ID() As Integer
        Get
            Return nz(Me._APXPaymentInfoTable.Portal2ID, Nothing)
        End Get

        Set(ByVal value As Integer)
            Me._APXPaymentInfoTable.Portal2ID = value
            Me.HasChanged = True
        End Set
    End Property


    ''' <summary>
    ''' Whether the payment method is a credit card
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>
    ''' SQL Field: IsCreditCard  
    ''' Table: APXPayment
    ''' </remarks>
    Property IsCreditCard() As Boolean
        Get
            Return nz(Me._APXPaymentInfoTable.IsCreditCard, Nothing)
        End Get

        Set(ByVal value As Boolean)
            Me._APXPaymentInfoTable.IsCreditCard = value
            Me.HasChanged = True
        End Set
    End Property

    ''' <summary>
    ''' True only when PaymentMethodID parses as a GUID other than Guid.Empty. For example, a value
    ''' in the 8-4-4-4-12 hex form gives True, and a value of any other form gives False.
    ''' </summary>
    ReadOnly Property IsOldAPXPaymentMethod As Boolean
        Get
            ' Null, empty or whitespace-only IDs return False before parsing is tried.
            If String.IsNullOrWhiteSpace(PaymentMethodID) Then
                Return False
            End If
            Dim guid As Guid = Guid.Empty
            ' TryParse does not throw on bad input, so a malformed ID gives False rather than an
            ' exception.
            Return Guid.TryParse(PaymentMethodID, guid) AndAlso Not guid.Equals(Guid.Empty)
        End Get
    End Property

End Class
