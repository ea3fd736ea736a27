' Wraps the payment service's recurring-payment endpoints as one call per operation, each
' returning its deserialized response type. The first three methods target the current
' /recurringpayments paths through ProcessAPIRequest. The Old methods target /paymentSchedule
' paths through OldProcessAPIRequest, and both helpers are inherited from APXRestApiBase. Path
' parameters are written into the URL text. Only the POST and PUT calls that take a request object
' pass one on; the rest pass Nothing.
Imports Newtonsoft.Json
Imports RestSharp
''' <summary>
''' Holds no state of its own beyond the dispose flag; every operation is handed straight to the
''' base class.
''' </summary>
Public Class APXRecurringPayments
    Inherits APXRestApiBase
    Implements IDisposable


    Public Function CreatePaymentSchedule(postData As APXCreateRecurringPaymentRequest) As APXCreateRecurringPaymentResponse

        ' The name string passed to the helper matches this method's name, as it does in every
        ' wrapper here; keep the two in step when renaming.
        Return Me.ProcessAPIRequest(Of APXCreateRecurringPaymentResponse)("/recurringpayments/create_payment_schedule", Method.POST, postData, False, "CreatePaymentSchedule", 8)

    End Function

    Public Function GetPaymentScheduleCreationUrl(postData As APXRecurringApplicationEntity) As APXRecurringGetpaymentScheduleCreationUrlResponse

        Return Me.ProcessAPIRequest(Of APXRecurringGetpaymentScheduleCreationUrlResponse)("/recurringpayments/get_payment_schedule_creation_url", Method.POST, postData, False, "GetPaymentScheduleCreationUrl", 11)
    End Function
    Public Function GetAllPaymentSchedulesUrl(merchantId As String, applicationId As String) As APXRecurringGetAllPaymentSchedulesUrlResponse

        ' merchantId is put into the query string without escaping, so it must already be
        ' URL-safe.
        Return Me.ProcessAPIRequest(Of APXRecurringGetAllPaymentSchedulesUrlResponse)($"/recurringpayments/get_all_payment_schedules_url?merchantId={merchantId}", Method.GET, Nothing, False, "GetAllPaymentSchedulesUrl", 15)
    End Function


    '-------------------------------------------------------------------------
    '----------------- APX v8 for recurring ---------------------------------
    '       DEPRECATED
    '-------------------------------------------------------------------------
    'REQUST RECURRING SINGLE PAYMENT
    'DEPRECATED METHODS
    Public Function OldRequestSingleRecurringPayment(postData As APXRecurringSinglePaymentRequest) As APXRecurringPaymentResponse
        ' The six Old schedule-creation calls differ only in path and request type; each posts its
        ' request object and returns the same response type.
        Return Me.OldProcessAPIRequest(Of APXRecurringPaymentResponse)("/paymentSchedule/singlePayment", Method.POST, postData, False, "OldRequestSingleRecurringPayment", 19)
    End Function
    'REQUEST WEEKLY PAEMENT
    Public Function OldRequestWeeklyRecuringPayments(postData As APXRecurringWeeklyPaymentRequest) As APXRecurringPaymentResponse
        Return Me.OldProcessAPIRequest(Of APXRecurringPaymentResponse)("/paymentSchedule/weeklyPayments", Method.POST, postData, False, "OldRequestWeeklyRecuringPayments", 23)
    End Function
    'REQUEST BI-WEEKLY PAEMENT
    Public Function OldRequestBiWeeklyRecurringPayments(postData As APXRecurringBiWeeklyPaymentRequest) As APXRecurringPaymentResponse
        Return Me.OldProcessAPIRequest(Of APXRecurringPaymentResponse)("/paymentSchedule/biWeeklyPayments", Method.POST, postData, False, "OldRequestBiWeeklyRecurringPayments", 27)
    End Function
    'REQUEST MONTHLY PAEMENT
    Public Function OldRequestMonthlyRecurringPayments(postData As APXRecurringMonthlyPaymentRequest) As APXRecurringPaymentResponse
        Return Me.OldProcessAPIRequest(Of APXRecurringPaymentResponse)("/paymentSchedule/monthlyPayments", Method.POST, postData, False, "OldRequestMonthlyRecurringPayments", 31)
    End Function
    'REQUEST SEMI-MONTHLY RECURRING DATE
    Public Function OldRequestSemiMonthlyRecurringPayments(postData As APXRecurringSemiMonthlyPaymentRequest) As APXRecurringPaymentResponse
        Return Me.OldProcessAPIRequest(Of APXRecurringPaymentResponse)("/paymentSchedule/semiMonthlyPayments", Method.POST, postData, False, "OldRequestSemiMonthlyRecurringPayments", 35)
    End Function
    'REQUEST QUARTERLY RECURRING DATE
    Public Function OldRequestQuarterlyRecurringPayments(postData As APXRecurringQuarterlyPaymentRequest) As APXRecurringPaymentResponse
        Return Me.OldProcessAPIRequest(Of APXRecurringPaymentResponse)("/paymentSchedule/quarterlyPayments", Method.POST, postData, False, "OldRequestQuarterlyRecurringPayments", 39)
    End Function
    '------------------------------------------------------------------------------
    'REQUEST THE STATUES OF THE SCHDULE
    Public Function OldRequestScheduleStatus(scheduleId As String) As APXRecurringPaymentScheduleStatusResponse
        ' scheduleId becomes the last path segment as given; a value of Nothing leaves the path
        ' ending in a slash.
        Return Me.OldProcessAPIRequest(Of APXRecurringPaymentScheduleStatusResponse)(String.Concat("/paymentSchedule/scheduleStatus/", scheduleId), Method.[GET], Nothing, False, "OldRequestScheduleStatus", 43)
    End Function
    'RECOMMENDED - SUSPEND SCHEDULE
    Public Function OldSuspendSchedule(scheduleId As String, stopDate As String) As APXRecurringPaymentResponse
        ' Both values go into the path unaltered, so stopDate must already be in the form the
        ' service expects, and nothing here parses it. For example, S1 and a stop date d give
        ' /paymentSchedule/suspendSchedule/S1/d.
        Return Me.OldProcessAPIRequest(Of APXRecurringPaymentResponse)($"/paymentSchedule/suspendSchedule/{scheduleId}/{stopDate}", Method.[POST], Nothing, False, "OldSuspendSchedule", 47)
    End Function
    'RESUME SCHEDULE
    Public Function OldResumeSchedule(scheduleId As String) As APXRecurringPaymentResponse
        ' Resuming posts no request object and names the schedule only in the path.
        Return Me.OldProcessAPIRequest(Of APXRecurringPaymentResponse)($"/paymentSchedule/cancelScheduleSuspension/{scheduleId}", Method.[POST], Nothing, False, "OldResumeSchedule", 51)
    End Function
    'RECOMMENDED  ** UPDATE RECURRING PAYMENT     ----> Please note if the schudle is CC or PayNow (ACH), you have to get a new Payment Request, and immediatly send an update requeset with the info
    Public Function OldUpdateSchedule(scheduleId As String, putData As APXUpdateRecurringPaymentScheudleRequest) As APXRecurringPaymentResponse
        ' The only PUT call: the schedule ID goes in the path and putData is passed as the request
        ' object.
        Return Me.OldProcessAPIRequest(Of APXRecurringPaymentResponse)($"/paymentSchedule/{scheduleId}", Method.[PUT], putData, False, "OldUpdateSchedule", 55)
    End Function
    'RECOMMENDED  ** DELETE RECURRING PAYMENT
    Public Function OldDeletePaymentRequest(scheduleId As String) As APXRecurringPaymentResponse
        ' Deletes by schedule ID with no request object; a Nothing ID leaves the path as
        ' /paymentSchedule/.
        Return Me.OldProcessAPIRequest(Of APXRecurringPaymentResponse)("/paymentSchedule/" + scheduleId, Method.DELETE, Nothing, False, "OldDeletePaymentRequest", 59)
    End Function
    'REQUEST SUCCESSFUL RECURRING PAYMENTS
    Public Function OldGetSuccessfulPayments(scheduleId As String) As APXSuccessfulRecurringPaymentResponse
        ' Unlike the three queries below, this one needs only the schedule ID, not the merchant
        ' profile.
        Return Me.OldProcessAPIRequest(Of APXSuccessfulRecurringPaymentResponse)("/paymentSchedule/successfulPayments/" + scheduleId, Method.GET, Nothing, False, "OldGetSuccessfulPayments", 63)
    End Function
    'REQUEST FAILING RECURRING PAYMENTS
    Public Function OldGetFailingPayments(merchantProfileId As String, scheduleId As String) As APXFailingRecurringPaymentResponse
        ' Both IDs are path segments, profile first and then schedule; a Nothing profile gives an
        ' empty segment, as in /paymentSchedule/failingPayments//S1.
        Return Me.OldProcessAPIRequest(Of APXFailingRecurringPaymentResponse)($"/paymentSchedule/failingPayments/{merchantProfileId}/{scheduleId}", Method.GET, Nothing, False, "OldGetFailingPayments", 67)
    End Function
    'REQUEST FAILED RECURRING PAYMTNES
    Public Function OldGetFailedPayments(merchantProfileId As String, scheduleId As String) As APXFailedRecurringPaymentResponse
        ' Same path shape and argument order as the failing-payments call, under failedPayments.
        Return Me.OldProcessAPIRequest(Of APXFailedRecurringPaymentResponse)($"/paymentSchedule/failedPayments/{merchantProfileId}/{scheduleId}", Method.GET, Nothing, False, "OldGetFailedPayments", 71)
    End Function
    'REQUEST PENDING RECURRING PAYMENTS
    Public Function OldGetPendingPayments(merchantProfileId As String, scheduleId As String) As APXPendingRecurringPaymentResponse
        ' Same path shape and argument order as the failing-payments call, under pendingPayments.
        Return Me.OldProcessAPIRequest(Of APXPendingRecurringPaymentResponse)($"/paymentSchedule/pendingPayments/{merchantProfileId}/{scheduleId}", Method.GET, Nothing, False, "OldGetPendingPayments", 75)
    End Function
    '------------------------------------------------------------------------------
#Region " IDisposable Support "
    ''' <summary>
    ''' Set on the first Dispose call, whether or not disposing is True.
    ''' </summary>
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
            End If
        End If
        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
    End Sub
#End Region

End Class
