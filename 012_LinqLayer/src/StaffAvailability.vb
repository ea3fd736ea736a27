' Wraps one StaffAvailabilityTable row as a ManagedDTO and presents its nullable columns as plain
' values through GetValueOrDefault. A setter writes the row and raises HasChanged only when the
' new value differs from the current getter result. The parameterless constructor starts on a
' fresh row flagged as changed. The row constructor wraps an existing row and clears the flag.
' Adding, removing or replacing entries in Exceptions also flags the object, and Identity returns
' the row's AvailabilityID.
Partial Public Class StaffAvailability
    Inherits ManagedDTO

    ''' <summary>
    ''' Only changes to the collection itself reach OnCollectionChanged; editing a property of an
    ''' exception already in it does not flag this object.
    ''' </summary>
    Private _Exceptions As ObjectModel.ObservableCollection(Of StaffAvailabilityException)
    ''' <summary>
    ''' The initializer gives the parameterless constructor a fresh row; the row constructor
    ''' replaces it.
    ''' </summary>
    Private source As New StaffAvailabilityTable

    Public Sub New()
        HasChanged = True
        _Exceptions = New ObjectModel.ObservableCollection(Of StaffAvailabilityException)
        AddHandler _Exceptions.CollectionChanged, AddressOf OnCollectionChanged
    End Sub
    Public Sub New(ByVal source As StaffAvailabilityTable)
        ' Me.New creates the collection and its handler first. HasChanged is then reset to False,
        ' because wrapping a loaded row is not an edit.
        Me.New()
        Me.source = source
        HasChanged = False
    End Sub

    Public ReadOnly Property TableSource() As StaffAvailabilityTable
        Get
            Return source
        End Get
    End Property

    Public Property AvailabilityID() As Integer
        Get
            Return source.AvailabilityID
        End Get
        Set(ByVal value As Integer)
            ' The key comes from the row and can only be read; assigning it always throws.
            Throw New NotSupportedException("StaffAvailability.AvailabilityID is read-only.")
        End Set
    End Property

    Public Property DayOfMonth() As Integer
        Get
            Return source.DayOfMonth.GetValueOrDefault
        End Get
        Set(ByVal value As Integer)
            ' A null column reads as 0, so setting 0 on a null DayOfMonth compares equal and
            ' leaves the column null and the flag unchanged.
            If value <> Me.DayOfMonth Then
                source.DayOfMonth = value
                HasChanged = True
            End If
        End Set
    End Property

    ''' <summary>
    ''' Each day is its own bit, so days combine with Or; for example Monday Or Wednesday = 2 + 8 =
    ''' 10.
    ''' </summary>
    <Flags()>
    Public Enum DaysOfWeek
        Sunday = 1
        Monday = 2
        Tuesday = 4
        Wednesday = 8
        Thursday = 16
        Friday = 32
        Saturday = 64
    End Enum

    Public Property DayOfWeekMask() As DaysOfWeek
        Get
            Return source.DayOfWeekMask.GetValueOrDefault
        End Get
        Set(ByVal value As DaysOfWeek)
            If value <> Me.DayOfWeekMask Then
                source.DayOfWeekMask = value
                HasChanged = True
            End If
        End Set
    End Property

    Public Property Duration() As Integer
        Get
            Return source.Duration.GetValueOrDefault
        End Get
        Set(ByVal value As Integer)
            If value <> Me.Duration Then
                source.Duration = value
                HasChanged = True
            End If
        End Set
    End Property

    Public Property EmployeeID() As Integer
        Get
            Return source.EmployeeID.GetValueOrDefault
        End Get
        Set(ByVal value As Integer)
            If value <> Me.EmployeeID Then
                source.EmployeeID = value
                HasChanged = True
            End If
        End Set
    End Property

    Public Property Instance() As Integer
        Get
            Return source.Instance.GetValueOrDefault
        End Get
        Set(ByVal value As Integer)
            If value <> Me.Instance Then
                source.Instance = value
                HasChanged = True
            End If
        End Set
    End Property

    Public Property Interval() As Integer
        Get
            Return source.Interval.GetValueOrDefault
        End Get
        Set(ByVal value As Integer)
            If value <> Me.Interval Then
                source.Interval = value
                HasChanged = True
            End If
        End Set
    End Property

    Public Property MonthOfYear() As Integer
        Get
            Return source.MonthOfYear.GetValueOrDefault
        End Get
        Set(ByVal value As Integer)
            If value <> Me.MonthOfYear Then
                source.MonthOfYear = value
                HasChanged = True
            End If
        End Set
    End Property

    Public Property PatternEndDate() As Date?
        Get
            Return source.PatternEndDate
        End Get
        Set(ByVal value As Date?)
            ' Comparing HasValue as well as the value keeps null distinct from a real date. For
            ' example, null to Date.MinValue counts as a change, while null to Nothing does not.
            If value.HasValue <> Me.PatternEndDate.HasValue OrElse _
                value.GetValueOrDefault <> Me.PatternEndDate.GetValueOrDefault Then
                source.PatternEndDate = value
                HasChanged = True
            End If
        End Set
    End Property

    Public Property PatternStartDate() As Date
        Get
            Return source.PatternStartDate.GetValueOrDefault
        End Get
        Set(ByVal value As Date)
            If value <> Me.PatternStartDate Then
                source.PatternStartDate = value
                HasChanged = True
            End If
        End Set
    End Property

    ''' <summary>
    ''' The numbers are stored in the row as they are, and 4 is not among them; renumbering would
    ''' change how stored rows read.
    ''' </summary>
    Public Enum RecurType
        Daily = 0
        Weekly = 1
        Monthly = 2
        MonthNth = 3
        Yearly = 5
        YearNth = 6
    End Enum

    Public Property RecurrenceType() As RecurType
        Get
            ' A null column reads as Daily (0).
            Return source.RecurrenceType.GetValueOrDefault
        End Get
        Set(ByVal value As RecurType)
            If value <> Me.RecurrenceType Then
                source.RecurrenceType = value
                HasChanged = True
            End If
        End Set
    End Property

    Public Property StartTime() As Date
        Get
            Return source.StartTime.GetValueOrDefault
        End Get
        Set(ByVal value As Date)
            If value <> Me.StartTime Then
                source.StartTime = value
                HasChanged = True
            End If
        End Set
    End Property

    Public ReadOnly Property Exceptions() As ObjectModel.ObservableCollection(Of StaffAvailabilityException)
        Get
            Return _Exceptions
        End Get
    End Property


    Private _DataSource As Object
    ''' <summary>
    ''' Holds whatever the caller assigns; setting it does not touch HasChanged.
    ''' </summary>
    Public Overrides Property DataSource() As Object
        Get
            Return _DataSource
        End Get
        Set(ByVal value As Object)
            _DataSource = value
        End Set
    End Property

    Protected Overrides Sub Dispose(disposing As Boolean)
        If disposing Then
            ' After this runs, any property that reads the row can no longer be used.
            source = Nothing
        End If
    End Sub
    Public Overrides ReadOnly Property Identity As Integer
        Get
            Return AvailabilityID
        End Get
    End Property
    ''' <summary>
    ''' The handler ignores the event arguments. Any collection change, including Clear, marks the
    ''' availability as changed.
    ''' </summary>
    Private Sub OnCollectionChanged()
        HasChanged = True
    End Sub

End Class
