''' <summary>
''' Holds a recurring schedule's definition and status as plain data classes with no logic.
''' APXRecurringPaymentScheduleStatusResponse adds one Item to whatever APXResponseBase supplies.
''' Item pairs a PaymentScheduleResponse with a PaymentScheduleStatusResponse. Dates are kept as
''' strings and amounts as Long values, so any parsing or unit conversion happens in the code that
''' reads these objects.
''' </summary>
Public Class APXRecurringPaymentScheduleStatusResponse
    Inherits APXResponseBase
    Public Property Item As ScheduleStatusResponse
End Class

''' <summary>
''' Either part can be Nothing, because nothing here requires both to be set.
''' </summary>
Public Class ScheduleStatusResponse
    Public Property PaymentSchedule As PaymentScheduleResponse
    Public Property PaymentScheduleStatus As PaymentScheduleStatusResponse
End Class

Public Class PaymentScheduleResponse
    ''' <summary>
    ''' PaymentScheduleStatusResponse also has an Identifier, and no code here checks that the two
    ''' match.
    ''' </summary>
    Public Property Identifier As Guid
    Public Property ExternalId As String
    Public Property ScheduleStartDate As String
    Public Property LastPaymentDate As String
    Public Property NumberOfPayments As Integer
    Public Property TotalAmount As Long
    Public Property PaymentAmount As Long
    Public Property ScheduleType As Integer
    Public Property DayOfWeek As Integer
    Public Property DayOfMonth As Integer
    Public Property IsSemiMonthlyPayOnLastDayOfMonth As Boolean
    Public Property Month As Integer
    Public Property PaymentMethodID As String
    Public Property PayerID As String
    Public Property MerchantProfileId As Long
    Public Property MerchantId As Long
    Public Property MatterNames As String
    Public Property CurrencyCode As String
    Public Property InvoiceId As String
    Public Property EmailAddress As String
    Public Property PaymentNotificationUrl As String
    Public Property AlertUrl As String
    Public Property FirmName As String
    Public Property FirmContactName As String
End Class

''' <summary>
''' NumberOfPayments, TotalAmount, PaymentAmount and LastPaymentDate repeat fields of the schedule
''' class as separate properties, and this code does not keep them in sync.
''' </summary>
Public Class PaymentScheduleStatusResponse
    Public Property Identifier As Guid
    ''' <summary>
    ''' Status is a raw integer with StatusName beside it, and no mapping between the two is defined
    ''' here.
    ''' </summary>
    Public Property Status As Integer
    Public Property StatusName As String
    Public Property NumberOfPayments As Integer
    Public Property SuccessfulPaymentsCount As Integer
    Public Property FailedPaymentsCount As Integer
    Public Property IsPaymentFailing As Boolean
    Public Property TotalAmount As Long
    Public Property PaymentAmount As Long
    Public Property TotalAmountPaid As Long
    Public Property FirstPaymentDate As String
    Public Property LastPaymentDate As String
    Public Property NextScheduledPaymentDate As String
    Public Property ScheduleResumptionEndDate As String
End Class
