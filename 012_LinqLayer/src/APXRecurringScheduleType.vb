''' <summary>
''' How often a recurring APX payment schedule charges; one value per paymentSchedule endpoint.
''' </summary>
Public Enum APXRecurringScheduleType
    SinglePayment = 0
    Weekly = 1
    BiWeekly = 2
    Monthly = 3
    SemiMonthly = 4
    Quarterly = 5
End Enum
