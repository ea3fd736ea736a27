''' <summary>
''' Loads each row returned by the company info query into this list as an Office, taking the
''' company ID from the first column and the office name from the second.
''' </summary>
Public Class Offices
    Inherits List(Of Office)
    Public Sub New()
        Using dt As DataTable = ScalarConnection.DTable("SELECT fldCompanyID, fldOffice FROM tblMyCompanyInfo")
            For Each dr As DataRow In dt.Rows
                Me.Add(New Office With {.CompanyID = nz(dr(0), 0), .Name = nz(dr(1), "")})
            Next
        End Using
    End Sub
End Class
Public Class Office
    Property Name() As String
    Property CompanyID() As Integer
End Class
