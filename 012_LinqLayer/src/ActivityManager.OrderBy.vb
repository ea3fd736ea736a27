' Declares the ActivityManager.OrderBy enumeration, whose ten members name activity fields from
' Unread through Staff.
Option Strict Off

Partial Public Class ActivityManager
    Inherits IRefreshableList(Of Activity)

    Public Enum OrderBy
        Unread
        EventDate
        EventTime
        EventType
        Company
        Contact
        Description
        Hours
        Priority
        Staff
    End Enum

End Class
