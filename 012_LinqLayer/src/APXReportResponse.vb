''' <summary>
''' Pairs a result code with one report item holding typed raw bytes.
''' </summary>
Public Class APXReportResponse
    Public Property code As Integer
    Public Property item As APXReportResponseItem

End Class

Public Class APXReportResponseItem
    Public Property type As String
    Public Property data As Byte()
End Class
