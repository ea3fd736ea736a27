''' <summary>
''' Collects common reply metadata: status and return codes, messages, an etag and a version.
''' ResponseDateTimeTicks is a String, so any conversion to a date is left to callers.
''' </summary>
Public Class APXResponseBase
    Public Property ApplicationIdentifier As String     'STRING
    Public Property DisplayMessage As String            'STRING
    Public Property Etag As String                      'STRING
    Public Property HttpStatus As Integer               'INTEGER
    Public Property Message As String
    Public Property ResponseDateTimeTicks As String     'STRING
    Public Property ReturnCode As Integer               'INTEGER
    Public Property Version As String
End Class
