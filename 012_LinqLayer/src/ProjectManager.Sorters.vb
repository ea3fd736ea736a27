' Nested comparers on ProjectManager that order Project objects by due date, due-date value,
' current status summary, cost, hours or fee percentage, or completion, each in an ascending and a
' descending form. Every comparer handles Nothing the same way before anything else: two Nothing
' arguments are equal, and Nothing sorts before any project. The descending forms reverse only the
' comparison of two real projects, so Nothing stays first in both directions. The comparers keep
' no state, so one instance can be reused by anything that accepts an IComparer(Of Project).
Imports System.Data.Linq
Imports System.Data.Linq.SqlClient

Partial Public Class ProjectManager
    Inherits IRefreshableList(Of Project)

#Region "Project   Sort"

    ''' <summary>
    ''' Projects with a due date come before projects without one, and dated projects run from
    ''' earliest to latest; for example A due later, B with no due date and C due earlier sort as C,
    ''' A, B.
    ''' </summary>
    Public Class SortByProjectDueDateAsc
        Implements IComparer(Of Project)

        Public Function Compare(ByVal x As Project, ByVal y As Project) As Integer Implements IComparer(Of Project).Compare
            ' Nothing is less than any project and equal only to another Nothing, which keeps
            ' sorts that contain empty entries consistent.
            If x Is Nothing Then
                If y Is Nothing Then
                    Return 0
                Else
                    Return -1
                End If
            Else
                If y Is Nothing Then
                    Return 1
                Else
                    ' The non-short-circuit And evaluates both HasValue checks, which is harmless
                    ' because they have no side effects; only when both dates exist is the actual
                    ' date compared.
                    If x.DueDate.HasValue And y.DueDate.HasValue Then
                        Return x.DueDate.Value.CompareTo(y.DueDate.Value)
                    ElseIf Not x.DueDate.HasValue And Not y.DueDate.HasValue Then
                        Return 0
                    Else
                        ' Exactly one of the two has a due date here, and the dated one is ranked
                        ' lower so undated projects gather at the end.
                        If x.DueDate.HasValue Then
                            Return -1
                        Else
                            Return 1
                        End If
                    End If
                End If
            End If
        End Function
    End Class

    ''' <summary>
    ''' Reverses the ascending order for real projects: undated projects come first, then dated ones
    ''' from latest to earliest, so A, B, C from the ascending example sort as B, A, C.
    ''' </summary>
    Public Class SortByProjectDueDateDesc
        Implements IComparer(Of Project)

        Public Function Compare(ByVal x As Project, ByVal y As Project) As Integer Implements IComparer(Of Project).Compare
            ' Nothing is not reversed here, so it still sorts before every project, even in this
            ' descending order.
            If x Is Nothing Then
                If y Is Nothing Then
                    Return 0
                Else
                    Return -1
                End If
            Else
                If y Is Nothing Then
                    Return 1
                Else
                    If x.DueDate.HasValue And y.DueDate.HasValue Then
                        ' Multiplying by -1 flips the sign of the date comparison, putting the
                        ' later date first.
                        Return x.DueDate.Value.CompareTo(y.DueDate.Value) * -1
                    ElseIf Not x.DueDate.HasValue And Not y.DueDate.HasValue Then
                        Return 0
                    Else
                        ' The mixed case is also flipped relative to the ascending comparer, so
                        ' the project lacking a due date ranks lower and comes first.
                        If x.DueDate.HasValue Then
                            Return 1
                        Else
                            Return -1
                        End If
                    End If
                End If
            End If
        End Function
    End Class

    ''' <summary>
    ''' Unlike SortByProjectDueDateAsc, this has no special handling for a missing date; the order
    ''' is whatever the CompareTo of the ProjectDueDateValue property defines.
    ''' </summary>
    Public Class SortByProjectDueDateStringAsc
        Implements IComparer(Of Project)

        Public Function Compare(ByVal x As Project, ByVal y As Project) As Integer Implements IComparer(Of Project).Compare
            If x Is Nothing Then
                If y Is Nothing Then
                    Return 0
                Else
                    Return -1
                End If
            Else
                If y Is Nothing Then
                    Return 1
                Else
                    ' Delegates the whole comparison of two real projects to
                    ' ProjectDueDateValue.CompareTo.
                    Return x.ProjectDueDateValue.CompareTo(y.ProjectDueDateValue)
                End If
            End If
        End Function
    End Class

    ''' <summary>
    ''' Descending counterpart of SortByProjectDueDateStringAsc; only the result for two real
    ''' projects is negated.
    ''' </summary>
    Public Class SortByProjectDueDateStringDesc
        Implements IComparer(Of Project)

        Public Function Compare(ByVal x As Project, ByVal y As Project) As Integer Implements IComparer(Of Project).Compare
            If x Is Nothing Then
                If y Is Nothing Then
                    Return 0
                Else
                    Return -1
                End If
            Else
                If y Is Nothing Then
                    Return 1
                Else
                    ' Negating the ascending result reverses the order, for example turning -1
                    ' into 1 so x sorts after y.
                    Return x.ProjectDueDateValue.CompareTo(y.ProjectDueDateValue) * -1
                End If
            End If
        End Function
    End Class

    ''' <summary>
    ''' Orders by SummaryCurrentStatus using that property's own CompareTo, so the order follows its
    ''' type's natural ordering.
    ''' </summary>
    Public Class SortByProjectStatusAsc
        Implements IComparer(Of Project)

        Public Function Compare(ByVal x As Project, ByVal y As Project) As Integer Implements IComparer(Of Project).Compare
            If x Is Nothing Then
                If y Is Nothing Then
                    Return 0
                Else
                    Return -1
                End If
            Else
                If y Is Nothing Then
                    Return 1
                Else
                    Return x.SummaryCurrentStatus.CompareTo(y.SummaryCurrentStatus)
                End If
            End If
        End Function
    End Class

    ''' <summary>
    ''' Descending form of the status sort; Nothing still sorts first because only the final
    ''' comparison is negated.
    ''' </summary>
    Public Class SortByProjectStatusDesc
        Implements IComparer(Of Project)

        Public Function Compare(ByVal x As Project, ByVal y As Project) As Integer Implements IComparer(Of Project).Compare
            If x Is Nothing Then
                If y Is Nothing Then
                    Return 0
                Else
                    Return -1
                End If
            Else
                If y Is Nothing Then
                    Return 1
                Else
                    Return x.SummaryCurrentStatus.CompareTo(y.SummaryCurrentStatus) * -1
                End If
            End If
        End Function
    End Class

    ''' <summary>
    ''' Orders by CostPercentage from smallest to largest, for example 40 before 85.
    ''' </summary>
    Public Class SortByProjectCostAsc
        Implements IComparer(Of Project)

        Public Function Compare(ByVal x As Project, ByVal y As Project) As Integer Implements IComparer(Of Project).Compare
            If x Is Nothing Then
                If y Is Nothing Then
                    Return 0
                Else
                    Return -1
                End If
            Else
                If y Is Nothing Then
                    Return 1
                Else
                    ' Equal percentages return 0, so the relative order of tied projects is left
                    ' to the sorting routine.
                    Return x.CostPercentage.CompareTo(y.CostPercentage)
                End If
            End If
        End Function
    End Class

    ''' <summary>
    ''' Descending cost order, for example 85 before 40; Nothing arguments are still ranked first.
    ''' </summary>
    Public Class SortByProjectCostDesc
        Implements IComparer(Of Project)

        Public Function Compare(ByVal x As Project, ByVal y As Project) As Integer Implements IComparer(Of Project).Compare
            If x Is Nothing Then
                If y Is Nothing Then
                    Return 0
                Else
                    Return -1
                End If
            Else
                If y Is Nothing Then
                    Return 1
                Else
                    Return x.CostPercentage.CompareTo(y.CostPercentage) * -1
                End If
            End If
        End Function
    End Class

    ''' <summary>
    ''' Orders by HoursPercentage from smallest to largest, using the same pattern as the cost
    ''' comparer.
    ''' </summary>
    Public Class SortByProjectHoursAsc
        Implements IComparer(Of Project)

        Public Function Compare(ByVal x As Project, ByVal y As Project) As Integer Implements IComparer(Of Project).Compare
            If x Is Nothing Then
                If y Is Nothing Then
                    Return 0
                Else
                    Return -1
                End If
            Else
                If y Is Nothing Then
                    Return 1
                Else
                    Return x.HoursPercentage.CompareTo(y.HoursPercentage)
                End If
            End If
        End Function
    End Class

    ''' <summary>
    ''' Descending hours order, produced by negating the ascending comparison.
    ''' </summary>
    Public Class SortByProjectHoursDesc
        Implements IComparer(Of Project)

        Public Function Compare(ByVal x As Project, ByVal y As Project) As Integer Implements IComparer(Of Project).Compare
            If x Is Nothing Then
                If y Is Nothing Then
                    Return 0
                Else
                    Return -1
                End If
            Else
                If y Is Nothing Then
                    Return 1
                Else
                    Return x.HoursPercentage.CompareTo(y.HoursPercentage) * -1
                End If
            End If
        End Function
    End Class

    ''' <summary>
    ''' Orders by FeePercentage from smallest to largest, using the same pattern as the cost and
    ''' hours comparers.
    ''' </summary>
    Public Class SortByProjectFeeAsc
        Implements IComparer(Of Project)

        Public Function Compare(ByVal x As Project, ByVal y As Project) As Integer Implements IComparer(Of Project).Compare
            If x Is Nothing Then
                If y Is Nothing Then
                    Return 0
                Else
                    Return -1
                End If
            Else
                If y Is Nothing Then
                    Return 1
                Else
                    Return x.FeePercentage.CompareTo(y.FeePercentage)
                End If
            End If
        End Function
    End Class

    ''' <summary>
    ''' Descending fee order; only comparisons between two real projects are reversed.
    ''' </summary>
    Public Class SortByProjectFeeDesc
        Implements IComparer(Of Project)

        Public Function Compare(ByVal x As Project, ByVal y As Project) As Integer Implements IComparer(Of Project).Compare
            If x Is Nothing Then
                If y Is Nothing Then
                    Return 0
                Else
                    Return -1
                End If
            Else
                If y Is Nothing Then
                    Return 1
                Else
                    Return x.FeePercentage.CompareTo(y.FeePercentage) * -1
                End If
            End If
        End Function
    End Class

    ''' <summary>
    ''' Puts incomplete projects before completed ones and sorts each group by DisplayAs; for
    ''' example completed Alpha, open Zeta and open Beta sort as Beta, Zeta, Alpha.
    ''' </summary>
    Public Class SortByProjectCompleteAsc
        Implements IComparer(Of Project)

        Public Function Compare(ByVal x As Project, ByVal y As Project) As Integer Implements IComparer(Of Project).Compare
            If x Is Nothing Then
                If y Is Nothing Then
                    Return 0
                Else
                    Return -1
                End If
            Else
                If y Is Nothing Then
                    Return 1
                Else
                    ' Projects with the same completion state, whether both completed here or both
                    ' open in the final branch, are broken by DisplayAs, so each group comes out
                    ' ordered by name.
                    If x.Completed And y.Completed Then
                        Return x.DisplayAs.CompareTo(y.DisplayAs)
                    ElseIf x.Completed Then
                        Return 1
                    ElseIf y.Completed Then
                        Return -1
                    Else
                        Return x.DisplayAs.CompareTo(y.DisplayAs)
                    End If
                End If
            End If
        End Function
    End Class

    ''' <summary>
    ''' Puts completed projects first and reverses the name order within each group, so the Alpha,
    ''' Zeta, Beta example from the ascending comparer sorts as Alpha, Zeta, Beta.
    ''' </summary>
    Public Class SortByProjectCompleteDesc
        Implements IComparer(Of Project)

        Public Function Compare(ByVal x As Project, ByVal y As Project) As Integer Implements IComparer(Of Project).Compare
            If x Is Nothing Then
                If y Is Nothing Then
                    Return 0
                Else
                    Return -1
                End If
            Else
                If y Is Nothing Then
                    Return 1
                Else
                    ' Within one completion state the DisplayAs comparison is negated, so names
                    ' run in reverse order.
                    If x.Completed And y.Completed Then
                        Return x.DisplayAs.CompareTo(y.DisplayAs) * -1
                    ElseIf x.Completed Then
                        Return -1
                    ElseIf y.Completed Then
                        Return 1
                    Else
                        Return x.DisplayAs.CompareTo(y.DisplayAs) * -1
                    End If
                End If
            End If
        End Function
    End Class

#End Region

End Class
