Partial Public Class ActivityManager
    ''' <summary>
    ''' How far ahead a rebuild of the activity list looks.
    ''' </summary>
    Public Enum TimeSpanEnum
        Days4 = 4
    End Enum
End Class

Partial Public Class Document
    ''' <summary>
    ''' Event types a document is linked to (tblDocumentEventRelationship.fldEventTypeID), the
    ''' activity-list numbers.
    ''' </summary>
    Public Enum EventTypeEnum
        Project = 4
    End Enum
End Class

Partial Public Class DocEventRelationship
    ''' <summary>
    ''' Event types of a document link, the activity-list numbers (18 a project note).
    ''' </summary>
    Public Enum RelationshipTypes
        Note = 18
    End Enum
End Class

Partial Public Class Project
    ''' <summary>
    ''' What the id given to ProjectManager(id, ...) is; a project id loads as the default load.
    ''' </summary>
    Public Enum IDType As Byte
        ProjectID = 1
    End Enum
End Class

Partial Public Module Utility
    Public Enum IDType As Byte
        ProjectID = 1
    End Enum

    ''' <summary>
    ''' The APX reports PaymentReport can fetch; any other id fetches the chargeback report.
    ''' </summary>
    Public Enum Report
        APXTransactionReport = 1
    End Enum
End Module
