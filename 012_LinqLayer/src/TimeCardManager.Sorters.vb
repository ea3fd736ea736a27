' Supplies nested IComparer(Of TimeCard) classes that let the TimeCardManager list be sorted by
' one TimeCard field, ascending or descending. Every comparer first settles Nothing references,
' then keeps cards whose TimeCardID is 0 after all other cards, and only then compares the chosen
' field. The plain classes put Nothing entries first. The classes ending in Desc put Nothing
' entries last and invert the field comparison. The zero-ID rule is the same in both directions,
' so a card with ID 0 lands at the end of the list however the user sorts.
Imports OTPETimeOff
Partial Public Class TimeCardManager
    Inherits IRefreshableList(Of TimeCard)

    ''' <summary>
    ''' Orders time cards by AccountNumberString in ascending order, keeping Nothing entries first
    ''' and zero-ID cards last.
    ''' </summary>
    Public Class SortByAcctNumber
        Implements IComparer(Of TimeCard)
        ''' <summary>
        ''' Checks run in a fixed order: Nothing references, then the zero-ID rule, then the field.
        ''' The field is read only when both cards exist and both IDs are non-zero.
        ''' </summary>
        Public Function Compare(ByVal x As TimeCard, ByVal y As TimeCard) As Integer Implements IComparer(Of TimeCard).Compare
            ' A Nothing card sorts before any real card. Two Nothing cards count as equal, so the
            ' result stays symmetric.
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
                    ' The zero-ID rule comes before the field comparison so that a card with ID 0
                    ' stays at the bottom whatever its account number holds.
                    If x.TimeCardID = 0 Or y.TimeCardID = 0 Then
                        ' For example, x.TimeCardID = 0 and y.TimeCardID = 7 returns 1, placing x
                        ' after y. Swapping them returns -1, and two zero-ID cards return 0.
                        Return If(x.TimeCardID = y.TimeCardID, 0, If(x.TimeCardID = 0, 1, -1))
                    Else
                        ' Both IDs are non-zero here, so the order comes from the string
                        ' comparison alone. Cards with equal account numbers compare as 0 and keep
                        ' no set order among themselves.
                        Return (x.AccountNumberString.CompareTo(y.AccountNumberString))
                    End If
                End If
            End If
        End Function
    End Class

    ''' <summary>
    ''' Orders time cards by ProjectDescription in ascending order, with the same Nothing-first and
    ''' zero-ID-last rules as the account comparer.
    ''' </summary>
    Public Class SortByProject
        Implements IComparer(Of TimeCard)
        Public Function Compare(ByVal x As TimeCard, ByVal y As TimeCard) As Integer Implements IComparer(Of TimeCard).Compare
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
                    ' The zero-ID test has to stay ahead of the description comparison, or cards
                    ' with ID 0 would mix in among the projects.
                    If x.TimeCardID = 0 Or y.TimeCardID = 0 Then
                        Return If(x.TimeCardID = y.TimeCardID, 0, If(x.TimeCardID = 0, 1, -1))
                    Else
                        ' The result is the description's own CompareTo value, passed through
                        ' unchanged for ascending order.
                        Return (x.ProjectDescription.CompareTo(y.ProjectDescription))
                    End If
                End If
            End If
        End Function
    End Class

    ''' <summary>
    ''' Orders time cards by EmployeeNameString in ascending order, with Nothing entries first and
    ''' zero-ID cards last.
    ''' </summary>
    Public Class SortByEmployeeName
        Implements IComparer(Of TimeCard)
        Public Function Compare(ByVal x As TimeCard, ByVal y As TimeCard) As Integer Implements IComparer(Of TimeCard).Compare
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
                    If x.TimeCardID = 0 Or y.TimeCardID = 0 Then
                        Return If(x.TimeCardID = y.TimeCardID, 0, If(x.TimeCardID = 0, 1, -1))
                    Else
                        ' Two cards for the same employee return 0, so their relative order
                        ' depends on the sort that uses this comparer.
                        Return (x.EmployeeNameString.CompareTo(y.EmployeeNameString))
                    End If
                End If
            End If
        End Function
    End Class

    ''' <summary>
    ''' Orders time cards by WorkCodeDescription in ascending order, with Nothing entries first and
    ''' zero-ID cards last.
    ''' </summary>
    Public Class SortByWorkCode
        Implements IComparer(Of TimeCard)
        Public Function Compare(ByVal x As TimeCard, ByVal y As TimeCard) As Integer Implements IComparer(Of TimeCard).Compare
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
                    If x.TimeCardID = 0 Or y.TimeCardID = 0 Then
                        Return If(x.TimeCardID = y.TimeCardID, 0, If(x.TimeCardID = 0, 1, -1))
                    Else
                        ' The work code description is compared only once both IDs are known to be
                        ' non-zero.
                        Return (x.WorkCodeDescription.CompareTo(y.WorkCodeDescription))
                    End If
                End If
            End If
        End Function
    End Class

    ''' <summary>
    ''' Orders time cards by WorkCodeGroupDescriptionSort in ascending order. It compares that
    ''' sort-specific property, not a display description.
    ''' </summary>
    Public Class SortByWorkCodeGroup
        Implements IComparer(Of TimeCard)
        Public Function Compare(ByVal x As TimeCard, ByVal y As TimeCard) As Integer Implements IComparer(Of TimeCard).Compare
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
                    If x.TimeCardID = 0 Or y.TimeCardID = 0 Then
                        Return If(x.TimeCardID = y.TimeCardID, 0, If(x.TimeCardID = 0, 1, -1))
                    Else
                        ' The result of this property's CompareTo is returned as is, so its
                        ' ordering decides the position of every card with a non-zero ID.
                        Return (x.WorkCodeGroupDescriptionSort.CompareTo(y.WorkCodeGroupDescriptionSort))
                    End If
                End If
            End If
        End Function
    End Class

    ''' <summary>
    ''' Orders time cards by ExpenseMileageAmount2 in ascending order, with Nothing entries first
    ''' and zero-ID cards last.
    ''' </summary>
    Public Class SortByExpMilAmount
        Implements IComparer(Of TimeCard)

        Public Function Compare(ByVal x As TimeCard, ByVal y As TimeCard) As Integer Implements IComparer(Of TimeCard).Compare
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
                    If x.TimeCardID = 0 Or y.TimeCardID = 0 Then
                        Return If(x.TimeCardID = y.TimeCardID, 0, If(x.TimeCardID = 0, 1, -1))
                    Else
                        ' Smaller amounts come first. For example, 12.5 against 40 gives a
                        ' negative result, so the 12.5 card sorts ahead.
                        Return (x.ExpenseMileageAmount2.CompareTo(y.ExpenseMileageAmount2))
                    End If
                End If
            End If
        End Function
    End Class
    ''' <summary>
    ''' Orders time cards by the nullable EndTime in ascending order. Cards without an end time go
    ''' before those with one, and TimeCardID breaks ties, so equal times still get a fixed order.
    ''' </summary>
    Public Class SortByEndTime
        Implements IComparer(Of TimeCard)
        Public Function Compare(ByVal x As TimeCard, ByVal y As TimeCard) As Integer Implements IComparer(Of TimeCard).Compare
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
                    If x.TimeCardID = 0 Or y.TimeCardID = 0 Then
                        Return If(x.TimeCardID = y.TimeCardID, 0, If(x.TimeCardID = 0, 1, -1))
                    Else
                        ' EndTime is tested with IsNot Nothing before .Value is read, because
                        ' reading Value of an empty nullable would fail.
                        If x.EndTime IsNot Nothing Then
                            If y.EndTime IsNot Nothing Then
                                If x.TimeCardID = 0 Then
                                    Return 1
                                ElseIf y.TimeCardID = 0 Then
                                    Return -1
                                ElseIf x.EndTime.Value = y.EndTime.Value Then
                                    Return (x.TimeCardID.CompareTo(y.TimeCardID))
                                Else
                                    ' Different end times give the earlier time first.
                                    Return (x.EndTime.Value.CompareTo(y.EndTime.Value))
                                End If

                            Else
                                ' x has an end time and y does not, so x sorts after y. Cards
                                ' without an end time come first.
                                Return 1
                            End If
                        Else
                            If y.EndTime IsNot Nothing Then
                                ' This mirrors the case above: y has an end time and x does not,
                                ' so x goes first.
                                Return -1
                            Else
                                ' When neither card has an end time, cards with positive IDs are
                                ' ordered by ID. A card with a positive ID goes after one whose ID
                                ' is not positive, and two non-positive IDs compare as equal.
                                If x.TimeCardID > 0 AndAlso y.TimeCardID > 0 Then
                                    Return (x.TimeCardID.CompareTo(y.TimeCardID))
                                ElseIf x.TimeCardID > 0 Then
                                    Return 1
                                ElseIf y.TimeCardID > 0 Then
                                    Return -1
                                Else
                                    Return 0
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End Function
    End Class
    ''' <summary>
    ''' Orders time cards by AssignmentDescription in ascending order, with Nothing entries first
    ''' and zero-ID cards last.
    ''' </summary>
    Public Class SortByAssignment
        Implements IComparer(Of TimeCard)
        Public Function Compare(ByVal x As TimeCard, ByVal y As TimeCard) As Integer Implements IComparer(Of TimeCard).Compare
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
                    If x.TimeCardID = 0 Or y.TimeCardID = 0 Then
                        Return If(x.TimeCardID = y.TimeCardID, 0, If(x.TimeCardID = 0, 1, -1))
                    Else
                        ' Cards with the same assignment return 0 and get no further tie-break.
                        Return (x.AssignmentDescription.CompareTo(y.AssignmentDescription))
                    End If
                End If
            End If
        End Function
    End Class
    ''' <summary>
    ''' Orders time cards by the Note text in ascending order, with Nothing entries first and
    ''' zero-ID cards last.
    ''' </summary>
    Public Class SortByNote
        Implements IComparer(Of TimeCard)
        Public Function Compare(ByVal x As TimeCard, ByVal y As TimeCard) As Integer Implements IComparer(Of TimeCard).Compare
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
                    If x.TimeCardID = 0 Or y.TimeCardID = 0 Then
                        Return If(x.TimeCardID = y.TimeCardID, 0, If(x.TimeCardID = 0, 1, -1))
                    Else
                        ' The note is compared with its own CompareTo, and the result is returned
                        ' without change.
                        Return (x.Note.CompareTo(y.Note))
                    End If
                End If
            End If
        End Function
    End Class
    ''' <summary>
    ''' Orders time cards by TotalTime in ascending order, with Nothing entries first and zero-ID
    ''' cards last.
    ''' </summary>
    Public Class SortByTotalTime
        Implements IComparer(Of TimeCard)
        Public Function Compare(ByVal x As TimeCard, ByVal y As TimeCard) As Integer Implements IComparer(Of TimeCard).Compare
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
                    If x.TimeCardID = 0 Or y.TimeCardID = 0 Then
                        Return If(x.TimeCardID = y.TimeCardID, 0, If(x.TimeCardID = 0, 1, -1))
                    Else
                        ' Shorter totals come first. A card with a TotalTime of 1.5 sorts ahead of
                        ' one with 8 under this comparison.
                        Return (x.TotalTime.CompareTo(y.TotalTime))
                    End If
                End If
            End If
        End Function
    End Class
    ''' <summary>
    ''' Orders time cards by BillableTime in ascending order, with Nothing entries first and zero-ID
    ''' cards last.
    ''' </summary>
    Public Class SortByBillableTime
        Implements IComparer(Of TimeCard)
        Public Function Compare(ByVal x As TimeCard, ByVal y As TimeCard) As Integer Implements IComparer(Of TimeCard).Compare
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
                    If x.TimeCardID = 0 Or y.TimeCardID = 0 Then
                        Return If(x.TimeCardID = y.TimeCardID, 0, If(x.TimeCardID = 0, 1, -1))
                    Else
                        ' The ordering is whatever BillableTime's CompareTo defines, applied only
                        ' to cards with non-zero IDs.
                        Return (x.BillableTime.CompareTo(y.BillableTime))
                    End If
                End If
            End If
        End Function
    End Class
    ''' <summary>
    ''' Orders time cards by BillableRate in ascending order, with Nothing entries first and zero-ID
    ''' cards last.
    ''' </summary>
    Public Class SortByBillableRate
        Implements IComparer(Of TimeCard)
        Public Function Compare(ByVal x As TimeCard, ByVal y As TimeCard) As Integer Implements IComparer(Of TimeCard).Compare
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
                    If x.TimeCardID = 0 Or y.TimeCardID = 0 Then
                        Return If(x.TimeCardID = y.TimeCardID, 0, If(x.TimeCardID = 0, 1, -1))
                    Else
                        ' A lower rate sorts ahead of a higher one, and equal rates return 0.
                        Return (x.BillableRate.CompareTo(y.BillableRate))
                    End If
                End If
            End If
        End Function
    End Class
    ''' <summary>
    ''' Orders time cards by the Billable value in ascending order, with Nothing entries first and
    ''' zero-ID cards last.
    ''' </summary>
    Public Class SortByBillable
        Implements IComparer(Of TimeCard)
        Public Function Compare(ByVal x As TimeCard, ByVal y As TimeCard) As Integer Implements IComparer(Of TimeCard).Compare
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
                    If x.TimeCardID = 0 Or y.TimeCardID = 0 Then
                        Return If(x.TimeCardID = y.TimeCardID, 0, If(x.TimeCardID = 0, 1, -1))
                    Else
                        ' The order between billable and non-billable cards comes from the
                        ' Billable value's own CompareTo.
                        Return (x.Billable.CompareTo(y.Billable))
                    End If
                End If
            End If
        End Function
    End Class
    ''' <summary>
    ''' Orders time cards by StartTime, newest first. Nothing entries go last, zero-ID cards also go
    ''' last, and cards without a start time follow those that have one.
    ''' </summary>
    Public Class SortByDateTimeDesc
        Implements IComparer(Of TimeCard)
        Public Function Compare(ByVal x As TimeCard, ByVal y As TimeCard) As Integer Implements IComparer(Of TimeCard).Compare
            ' In the descending comparers the Nothing handling is inverted: a Nothing x returns 1,
            ' so Nothing entries end up at the bottom rather than the top.
            If x Is Nothing Then
                If y Is Nothing Then
                    Return 0
                Else
                    Return 1
                End If
            Else
                If y Is Nothing Then
                    Return -1
                Else
                    ' The zero-ID rule is not inverted, so cards with ID 0 still go last in
                    ' descending order.
                    If x.TimeCardID = 0 Or y.TimeCardID = 0 Then
                        Return If(x.TimeCardID = y.TimeCardID, 0, If(x.TimeCardID = 0, 1, -1))
                    Else
                        ' StartTime is nullable, and .Value is read only after both sides are
                        ' known to hold a value.
                        If x.StartTime IsNot Nothing Then
                            If y.StartTime IsNot Nothing Then
                                ' Negating the comparison gives newest first. For example, x at
                                ' 09:00 against y at 10:00 compares as negative, and multiplying
                                ' by -1 gives a positive result, so x sorts after y.
                                Return (x.StartTime.Value.CompareTo(y.StartTime.Value) * -1)
                            Else
                                ' x has a start time and y does not, so x goes first. Cards
                                ' missing a start time fall below dated ones.
                                Return -1
                            End If
                        Else
                            If y.StartTime IsNot Nothing Then
                                Return 1
                            Else
                                ' Two cards without a start time compare as equal, with no ID
                                ' tie-break, unlike the end-time comparers.
                                Return 0
                            End If
                        End If
                    End If
                End If
            End If
        End Function
    End Class
    ''' <summary>
    ''' Orders time cards by TimeCardDate, latest date first, with Nothing entries and zero-ID cards
    ''' last.
    ''' </summary>
    Public Class SortByDateDesc
        Implements IComparer(Of TimeCard)
        Public Function Compare(ByVal x As TimeCard, ByVal y As TimeCard) As Integer Implements IComparer(Of TimeCard).Compare
            If x Is Nothing Then
                If y Is Nothing Then
                    Return 0
                Else
                    Return 1
                End If
            Else
                If y Is Nothing Then
                    Return -1
                Else
                    If x.TimeCardID = 0 Or y.TimeCardID = 0 Then
                        Return If(x.TimeCardID = y.TimeCardID, 0, If(x.TimeCardID = 0, 1, -1))
                    Else
                        ' Multiplying by -1 flips the order. A card dated later than another gets
                        ' a negative result and sorts ahead of it.
                        Return (x.TimeCardDate.CompareTo(y.TimeCardDate) * -1)
                    End If
                End If
            End If
        End Function
    End Class
    ''' <summary>
    ''' Orders time cards by ContactNameString in descending order, with Nothing entries and zero-ID
    ''' cards last.
    ''' </summary>
    Public Class SortByContactNameDesc
        Implements IComparer(Of TimeCard)
        Public Function Compare(ByVal x As TimeCard, ByVal y As TimeCard) As Integer Implements IComparer(Of TimeCard).Compare
            If x Is Nothing Then
                If y Is Nothing Then
                    Return 0
                Else
                    Return 1
                End If
            Else
                If y Is Nothing Then
                    Return -1
                Else
                    If x.TimeCardID = 0 Or y.TimeCardID = 0 Then
                        Return If(x.TimeCardID = y.TimeCardID, 0, If(x.TimeCardID = 0, 1, -1))
                    Else
                        ' Negating the string comparison puts names that compare higher ahead of
                        ' those that compare lower.
                        Return (x.ContactNameString.CompareTo(y.ContactNameString) * -1)
                    End If
                End If
            End If
        End Function
    End Class
    ''' <summary>
    ''' Orders time cards by AccountNumberString in descending order. It is the reverse of
    ''' SortByAcctNumber for cards with non-zero IDs, but the Nothing placement is inverted as well.
    ''' </summary>
    Public Class SortByAcctNumberDesc
        Implements IComparer(Of TimeCard)
        Public Function Compare(ByVal x As TimeCard, ByVal y As TimeCard) As Integer Implements IComparer(Of TimeCard).Compare
            If x Is Nothing Then
                If y Is Nothing Then
                    Return 0
                Else
                    Return 1
                End If
            Else
                If y Is Nothing Then
                    Return -1
                Else
                    If x.TimeCardID = 0 Or y.TimeCardID = 0 Then
                        Return If(x.TimeCardID = y.TimeCardID, 0, If(x.TimeCardID = 0, 1, -1))
                    Else
                        ' Only the field result is negated. The zero-ID rule above still keeps
                        ' placeholder cards at the end.
                        Return (x.AccountNumberString.CompareTo(y.AccountNumberString) * -1)
                    End If
                End If
            End If
        End Function
    End Class

    ''' <summary>
    ''' Orders time cards by ProjectDescription in descending order, with Nothing entries and
    ''' zero-ID cards last.
    ''' </summary>
    Public Class SortByProjectDesc
        Implements IComparer(Of TimeCard)
        Public Function Compare(ByVal x As TimeCard, ByVal y As TimeCard) As Integer Implements IComparer(Of TimeCard).Compare
            If x Is Nothing Then
                If y Is Nothing Then
                    Return 0
                Else
                    Return 1
                End If
            Else
                If y Is Nothing Then
                    Return -1
                Else
                    If x.TimeCardID = 0 Or y.TimeCardID = 0 Then
                        Return If(x.TimeCardID = y.TimeCardID, 0, If(x.TimeCardID = 0, 1, -1))
                    Else
                        ' Multiplying by -1 gives the reverse of the ascending project comparer
                        ' for cards with non-zero IDs.
                        Return (x.ProjectDescription.CompareTo(y.ProjectDescription) * -1)
                    End If
                End If
            End If
        End Function
    End Class

    ''' <summary>
    ''' Orders time cards by EmployeeNameString in descending order, with Nothing entries and
    ''' zero-ID cards last.
    ''' </summary>
    Public Class SortByEmployeeNameDesc
        Implements IComparer(Of TimeCard)
        Public Function Compare(ByVal x As TimeCard, ByVal y As TimeCard) As Integer Implements IComparer(Of TimeCard).Compare
            If x Is Nothing Then
                If y Is Nothing Then
                    Return 0
                Else
                    Return 1
                End If
            Else
                If y Is Nothing Then
                    Return -1
                Else
                    If x.TimeCardID = 0 Or y.TimeCardID = 0 Then
                        Return If(x.TimeCardID = y.TimeCardID, 0, If(x.TimeCardID = 0, 1, -1))
                    Else
                        ' Equal names still give 0 after negation, so same-employee cards keep no
                        ' set order.
                        Return (x.EmployeeNameString.CompareTo(y.EmployeeNameString) * -1)
                    End If
                End If
            End If
        End Function
    End Class

    ''' <summary>
    ''' Orders time cards by WorkCodeDescription in descending order, with Nothing entries and
    ''' zero-ID cards last.
    ''' </summary>
    Public Class SortByWorkCodeDesc
        Implements IComparer(Of TimeCard)
        Public Function Compare(ByVal x As TimeCard, ByVal y As TimeCard) As Integer Implements IComparer(Of TimeCard).Compare
            If x Is Nothing Then
                If y Is Nothing Then
                    Return 0
                Else
                    Return 1
                End If
            Else
                If y Is Nothing Then
                    Return -1
                Else
                    If x.TimeCardID = 0 Or y.TimeCardID = 0 Then
                        Return If(x.TimeCardID = y.TimeCardID, 0, If(x.TimeCardID = 0, 1, -1))
                    Else
                        ' The descending order comes from negating the ascending string
                        ' comparison.
                        Return (x.WorkCodeDescription.CompareTo(y.WorkCodeDescription) * -1)
                    End If
                End If
            End If
        End Function
    End Class

    ''' <summary>
    ''' Orders time cards by WorkCodeGroupDescriptionSort in descending order, with Nothing entries
    ''' and zero-ID cards last.
    ''' </summary>
    Public Class SortByWorkCodeGroupDesc
        Implements IComparer(Of TimeCard)
        Public Function Compare(ByVal x As TimeCard, ByVal y As TimeCard) As Integer Implements IComparer(Of TimeCard).Compare
            If x Is Nothing Then
                If y Is Nothing Then
                    Return 0
                Else
                    Return 1
                End If
            Else
                If y Is Nothing Then
                    Return -1
                Else
                    If x.TimeCardID = 0 Or y.TimeCardID = 0 Then
                        Return If(x.TimeCardID = y.TimeCardID, 0, If(x.TimeCardID = 0, 1, -1))
                    Else
                        ' This is the negated comparison of the same sort-specific property used
                        ' by the ascending group comparer.
                        Return (x.WorkCodeGroupDescriptionSort.CompareTo(y.WorkCodeGroupDescriptionSort) * -1)
                    End If
                End If
            End If
        End Function
    End Class

    ''' <summary>
    ''' Orders time cards by ExpenseMileageAmount2, largest first, with Nothing entries and zero-ID
    ''' cards last.
    ''' </summary>
    Public Class SortByExpMilAmountDesc
        Implements IComparer(Of TimeCard)

        Public Function Compare(ByVal x As TimeCard, ByVal y As TimeCard) As Integer Implements IComparer(Of TimeCard).Compare
            If x Is Nothing Then
                If y Is Nothing Then
                    Return 0
                Else
                    Return 1
                End If
            Else
                If y Is Nothing Then
                    Return -1
                Else
                    If x.TimeCardID = 0 Or y.TimeCardID = 0 Then
                        Return If(x.TimeCardID = y.TimeCardID, 0, If(x.TimeCardID = 0, 1, -1))
                    Else
                        ' The arguments are swapped rather than multiplied by -1, which reverses
                        ' the order the same way. For example, x = 12.5 and y = 40 compares 40
                        ' with 12.5, gives a positive result, and places x after y.
                        Return y.ExpenseMileageAmount2.CompareTo(x.ExpenseMileageAmount2)
                    End If
                End If
            End If
        End Function
    End Class

    ''' <summary>
    ''' Orders time cards by EndTime, latest first. Cards with an end time come before those
    ''' without, and ties are broken by TimeCardID in descending order.
    ''' </summary>
    Public Class SortByEndTimeDesc
        Implements IComparer(Of TimeCard)
        Public Function Compare(ByVal x As TimeCard, ByVal y As TimeCard) As Integer Implements IComparer(Of TimeCard).Compare
            If x Is Nothing Then
                If y Is Nothing Then
                    Return 0
                Else
                    Return 1
                End If
            Else
                If y Is Nothing Then
                    Return -1
                Else
                    If x.TimeCardID = 0 Or y.TimeCardID = 0 Then
                        Return If(x.TimeCardID = y.TimeCardID, 0, If(x.TimeCardID = 0, 1, -1))
                    Else
                        ' As in the ascending version, .Value is read only once both nullable end
                        ' times are known to hold a value.
                        If x.EndTime IsNot Nothing Then
                            If y.EndTime IsNot Nothing Then
                                If x.TimeCardID = 0 Then
                                    Return 1
                                ElseIf y.TimeCardID = 0 Then
                                    Return -1
                                ElseIf x.EndTime.Value = y.EndTime.Value Then
                                    ' With equal end times, the higher ID comes first. For
                                    ' example, IDs 3 and 9 give -1 times a negative value, which
                                    ' is positive, so card 3 sorts after card 9.
                                    Return ((-1 * x.TimeCardID.CompareTo(y.TimeCardID)))
                                Else
                                    ' Different end times are negated so that the later time sorts
                                    ' ahead.
                                    Return (-1 * x.EndTime.Value.CompareTo(y.EndTime.Value))
                                End If
                            Else
                                ' x has an end time and y does not, so x goes first. Cards missing
                                ' an end time sink below dated ones here.
                                Return -1
                            End If
                        Else
                            If y.EndTime IsNot Nothing Then
                                ' y has an end time and x does not, so x sorts after y.
                                Return 1
                            Else
                                ' With no end time on either card, positive IDs are ordered
                                ' highest first. A card with a positive ID goes ahead of one whose
                                ' ID is not positive.
                                If x.TimeCardID > 0 AndAlso y.TimeCardID > 0 Then
                                    Return ((-1 * x.TimeCardID.CompareTo(y.TimeCardID)))
                                ElseIf x.TimeCardID > 0 Then
                                    Return -1
                                ElseIf y.TimeCardID > 0 Then
                                    Return 1
                                Else
                                    Return 0
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End Function
    End Class

    ''' <summary>
    ''' Orders time cards by AssignmentDescription in descending order, with Nothing entries and
    ''' zero-ID cards last.
    ''' </summary>
    Public Class SortByAssignmentDesc
        Implements IComparer(Of TimeCard)
        Public Function Compare(ByVal x As TimeCard, ByVal y As TimeCard) As Integer Implements IComparer(Of TimeCard).Compare
            If x Is Nothing Then
                If y Is Nothing Then
                    Return 0
                Else
                    Return 1
                End If
            Else
                If y Is Nothing Then
                    Return -1
                Else
                    If x.TimeCardID = 0 Or y.TimeCardID = 0 Then
                        Return If(x.TimeCardID = y.TimeCardID, 0, If(x.TimeCardID = 0, 1, -1))
                    Else
                        ' Calling CompareTo on y with x as the argument reverses the ascending
                        ' assignment order without a multiplication.
                        Return (y.AssignmentDescription.CompareTo(x.AssignmentDescription))
                    End If
                End If
            End If
        End Function
    End Class

    ''' <summary>
    ''' Orders time cards by the Note text in descending order, with Nothing entries and zero-ID
    ''' cards last.
    ''' </summary>
    Public Class SortByNoteDesc
        Implements IComparer(Of TimeCard)
        Public Function Compare(ByVal x As TimeCard, ByVal y As TimeCard) As Integer Implements IComparer(Of TimeCard).Compare
            If x Is Nothing Then
                If y Is Nothing Then
                    Return 0
                Else
                    Return 1
                End If
            Else
                If y Is Nothing Then
                    Return -1
                Else
                    If x.TimeCardID = 0 Or y.TimeCardID = 0 Then
                        Return If(x.TimeCardID = y.TimeCardID, 0, If(x.TimeCardID = 0, 1, -1))
                    Else
                        ' The swapped arguments make notes that compare higher sort first.
                        Return (y.Note.CompareTo(x.Note))
                    End If
                End If
            End If
        End Function
    End Class

    ''' <summary>
    ''' Orders time cards by TotalTime, largest first, with Nothing entries and zero-ID cards last.
    ''' </summary>
    Public Class SortByTotalTimeDesc
        Implements IComparer(Of TimeCard)
        Public Function Compare(ByVal x As TimeCard, ByVal y As TimeCard) As Integer Implements IComparer(Of TimeCard).Compare
            If x Is Nothing Then
                If y Is Nothing Then
                    Return 0
                Else
                    Return 1
                End If
            Else
                If y Is Nothing Then
                    Return -1
                Else
                    If x.TimeCardID = 0 Or y.TimeCardID = 0 Then
                        Return If(x.TimeCardID = y.TimeCardID, 0, If(x.TimeCardID = 0, 1, -1))
                    Else
                        ' For example, totals of 8 for x and 1.5 for y compare 1.5 with 8, which
                        ' is negative, so the 8 card leads.
                        Return (y.TotalTime.CompareTo(x.TotalTime))
                    End If
                End If
            End If
        End Function
    End Class

    ''' <summary>
    ''' Orders time cards by BillableTime, largest first, with Nothing entries and zero-ID cards
    ''' last.
    ''' </summary>
    Public Class SortByBillableTimeDesc
        Implements IComparer(Of TimeCard)
        Public Function Compare(ByVal x As TimeCard, ByVal y As TimeCard) As Integer Implements IComparer(Of TimeCard).Compare
            If x Is Nothing Then
                If y Is Nothing Then
                    Return 0
                Else
                    Return 1
                End If
            Else
                If y Is Nothing Then
                    Return -1
                Else
                    If x.TimeCardID = 0 Or y.TimeCardID = 0 Then
                        Return If(x.TimeCardID = y.TimeCardID, 0, If(x.TimeCardID = 0, 1, -1))
                    Else
                        ' The swapped comparison reverses the ascending billable-time order for
                        ' cards with non-zero IDs.
                        Return (y.BillableTime.CompareTo(x.BillableTime))
                    End If
                End If
            End If
        End Function
    End Class

    ''' <summary>
    ''' Orders time cards by BillableRate, highest first, with Nothing entries and zero-ID cards
    ''' last.
    ''' </summary>
    Public Class SortByBillableRateDesc
        Implements IComparer(Of TimeCard)
        Public Function Compare(ByVal x As TimeCard, ByVal y As TimeCard) As Integer Implements IComparer(Of TimeCard).Compare
            If x Is Nothing Then
                If y Is Nothing Then
                    Return 0
                Else
                    Return 1
                End If
            Else
                If y Is Nothing Then
                    Return -1
                Else
                    If x.TimeCardID = 0 Or y.TimeCardID = 0 Then
                        Return If(x.TimeCardID = y.TimeCardID, 0, If(x.TimeCardID = 0, 1, -1))
                    Else
                        ' Higher rates sort ahead, and equal rates return 0 with no tie-break.
                        Return (y.BillableRate.CompareTo(x.BillableRate))
                    End If
                End If
            End If
        End Function
    End Class

    ''' <summary>
    ''' Orders time cards by the Billable value in descending order, with Nothing entries and
    ''' zero-ID cards last.
    ''' </summary>
    Public Class SortByBillableDesc
        Implements IComparer(Of TimeCard)
        Public Function Compare(ByVal x As TimeCard, ByVal y As TimeCard) As Integer Implements IComparer(Of TimeCard).Compare
            If x Is Nothing Then
                If y Is Nothing Then
                    Return 0
                Else
                    Return 1
                End If
            Else
                If y Is Nothing Then
                    Return -1
                Else
                    If x.TimeCardID = 0 Or y.TimeCardID = 0 Then
                        Return If(x.TimeCardID = y.TimeCardID, 0, If(x.TimeCardID = 0, 1, -1))
                    Else
                        ' Swapping the arguments reverses whatever order the Billable value's
                        ' CompareTo defines, so the group that sorted last in ascending order now
                        ' comes first.
                        Return (y.Billable.CompareTo(x.Billable))
                    End If
                End If
            End If
        End Function
    End Class
End Class
