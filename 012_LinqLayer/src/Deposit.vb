''' <summary>
''' Wraps a deposit row from the LINQ data context and links payments to it through
''' tblDepositPayment, flagging each payment as deposited or not in tblPayment. Deposit tracks edits
''' in HasChanged and computes its total and company by direct lookups. It lazily builds lists of
''' available and associated payments, which AddPayment and RemovePayment keep in step.
''' DepositManager loads deposits from one shared data context and persists them, inserting rows
''' whose ID is still 0. DepositPayment wraps a single link row with the same change flag.
''' </summary>
Public Class Deposit

    Private _HasChanged = False
    Public Property DepositTable() As tblDeposit
    
    ''' <summary>
    ''' A new deposit starts flagged as changed so DepositManager.Save inserts it even if no
    ''' property is set.
    ''' </summary>
    Public Sub New()
        DepositTable = New tblDeposit()
        HasChanged = True
    End Sub
    Public Sub New(ByVal d As tblDeposit)
        DepositTable = d
    End Sub

    Public Property HasChanged As Boolean
        Get
            Return _HasChanged
        End Get
        Set(ByVal value As Boolean)
            _HasChanged = value
        End Set
    End Property

    Public Property DepositID As Integer
        Get
            ' A row not yet submitted reads as 0 here, which DepositManager treats as "insert on
            ' save".
            Return nz(_DepositTable.fldDepositID, 0)
        End Get
        Set(ByVal value As Integer)
            _DepositTable.fldDepositID = value
            HasChanged = True
        End Set
    End Property

    Public Property DepositDate As Date
        Get
            Return nz(_DepositTable.fldDepositDate, NullDate)
        End Get
        Set(ByVal value As Date)
            _DepositTable.fldDepositDate = value
            HasChanged = True
        End Set
    End Property

    Public ReadOnly Property DepositCompanyID As Integer
        Get
            ' Follows the deposit through its link rows and payments to a contact's company ID. nz
            ' turns an empty lookup, such as a deposit with no payments, into 0.
            Return nz(DLookup("fldCompanyID", "tblDeposit D INNER JOIN tblDepositPayment DP ON D.fldDepositID = DP.fldDPDepositID INNER JOIN tblPayment P ON DP.fldDPPaymentID = P.fldPaymentID INNER JOIN tblContacts C ON P.fldPaymentContactID = C.fldContactID", "D.fldDepositID = " & DepositID), 0)
        End Get
    End Property

    Dim _amt As Double = 0
    Public ReadOnly Property DepositAmount As Double
        Get
            ' This is recomputed from the database on every read, so it reflects payments added or
            ' removed since the last read. _amt is overwritten each time rather than acting as a
            ' cache.
            _amt = nz(DLookup("SUM(fldPaymentAmount)", "tblDepositPayment INNER JOIN tblPayment ON fldPaymentID = fldDPPaymentID", "fldDPDepositID = " & DepositID), 0)
            Return _amt
        End Get
    End Property

    Dim _AvailablePayments As PaymentManager
    Public ReadOnly Property AvailablePayments As List(Of Payment)
        Get
            If _AvailablePayments Is Nothing Then
                _AvailablePayments = New PaymentManager(False)
            End If
            ' The filter runs on every read against the cached list. Users who are neither
            ' SuperAdmin nor SuperUser keep only payments whose contact company matches their own
            ' CompanyID.
            If Not OTMy.MyNamespace.SuperAdmin And Not OTMy.MyNamespace.SuperUser Then
                _AvailablePayments.RemoveAll(Function(p) Not p.ContactCompanyID = OTMy.MyNamespace.CompanyID)
            End If
            Return _AvailablePayments
        End Get
    End Property

    Dim _AssociatedPayments As PaymentManager
    Public ReadOnly Property AssociatedPayments As List(Of Payment)
        Get
            If _AssociatedPayments Is Nothing Then
                _AssociatedPayments = New PaymentManager(True, DepositID)
            End If
            Return _AssociatedPayments
        End Get
    End Property

    Public Property BankID As Integer
        Get
            Return nz(_DepositTable.BankID, 0)
        End Get
        Set(ByVal value As Integer)
            ' Assigning the current bank again leaves HasChanged untouched.
            If Not value = BankID Then
                _DepositTable.BankID = value
                HasChanged = True
            End If
        End Set
    End Property

    Public Readonly Property BankAccountNumber as String
        Get
            Return nz(DLookup("accountnumber", "bankinfo", "id = " & BankID), "")
        End Get
    End Property

    Public Sub RemovePayment(p As Payment)
        ' The link row is deleted first, then the payment is marked undeposited. The already-built
        ' lists are adjusted so callers see the change without reloading, and the associated list
        ' is rebuilt from the database.
        RunSQL("DELETE FROM tblDepositPayment WHERE fldDPPaymentID = " & p.PaymentID)
        RunSQL("UPDATE tblPayment SET fldPaymentDeposited = 0 WHERE fldPaymentID = " & p.PaymentID)
        If _AvailablePayments IsNot Nothing Then
            _AvailablePayments.Add(p)
        End If
        If _AssociatedPayments IsNot nothing _
            Then _AssociatedPayments = new PaymentManager(True, DepositID)
    End Sub
    Public Sub AddPayment(p As Payment)
        ' A payment already linked to any deposit gets no second link row. It is still flagged
        ' deposited and dropped from the available list.
        If DCount("fldDepositPaymentID", "tblDepositPayment", "fldDPPaymentID = " & p.PaymentID) = 0 Then
            RunSQL("INSERT INTO tblDepositPayment (fldDPDepositID, fldDPPaymentID) VALUES (" & DepositID & ", " & p.PaymentID & ")")
        End If
        RunSQL("UPDATE tblPayment SET fldPaymentDeposited = 1 WHERE fldPaymentID = " & p.PaymentID)
        If _AvailablePayments IsNot Nothing _
            Then _AvailablePayments.Remove(p)
        If _AssociatedPayments IsNot Nothing _
            Then _AssociatedPayments = New PaymentManager(True, DepositID)
    End Sub
End Class

Public Class DepositManager
    Inherits List(Of Deposit)
    Implements IManagerObject(Of Deposit)

    ''' <summary>
    ''' Every Deposit this manager loads or saves shares this context, so one SubmitChanges call
    ''' sends all pending edits to tracked rows, not only those of the item passed in.
    ''' </summary>
    Dim db As New PelriNorDataContext(GetSQLConnectionString(120))
    Public Sub New()
        ' Deposits are loaded newest first by deposit date.
        For Each d In (From x In db.tblDeposits Order By x.fldDepositDate Descending).ToList
            Me.Add(New Deposit(d))
        Next d
    End Sub
    Public Sub New(DepositID As Integer)
        ' Loads only deposits with the given ID, so an unknown ID leaves the list empty.
        For Each d In (From x In db.tblDeposits Where x.fldDepositID = DepositID).ToList
            Me.Add(New Deposit(d))
        Next d
    End Sub

    Public Function AddNew() As Deposit Implements IManagerObject(Of Deposit).AddNew
        Dim d As New Deposit
        Me.Add(d)
        Return d
    End Function

    Public Sub Save() Implements IManagerObject(Of Deposit).Save
        For Each d In Me
            If d.HasChanged Then Save(d)
        Next d
    End Sub

    Public Sub Save(itm As Deposit) Implements IManagerObject(Of Deposit).Save
        If itm.HasChanged Then
            ' Only rows with no ID are queued for insert. Edits to rows already loaded reach the
            ' database through the context's change tracking when SubmitChanges runs.
            If itm.DepositID = 0 Then
                db.tblDeposits.InsertOnSubmit(itm.DepositTable)
            End If
            SubmitChanges(db)
            itm.HasChanged = False
        End If
    End Sub

    Public Sub Delete(itm As Deposit) Implements IManagerObject(Of Deposit).Delete
        If itm.DepositID > 0 Then
            ' Payments are reset before the link rows are deleted because the subquery finds them
            ' through those rows. Swapping the two statements would leave those payments flagged
            ' deposited.
            RunSQL("UPDATE tblPayment SET fldPaymentDeposited = 0 WHERE fldPaymentID IN (SELECT fldDPPaymentID FROM tblDepositPayment WHERE fldDPDepositID = @p0)", New SqlClient.SqlParameter("@p0", itm.DepositID))
            RunSQL("DELETE FROM tblDepositPayment WHERE fldDPDepositID = " & itm.DepositID)
            db.tblDeposits.DeleteOnSubmit(itm.DepositTable)
            SubmitChanges(db)
        End If
        ' A deposit that was never saved is only dropped from the list, without touching the
        ' database.
        Me.Remove(itm)
    End Sub

End Class

Public Class DepositPayment

    Private _HasChanged As Boolean = False
    Public Property DepositPaymentTable() As tblDepositPayment
    
    ''' <summary>
    ''' New link rows start flagged as changed, while rows wrapped from the context start clean.
    ''' Every setter raises the flag.
    ''' </summary>
    Public Sub New()
        DepositPaymentTable = New tblDepositPayment()
        HasChanged = True
    End Sub
    Public Sub New(ByVal itm As tblDepositPayment)
        DepositPaymentTable = itm
    End Sub

    Public Property HasChanged As Boolean
        Get
            Return _HasChanged
        End Get
        Set(ByVal value As Boolean)
            _HasChanged = value
        End Set
    End Property

    Public Property DepositPaymentID As Integer
        Get
            Return nz(_DepositPaymentTable.fldDepositPaymentID, 0)
        End Get
        Set(ByVal value As Integer)
            _DepositPaymentTable.fldDepositPaymentID = value
            HasChanged = True
        End Set
    End Property

    Public Property DPDepositID As Integer
        Get
            Return nz(_DepositPaymentTable.fldDPDepositID, 0)
        End Get
        Set(ByVal value As Integer)
            _DepositPaymentTable.fldDPDepositID = value
            HasChanged = True
        End Set
    End Property

    Public Property DPPaymentID As Integer
        Get
            Return nz(_DepositPaymentTable.fldDPPaymentID, 0)
        End Get
        Set(ByVal value As Integer)
            _DepositPaymentTable.fldDPPaymentID = value
            HasChanged = True
        End Set
    End Property


End Class
