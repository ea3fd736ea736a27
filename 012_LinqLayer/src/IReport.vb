''' <summary>
''' Report identified by id and name, with a read-only flag that marks custom reports.
''' </summary>
Public Interface IReport
    Property Id As Integer
    Property Name As String
    ReadOnly Property IsCustom As Boolean
End Interface
