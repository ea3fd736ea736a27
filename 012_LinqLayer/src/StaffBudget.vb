''' <summary>
''' Wraps a StaffBudgetRow and keeps its fields consistent while they are edited: cost and hours are
''' linked through the employee's rate, the setters keep billable hours from exceeding hours, and
''' begin is kept from passing a set end. Setters write through only on a real change, set
''' HasChanged, and may raise DateChanged or Cleared. 1/1/0001 stands for no date.
''' </summary>
Public Class StaffBudget

    Public Delegate Sub BudgetChangedEventHandler(ByVal item As StaffBudget)

    Public Event DateChanged As BudgetChangedEventHandler
    Public Event Cleared As BudgetChangedEventHandler

    Public Property StaffBudgetRow As StaffBudgetRow
    Public Property HasChanged As Boolean

    Public Property BeginDate As Date
        Get
            Return nz(StaffBudgetRow.BeginDate, New Date(1, 1, 1))
        End Get
        Set(value As Date)
            value = value.Date
            ' Clamps to the end date only when one exists, because 1/1/0001 means there is no end.
            If value > EndDate AndAlso EndDate <> #1/1/0001# Then
                value = EndDate
            End If
            If value <> BeginDate Then
                StaffBudgetRow.BeginDate = value
                HasChanged = True
                RaiseEvent DateChanged(Me)
            End If
        End Set
    End Property
    Public Property EndDate As Date
        Get
            Return nz(StaffBudgetRow.EndDate, New Date(1, 1, 1))
        End Get
        Set(ByVal value As Date)
            value = value.Date
            ' The end is never stored earlier than the start, unless it is 1/1/0001 for no end date.
            If value < BeginDate AndAlso value <> #1/1/0001# Then
                value = BeginDate
            End If
            If value <> EndDate Then
                ' No end date is stored as Nothing in the row, not as 1/1/0001.
                StaffBudgetRow.EndDate = If(value = #1/1/0001#, Nothing, CType(value, Date?))
                HasChanged = True
                RaiseEvent DateChanged(Me)
            End If
        End Set
    End Property
    Public Property Cost As Double
        Get
            Return Math.Round(nz(StaffBudgetRow.Cost, 0.0), 2, MidpointRounding.AwayFromZero)
        End Get
        Set(ByVal value As Double)
            value = Math.Round(value, 2, MidpointRounding.AwayFromZero)
            If value <> Cost Then
                StaffBudgetRow.Cost = value
                HasChanged = True
                If Cost <> 0.0 AndAlso Rate <> 0.0 Then
                    ' Hours follow the new cost: at rate 50, a cost of 200 gives 1 / 50 * 200 = 4
                    ' hours. At rate 0 the hours are left alone.
                    StaffBudgetRow.Hours = 1 / Rate * Cost
                ElseIf Cost = 0.0 AndAlso Rate <> 0.0 Then
                    RaiseEvent Cleared(Me)
                End If
            End If
        End Set
    End Property
    Public Property Hours As Double
        Get
            Return nz(StaffBudgetRow.Hours, 0.0)
        End Get
        Set(ByVal value As Double)
            If value <> Hours Then
                StaffBudgetRow.Hours = value
                ' Cost follows hours at the current rate, so 3 hours at rate 50 gives 150.
                StaffBudgetRow.Cost = Rate * value
                HasChanged = True
                ' Writes the row directly, so the BillableHours setter is not re-entered.
                If BillableHours > Hours Then StaffBudgetRow.BillableHours = Hours
                If Hours = 0.0 Then
                    RaiseEvent Cleared(Me)
                End If
            End If
        End Set
    End Property
    Public Property BillableHours As Double
        Get
            Return nz(StaffBudgetRow.BillableHours, 0.0)
        End Get
        Set(ByVal value As Double)
            If value <> BillableHours Then
                StaffBudgetRow.BillableHours = value
                HasChanged = True
                If BillableHours > Hours Then
                    ' Goes through the Hours setter, so raising billable to 5 while hours are 3
                    ' sets hours to 5 and cost to 5 × rate.
                    Hours = BillableHours
                End If
            End If
        End Set
    End Property
    Public ReadOnly Property BudgetID As Integer
        Get
            Return StaffBudgetRow.BudgetID
        End Get
    End Property
    Public Property EmployeeID As Integer
        Get
            Return CInt(nz(StaffBudgetRow.EmployeeID, 0))
        End Get
        Set(ByVal value As Integer)
            If value <> EmployeeID Then
                StaffBudgetRow.EmployeeID = value
                HasChanged = True
                EmployeeBurden = Nothing
            End If
        End Set
    End Property
    Private EmployeeBurden As Double? = Nothing
    Public Property Rate As Double
        Get
            ' Loaded once from the employee's burden, with 0 when none is found, and cached until
            ' EmployeeID changes or Rate is set.
            If Not EmployeeBurden.HasValue Then EmployeeBurden = Convert.ToDouble(nz(DLookup("fldEmployeeBurden", "tblEmployees", "fldEmployeeID = " & EmployeeID), 0.0))
            Return EmployeeBurden.Value
        End Get
        Set(ByVal value As Double)
            If value <> Rate Then
                ' The override lives only in this object and is never written to the row.
                EmployeeBurden = value
                If Hours <> 0.0 Then
                    StaffBudgetRow.Cost = value * Hours
                    HasChanged = True
                End If
            End If
        End Set
    End Property

    Public Sub New()
        StaffBudgetRow = New StaffBudgetRow
    End Sub
    Public Sub New(data As StaffBudgetRow)
        StaffBudgetRow = data
    End Sub
    Public Sub CopyTo(ByVal b As StaffBudget)
        b.EmployeeID = EmployeeID
        ' The dates are set in an order that avoids clamping against b's old values. If our begin
        ' lies after b's current end, setting begin first would pull it back to that end, so end
        ' goes first. Otherwise begin goes first, so the new end is not raised to b's old begin.
        If BeginDate > b.EndDate AndAlso b.EndDate <> #1/1/0001# Then
            b.EndDate = EndDate
            b.BeginDate = BeginDate
        Else
            b.BeginDate = BeginDate
            b.EndDate = EndDate
        End If
        ' EmployeeID was copied first so that b uses the new employee's rate. Each of these three
        ' setters may recompute the others from that rate, so b's final figures need not equal
        ' ours.
        b.Cost = Cost
        b.Hours = Hours
        b.BillableHours = BillableHours
    End Sub
End Class
