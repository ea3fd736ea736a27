' Wraps APX payment calls on top of APXRestApiBase: reports, transaction status, voids, refunds
' and payment-method lookups. Each method builds a query path and hands it, with the expected
' response type, to ProcessAPIRequest. Report data comes back as PDF bytes, which are written to
' an APXReports folder under the user's documents and opened.
Imports System.IO

Public Class APXProPay
    Inherits APXRestApiBase
    Implements IDisposable
    Private disposedValue As Boolean

    Public Sub PaymentReport(reportParams As APXReportRequest, reportID As Integer)
        Dim response As APXReportResponse
        Dim filename As String

        ' Any reportID other than the transaction report ID produces the chargeback report. The
        ' tick count keeps names distinct between runs, giving for example APXTRReport followed by
        ' the current ticks and .pdf.
        If reportID = Utility.Report.APXTransactionReport Then
            filename = "APXTRReport" & DateTime.Now.Ticks.ToString
            response = ProcessAPIRequest(Of APXReportResponse)($"/transaction_report?merchantId={reportParams.merchantId}&fromDate={reportParams.fromDate}&toDate={reportParams.toDate}")
        Else
            filename = "APXCBReport" & DateTime.Now.Ticks.ToString
            response = ProcessAPIRequest(Of APXReportResponse)($"/chargeback_report?merchantId={reportParams.merchantId}&fromDate={reportParams.fromDate}&toDate={reportParams.toDate}")
        End If

        Dim reportFileName = My.Computer.FileSystem.CombinePath(GetDocumentsDirectory.FullName, filename & ".pdf")
        File.WriteAllBytes(reportFileName, response.item.data)
        ' Opens the saved file with the system's default handler for PDF files; the file stays on
        ' disk afterwards.
        Process.Start(reportFileName)

    End Sub

    ''' <summary>
    ''' Returns the APXReports folder inside the user's personal documents folder, creating it when
    ''' absent so PaymentReport has somewhere to write.
    ''' </summary>
    Public Function GetDocumentsDirectory() As DirectoryInfo
        Dim root As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), "APXReports")

        Dim directory = New DirectoryInfo(root)
        If Not directory.Exists Then CreateDirectory(root)

        Return directory

    End Function

    ''' <summary>
    ''' These lookups declare no return type, so they return Object holding the typed response and
    ''' callers must cast it; void and refund send POST, the others pass no method.
    ''' </summary>
    Public Function GetAPXTransactionStatus(TransactionID As String)
        Return Me.ProcessAPIRequest(Of APXTransactionStatusResponse)($"/get_transaction_status?transactionId={TransactionID}")
    End Function

    Public Function VoidAPXPayment(TransactionID As String)
        Return Me.ProcessAPIRequest(Of APXRefundVoidResponse)($"/void_transaction?transactionId={TransactionID}", Method.Post)
    End Function

    Public Function RefundAPXPayment(TransactionID As String)
        Return Me.ProcessAPIRequest(Of APXRefundVoidResponse)($"/refund_transaction?transactionId={TransactionID}", Method.Post)
    End Function

    Public Function GetAPXPaymentMethod(PaymentMethodID As String)
        Return Me.ProcessAPIRequest(Of APXPaymentMethodResponse)($"/get_payment_method?paymentMethodId={PaymentMethodID}")
    End Function

    Public Function GetExistingAPXPaymentMethods(PayerID As String, MerchantID As String)
        Return Me.ProcessAPIRequest(Of APXPaymentMethodsResponse)($"/get_existing_paymentMethods?payerId={PayerID}&merchantId={MerchantID}")
    End Function

    Public Function GetDeletedAPXPaymentMethods(PayerID As String, MerchantID As String)
        Return Me.ProcessAPIRequest(Of APXPaymentMethodsResponse)($"/get_deleted_paymentMethods?payerId={PayerID}&merchantId={MerchantID}")
    End Function

    Public Function GetAPXReportsUrl(merchantId As String) As APXReportsUrlResponse
        Return Me.ProcessAPIRequest(Of APXReportsUrlResponse)($"/get_reports_url?merchantId={merchantId}")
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
