''' <summary>
''' Holds the application, customer and machine identifiers and the firm name as four string
''' properties.
''' </summary>
Public Class APXTokenPostObject
    Public Property ApplicationIdentifier As String
    Public Property CustomerIdentifier As String
    Public Property FirmName As String
    Public Property MachineIdentifier As String
End Class
