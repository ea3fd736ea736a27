Imports System.IO
Imports System.Net
Imports Newtonsoft.Json

''' <summary>
''' Downloads a specific file from the Crexendo API.
''' </summary>
''' <remarks>This class implements the <see cref="IDisposable"/> interface.</remarks>
Public Class CrexendoFileDownloader
    Implements IDisposable

    Private _toDispose As New List(Of IDisposable)
    Private _token As String = String.Empty
    Private _fileID As String = String.Empty

    ''' <summary>
    ''' Creates a new instance of the <see cref="CrexendoFileDownloader"/>
    ''' </summary>
    ''' <param name="token">The token used to authenticate with Crexendo.</param>
    ''' <param name="fileID">The file ID to be downloaded from Crexendo</param>
    Public Sub New(ByVal token As String, ByVal fileID As String)
        _token = token
        _fileID = fileID
    End Sub

    ''' <summary>
    ''' Downloads a file from the Crexendo API.
    ''' </summary>
    ''' <returns>Returns a <see cref="Stream"/> representing the file retrieved from Crexendo.</returns>
    Public Function Download() As Stream
        ' Each call posts the token and file ID as a JSON body and returns the response body as a
        ' stream.
        Dim req As HttpWebRequest = WebRequest.Create("https://api.crexendo.com/pelrinor/file")

        req.ContentType = "application/json"
        req.Method = "POST"

        ' The request body must be fully written and closed before GetResponse is called.
        Using str As New StreamWriter(req.GetRequestStream)
            Dim json As String = JsonConvert.SerializeObject(New With {.token = _token, .file_id = _fileID})

            str.Write(json)
            str.Flush()
            str.Close()
        End Using

        ' GetResponse throws WebException on an error status, so nothing is added to the dispose
        ' list in that case.
        Dim response As HttpWebResponse = req.GetResponse
        Dim stream = response.GetResponseStream

        ' This object keeps ownership of the stream and response. Callers must finish reading
        ' before Dispose, which closes both. Repeated downloads pile up here until then.
        _toDispose.Add(stream)
        _toDispose.Add(response)

        Return stream
    End Function

    Private disposedValue As Boolean

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            For Each res In _toDispose
                res.Dispose()
            Next

            _toDispose.Clear()
        End If
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
    End Sub
#End Region

End Class
