''' <summary>
''' Calendar item extended with contact, employee, optional project and type, completion and hours.
''' DataChanged hands listeners the changed event itself through the delegate declared below.
''' </summary>
Public Interface ICalendarEvent
    Inherits PelriNor.Controls.Calendar.ICalendarItem

    Property ContactID As Integer
    Property EmployeeID As Integer
    Property ProjectID As Integer?
    Property TypeID As Integer?
    Property Completed As Boolean

    Property ActualHours As Double
    Property BudgetHours As Double

    Event DataChanged As ICalendarEventEventHandler
End Interface

Public Delegate Sub ICalendarEventEventHandler(item As ICalendarEvent)
