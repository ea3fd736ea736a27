Partial Public Module Utility

    ''' <summary>
    ''' Unit of a custom report's reporting period, counted back (prior) or forward from a run.
    ''' </summary>
    Public Enum AutomationReportingPeriodUnit
        Days = 0
        Weeks = 1
        Months = 2
        Years = 3
    End Enum

    ''' <summary>
    ''' How a custom report's delivery repeats; DeliveryInterval counts these units.
    ''' </summary>
    Public Enum AutomationRecurType
        Daily = 0
        Weekly = 1
        Monthly = 2
        Yearly = 3
    End Enum

    ''' <summary>
    ''' Days a weekly delivery falls on; several may be combined.
    ''' </summary>
    <Flags>
    Public Enum AutomationDaysOfWeek
        None = 0
        Sunday = 1
        Monday = 2
        Tuesday = 4
        Wednesday = 8
        Thursday = 16
        Friday = 32
        Saturday = 64
    End Enum

    ''' <summary>
    ''' Which occurrence of the weekday within the month a monthly or yearly delivery uses (None: a
    ''' schedule that does not use one; unset settings hold it and serialize as such).
    ''' </summary>
    Public Enum AutomationInstance
        None = 0
        First = 1
        Second = 2
        Third = 3
        Fourth = 4
        Last = 5
    End Enum

    Public Enum AutomationMonths
        None = 0
        January = 1
        February = 2
        March = 3
        April = 4
        May = 5
        June = 6
        July = 7
        August = 8
        September = 9
        October = 10
        November = 11
        December = 12
    End Enum

    ''' <summary>
    ''' Which record an Exchange mail contact comes from: the client, an alternate contact or a
    ''' dependant (the same 1, 2, 3 as MoreContacts.ContactTypeID).
    ''' </summary>
    Public Enum OMXContactSource
        Contact = 1
        AltContact = 2
        Dependant = 3
    End Enum

    ''' <summary>
    ''' Kind of bank account behind an APX merchant account, parsed from the registration status.
    ''' </summary>
    Public Enum MerchantAccountType
        None = 0
        Checking = 1
        Savings = 2
    End Enum

End Module

''' <summary>
''' Kind of item an Outlook mapping (OLMappings.ItemType) links to.
''' </summary>
Public Enum olMappingsItemType
    Contact = 1
    Appointment = 2
    Task = 3
End Enum
