''' <summary>
''' Builds a fluent chain for running an action with logging and typed error handling.
''' ByLoggingMessage starts the chain with a StartMessage. Execution and Error then carry the action
''' and start message forward, and each call returns a new read-only object that holds one more
''' piece. ErrorMessage holds the action, both messages and the error handler, and NowAsync runs
''' them on a Task.
''' </summary>
Public NotInheritable Class StartProcess
    Private Sub New()

    End Sub

    Public Shared Function ByLoggingMessage(ByVal startmessage As String) As StartMessage
        Return New StartMessage(startmessage)
    End Function

End Class

Public Class Execution(Of R)
    Private ReadOnly _action As Func(Of R)
    Private ReadOnly _startmessage As String

    ''' <summary>
    ''' T fixes which exception type the later error action receives; the action and message pass on
    ''' unchanged.
    ''' </summary>
    Public Function AndIfErrorThrownIs(Of T As Exception)() As [Error](Of R, T)
        Return New [Error](Of R, T)(_action, _startmessage)
    End Function

    Public Sub New(ByVal action As Func(Of R), ByVal startmessage As String)
        _action = action
        _startmessage = startmessage
    End Sub

End Class

Public Class Execution
    Private ReadOnly _action As Action
    Private ReadOnly _startmessage As String

    Public Function AndIfErrorThrownIs(Of T As Exception)() As [Error](Of T)
        Return New [Error](Of T)(_action, _startmessage)
    End Function

    Public Sub New(ByVal action As Action, ByVal startmessage As String)
        _action = action
        _startmessage = startmessage
    End Sub

End Class

Public Class [Error](Of R, T As Exception)

    Private ReadOnly _startaction As Func(Of R)
    Private ReadOnly _startmessage As String

#Region "Execute ErrorAction"
    Public Function [Do](ByVal erroraction As Action(Of T)) As ErrorAction(Of R, T)
        Return New ErrorAction(Of R, T)(_startaction, _startmessage, erroraction)
    End Function

    Public Sub New(ByVal startaction As Func(Of R), ByVal startmessage As String)
        _startaction = startaction
        _startmessage = startmessage
    End Sub
#End Region
End Class

Public Class [Error](Of T As Exception)

    Private ReadOnly _startaction As Action
    Private ReadOnly _startmessage As String

#Region "Execute ErrorAction"
    Public Function [Do](ByVal erroraction As Action(Of T)) As ErrorAction(Of T)
        Return New ErrorAction(Of T)(_startaction, _startmessage, erroraction)
    End Function

    Public Sub New(ByVal startaction As Action, ByVal startmessage As String)
        _startaction = startaction
        _startmessage = startmessage
    End Sub
#End Region
End Class

Public Class ErrorMessage(Of T As Exception)
    Private ReadOnly _startaction As Action
    Private ReadOnly _erroraction As Action(Of T)
    Private ReadOnly _startmessage As String
    Private ReadOnly _errormessage As String

#Region "Write ErrorMessage"
    Public Sub NowAsync(Optional ByVal HandleError As Boolean = True)
        If RegistrySettings.DebugLogging Then Call Logging.Log.Info(Logging.Log.App.PelriNorPro, Logging.Log.Category.Core, Logging.Log.EventType.Running, _startmessage)
        ' The continuation is attached before Start, so it always runs once the action finishes,
        ' whether or not the action failed.
        Dim x As New Task(_startaction)
        Call x.ContinueWith(Sub(q)
                                ' The match needs the exact type, not a subclass. With T as
                                ' IOException, a thrown FileNotFoundException fails the check, and
                                ' the error action is skipped.
                                If q.Exception IsNot Nothing AndAlso q.Exception.InnerException IsNot Nothing AndAlso q.Exception.InnerException.GetType = GetType(T) Then
                                    Dim z = DirectCast(q.Exception.InnerException, T)
                                    If RegistrySettings.DebugLogging Then Call Logging.Log.Info(Logging.Log.App.PelriNorPro, Logging.Log.Category.Core, Logging.Log.EventType.Exception, _errormessage)
                                    Call _erroraction.Invoke(CType(q.Exception.InnerException, T))
                                    ' This rethrow runs on the continuation task after NowAsync
                                    ' has already returned, so the caller of NowAsync does not
                                    ' receive it.
                                    If HandleError = False Then Throw q.Exception.InnerException
                                End If
                            End Sub)
        Call x.Start()
    End Sub

    Public Sub New(ByVal startaction As Action, ByVal startmessage As String, ByVal erroraction As Action(Of T), ByVal errormessage As String)
        _startaction = startaction
        _startmessage = startmessage
        _erroraction = erroraction
        _errormessage = errormessage
    End Sub
#End Region
End Class
