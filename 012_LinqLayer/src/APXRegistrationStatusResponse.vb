''' <summary>
''' Describes a registration status reply: a result code plus a merchant record, which lists its
''' bank accounts as a nested collection. The classes nest from status to merchant to accounts. None
''' of them has a constructor that creates its children, so Merchant and MerchantAccounts stay
''' Nothing until they are assigned or filled.
''' </summary>
Public Class APXRegistrationStatusResponse
    Public Property Code As Integer
    Public Property Merchant As APXMerchantResponse
End Class

''' <summary>
''' Merchant profile; MerchantStatus is a plain integer, and no mapping of its values is defined
''' here.
''' </summary>
Public Class APXMerchantResponse
    Public Property Name As String                      'STRING
    Public Property MerchantId As String                'STRING
    Public Property EntityId As String                  'STRING
    Public Property ApplicationId As String             'STRING
    Public Property MerchantStatus As Integer           'INTEGER
    Public Property ApplicationCustomerId As String     'STRING
    Public Property Address1 As String                  'STRING
    Public Property City As String                      'STRING
    Public Property State As String                     'STRING
    Public Property Zip As String                       'STRING
    Public Property Country As String                   'STRING
    Public Property Phone As String                     'STRING
    Public Property Email As String                     'STRING
    Public Property Inactive As Boolean                 'BOOLEAN
    Public Property isPennyTestProcessed As Boolean     'BOOLEAN
    ''' <summary>
    ''' Not initialized in this class, so callers must check for Nothing before iterating.
    ''' </summary>
    Public Property MerchantAccounts As List(Of APXMerchantBankAccountResponse)
End Class

Public Class APXMerchantBankAccountResponse
    Public Property AccountId As String
    Public Property Token As String
    Public Property Routing As String
    Public Property Account As String
    Public Property AccountType As String
End Class
