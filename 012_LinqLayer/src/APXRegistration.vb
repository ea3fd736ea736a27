' Handles APX merchant registration through the shared REST base. SaveRegistration posts a
' registration and returns the URL response, and GetRegistrationStatus asks the service for the
' company's boarding status. The status check also updates cached company settings. On first
' successful boarding it records merchant IDs, replaces stored merchant bank accounts and enables
' APX; before boarding it stamps the check date; after enabling it tracks the penny test.
Imports System.Net
Imports Newtonsoft.Json
Imports RestSharp

Public Class APXRegistration
    Inherits APXRestApiBase
    Implements IDisposable

    Private disposedValue As Boolean
    ''' <summary>
    ''' Values match the MerchantStatus integers the service returns, which GetRegistrationStatus
    ''' casts directly; None is returned locally for a 404 reply.
    ''' </summary>
    Enum RegistrationStatus

        None = -1
        Not_Ready = 0
        Ready = 1
        Successfully_Boarded = 2
        Manual_Review = 3
        Denied = 4

    End Enum
    ''' <summary>
    ''' Any response code other than Code_Success throws, so callers only ever receive a successful
    ''' URL response.
    ''' </summary>
    Public Function SaveRegistration(ByVal apxRegistrationRequest As APXSaveRegistrationRequest) As APXRegistrationUrlResponse
        Utility.LogTrace(Me, "Calling save APX registration.")

        Dim registrationUrlResponse = ProcessAPIRequest(Of APXRegistrationUrlResponse)("/save_registration", Method.Post, apxRegistrationRequest)
        If registrationUrlResponse.code <> Code_Success Then
            Utility.LogTrace(Me, $"There was an error getting the APX Registration URL for ApplicationCustomerId: {apxRegistrationRequest.merchant.applicationId}.")
            Throw New Exception($"There was an error getting the APX Registration URL for ApplicationCustomerId: {apxRegistrationRequest.merchant.applicationId}.")
        End If

        Return registrationUrlResponse

    End Function

    ''' <summary>
    ''' Returns a RegistrationStatus value as an Integer, looked up by the company product code, the
    ''' same value OldCreateToken sends as customer identifier.
    ''' </summary>
    Public Function GetRegistrationStatus() As Integer
        Utility.LogTrace(Me, "Get APX registration called.")

        Dim AppCustID As String = DLookup("prodCode", "tblMyCompanyInfo2", "fldCompanyID = 0")
        Dim apxClient As New RestRequest($"/get_registration_status?applicationCustomerId={AppCustID}", Method.Get)
        apxClient.RequestFormat = RestSharp.DataFormat.Json
        apxClient.AddHeader("Authorization", $"Bearer {_token}")

        Utility.LogObjectTrace(Me, $"Request URL is: {apxClient.Resource}")

        Dim response As IRestResponse = _client.Execute(apxClient)

        Utility.LogObjectTrace(Me, $"GetRegistrationStatus APX response status is: {response.StatusCode}")

        If Not response.ErrorException Is Nothing Then
            Utility.LogTrace(Me, $"There was an error connecting to APX. Response.ErrorException: {response.ErrorException.Message}")
            If response.ErrorException.Message.Contains("Could not create SSL/TLS secure channel") OrElse response.ErrorException.Message.Contains("The underlying connection was closed") OrElse response.ErrorException.Message.Contains("The remote name could not be resolved") Then
                Throw New Exception($"There was an error connecting to APX. Please visit the user guide below for more information: {vbNewLine}{vbNewLine}CLICKABLE:https://support.vendor.example/hc/en-us/articles/8475623644436")
            Else
                Throw New Exception($"There was an error connecting to APX. {response.ErrorException.Message}")
            End If
        End If

        ' Checked after transport errors: 404 means no registration and returns None without
        ' touching company settings, 401 throws, and any other non-OK status throws with the
        ' service's error text when the body parses.
        Select Case response.StatusCode
            Case HttpStatusCode.NotFound
                Return RegistrationStatus.None
            Case HttpStatusCode.Unauthorized
                'Reason: Invalid Tokens or Hacked.
                Utility.LogTrace(Me, "There was an authorization error connecting to APX.")
                Throw New Exception("There was an authorization error connecting to APX.")
            Case Is <> HttpStatusCode.OK
                Dim errorResponse As APXErrorResponseModel = Nothing
                Try
                    errorResponse = JsonConvert.DeserializeObject(Of APXErrorResponseModel)(response.Content)
                    Utility.LogTrace(Me, $"There was an error: {errorResponse?.error}")
                Catch ex As JsonException
                    Utility.LogException($"There was an error connecting to APX: {response.StatusDescription}", ex)
                    Throw New Exception($"There was an error connecting to APX: {response.StatusDescription}")
                Catch ex As Exception
                    Utility.LogException("Unkown error trying to get APX error.", ex)
                    Throw New Exception($"{ex}")
                End Try
                ' Reached even when the error body parsed, so every non-OK status except 404 ends
                ' in an exception.
                Throw New Exception($"There was an error getting the the APX registration status. {errorResponse?.error} {vbNewLine} {response.ErrorMessage}")
        End Select

        Dim registrationStatusResponse = JsonConvert.DeserializeObject(Of APXRegistrationStatusResponse)(response.Content)

        ' An OK reply can still carry a failure code in its body.
        If registrationStatusResponse.Code <> Code_Success Then
            Utility.LogTrace(Me, $"There was an error getting the the APX registration status: {response.ErrorMessage}")
            Throw New Exception($"There was an error getting the the APX registration status. {response.ErrorMessage}")
        End If

        Dim status As RegistrationStatus = registrationStatusResponse.Merchant.MerchantStatus

        'Only changing values if registration is successfully boarded and APXCOnfiguration has never been completed.
        If Not MyCompany.Cache.MyCompany2.APXEnabled Then
            'MerchantStatus 2 means the merchant merchant registration has been successfully submitted,
            'approval has completed and is successfully boarded.

            If status = RegistrationStatus.Successfully_Boarded Then
                Utility.LogTrace(Me, $"APX registration is successfully boarded. Updating MyCompany2Info")
                'Delete MerchantAccount Entries.
                Dim old_lprodcode As String = MyCompany.Cache.MyCompany2.APXMerchantID
                'NOT REUSING THE SAME PROFILE ID'S
                MyCompany.Cache.MyCompany2.APXMerchantProfileID = String.Empty
                ' Both the regular and trust merchant IDs take the same returned MerchantId, after
                ' the old one was captured for the delete below.
                MyCompany.Cache.MyCompany2.APXMerchantID = registrationStatusResponse.Merchant.MerchantId
                MyCompany.Cache.MyCompany2.APXTrustMerchantProfileID = String.Empty
                MyCompany.Cache.MyCompany2.APXTrustMerchantID = registrationStatusResponse.Merchant.MerchantId

                Using apx_bank_account_manager As New APXMerchantBankAccountManager
                    ' Removes accounts stored under the previous merchant ID before inserting the
                    ' returned ones, so rows from the old ID are not left alongside the new.
                    apx_bank_account_manager.DeleteMerchantBankAccounts(old_lprodcode)

                    'Add current MerchantAccounts to APXMerchantAccount table.
                    For Each merchantAccount As APXMerchantBankAccountResponse In registrationStatusResponse.Merchant.MerchantAccounts
                        Dim apxMerchantBankAccount As APXMerchantBankAccount = apx_bank_account_manager.AddNew
                        apxMerchantBankAccount.MerchantId = registrationStatusResponse.Merchant.MerchantId
                        apxMerchantBankAccount.MerchantBankAccountId = merchantAccount.AccountId
                        apxMerchantBankAccount.Token = merchantAccount.Token

                        Dim account_type As Utility.MerchantAccountType = Utility.MerchantAccountType.None
                        ' Account type text that does not parse as a MerchantAccountType name or
                        ' number becomes None instead of failing the save.
                        apxMerchantBankAccount.AccountType = If([Enum].TryParse(Of Utility.MerchantAccountType)(merchantAccount.AccountType, account_type), account_type, Utility.MerchantAccountType.None)

                        apxMerchantBankAccount.LastUpdatedDate = DateTime.Now
                        apxMerchantBankAccount.CompanyID = 0
                        apx_bank_account_manager.Save(apxMerchantBankAccount)
                    Next
                End Using
                ' With the check date cleared and APXEnabled set, later calls skip this block and
                ' go to the penny-test branch.
                MyCompany.Cache.MyCompany2.APXRegCheckDate = NullDate
                MyCompany.Cache.MyCompany2.APXEnabled = True
                MyCompany.Cache.Save()
            Else
                Utility.LogTrace(Me, $"APX registration is not successfully boarded. Updating APXRegCheckDate")
                ' Records when the status was last checked while boarding is still pending.
                MyCompany.Cache.MyCompany2.APXRegCheckDate = DateTime.Now
                MyCompany.Cache.Save()
            End If
        ElseIf Not MyCompany.Cache.MyCompany2.APXPennyTest Then
            'If a penny test has not been process and the response says not, then update the APXPennyTest to true.
            MyCompany.Cache.MyCompany2.APXPennyTest = registrationStatusResponse.Merchant.isPennyTestProcessed
            ' Once the service reports true, APXPennyTest stays true and this branch stops
            ' running; a false reply leaves it to be checked on the next call.
            MyCompany.Cache.Save()
        End If

        Return status

    End Function
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not disposedValue Then

        End If
        disposedValue = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
    End Sub
End Class
