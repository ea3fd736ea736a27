''' <summary>
''' Wraps one tblRetainerRequest row for grid display and editing, exposing its columns as typed
''' properties that read and write the row directly. Getters pass each column through nz with
''' Nothing as the fallback, except the surcharge flag, which falls back to False. The parameterless
''' constructor and a handful of setters raise HasChanged, while the other writes do not.
''' SurchargeFee is computed on each read by looking up the linked payment in tblPayment.
''' </summary>
Public Class RetainerRequest
    Private _HasChanged As Boolean = False
    Private _isSelected As Boolean = False

    Public Event DefaultChanged(item As RetainerRequest, value As Boolean)

    Private _RetainerRequest As tblRetainerRequest

    ''' <summary>
    ''' A new row starts with HasChanged True, so it counts as changed before any field is set.
    ''' </summary>
    Public Sub New()
        'Set the default property values for a new grid row

        RetainerRequestTable = New tblRetainerRequest
        HasChanged = True

    End Sub

    ''' <summary>
    ''' Adopts the given row as the backing row; HasChanged stays False until a tracked setter runs.
    ''' </summary>
    Public Sub New(tbl As tblRetainerRequest)

        RetainerRequestTable = tbl


    End Sub

    Public Property RetainerRequestTable As tblRetainerRequest

        Get
            Return _RetainerRequest
        End Get
        Set(value As tblRetainerRequest)
            _RetainerRequest = value
        End Set
    End Property

    ''' <summary>
    ''' Only the setters of PayNowLink, PayNowIsPaid, PayNowIsCanceled and PaymentID set this; other
    ''' property writes leave it unchanged, and nothing in this class resets it to False.
    ''' </summary>
    Public Property HasChanged As Boolean
        Get
            Return _HasChanged
        End Get
        Set(value As Boolean)
            _HasChanged = value
        End Set
    End Property

    Public Property ID As Integer
        Get
            ' Returned through an Integer property, a Nothing fallback becomes 0; the DateTime and
            ' Boolean getters below likewise turn Nothing into DateTime.MinValue and False.
            Return nz(_RetainerRequest.ID, Nothing)
        End Get
        Set(value As Integer)
            _RetainerRequest.ID = value
        End Set
    End Property

    Public Property ContactID As Integer
        Get
            Return nz(_RetainerRequest.ContactID, Nothing)
        End Get
        Set(value As Integer)
            _RetainerRequest.ContactID = value
        End Set
    End Property

    Public Property Amount As Double
        Get
            Return nz(_RetainerRequest.Amount, Nothing)
        End Get
        Set(value As Double)
            _RetainerRequest.Amount = value
        End Set
    End Property
    Public Property Description As String
        Get
            Return nz(_RetainerRequest.Description, Nothing)
        End Get
        Set(value As String)
            _RetainerRequest.Description = value
        End Set
    End Property
    Public Property PayNowToken As String
        Get
            Return nz(_RetainerRequest.PayNowToken, Nothing)
        End Get
        Set(value As String)
            _RetainerRequest.PayNowToken = value
        End Set
    End Property
    Public Property PayNowExpiryDate As DateTime
        Get
            Return nz(_RetainerRequest.PayNowExpiryDate, Nothing)
        End Get
        Set(value As DateTime)
            _RetainerRequest.PayNowExpiryDate = value
        End Set
    End Property
    Public Property PayNowLink As String
        Get
            Return nz(_RetainerRequest.PayNowLink, Nothing)
        End Get
        Set(value As String)
            _RetainerRequest.PayNowLink = value
            HasChanged = True
        End Set
    End Property
    Public Property PayNowIsPaid As Boolean
        Get
            Return nz(_RetainerRequest.PayNowIsPaid, Nothing)
        End Get
        Set(value As Boolean)
            _RetainerRequest.PayNowIsPaid = value
            HasChanged = True
        End Set
    End Property
    Public Property PayNowIsCanceled As Boolean
        Get
            Return nz(_RetainerRequest.PayNowIsCanceled, Nothing)
        End Get
        Set(value As Boolean)
            _RetainerRequest.PayNowIsCanceled = value
            HasChanged = True
        End Set
    End Property
    Public Property PayNowLastSent As DateTime
        Get
            Return nz(_RetainerRequest.PayNowLastSent, Nothing)
        End Get
        Set(value As DateTime)
            _RetainerRequest.PayNowLastSent = value
        End Set
    End Property
    Public Property PayNowPaymentDate As DateTime
        Get
            Return nz(_RetainerRequest.PayNowPaymentDate, Nothing)
        End Get
        Set(value As DateTime)
            _RetainerRequest.PayNowPaymentDate = value
        End Set
    End Property
    Public Property PayNowIssueDate As DateTime
        Get
            Return nz(_RetainerRequest.PayNowIssueDate, Nothing)
        End Get
        Set(value As DateTime)
            _RetainerRequest.PayNowIssueDate = value
        End Set
    End Property
    ''' <summary>
    ''' Unlike the other getters, this one falls back to False rather than Nothing, while the setter
    ''' still stores the nullable value as given.
    ''' </summary>
    Public Property PayNowSurchargeApplied As Boolean?
        Get
            Return nz(_RetainerRequest.PayNowSurchargeApplied, False)
        End Get
        Set(value As Boolean?)
            _RetainerRequest.PayNowSurchargeApplied = value
        End Set
    End Property
    Public Property PaymentID As Integer?
        Get
            Return nz(_RetainerRequest.PaymentID, Nothing)
        End Get
        Set(value As Integer?)
            _RetainerRequest.PaymentID = value
            HasChanged = True
        End Set
    End Property

    ''' <summary>
    ''' Queried from tblPayment on every read, with no caching; returns 0 when PaymentID has no
    ''' value.
    ''' </summary>
    Public ReadOnly Property SurchargeFee As Double
        Get
            Dim iRetVal As Double = 0
            If PaymentID.HasValue Then
                ' The criteria embeds the ID directly, so PaymentID 42 gives "fldPaymentID = 42";
                ' 0 is passed to nz as the fallback for the lookup result.
                iRetVal = nz(DLookup("surchargeFee", "tblPayment", $"fldPaymentID = {PaymentID}"), 0)
            End If
            Return iRetVal
        End Get
    End Property

End Class
