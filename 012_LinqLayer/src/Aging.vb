' Computes one contact's receivables aging totals as four day ranges by building a SQL script and
' reading the buckets from its result. Both constructors set the contact and as-of date, then call
' CalculateAging, which passes the contact filter to GetSql and runs the script. Invoice IDs given
' to the second constructor go into a list shared by every instance. GetSql places that list, or
' -1 when it is empty, into the script's {0} placeholder and then clears it, so queued IDs affect
' only the next script built.
Imports System.Data.SqlClient
Imports dms = LinqLayer.OTMy.MyNamespace

Public Class Aging
  Implements IDisposable
  ''' <summary>
  ''' Shared by all instances. The second constructor fills it, and GetSql and CalculateAging clear
  ''' it.
  ''' </summary>
  Private Shared InvoiceIDs As List(Of Integer) = New List(Of Integer)
  Private dtAgingDate As Date
  Private dbl0to30 As Double
  Private dbl31to60 As Double
  Private dbl61to90 As Double
  Private dblOver90 As Double
  Private ContactID As Integer
  Public Sub New(intContactID As Integer)
    Me.ContactID = intContactID

    ' Keeps only the date part. GetSql later moves it to 23:59:59 of that day.
    dtAgingDate = Date.Now.Date
    CalculateAging()
  End Sub
  Public Sub New(intContactID As Integer, dtDate As Date, ParamArray invoices() As Integer)
    Me.ContactID = intContactID
    dtAgingDate = dtDate
    ' Queued before CalculateAging so that its GetSql call includes these IDs.
    Aging.InvoiceIDs.AddRange(invoices)
    CalculateAging()
  End Sub

  ''' <summary>
  ''' Answers back the As Of Date used to calculate the aging
  ''' </summary>
  Public ReadOnly Property AgingDate As Date
    Get
      Return dtAgingDate
    End Get
  End Property
  ''' <summary>
  ''' Answers back the 0 to 30 days aging bucket
  ''' </summary>
  Public ReadOnly Property Aging0to30 As Double
    Get
      Return dbl0to30
    End Get
  End Property
  ''' <summary>
  ''' Answers back the 31 to 60 days aging bucket
  ''' </summary>
  Public ReadOnly Property Aging31to60 As Double
    Get
      Return dbl31to60
    End Get
  End Property
  ''' <summary>
  ''' Answers back the 61 to 90 days aging bucket
  ''' </summary>
  Public ReadOnly Property Aging61to90 As Double
    Get
      Return dbl61to90
    End Get
  End Property
  ''' <summary>
  ''' Answers back the Over 90 days aging bucket
  ''' </summary>
  Public ReadOnly Property AgingOver90 As Double
    Get
      Return dblOver90
    End Get
  End Property

  Public ReadOnly Property AgingTotal As Double
    Get
      Return dbl0to30 + dbl31to60 + dbl61to90 + dblOver90
    End Get
  End Property
  Public Sub CalculateAging()
    If Not Aging.InvoiceIDs.Any Then Aging.InvoiceIDs.Add(-1)
    ' Uses the setting of the contact's own company rather than the company GetSql would use by
    ' default.
    Dim IncludeRetainer As Boolean = MyCompany.Cache(Utility.GetContactCompanyID(ContactID)).MyCompany.IncludeCredits

    ' The default output table is kept, so the appended select reads @aging. Each row overwrites
    ' the four buckets, so the last row wins. With no rows, the buckets keep their earlier values.
    Using dt As DataTable = ScalarConnection.DTable(GetSql(Me.dtAgingDate, IncludeRetainer, filter:="fldContactID = " & ContactID) & "select * from @aging")
      For Each dr As DataRow In dt.Rows
        dbl0to30 = CDbl(dr("p1"))
        dbl31to60 = CDbl(dr("p2"))
        dbl61to90 = CDbl(dr("p3"))
        dblOver90 = CDbl(dr("p4"))
      Next
    End Using

    Aging.InvoiceIDs.Clear()
  End Sub
  Public Shared Function GetSql(Optional ByVal asOf As Date? = Nothing,
                                Optional ByVal includeRetainer As Boolean? = Nothing,
                                Optional ByVal outputTable As String = "@aging",
                                Optional ByVal filter As String = "") As Object
    Dim Sql As String

    If Not asOf.HasValue Then asOf = Date.Now
    If Not includeRetainer.HasValue Then includeRetainer = MyCompany.Cache(dms.CompanyID).MyCompany.IncludeCredits

    Sql = GetSQLScript("Aging.sql")
    If filter <> "" Then Sql &= " where " & filter & " "
    ' Any time of day becomes 23:59:59, so the whole as-of day is included.
    asOf = New Date(asOf.Value.Year, asOf.Value.Month, asOf.Value.Day, 23, 59, 59)
    Sql = Sql.Replace("@end", "cast('" & asOf.Value.ToString("MM-dd-yyyy HH:mm:ss") & "' as datetime)")
    ' Becomes the quoted text '1' or '0'.
    Sql = Sql.Replace("@ret", "'" & If(includeRetainer, "1", "0") & "'")
    Sql = Sql.Replace("@aging", outputTable)
    Sql &= " "

    If Not Aging.InvoiceIDs.Any Then Aging.InvoiceIDs.Add(-1)
    ' For example, IDs 5, 7 and 9 give "5,7,9", and an empty list gives "-1".
    Sql = String.Format(Sql, String.Join(",", Aging.InvoiceIDs))

    Aging.InvoiceIDs.Clear()

    Return Sql
  End Function

#Region " IDisposable Support "
  Private disposedValue As Boolean ' To detect redundant calls
  ''' <summary>
  ''' Only records that Dispose ran; no resources are released.
  ''' </summary>
  Protected Overridable Sub Dispose(disposing As Boolean)
    If Not Me.disposedValue Then
    End If
    Me.disposedValue = True
  End Sub
  Public Sub Dispose() Implements IDisposable.Dispose
    Dispose(True)
    GC.SuppressFinalize(Me)
  End Sub
#End Region
End Class
