' Talks to the Portal2 REST API. The client's base address is the registry setting
' "Portal2Endpoint" (or a built-in default) with "/api" appended. AuthenticateCredentials posts
' API credentials and keeps the returned bearer token in a field. UpdateInvoice sends that token,
' so it must be called after authentication.
Imports System.Net
Imports PortalServiceModel.Enums
Imports PortalServiceModel.ViewModels
Imports RestSharp
Imports Newtonsoft.Json

Public Class Portal2UpdatePayNow

    Protected ReadOnly _client As RestClient
    Dim apiAuthToken As String

    Sub New()
        ' Request paths such as "/authenticate/apicredentials" are appended to this base, so the
        ' registry value should not end with "/api".
        _client = New RestClient(String.Format("{0}/api", RegistrySettings.GetRegistryValue("Portal2Endpoint", "https://api.clienthub.example")))
    End Sub

    Sub AuthenticateCredentials()
        Try
            ' Change post body to expected APICred object
            Dim APICreds As New APICreds
            APICreds.APIKey = MyCompany.Cache.MyCompany2.Portal2APIKey
            APICreds.AccountNumber = CLng(DLookup("prodCode", "tblMyCompanyInfo2", "fldCompanyID = 0"))
            APICreds.EmployeeName = nz(DLookup("FullName", "tblEmployees", "fldEmployeeID = @p0", New SqlClient.SqlParameter("@p0", OTMy.MyNamespace.EmployeeID)), "").ToString
            APICreds.EmployeeCompanyID = 0

            Dim request = New RestRequest("/authenticate/apicredentials", Method.POST)
            request.RequestFormat = DataFormat.Json

            request.AddJsonBody(APICreds)
            Dim response As IRestResponse = _client.Execute(request)
            Dim resp = JsonConvert.DeserializeObject(Of LoginResponse)(response.Content)
            ' An unreadable response or a missing token leaves an empty token, and UpdateInvoice
            ' would then send "Bearer " with nothing after it.
            apiAuthToken = If(resp?.Token, String.Empty)
        Catch ex As Exception
            HandleExceptionXML(ex)
            apiAuthToken = String.Empty
        End Try
    End Sub

    Public Function UpdateInvoice(invoice As UpdateInvoiceDTO) As Boolean
        Try
            Dim request = New RestRequest("/billing/updateinvoice", Method.PUT)
            request.AddHeader("Authorization", "Bearer " & apiAuthToken)
            request.RequestFormat = DataFormat.Json
            request.AddJsonBody(invoice)
            Dim response As IRestResponse = _client.Execute(request)
            ' Only a 204 No Content reply counts as success, so any other status (even 200)
            ' returns False.
            Return response.StatusCode = HttpStatusCode.NoContent
        Catch ex As Exception
            ' Exceptions are not logged here; callers only see False.
            Return False
        End Try
    End Function
End Class
