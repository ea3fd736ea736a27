''' <summary>
''' Marshals a status update onto the StatusText window's UI thread (status text, title).
''' </summary>
Public Delegate Sub ShowStatusDelegate(ByVal status As String, ByVal title As String)
''' <summary>
''' Shows a status note under a title.
''' </summary>
Public Delegate Sub StatusTextDelegate(ByVal title As String, ByVal note As String)

''' <summary>
''' A small topmost window that shows what a long job is doing. DisplayStatusText creates it and
''' updates it through ShowStatus; CloseStatusText closes it.
''' </summary>
Public Class StatusText
    Inherits Form

    Private ReadOnly lblStatus As New Label

    Public Sub New(ByVal status As String, ByVal title As String)
        FormBorderStyle = FormBorderStyle.FixedToolWindow
        StartPosition = FormStartPosition.CenterScreen
        ShowInTaskbar = False
        TopMost = True
        ClientSize = New Size(360, 80)
        lblStatus.Dock = DockStyle.Fill
        lblStatus.TextAlign = ContentAlignment.MiddleCenter
        Controls.Add(lblStatus)
        ShowStatus(status, title)
        Show()
    End Sub

    Public Sub ShowStatus(ByVal status As String, ByVal title As String)
        Text = title
        lblStatus.Text = status
        Refresh()
    End Sub
End Class
