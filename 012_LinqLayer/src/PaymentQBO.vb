' Holds one payment for display and for syncing, with an amount, a date, a company name and the
' QBO id and sync token. It is a plain data holder, with one exception: setting QBOHide writes the
' new value straight to tblPayment.
Imports System.Data.SqlClient

Public Class PaymentQBO
    Public Property PaymentId As Integer
    Public Property Amount As Double
    Public ReadOnly Property AmountString As String
        Get
            ' Formats with a dollar sign, thousands separators and two decimals; for example,
            ' 1234.5 becomes "$1,234.50".
            Return Amount.ToString("$#,##0.00")
        End Get
    End Property
    Public Property QBOId As String
    Public Property QBOSyncToken As String
    Public Property PaymentDate As Date
    Public Property CompanyName As String
    Public Property HiddenPayment As Boolean
    Public Property Exception As Exception
    Public Property Selected As Boolean
    Private Property _QBOHide As Boolean
    Public Property QBOHide() As Boolean
        Get
            Return _QBOHide
        End Get
        Set(value As Boolean)
            _QBOHide = value
            ' The setter writes to the database at once with a parameterized UPDATE keyed on
            ' PaymentId, so PaymentId must be set before QBOHide.
            Utility.RunSQL("UPDATE tblPayment SET QBOHide = @p0 WHERE fldPaymentID = @p1", New SqlParameter("@p0", value), New SqlParameter("@p1", PaymentId))
        End Set
    End Property
    Public ReadOnly Property Syncd() As Boolean
        Get
            ' A payment counts as synced when it has a non-empty QBO id.
            Return QBOId IsNot Nothing AndAlso QBOId <> String.Empty
        End Get
    End Property
End Class
