''' <summary>
''' Settings tied to an EmployeeID, with a HasChanged flag and XML output through ToXML.
''' </summary>
Public Interface IVOIPSystemSettings
    Property HasChanged As Boolean
    Property EmployeeID As Integer
    Function ToXML() As String
End Interface
