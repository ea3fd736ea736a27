' Declares six shared RoutedCommand objects for document viewer actions, so controls and handlers
' can bind to the same command instances by reference.
Imports System.Windows.Input

Public Class Commands
    Public Shared ReadOnly DocumentViewerShowDetails As New RoutedCommand
    Public Shared ReadOnly DocumentViewerShowReviews As New RoutedCommand
    Public Shared ReadOnly DocumentViewerOpenFile As New RoutedCommand
    Public Shared ReadOnly DocumentViewerEmailFile As New RoutedCommand
    Public Shared ReadOnly DocumentViewerCopyTo As New RoutedCommand
    Public Shared ReadOnly DocumentViewerTimeCard As New RoutedCommand
End Class
