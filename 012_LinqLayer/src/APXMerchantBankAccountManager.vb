''' <summary>
''' One bank account of the firm's APX merchant (a tblAPXMerchantBankAccount row), as the
''' registration status reports it.
''' </summary>
Public Class APXMerchantBankAccount
    Public Property MerchantBankAccountTable As tblAPXMerchantBankAccount

    Public Sub New(ByVal tbl As tblAPXMerchantBankAccount)
        MerchantBankAccountTable = tbl
    End Sub

    Public ReadOnly Property ID As Integer
        Get
            Return MerchantBankAccountTable.ID
        End Get
    End Property
    Public Property MerchantId As String
        Get
            Return MerchantBankAccountTable.MerchantId
        End Get
        Set(ByVal value As String)
            MerchantBankAccountTable.MerchantId = value
        End Set
    End Property
    Public Property MerchantBankAccountId As String
        Get
            Return MerchantBankAccountTable.MerchantBankAccountId
        End Get
        Set(ByVal value As String)
            MerchantBankAccountTable.MerchantBankAccountId = value
        End Set
    End Property
    Public Property Token As String
        Get
            Return MerchantBankAccountTable.Token
        End Get
        Set(ByVal value As String)
            MerchantBankAccountTable.Token = value
        End Set
    End Property
    Public Property AccountType As Utility.MerchantAccountType
        Get
            Return CType(nz(MerchantBankAccountTable.AccountType, 0), Utility.MerchantAccountType)
        End Get
        Set(ByVal value As Utility.MerchantAccountType)
            MerchantBankAccountTable.AccountType = value
        End Set
    End Property
    Public Property LastUpdatedDate As Date
        Get
            Return MerchantBankAccountTable.LastUpdatedDate
        End Get
        Set(ByVal value As Date)
            MerchantBankAccountTable.LastUpdatedDate = value
        End Set
    End Property
    Public Property CompanyID As Integer
        Get
            Return MerchantBankAccountTable.CompanyID
        End Get
        Set(ByVal value As Integer)
            MerchantBankAccountTable.CompanyID = value
        End Set
    End Property
End Class

''' <summary>
''' Keeps the stored bank accounts of the APX merchant in step with the registration status.
''' </summary>
Public Class APXMerchantBankAccountManager
    Inherits List(Of APXMerchantBankAccount)
    Implements IDisposable

    Dim db As New PelriNorDataContext(GetSQLConnectionString(120))

    Public Function AddNew() As APXMerchantBankAccount
        Dim acct As New APXMerchantBankAccount(New tblAPXMerchantBankAccount)
        Add(acct)
        Return acct
    End Function

    ''' <summary>
    ''' A new account (id 0) is inserted; either way the change is submitted at once.
    ''' </summary>
    Public Sub Save(ByVal acct As APXMerchantBankAccount)
        If acct.ID = 0 Then db.tblAPXMerchantBankAccounts.InsertOnSubmit(acct.MerchantBankAccountTable)
        SubmitChanges(db)
    End Sub

    ''' <summary>
    ''' Removes every stored account of the given merchant.
    ''' </summary>
    Public Sub DeleteMerchantBankAccounts(ByVal merchantId As String)
        ScalarConnection.RunSQL("DELETE FROM tblAPXMerchantBankAccount WHERE MerchantId = @p0", New SqlClient.SqlParameter("@p0", nz(merchantId, "")))
        RemoveAll(Function(a) a.MerchantId = merchantId)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Clear()
        db.Dispose()
    End Sub
End Class
