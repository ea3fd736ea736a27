''' <summary>
''' What the id handed to a manager's Load(Id, idType) stands for.
''' </summary>
Partial Public Class ScheduleManager
    Public Enum ID_Type
        ContactID
        EmployeeID
        ProjectID
        ScheduleID
        MultipleID
    End Enum
End Class

Partial Public Class CallsManager
    Public Enum ID_Type
        ContactID
        EmployeeID
        ConfirmationID
        CallID
        ProjectID
    End Enum
End Class

Partial Public Class ToDoManager
    Public Enum ID_Type
        ContactID
        EmployeeID
        ProjectID
        ToDoID
    End Enum
End Class
