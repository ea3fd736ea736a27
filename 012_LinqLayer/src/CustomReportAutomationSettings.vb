''' <summary>
''' Holds the settings for automatically delivering a custom report. The reporting window runs a
''' count of units back and a count forward. Delivery is set by a next date and time (both starting
''' at Utility.NullDate), a recurrence type with interval, weekday mask, day of month, instance and
''' month, and chosen staff IDs and emails. The staff lists are Nothing until assigned.
''' </summary>
Public Class CustomReportAutomationSettings
    Public Property ReportingPeriodPriorValue As Integer
    Public Property ReportingPeriodPriorUnit As Utility.AutomationReportingPeriodUnit
    Public Property ReportingPeriodForwardValue As Integer
    Public Property ReportingPeriodForwardUnit As Utility.AutomationReportingPeriodUnit
    Public Property NextDeliveryDate As Date = Utility.NullDate
    Public Property DeliveryTime As Date = Utility.NullDate
    Public Property DeliveryRecurrenceType As Utility.AutomationRecurType
    Public Property DeliveryInterval As Integer
    Public Property DeliveryDayOfTheWeekMask As Utility.AutomationDaysOfWeek
    Public Property DeliveryDayOfMonth As Integer
    Public Property DeliveryInstance As Utility.AutomationInstance
    Public Property DeliveryMonthOfYear As Utility.AutomationMonths
    Public Property SelectedStaffIDs As List(Of Integer)
    Public Property SelectedStaffEmails As List(Of String)
End Class
