' Supplies the payment service's fixed IDs, keys and status codes, and builds endpoint URLs at
' read time. The current base URL comes from the database and sets both the API paths and which
' application secret applies. The legacy base URL and the return URLs come from registry values
' with a fixed fallback. Nothing is cached, so every property read repeats its lookup.
Imports Utilities
Public Class APXConstants

    Private Shared ReadOnly Property OldAPXURL As String
        Get
            ' A missing or empty registry value falls back to the fixed legacy host; only
            ' OldEnvironment builds on this.
            Dim tmp As String = RegistrySettings.GetRegistryValue(Of String)("OldAPXUrl", "")
            If String.IsNullOrEmpty(tmp) Then Return "https://apx-legacy.example" Else Return tmp
        End Get
    End Property

    Private Shared ReadOnly Property APXURL As String
        Get
            ' Each read opens a new data context and disposes it once the URL has been returned.
            Using db As New MyCompany(0)
                Return db.MyCompany2.APXURL
            End Using
        End Get
    End Property

    Public Shared ReadOnly Property APXApplicationSecret As String
        Get
            ' Both sides are trimmed and lowercased and then tested for containment, so the
            ' production URL followed by an extra path still selects the production secret; any
            ' other URL gets the staging one.
            If APXURL.Trim.ToLower().Contains(APXProductionURL.Trim.ToLower()) Then
                Return APXProductionApplicationSecret
            Else
                Return APXStagingApplicationSecret
            End If
        End Get
    End Property

    Public Const AffiliateID As String = "YOUR_AFFILIATE_ID"
    Public Const ApplicationID As String = "YOUR_APPLICATION_ID"

    'test key
    Public Const APXStagingApplicationSecret As String = "YOUR_STAGING_APPLICATION_SECRET"
    'production key
    Public Const APXProductionApplicationSecret As String = "YOUR_PRODUCTION_APPLICATION_SECRET"
    Public Const APXOperatingAccount As String = "YOUR_OPERATING_ACCOUNT_ID"
    Public Const APXProductionURL As String = "https://payments-api.example"
    Public Const APXTrustAccount As String = "YOUR_TRUST_ACCOUNT_ID"

    Public Shared ReadOnly Property APXPayNowReturnURL As String
        Get
            ' The registry value is joined to the path as is, so it must not end in a slash: a
            ' base X gives X/otapi/APX/PayNow.
            Dim APIUrl As String = RegistrySettings.GetRegistryValue(Of String)("OTAPIUrl", "")
            Dim path As String = "/otapi/APX/PayNow"
            If String.IsNullOrEmpty(APIUrl) Then
                Return "https://api-server.example" + path
            Else
                Return APIUrl + path
            End If
        End Get
    End Property

    Public Shared ReadOnly Property APXRecurringPaymentsReturnURL As String
        Get
            Dim APIUrl As String = RegistrySettings.GetRegistryValue(Of String)("OTAPIUrl", "")
            Dim path As String = "/otapi/APX/Recurring"
            If String.IsNullOrEmpty(APIUrl) Then
                Return "https://api-server.example" + path
            Else
                Return APIUrl + path
            End If
        End Get
    End Property

    Public Shared ReadOnly Property APXRegistrationEnvironment As String
        Get
            Return APXURL + "/?token="
        End Get
    End Property

    Public Shared Readonly Property OldEnvironment As String
        Get
            Return OldAPXURL + "/api/merchantwebapi/v8"
        End Get
    End Property
    Public Shared Readonly Property Environment As String
        Get
            Return APXURL + "/api/merchantwebapi"
        End Get
    End Property

    Public Shared Readonly Property AuthEnvironment As String
        Get
            Return APXURL + "/api/authenticate"
        End Get
    End Property
    Enum APXAccountType
        Operating
        Trust
    End Enum
    Public Const OldStatusPaid As String = "PAIDSUCCESSFULLY"
    Public Const StatusPaid As String = "PAID"
    Public Const PayNowDaysToExpire As Integer = 90
End Class
