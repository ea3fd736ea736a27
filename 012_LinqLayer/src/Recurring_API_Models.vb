''' <summary>
''' Data shapes for pay-now and recurring-payment calls, with no logic of their own. The older
''' response types inherit APXResponseBase and carry their payload in an Item property. The newer
''' ones expose a numeric code beside flat fields. Recurring requests form a hierarchy:
''' APXRecurringPaymentBaseRequest holds payer, merchant and notification fields, APXRecurringBase
''' adds the schedule span and amounts, and each frequency subclass adds only the day or month it
''' needs. Responses can nest in layers, so reaching a schedule means going through Item and then
''' PaymentSchedule.
''' </summary>
Public Class OldAPXPayNowPaymentResponse
    Inherits APXResponseBase
    Public Property Item As OldPayNowItemResponse
End Class

Public Class OldAPXPayNowStatusResponse
    Inherits APXResponseBase
    Public Property Item As APXRequestResult
End Class

Public Class APXPayNowPaymentResponse

    Public Property Code As Int32
    Public Property PayNowTokenId As String
    Public Property PayNowLink As String

End Class

Public Class APXPayNowStatusResponse

    Public Property code As Int32
    Public Property merchantId As String
    Public Property payerId As String
    Public Property status As String
    ''' <summary>
    ''' The amount fields here are strings, so any arithmetic on amount, originalAmount or
    ''' surchargeFee needs parsing first.
    ''' </summary>
    Public Property amount As String
    Public Property transactionId As String
    ''' <summary>
    ''' Unlike the other date fields in this file, paymentDate is nullable, so callers must handle a
    ''' status that has no payment date.
    ''' </summary>
    Public Property paymentDate As System.Nullable(Of Date)
    Public Property PaymentMethodType As String
    Public Property confirmationNumber As String
    Public Property payNowTokenId As String
    Public Property originalAmount As String
    Public Property transferSurcharge As Boolean
    Public Property surchargeFee As String

End Class

Public Class APXDeletePayNowResponse

    Public Property Code As Int32
    Public Property Message As String

End Class

Public Class OldAPXPayNowHistoryResponse
    Inherits APXResponseBase
    Public Property Item As OldAPXPayNowHistoryItem
End Class

Public Class OldAPXPayNowHistoryItem
    ''' <summary>
    ''' This list starts as Nothing on a new instance, so check it before iterating.
    ''' </summary>
    Public Property PayNowHistoryEventList As List(Of OldAPXPayNowHistoryEventListItem)
    Public Property Status As String
End Class

Public Class OldAPXPayNowHistoryEventListItem
    Public Property EventType As String
    Public Property EventStatus As String
    Public Property EventMessage As String
    Public Property DateTime As Date
End Class

Public Class APXRecurringPaymentBaseRequest
    Public Property ExternalID As String
    Public Property PaymentMethodID As String
    Public Property PayerID As String
    Public Property MerchantProfileId As Long
    Public Property MerchantId As Long
    Public Property EmailAddress As String
    Public Property PaymentNotificationUrl As String
    Public Property MatterNames As String
    Public Property FirmName As String
    Public Property FirmContactName As String
    Public Property ApplicationId As String
End Class

''' <summary>
''' Adds one nesting level, placing the data under an applicationEntity property around
''' APXRecurringData.
''' </summary>
Public Class APXRecurringApplicationEntity
    Public Property applicationEntity As APXRecurringData
End Class

Public Class APXRecurringData
    Public Property applicationId As String
    Public Property merchantId As String
    Public Property firmName As String
    Public Property entityId As String
    Public Property entityName As String
    Public Property payerId As String
    Public Property payerName As String
    Public Property userId As String
    Public Property userName As String
    Public Property userEmail As String
    Public Property paymentNotificationUrl As String
    Public Property isDepositToTrustAccount As Boolean
    Public Property transferSurcharge As Boolean
    Public Property surchargeForAllSchedules As Boolean
End Class

Public Class APXEntityInfoData
    ''' <summary>
    ''' With the String.Empty defaults, a freshly built instance never exposes Nothing in these
    ''' three fields unless one is later assigned Nothing.
    ''' </summary>
    Public Property entityId As String = String.Empty
    Public Property entity As String = String.Empty
    Public Property name As String = String.Empty
End Class

Public Class APXRecurringGetpaymentScheduleCreationUrlResponse
    Public Property code As Int32
    Public Property paymentScheduleCreationUrl As String
End Class

Public Class APXRecurringGetAllPaymentSchedulesUrlResponse
    Public Property code As Int32
    Public Property allPaymentSchedulesUrl As String
End Class

Public Class APXRecurringBase
    Inherits APXRecurringPaymentBaseRequest
    ''' <summary>
    ''' An unset Date here holds Date's default value (Date.MinValue), not Nothing, so an omitted
    ''' start or last date cannot be told apart from that value.
    ''' </summary>
    Public Property ScheduleStartDate As Date
    Public Property LastPaymentDate As Date
    Public Property NumberOfPayments As Integer
    Public Property TotalAmount As Int64
    Public Property PaymentAmount As Int64
End Class

''' <summary>
''' This type inherits the base request directly, so it has no payment count, total, or start and
''' last dates; one date and one amount describe the whole payment.
''' </summary>
Public Class APXRecurringSinglePaymentRequest
    Inherits APXRecurringPaymentBaseRequest

    Public Property PaymentDate As Date
    Public Property PaymentAmount As Int64
End Class

Public Class APXRecurringWeeklyPaymentRequest
    Inherits APXRecurringBase
    Public Property DayOfWeek As Int32
End Class
''' <summary>
''' This has the same shape as the weekly request, so only the type tells the two frequencies apart.
''' </summary>
Public Class APXRecurringBiWeeklyPaymentRequest
    Inherits APXRecurringBase
    Public Property DayOfWeek As Int32
End Class
Public Class APXRecurringMonthlyPaymentRequest
    Inherits APXRecurringBase
    Public Property DayOfMonth As Integer
End Class
''' <summary>
''' This type has no day field; its only setting beyond the shared schedule fields is the last-day
''' flag.
''' </summary>
Public Class APXRecurringSemiMonthlyPaymentRequest
    Inherits APXRecurringBase
    Public Property IsPayOnLastDayOfMonth As Boolean
End Class
''' <summary>
''' Unlike the monthly request, the quarterly request needs Month as well as DayOfMonth.
''' </summary>
Public Class APXRecurringQuarterlyPaymentRequest
    Inherits APXRecurringBase
    Public Property DayOfMonth As Integer
    Public Property Month As Int32
End Class

''' <summary>
''' Read the schedule as Item.PaymentSchedule; Item stays Nothing until it is assigned.
''' </summary>
Public Class APXRecurringPaymentResponse
    Inherits APXResponseBase
    Public Property Item As RecurringPaymentResponse
End Class

Public Class RecurringPaymentResponse
    Public Property PaymentSchedule As PaymentScheduleResponse
End Class
