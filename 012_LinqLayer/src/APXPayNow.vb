''' <summary>
''' Asks the payment provider whether a Pay Now link has been paid, and for its payment status and
''' history, on the current service and (the Old methods) on the previous one.
''' </summary>
Public Class APXPayNow
    Inherits APXRestApiBase
    Implements IDisposable

    ''' <summary>
    ''' True when any payment on the link reports the paid status (APXConstants.StatusPaid).
    ''' </summary>
    Public Function IsPaid(payNowToken As String) As Boolean
        Dim status = GetPaymentStatus(payNowToken)
        Return status IsNot Nothing AndAlso status.Item IsNot Nothing AndAlso
               status.Item.Any(Function(i) String.Equals(i.Status, APXConstants.StatusPaid, StringComparison.OrdinalIgnoreCase))
    End Function

    Public Function GetPaymentStatus(payNowToken As String) As APXPayNowPaymentStatusResponse
        Return ProcessAPIRequest(Of APXPayNowPaymentStatusResponse)($"/get_paynow_payment_status?payNowTokenId={Uri.EscapeDataString(payNowToken)}", RestSharp.Method.GET, Nothing)
    End Function

    Public Function GetPaymentHistory(payNowToken As String) As APXPayNowHistoryResponse
        Return ProcessAPIRequest(Of APXPayNowHistoryResponse)($"/get_paynow_history?payNowTokenId={Uri.EscapeDataString(payNowToken)}", RestSharp.Method.GET, Nothing)
    End Function

    Public Function OldIsPaid(payNowToken As String) As Boolean
        Dim status = OldGetPaymentStatus(payNowToken)
        Return status IsNot Nothing AndAlso status.Item IsNot Nothing AndAlso
               status.Item.Any(Function(i) String.Equals(i.Status, APXConstants.OldStatusPaid, StringComparison.OrdinalIgnoreCase))
    End Function

    Public Function OldGetPaymentStatus(payNowToken As String) As OldAPXPayNowPaymentStatusResponse
        Return OldProcessAPIRequest(Of OldAPXPayNowPaymentStatusResponse)($"/get_paynow_payment_status?payNowTokenId={Uri.EscapeDataString(payNowToken)}", RestSharp.Method.GET, Nothing)
    End Function

    Public Function OldGetPaymentHistory(payNowToken As String) As OldAPXPayNowHistoryResponse
        Return OldProcessAPIRequest(Of OldAPXPayNowHistoryResponse)($"/get_paynow_history?payNowTokenId={Uri.EscapeDataString(payNowToken)}", RestSharp.Method.GET, Nothing)
    End Function

    ''' <summary>
    ''' Holds nothing to release; callers use it in a Using block.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
    End Sub
End Class
