' Sends updates to a remote portal API as REST calls through RestSharp. AuthenticateCredentials
' must run first. It posts API credentials built from local company and employee data and keeps
' the returned bearer token. Each update method then attaches that token to its PUT request. Every
' method catches its exceptions, passes them to HandleExceptionXML, and signals failure with an
' empty token or a False result instead of throwing.
Imports System.Net
Imports Newtonsoft.Json
Imports RestSharp
Imports PortalServiceModel.ViewModels
Imports PortalService.ServiceModel
Imports PortalService.ServiceModel.Utility
Public Class Portal2Update
    ''' <summary>
    ''' The base URL comes from a registry value with a default, and "/api" is appended. The request
    ''' paths below are relative to it.
    ''' </summary>
    Protected ReadOnly _client As New RestClient($"{RegistrySettings.GetRegistryValue(Of String)("Portal2Endpoint", "https://api.clienthub.example")}/api")

    Private _apiAuthToken As String = String.Empty

    Public Sub AuthenticateCredentials()
        Try
            Dim apiCreds As New APICreds

            apiCreds.APIKey = MyCompany.Cache.MyCompany2.Portal2APIKey
            apiCreds.AccountNumber = DLookup("prodCode", "tblMyCompanyInfo2", "fldCompanyID = 0")
            apiCreds.EmployeeName = nz(DLookup("FullName", "tblEmployees", "fldEmployeeID = @p0", New SqlClient.SqlParameter("@p0", OTMy.MyNamespace.EmployeeID)), "")
            apiCreds.EmployeeCompanyID = 0

            Dim request = New RestRequest("/authenticate/apicredentials", Method.POST)
            request.RequestFormat = DataFormat.Json
            request.AddJsonBody(apiCreds)

            Dim response = _client.Execute(request)

            ' Both 200 and 204 count as success. Any other status throws into the Catch block,
            ' which clears the token.
            If (response.StatusCode <> HttpStatusCode.OK AndAlso response.StatusCode <> HttpStatusCode.NoContent) Then Throw New Exception("Error trying to authenticate API creds.", response.ErrorException)

            Dim res = JsonConvert.DeserializeObject(Of LoginResponse)(response.Content)
            ' A null response body or a missing token leaves an empty string rather than Nothing.
            _apiAuthToken = If(res?.Token, String.Empty)
        Catch ex As Exception
            HandleExceptionXML(ex)
            _apiAuthToken = String.Empty
        End Try
    End Sub

    Public Function UpdateTaxEntity(ByVal taxEntity As UpdateTaxEntityDTO) As Boolean
        Try
            Dim request = New RestRequest("/taxentity/put", Method.PUT)
            ' Uses whatever token the last authentication left. If that call failed or never ran,
            ' the header carries an empty token.
            request.AddHeader("Authorization", $"Bearer {_apiAuthToken}")
            request.RequestFormat = DataFormat.Json
            request.AddJsonBody(taxEntity)

            Dim response = _client.Execute(request)

            ' Only 204 No Content counts as success here; a 200 with a body returns False.
            Return (response.StatusCode = HttpStatusCode.NoContent)
        Catch ex As Exception
            HandleExceptionXML(ex)
            Return False
        End Try
    End Function

    Public Function UpdateAutodownloadFlags(ByVal documentIDs As UpdateAllAutodownloadFlagsDTO) As Boolean
        Try
            Dim request = New RestRequest("/document/updatealldocumentsautodownloadflag", Method.PUT)
            request.AddHeader("Authorization", $"Bearer {_apiAuthToken}")
            request.RequestFormat = DataFormat.Json
            request.AddJsonBody(documentIDs)

            Dim response = _client.Execute(request)

            ' Same rule as the method above: only 204 returns True.
            Return (response.StatusCode = HttpStatusCode.NoContent)
        Catch ex As Exception
            HandleExceptionXML(ex)
            Return False
        End Try
    End Function

    Public Function BatchUpdateDocumentDetails(ByVal batchUpdateDocReq As BatchUpdateDocumentDetailsDTO) As Boolean
        Try
            Dim request = New RestRequest("/document/batchupdatedocumentdetails", Method.PUT)
            request.AddHeader("Authorization", $"Bearer {_apiAuthToken}")
            request.RequestFormat = DataFormat.Json
            request.AddJsonBody(batchUpdateDocReq)

            Dim response = _client.Execute(request)

            ' Same rule again: only 204 returns True, and any other status returns False without
            ' throwing.
            Return (response.StatusCode = HttpStatusCode.NoContent)
        Catch ex As Exception
            HandleExceptionXML(ex)
            Return False
        End Try
    End Function

End Class
