' Holds plain property bags for outgoing account requests. One describes crediting an amount
' against a merchant profile for a payer and payment method. The other gathers every field of a
' merchant registration. Neither class has logic, so any validation or formatting must happen
' wherever they are filled or serialized.
Imports System.Data.Linq.Mapping

#Region "Create and Update Account Models"


Public Class APXRequestCreditTransaction
    ''' <summary>
    ''' Whole number only, with no fractional part, so any unit scaling has to happen wherever the
    ''' value is set.
    ''' </summary>
    Public Property Amount As Integer
    Public Property ApplicationId As String
    ''' <summary>
    ''' Integer here, while APXAccount in the response models holds MerchantProfileId as a String,
    ''' so values passed between them need converting.
    ''' </summary>
    Public Property MerchantProfileId As Integer
    Public Property PayerId As String
    Public Property PaymentMethodId As String
End Class

Public Class APXRegistrationData
    Public Property AchVolume As Integer
    Public Property AvgACHTransaction As Integer
    Public Property AvgCardTransaction As Integer
    Public Property Bankruptcy As Boolean
    Public Property BusinessFax As String
    Public Property BusinessPhone As String
    Public Property BusinessType As Integer
    Public Property CardVolume As Integer
    Public Property CurrentlyAcceptingAch As Boolean
    Public Property DbaAddress As String
    Public Property DbaAddress2 As String
    Public Property DbaCity As String
    Public Property DbaName As String
    Public Property DbaState As String
    Public Property DbaZip As String
    ''' <summary>
    ''' The full date string and its split day, month and year parts are separate properties that
    ''' nothing here keeps consistent, so callers must fill whichever form is read.
    ''' </summary>
    Public Property Dob As String
    Public Property DobDay As String
    Public Property DobMonth As String
    Public Property DobYear As String
    Public Property Ein As String
    Public Property Email As String
    Public Property FirstName As String
    Public Property HasTrustAccount As Boolean
    Public Property HomeAddress As String
    Public Property HomeAddress2 As String
    Public Property HomeCity As String
    Public Property HomeState As String
    Public Property HomeZip As String
    ''' <summary>
    ''' Only a flag: setting it does not copy or clear any of the address fields in this class.
    ''' </summary>
    Public Property IsSameAsFirmAddress As Boolean
    Public Property LastName As String
    Public Property LegalAddress As String
    Public Property LegalAddress2 As String
    Public Property LegalCity As String
    Public Property LegalName As String
    Public Property LegalState As String
    Public Property LegalZip As String
    ''' <summary>
    ''' Integer codes such as this, the business type and the account types have no meanings defined
    ''' in this class.
    ''' </summary>
    Public Property MailTo As Integer
    Public Property OperatingFundingAndFeeAccountNumber As String
    Public Property OperatingFundingAndFeeAccountType As Integer
    Public Property OperatingFundingAndFeeBankName As String
    Public Property OperatingFundingAndFeeRoutingNumber As String
    Public Property Political As Boolean
    Public Property PreviouslyAcceptCards As Boolean
    Public Property ReferralSource As String
    ''' <summary>
    ''' Identification, account and routing numbers are strings, so leading zeros survive.
    ''' </summary>
    Public Property Ssn As String
    Public Property Title As String
    Public Property TrustAccountFundingAccountNumber As String
    Public Property TrustAccountFundingAccountType As Integer
    Public Property TrustAccountFundingBankName As String
    Public Property TrustAccountFundingRoutingNumber As String
    Public Property UserCount As Integer
    Public Property WebAddress As String
End Class

#End Region
