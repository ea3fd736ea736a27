''' <summary>
''' Task keyed by contact and employee IDs, with a due date, a completion flag and last-modified
''' audit fields.
''' </summary>
Public Interface ITask
    Property ID As Integer
    Property ContactID As Integer
    Property EmployeeID As Integer
    Property DueDate As Date
    Property Completed As Boolean
    Property ModifiedBy As Integer
    Property ModifiedDate As Date
End Interface
