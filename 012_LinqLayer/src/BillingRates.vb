''' <summary>
''' Wraps one employee billing-rate record, exposing its nullable columns as plain values that read
''' as 0 when null. Every setter writes through to the record and marks HasChanged. The work code's
''' numeric code and sort order come from DLookup on first read and are cached in nullable fields.
''' The WorkCodeID setter resets those caches whenever it stores a new ID. Description combines the
''' cached number with the work code text from GetWorkCodeDescription.
''' </summary>
Public Class BillingRates
    ''' <summary>
    ''' Set by the parameterless constructor and by setters, and never cleared in this class.
    ''' </summary>
    Private _HasChanged As Boolean = False
    Private _WorkCodeSortOrder As Double?
    Private _WorkCodeNumeric As Integer?
    ''' <summary>
    ''' The same record is reachable through both this public field and the property below.
    ''' </summary>
    Public _EmployeeBillingRatesTable As tblEmployeeBillingRate
    Public Property EmployeeBillingRatesTable() As tblEmployeeBillingRate
        Get
            Return _EmployeeBillingRatesTable
        End Get
        Set(ByVal value As tblEmployeeBillingRate)
            _EmployeeBillingRatesTable = value
        End Set
    End Property
    Public Sub New()
        EmployeeBillingRatesTable = New tblEmployeeBillingRate
        ' A newly created record starts out marked as changed, while one passed to the other
        ' constructor does not.
        HasChanged = True
    End Sub
    Public Sub New(br As tblEmployeeBillingRate)
        EmployeeBillingRatesTable = br
    End Sub
    Public Property HasChanged() As Boolean
        Get
            Return _HasChanged
        End Get
        Set(ByVal value As Boolean)
            _HasChanged = value
        End Set
    End Property
    Public Property BillingRateID() As Integer
        Get
            Return CInt(nz(_EmployeeBillingRatesTable.fldBillingRateID, 0))
        End Get
        Set(ByVal value As Integer)
            _EmployeeBillingRatesTable.fldBillingRateID = value
            HasChanged = True
        End Set
    End Property
    Public Property WorkCodeID() As Integer
        Get
            Return CInt(nz(_EmployeeBillingRatesTable.fldBillingRateWorkCodeID, 0))
        End Get
        Set(ByVal value As Integer)
            ' The null check matters because the getter reads null as 0. Without it, assigning 0
            ' to an unset column would be skipped.
            If value <> WorkCodeID OrElse
              Not _EmployeeBillingRatesTable.fldBillingRateWorkCodeID.HasValue Then
                _EmployeeBillingRatesTable.fldBillingRateWorkCodeID = value
                ' Clears both cached lookups so they are fetched again for the new work code.
                _WorkCodeNumeric = Nothing
                _WorkCodeSortOrder = Nothing
                HasChanged = True
            End If
        End Set
    End Property
    Public Property Amount() As Decimal
        Get
            Return CDec(nz(_EmployeeBillingRatesTable.fldBillingRateAmount, 0))
        End Get
        Set(ByVal value As Decimal)
            _EmployeeBillingRatesTable.fldBillingRateAmount = value
            HasChanged = True
        End Set
    End Property
    Public Property EmployeeID() As Integer
        Get
            Return CInt(nz(_EmployeeBillingRatesTable.fldBillingRateEmployeeID, 0))
        End Get
        Set(ByVal value As Integer)
            _EmployeeBillingRatesTable.fldBillingRateEmployeeID = value
            HasChanged = True
        End Set
    End Property
    Public Property Tier1Amount() As Decimal
        Get
            Return CDec(nz(_EmployeeBillingRatesTable.fldBillingRateTier1Amount, 0))
        End Get
        Set(ByVal value As Decimal)
            _EmployeeBillingRatesTable.fldBillingRateTier1Amount = value
            HasChanged = True
        End Set
    End Property
    Public Property Tier2Amount() As Decimal
        Get
            Return CDec(nz(_EmployeeBillingRatesTable.fldBillingRateTier2Amount, 0))
        End Get
        Set(ByVal value As Decimal)
            _EmployeeBillingRatesTable.fldBillingRateTier2Amount = value
            HasChanged = True
        End Set
    End Property
    Public Property StaffRate() As Decimal
        Get
            Return CDec(nz(_EmployeeBillingRatesTable.fldStaffRate, 0))
        End Get
        Set(ByVal value As Decimal)
            _EmployeeBillingRatesTable.fldStaffRate = value
            HasChanged = True
        End Set
    End Property
    Public ReadOnly Property WorkCodeString As String
        Get
            Return GetWorkCodeDescription(WorkCodeID)
        End Get
    End Property
    Public Overloads ReadOnly Property WorkCodeNumeric As Integer
        Get
            If Not _WorkCodeNumeric.HasValue Then
                Dim strWorkCodeNumeric As String =
                  nz(DLookup("fldWorkCodeNumeric",
                    "valtblWorkCodes",
                    "fldWorkCodeID = " & WorkCodeID), "")
                ' An empty lookup or a value that IsNumeric rejects becomes 0 before parsing.
                If strWorkCodeNumeric = "" Then strWorkCodeNumeric = 0.ToString
                If Not strWorkCodeNumeric.IsNumeric Then strWorkCodeNumeric = 0.ToString
                _WorkCodeNumeric = Integer.Parse(strWorkCodeNumeric)
            End If
            Return _WorkCodeNumeric
        End Get
    End Property
    Public ReadOnly Property WorkCodeSortOrder As Double
        Get
            If Not _WorkCodeSortOrder.HasValue Then
                Dim d As Double = 0.0#
                ' A null lookup turns into 999999. If the text does not parse, TryParse leaves d
                ' at 0.
                Double.TryParse(nz(DLookup("fldSortOrder", "valTblWorkCodes", "fldWorkCodeID = " & WorkCodeID), 999999), d)
                _WorkCodeSortOrder = d
            End If
            Return _WorkCodeSortOrder
        End Get
    End Property
    Public Property StandardRate As Double
        Get
            ' This is Amount converted between Decimal and Double, so setting it also marks
            ' HasChanged.
            Return Amount
        End Get
        Set(value As Double)
            Amount = value
        End Set
    End Property
    Public Overloads ReadOnly Property Description As String
        Get
            Dim d As String = WorkCodeString
            ' For example, numeric code 120 with text "Research" gives "120 Research", while a
            ' code of 0 shows the text alone.
            If WorkCodeNumeric > 0 Then
                d = (WorkCodeNumeric & " " & WorkCodeString).Trim
            End If

            Return d
        End Get
    End Property

End Class
