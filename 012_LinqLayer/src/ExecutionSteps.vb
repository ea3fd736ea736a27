''' <summary>
''' The start message of a StartProcess chain, logged when the work starts.
''' </summary>
Public Class StartMessage
    Private ReadOnly _startmessage As String

    Public Sub New(ByVal startmessage As String)
        _startmessage = startmessage
    End Sub
End Class

''' <summary>
''' An action with the callback to run when it throws a T.
''' </summary>
Public Class ErrorAction(Of T As Exception)
    Private ReadOnly _startaction As Action
    Private ReadOnly _startmessage As String
    Private ReadOnly _erroraction As Action(Of T)

    Public Sub New(ByVal startaction As Action, ByVal startmessage As String, ByVal erroraction As Action(Of T))
        _startaction = startaction
        _startmessage = startmessage
        _erroraction = erroraction
    End Sub
End Class

''' <summary>
''' A function returning R with the callback to run when it throws a T.
''' </summary>
Public Class ErrorAction(Of R, T As Exception)
    Private ReadOnly _startaction As Func(Of R)
    Private ReadOnly _startmessage As String
    Private ReadOnly _erroraction As Action(Of T)

    Public Sub New(ByVal startaction As Func(Of R), ByVal startmessage As String, ByVal erroraction As Action(Of T))
        _startaction = startaction
        _startmessage = startmessage
        _erroraction = erroraction
    End Sub
End Class
