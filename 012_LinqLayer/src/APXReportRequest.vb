''' <summary>
''' Holds a merchant identifier and a date range, all as plain strings.
''' </summary>
Public Class APXReportRequest
    Public Property merchantId As String
    Public Property toDate As String
    Public Property fromDate As String
End Class
