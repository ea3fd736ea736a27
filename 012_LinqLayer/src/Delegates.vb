' Handler signatures for list-refreshed and list-reloaded events, each given the item type.
Option Explicit On
Option Strict On
Option Infer Off

Public Class Delegates
    Public Delegate Sub ListRefreshedEventHandler(objType As Type)

    Public Delegate Sub ListReloadedEventHandler(objType As Type, param As Object)
End Class
