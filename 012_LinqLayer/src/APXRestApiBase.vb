' Sends authenticated JSON requests to the APX REST service through RestSharp and turns each reply
' into either an object of the caller's type or an exception with a readable message. All three
' entry points follow the same steps. Each builds the request with a bearer token, executes it
' synchronously and logs the call and response. It then maps transport failures and non-OK status
' codes to exceptions and deserializes the body on 200. On a 401 each fetches a fresh token from
' APXAuthentication, stores it in this instance's token field for later calls, and calls itself
' once with secondAttempt set. ProcessAPIRequest and ProcessAPIUploadDocument use the current
' environment's client and token, while OldProcessAPIRequest uses the separate old-environment
' pair.
Imports System.Net
Imports System.Runtime.CompilerServices
Imports Newtonsoft.Json

Public Class APXRestApiBase
    Public ReadOnly Code_Success As Integer = 200
    Public ReadOnly Code_NotFound As Integer = 404

    ''' <summary>
    ''' Client and token are set once per instance at construction; the token field is replaced in
    ''' place when a 401 triggers a refresh, so later calls on the same instance reuse the new
    ''' token.
    ''' </summary>
    Protected ReadOnly _client As New RestSharp.RestClient(APXConstants.Environment)
    Protected _token As String = APXAuthentication.APXToken

    ''' <summary>
    ''' Parallel client and token for the old environment, used only by OldProcessAPIRequest and
    ''' refreshed through OldCreateToken.
    ''' </summary>
    Protected ReadOnly _oldClient As New RestSharp.RestClient(APXConstants.OldEnvironment)
    Protected _oldToken As String = APXAuthentication.OldAPXToken


    ''' <summary>
    ''' T is the shape the 200 body is deserialized into; memberName and sourceLineNumber are filled
    ''' in by the compiler and only feed the trace log. httpMethod defaults to GET and postData to
    ''' none, so a simple fetch needs just the url.
    ''' </summary>
    Public Function ProcessAPIRequest(Of T)(url As String, Optional httpMethod As RestSharp.Method = RestSharp.Method.GET, Optional postData As Object = Nothing, Optional secondAttempt As Boolean = False, <CallerMemberName> Optional memberName As String = "", <CallerLineNumber> Optional sourceLineNumber As Integer = 0) As T
        LogTrace(Me, $"ProcessAPIRequest called from {memberName}:Line {sourceLineNumber}", 19)
        LogObjectTrace(Me, $"Request URL is: {url} ; {If(postData IsNot Nothing, $"postData is: {JsonConvert.SerializeObject(postData)}", "No postData")} ; secondAttempt?: {secondAttempt}", 20)
        Dim request = New RestSharp.RestRequest(url, httpMethod)
        request.AddHeader("Authorization", $"Bearer {_token}")
        request.RequestFormat = RestSharp.DataFormat.Json
        ' Any URL containing "report" gets a far longer timeout than the client default
        ' (10,000,000 in RestSharp's millisecond units).
        If url.Contains("report") Then request.Timeout = 10000000
        If postData IsNot Nothing Then request.AddJsonBody(postData)

        ' Execute does not throw on a network failure; RestSharp places it in ErrorException,
        ' which is checked below.
        Dim response As RestSharp.IRestResponse = _client.Execute(request)
        ' Serializing the whole response for the log can run out of memory on very large bodies;
        ' catching that keeps logging alone from aborting the request.
        Try
            LogObjectTrace(Me, $"ProcessAPIRequest APX response is: {JsonConvert.SerializeObject(response)}", 35)
        Catch ex As OutOfMemoryException
            LogObjectTrace(Me, $"ProcessAPIRequest APX response is too long to log.", 37)
        End Try

        If response.ErrorException IsNot Nothing Then
            LogTrace(Me, $"There was an error connecting to APX. Response.ErrorException: {response.ErrorException.Message}", 40)
            ' These three transport messages are mapped to a message pointing at the help article;
            ' any other transport error passes its own message through.
            If response.ErrorException.Message.Contains("Could not create SSL/TLS secure channel") _
            OrElse response.ErrorException.Message.Contains("The underlying connection was closed") _
            OrElse response.ErrorException.Message.Contains("The remote name could not be resolved") Then
                Throw New Exception($"There was an error connecting to APX. Please visit the user guide below for more information: {vbCrLf}{vbCrLf}CLICKABLE:https://help.example/articles/secure-connection")
            Else
                Throw New Exception($"There was an error connecting to APX. {response.ErrorException.Message}")
            End If
        End If

        ' Only 200 returns data; 401 retries once, and every other status becomes an exception.
        Select Case response.StatusCode
            Case HttpStatusCode.OK
                Return JsonConvert.DeserializeObject(Of T)(response.Content)
            Case HttpStatusCode.Unauthorized
                If secondAttempt Then
                    LogTrace(Me, $"There was an authorization error connecting to APX.", 49)
                    Throw New Exception($"There was an authorization error connecting to APX.")
                Else
                    ' The recursive call omits the caller arguments, so its trace names
                    ' ProcessAPIRequest as the caller. Passing True caps the refresh at one retry:
                    ' a second 401 throws above.
                    Using auth As New APXAuthentication()
                        _token = auth.CreateToken()
                        Return ProcessAPIRequest(Of T)(url, httpMethod, postData, True)
                    End Using
                End If
            Case Else
                Try
                    ' With an empty body there is no error model to read, so control falls through
                    ' to the generic status-code exception.
                    If Not response.Content.IsNullOrEmpty Then
                        Dim apxResponse As APXErrorResponseModel = JsonConvert.DeserializeObject(Of APXErrorResponseModel)(response.Content)
                        ' The status inside the JSON body, not the HTTP status, picks the
                        ' exception type: 404 yields an HttpException, which callers can catch
                        ' apart from the plain Exception used for other errors.
                        If apxResponse.status = 404 Then
                            LogTrace(Me, $"There was an error connecting to {url}: {apxResponse.error}", 62)
                            Throw New Web.HttpException($"There was an error connecting to {url}: {apxResponse.error}")
                        Else
                            LogTrace(Me, $"There was an error: {apxResponse.error}", 65)
                            Throw New Exception($"There was an error when calling to APX: {apxResponse.error}")
                        End If
                    End If
                    LogTrace(Me, $"There was an error connecting to {url}. Status: {response.StatusCode}", 68)
                    Throw New Exception($"There was an error connecting to APX. Status code: {response.StatusCode}")
                Catch ex As JsonException
                    LogException($"There was an error connecting to APX: {response.StatusDescription}", ex)
                    Throw New Exception($"There was an error connecting to APX: {response.StatusDescription}")
                End Try
        End Select
    End Function

    ''' <summary>
    ''' Variant for the old environment. httpMethod and postData are required, and the whole
    ''' response is serialized for the log with no out-of-memory guard. Transport errors are not
    ''' mapped to the help-article message.
    ''' </summary>
    Public Function OldProcessAPIRequest(Of T)(url As String, httpMethod As RestSharp.Method, postData As Object, Optional secondAttempt As Boolean = False, <CallerMemberName> Optional memberName As String = "", <CallerLineNumber> Optional sourceLineNumber As Integer = 0) As T
        LogTrace(Me, $"OldProcessAPIRequest called from {memberName}:Line {sourceLineNumber}", 90)
        LogObjectTrace(Me, $"Request URL is: {url} ;postData is: {JsonConvert.SerializeObject(postData)} ; secondAttempt?: {secondAttempt}", 91)

        Dim request = New RestSharp.RestRequest(url, httpMethod)
        request.AddHeader("Authorization", $"Bearer {_oldToken}")
        request.RequestFormat = RestSharp.DataFormat.Json
        If postData IsNot Nothing Then
            request.AddJsonBody(postData)
        End If
        Dim response As RestSharp.IRestResponse = _oldClient.Execute(request)
        LogObjectTrace(Me, $"OldProcessAPIRequest APX response is: {JsonConvert.SerializeObject(response)}", 100)

        If response.ErrorException IsNot Nothing Then
            LogTrace(Me, $"There was an error connecting to APX. Response.ErrorException: {response.ErrorException.Message}", 102)
            Throw New Exception($"There was an error connecting to APX. {response.ErrorException.Message}")
        End If

        If response.StatusCode <> HttpStatusCode.OK Then
            ' The error body is deserialized as APXResponseModel before branching; the
            ' null-conditional reads of Message keep a body that deserializes to Nothing from
            ' raising NullReferenceException.
            Dim apxResponse As APXResponseModel = JsonConvert.DeserializeObject(Of APXResponseModel)(response.Content)
            If response.StatusCode = HttpStatusCode.Unauthorized Then
                If secondAttempt Then
                    Throw New Exception($"There was an error connecting to APX. {apxResponse?.Message}")
                Else
                    ' Refreshes the old-environment token and retries once with secondAttempt
                    ' True; a repeat 401 then throws with the body's message.
                    Using auth As New APXAuthentication()
                        _oldToken = auth.OldCreateToken()
                        Return OldProcessAPIRequest(Of T)(url, httpMethod, postData, True)
                    End Using
                End If
            Else
                LogTrace(Me, $"There was an error: {apxResponse?.Message}", 117)
                Throw New Exception($"There was an error: {apxResponse?.Message}")
            End If
        End If

        Return JsonConvert.DeserializeObject(Of T)(response.Content)
    End Function

    ''' <summary>
    ''' Uploads a local file as multipart form data along with its FileName and PayNowToken fields,
    ''' using the current environment's client and token. postData must not be Nothing, because its
    ''' members are read unconditionally.
    ''' </summary>
    Public Function ProcessAPIUploadDocument(Of T)(url As String, httpMethod As RestSharp.Method, postData As APXPayNowDocumentUpload, Optional secondAttempt As Boolean = False, <CallerMemberName> Optional memberName As String = "", <CallerLineNumber> Optional sourceLineNumber As Integer = 0) As T
        LogTrace(Me, $"ProcessAPIUploadDocument called from {memberName}:Line {sourceLineNumber}", 131)
        LogObjectTrace(Me, $"Request URL is: {url} ;postData is: {JsonConvert.SerializeObject(postData)} ; secondAttempt?: {secondAttempt}", 132)
        Dim request = New RestSharp.RestRequest(url, httpMethod)
        request.AddHeader("Authorization", $"Bearer {_token}")
        request.AddHeader("Content-Type", $"multipart/form-data")
        request.RequestFormat = RestSharp.DataFormat.Json

        request.AddParameter("FileName", postData.FileName)
        request.AddParameter("PayNowToken", postData.PayNowToken)
        ' The file is taken from FilePath, so the path must point to a readable local file.
        request.AddFile("uploadFileData", postData.FilePath)

        Dim response As RestSharp.IRestResponse = _client.Execute(request)
        LogObjectTrace(Me, $"ProcessAPIUploadDocument APX response is: {JsonConvert.SerializeObject(response)}", 143)


        If response.ErrorException IsNot Nothing Then
            LogTrace(Me, $"There was an error connecting to APX. Response.ErrorException: {response.ErrorException.Message}", 145)
            If response.ErrorException.Message.Contains("Could not create SSL/TLS secure channel") _
            OrElse response.ErrorException.Message.Contains("The underlying connection was closed") _
            OrElse response.ErrorException.Message.Contains("The remote name could not be resolved") Then
                Throw New Exception($"There was an error connecting to APX. Please visit the user guide below for more information: {vbCrLf}{vbCrLf}CLICKABLE:https://help.example/articles/secure-connection")
            Else
                Throw New Exception($"There was an error connecting to APX. {response.ErrorException.Message}")
            End If
        End If

        If response.StatusCode <> HttpStatusCode.OK Then
            ' Every exception raised in this block, including one coming back from the retry
            ' below, lands in one of the two handlers, so callers only see a plain Exception. JSON
            ' errors become the status description; anything else is logged and rethrown with the
            ' same message and the original as inner exception.
            Try
                Dim apxResponse As APXErrorResponseModel = JsonConvert.DeserializeObject(Of APXErrorResponseModel)(response.Content)
                If response.StatusCode = HttpStatusCode.Unauthorized Then
                    If secondAttempt Then
                        Throw New Exception($"There was an error connecting to APX. {apxResponse?.error}")
                    Else
                        Using auth As New APXAuthentication()
                            _token = auth.CreateToken()
                            Return ProcessAPIUploadDocument(Of T)(url, httpMethod, postData, True)
                        End Using
                    End If
                Else
                    LogTrace(Me, $"There was an error: {apxResponse?.error}", 164)
                    Throw New Exception($"There was an error: {apxResponse?.error}")
                End If
            Catch ex As JsonException
                LogException($"There was an error connecting to APX: {response.StatusDescription}", ex)
                Throw New Exception($"There was an error connecting to APX: {response.StatusDescription}")
            Catch ex As Exception
                LogException($"Unkown error trying to get APX error.", ex)
                Throw New Exception(ex.Message, ex)
            End Try
        End If

        ' Reached only on 200, where the body becomes T.
        Return JsonConvert.DeserializeObject(Of T)(response.Content)
    End Function

End Class
