' Obtains and caches bearer tokens for two APX authentication services, keeping each token and its
' expiry in registry settings. The shared token properties are the entry points. When a stored
' token is missing or near expiry, the getter builds a short-lived APXAuthentication instance.
' That instance's create or refresh method calls the service and writes the new token and expiry
' back through the property setters. The older service takes a JSON body with company identifiers
' and its tokens are kept for 30 days; the newer one takes an HMAC-SHA256 signed request and its
' tokens are kept for 90 days.
Imports System.Security.Cryptography
Imports System.Text
Imports Newtonsoft.Json
Imports RestSharp


Public Class APXAuthentication
    Implements IDisposable

    ''' <summary>
    ''' Client for the older environment, used only by OldCreateToken and OldRefreshToken; _Client
    ''' serves APXPing and CreateToken.
    ''' </summary>
    Private _oldClient As RestClient
    Private _Client As RestClient
    Private disposedValue As Boolean

    Public Sub New()

        _oldClient = New RestClient(APXConstants.OldEnvironment)
        _Client = New RestClient(APXConstants.AuthEnvironment)

    End Sub

    ''' <summary>
    ''' Reading this property can make network calls: a missing or expired token is replaced by
    ''' OldCreateToken, and a token in its last three days goes to OldRefreshToken. With the 30-day
    ''' expiry OldCreateToken stores, a token is returned as stored for about 27 days and refreshed
    ''' after that.
    ''' </summary>
    Public Shared Property OldAPXToken As String
        Get
            Dim apx_token_expiration As DateTime = RegistrySettings.GetRegistryValue(Of DateTime)("OldAPXTokenExpiration", NullDate)
            Dim apx_token As String = RegistrySettings.GetRegistryValue(Of String)("OldAPXToken", "")

            If String.IsNullOrEmpty(apx_token) OrElse (DateTime.Compare(apx_token_expiration, DateTime.Now) < 0) Then
                'This method should always return a new token.
                Using auth As APXAuthentication = New APXAuthentication()
                    Return auth.OldCreateToken()
                End Using
            ElseIf Not String.IsNullOrEmpty(apx_token) AndAlso (DateTime.Compare(apx_token_expiration.AddDays(-3), DateTime.Now) < 0) Then
                Using auth As APXAuthentication = New APXAuthentication()
                    Return auth.OldRefreshToken(apx_token)
                End Using
            Else
                Return apx_token
            End If

        End Get

        Set(value As String)
            ' Stores only the token; the create and refresh methods also set OldAPXTokenExpiration
            ' so the getter's age checks use the new date.
            RegistrySettings.SetRegistryValue(Of String)("OldAPXToken", value)
        End Set

    End Property

    Public Shared Property OldAPXTokenExpiration As DateTime
        Get
            Return RegistrySettings.GetRegistryValue(Of DateTime)("OldAPXTokenExpiration", NullDate)
        End Get

        Set(value As DateTime)
            RegistrySettings.SetRegistryValue(Of DateTime)("OldAPXTokenExpiration", value)
        End Set
    End Property

    ''' <summary>
    ''' Unlike the old token there is no refresh call: a token that is missing, expired or within
    ''' three days of expiry is replaced by CreateToken, so with its 90-day expiry a token is reused
    ''' for about 87 days.
    ''' </summary>
    Public Shared Property APXToken As String
        Get
            'TO RESET EXPIRED TOKEN
            If Not RegistrySettings.GetRegistryValue(Of Boolean)("APXNReset", False) Then
                ' Runs once per registry: clearing token and expiry forces the check below to
                ' create a new token, and setting APXNReset stops later reads from clearing it
                ' again.
                RegistrySettings.SetRegistryValue(Of String)("APXToken", String.Empty)
                RegistrySettings.SetRegistryValue(Of DateTime)("APXTokenExpiration", NullDate)
                RegistrySettings.SetRegistryValue(Of Boolean)("APXNReset", True)
            End If

            Dim apx_token_expiration As DateTime = RegistrySettings.GetRegistryValue(Of DateTime)("APXTokenExpiration", NullDate)
            Dim apx_token As String = RegistrySettings.GetRegistryValue(Of String)("APXToken", "")

            If String.IsNullOrEmpty(apx_token) OrElse (DateTime.Compare(apx_token_expiration, DateTime.Now) < 0) OrElse (DateTime.Compare(apx_token_expiration.AddDays(-3), DateTime.Now) < 0) Then
                'This method should always return a new token.
                Using auth As APXAuthentication = New APXAuthentication()
                    Return auth.CreateToken()
                End Using
            Else
                Return apx_token
            End If

        End Get
        Set(value As String)
            RegistrySettings.SetRegistryValue(Of String)("APXToken", value)
        End Set
    End Property

    Public Shared Property APXTokenExpiration As DateTime
        Get
            Return RegistrySettings.GetRegistryValue(Of DateTime)("APXTokenExpiration", NullDate)
        End Get

        Set(value As DateTime)
            RegistrySettings.SetRegistryValue(Of DateTime)("APXTokenExpiration", value)
        End Set
    End Property

    Public Function APXPing() As Integer

        Dim request As New RestRequest("/authentication/ping", Method.Get)
        ' Goes to the newer authentication environment and sends no token header.
        Dim response As RestResponse(Of APXResponseModel) = _Client.Execute(Of APXResponseModel)(request)

        ' When the body parses, this is the HttpStatus field from the response body, not the HTTP
        ' status code of the reply; otherwise the status code of the reply is returned.
        If response.Data Is Nothing Then Return CInt(response.StatusCode)
        Return response.Data.HttpStatus

    End Function

    ''' <summary>
    ''' Posts the company product code and name to the old environment and, on an OK reply, stores
    ''' the returned Item as the token with an expiry 30 days from now. Transport errors and non-OK
    ''' replies throw, the latter carrying the service's Message when the body parses.
    ''' </summary>
    Public Function OldCreateToken() As String

        Utility.LogTrace(Me, "Creating Old APX token.")

        Dim tokenPostObject As New OldAPXTokenPostObject
        tokenPostObject.CustomerIdentifier = DLookup("prodCode", "tblMyCompanyInfo2", "fldCompanyID = 0")
        tokenPostObject.FirmName = MyCompany.Cache.MyCompany1.CompanyName
        tokenPostObject.MachineIdentifier = ""
        tokenPostObject.ApplicationIdentifier = "YOUR-APPLICATION-ID"

        Dim request As New RestRequest("/authentication/token", Method.Post)
        request.RequestFormat = RestSharp.DataFormat.Json

        request.AddJsonBody(tokenPostObject)

        Dim response = _oldClient.Execute(request)

        Utility.LogObjectTrace(Me, $"OldCreateToken APX response status is:{response.StatusCode}")


        If Not response.ErrorException Is Nothing Then
            Throw New Exception("There was an error connecting to APX. " & response.ErrorException.Message)
        End If
        If response.StatusCode <> Net.HttpStatusCode.OK Then
            Dim responseObj = JsonConvert.DeserializeObject(Of APXResponseModel)(response.Content)
            ' An empty body deserializes to Nothing, so the null-conditional keeps this from
            ' becoming a NullReferenceException and the message simply ends after the colon.
            Throw New Exception("There was an error: " & responseObj?.Message)
        End If

        Dim responseData = JsonConvert.DeserializeObject(Of APXResponseModel)(response.Content)
        OldAPXToken = responseData.Item
        OldAPXTokenExpiration = DateTime.Now.AddDays(30)

        Return responseData.Item

    End Function

    ''' <summary>
    ''' Sends the current token as a bearer header; any non-OK reply falls back to OldCreateToken,
    ''' so callers still get a token unless the connection itself fails.
    ''' </summary>
    Public Function OldRefreshToken(ByVal currentToken) As String

        Utility.LogTrace(Me, "Refreshing Old APX token.")

        Dim request As New RestRequest("/authentication/RefreshToken", Method.Get)
        request.RequestFormat = RestSharp.DataFormat.Json
        request.AddHeader("Authorization", "Bearer " + currentToken)
        Dim response = _oldClient.Execute(request)

        Utility.LogObjectTrace(Me, $"OldRefreshToken APX response status is:{response.StatusCode}")

        If Not response.ErrorException Is Nothing Then
            Throw New Exception("There was an error connecting to APX. " & response.ErrorException.Message)
        End If

        If response.StatusCode <> Net.HttpStatusCode.OK Then
            Return OldCreateToken()
        End If

        Dim responseData = JsonConvert.DeserializeObject(Of APXResponseModel)(response.Content)
        OldAPXToken = responseData.Item
        OldAPXTokenExpiration = DateTime.Now.AddDays(30)
        Return responseData.Item

    End Function

    Public Function CreateToken() As String

        Utility.LogTrace(Me, "Creating APX token.")

        'Creates a token to run the APX APIs against that lasts for 3 months.
        Dim request As New RestRequest("/get_token_secure?applicationId=YOUR-APPLICATION-ID", Method.Get)

        'VALUE TO SIGN WITH HMAC SHA-256
        Dim value As String = $"{APXConstants.AuthEnvironment}{request.Resource}"

        'TIMESTAMP AND SECRET FOR HMAC SHA-256 SIGNATURE
        Dim timestamp As String = DateTimeOffset.UtcNow.ToUnixTimeMilliseconds.ToString
        Dim secret() As Byte = Encoding.UTF8.GetBytes(APXConstants.APXApplicationSecret)

        'HMAC SHA-256 SIGNATURE
        Using hmSHA256 As New HMACSHA256(secret)
            ' The signed text is the timestamp followed by the auth environment base and the
            ' resource path, keyed with the application secret; the same timestamp string must go
            ' in the header for the signature to match.
            Dim signature As String = Convert.ToBase64String(hmSHA256.ComputeHash(Encoding.UTF8.GetBytes($"{timestamp}{value}")))

            'CREATE REQUEST HEADER
            request.AddHeader("x-request-signature", signature)
            request.AddHeader("x-request-signature-timestamp", timestamp)

        End Using

        Dim response = _Client.Execute(request)

        Utility.LogObjectTrace(Me, $"CreateToken APX response status is:{response.StatusCode}")
        If Not response.ErrorException Is Nothing Then
            Utility.LogTrace(Me, $"There was an error connecting to APX. Response.ErrorException: {response.ErrorException.Message}")
            ' These three messages mark TLS, closed-connection or name-resolution failures, which
            ' get a pointer to the user guide instead of the raw exception text.
            If response.ErrorException.Message.Contains("Could not create SSL/TLS secure channel") OrElse response.ErrorException.Message.Contains("The underlying connection was closed") OrElse response.ErrorException.Message.Contains("The remote name could not be resolved") Then
                Throw New Exception($"There was an error connecting to APX. Please visit the user guide below for more information: {vbNewLine}{vbNewLine}CLICKABLE:https://support.vendor.example/hc/en-us/articles/8475623644436")
            Else
                Throw New Exception($"There was an error connecting to APX. {response.ErrorException.Message}")
            End If
        End If

        ' The body is parsed regardless of HTTP status; its code field, not the status, decides
        ' success.
        Dim responseData = JsonConvert.DeserializeObject(Of APXAuthenticationResponse)(response.Content)

        If responseData.code <> 200 Then
            Dim responseObj As APXErrorResponseModel = Nothing
            ' A second parse extracts the error text; a body that is not valid JSON is reported
            ' with the HTTP status description instead.
            Try
                responseObj = JsonConvert.DeserializeObject(Of APXErrorResponseModel)(response.Content)
            Catch ex As JsonException
                Throw New Exception($"There was an error connecting to APX: {response.StatusDescription}")
            Catch ex As Exception
                Throw New Exception($"{ex}")
            End Try
            Throw New Exception("There was an error: " & responseObj.error)
        End If

        ' Stored through the shared setters so the APXToken getter reuses this token until three
        ' days before the 90-day expiry.
        APXToken = responseData.token
        APXTokenExpiration = DateTime.Now.AddDays(90)

        Return responseData.token

    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
    End Sub

    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not disposedValue Then

        End If
        disposedValue = True
    End Sub
End Class

''' <summary>
''' Serialized as the JSON body of OldCreateToken's request, where MachineIdentifier is always set
''' empty.
''' </summary>
Public Class OldAPXTokenPostObject

    Public Property ApplicationIdentifier As String

    Public Property CustomerIdentifier As String

    Public Property FirmName As String

    Public Property MachineIdentifier As String

End Class
