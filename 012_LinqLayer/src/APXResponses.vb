' Models the account lookup reply. The response inherits the shared base and wraps one item. That
' item carries an overall status, approval flag and agreement link, plus a list of per-account
' records that repeat those fields individually.
#Region "Get Account Model"

Public Class APXAccountResponse
    Inherits APXResponseBase
    Public Property Item As AccountItem
End Class

Public Class AccountItem
    ''' <summary>
    ''' Has no initializer, so it stays Nothing unless filled; check it before iterating.
    ''' </summary>
    Public Property Accounts As List(Of APXAccount)
    Public Property AgreementUrl As String
    Public Property Approved As Boolean
    Public Property Status As Integer
End Class

Public Class APXAccount
    Public Property AccountIsReady As Boolean
    Public Property AgreementUrl As String
    Public Property AgreeToTerms As Boolean
    Public Property Approved As Boolean
    Public Property BankingAccountTypeIdentifier As String
    Public Property Ein As String
    Public Property FeeAccountAbbr As String
    Public Property FeeAccountNumber As String
    Public Property FeeAccountType As Integer
    Public Property FeeBankName As String
    Public Property FeeRoutingNumber As String
    Public Property FundingAccountAbbr As String
    Public Property FundingAccountNumber As String
    Public Property FundingAccountType As Integer
    Public Property FundingBankName As String
    Public Property FundingRoutingNumber As String
    Public Property IsSoleProprietor As Boolean
    Public Property MerchantAccountNumber As String
    ''' <summary>
    ''' String here, unlike the Integer profile id in the credit request.
    ''' </summary>
    Public Property MerchantProfileId As String
    Public Property Ssn As String
    Public Property Status As Integer
End Class

#End Region
