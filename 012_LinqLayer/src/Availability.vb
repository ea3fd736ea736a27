' Wraps one tblAvailability row as a ManagedDTO and exposes its columns as non-nullable typed
' properties. Each getter reads its field through Utility.nz with a fallback (0, 0.0, False or
' Utility.NullDate), and each setter writes the field and sets HasChanged so an owning list can
' tell which objects need saving. DataSource and AvailabilityTable give access to the same backing
' row, so assigning either one changes the row behind every property. Identity comes from
' AvailabilityID.
Partial Public Class Availability
    Inherits ManagedDTO

    Public Sub New()
        ' A fresh, empty row backs the object, so every getter returns its fallback value until
        ' fields are assigned.
        MyBase.New()
        Me.AvailabilityTable = New tblAvailability
    End Sub


    Public Sub New(ByVal avail As tblAvailability)
        MyBase.New()
        ' The given row becomes the backing row, and setters write straight into it.
        Me.AvailabilityTable = avail
    End Sub

    Public Overrides Property DataSource() As Object
        Get
            Return Me.AvailabilityTable
        End Get
        Set(ByVal Value As Object)
            ' DirectCast throws InvalidCastException when Value is not a tblAvailability; Nothing
            ' is accepted, and any later property access would then throw NullReferenceException.
            Me.AvailabilityTable = DirectCast(Value, tblAvailability)
        End Set
    End Property

    Public Property AvailabilityTable() As tblAvailability
    ''' <summary>
    ''' A row whose fldAvailabilityID is still null reports an identity of 0.
    ''' </summary>
    Public Overrides ReadOnly Property Identity() As Integer
        Get
            Return Me.AvailabilityID
        End Get
    End Property

#Region "Properties"
    Public Property AvailabilityID As Integer
        Get
            ' A null column reads as 0.
            Return Utility.nz(Me.AvailabilityTable.fldAvailabilityID, 0)
        End Get
        Set(value As Integer)
            Me.AvailabilityTable.fldAvailabilityID = value
            ' HasChanged is set on every assignment, even when the new value equals the old one.
            Me.HasChanged = True
        End Set
    End Property

    Public Property EntityTypeID As Integer
        Get
            Return Utility.nz(Me.AvailabilityTable.fldEntityTypeID, 0)
        End Get
        Set(value As Integer)
            Me.AvailabilityTable.fldEntityTypeID = value
            Me.HasChanged = True
        End Set
    End Property

    Public Property EntityID As Integer
        Get
            Return Utility.nz(Me.AvailabilityTable.fldEntityID, 0)
        End Get
        Set(value As Integer)
            Me.AvailabilityTable.fldEntityID = value
            Me.HasChanged = True
        End Set
    End Property

    Public Property CategoryTypeID As Integer
        Get
            Return Utility.nz(Me.AvailabilityTable.fldCategoryTypeID, 0)
        End Get
        Set(value As Integer)
            Me.AvailabilityTable.fldCategoryTypeID = value
            Me.HasChanged = True
        End Set
    End Property

    Public Property CategoryID As Integer
        Get
            Return Utility.nz(Me.AvailabilityTable.fldCategoryID, 0)
        End Get
        Set(value As Integer)
            Me.AvailabilityTable.fldCategoryID = value
            Me.HasChanged = True
        End Set
    End Property

    Public Property Strength As Single
        Get
            Return Utility.nz(Me.AvailabilityTable.fldStrength, 0.0F)
        End Get
        Set(value As Single)
            Me.AvailabilityTable.fldStrength = value
            Me.HasChanged = True
        End Set
    End Property

    Public Property AvailablilityBegin() As Date
        Get
            ' fldBegin is a separate column from fldBeginDate and fldBeginTime, and setting one
            ' does not update the others; null reads as Utility.NullDate.
            Return Utility.nz(Me.AvailabilityTable.fldBegin, Utility.NullDate)
        End Get
        Set(ByVal Value As Date)
            Me.AvailabilityTable.fldBegin = Value
            Me.HasChanged = True
        End Set
    End Property

    Public Property AvailabilityEnd() As Date
        Get
            Return Utility.nz(Me.AvailabilityTable.fldEnd, Utility.NullDate)
        End Get
        Set(ByVal Value As Date)
            Me.AvailabilityTable.fldEnd = Value
            Me.HasChanged = True
        End Set
    End Property

    Public Property Available As Boolean
        Get
            Return Utility.nz(Me.AvailabilityTable.fldAvailable, False)
        End Get
        Set(value As Boolean)
            Me.AvailabilityTable.fldAvailable = value
            Me.HasChanged = True
        End Set
    End Property

    Public Property GradeID As Integer
        Get
            Return Utility.nz(Me.AvailabilityTable.fldGradeID, 0)
        End Get
        Set(value As Integer)
            Me.AvailabilityTable.fldGradeID = value
            Me.HasChanged = True
        End Set
    End Property

    Public Property Duration As Double
        Get
            Return Utility.nz(Me.AvailabilityTable.fldDuration, 0.0)
        End Get
        Set(value As Double)
            Me.AvailabilityTable.fldDuration = value
            Me.HasChanged = True
        End Set
    End Property

    ''' <summary>
    ''' BeginDate and BeginTime map to separate columns, so a caller that needs both date and time
    ''' has to set both.
    ''' </summary>
    Public Property BeginDate() As Date
        Get
            Return Utility.nz(Me.AvailabilityTable.fldBeginDate, Utility.NullDate)
        End Get
        Set(ByVal Value As Date)
            Me.AvailabilityTable.fldBeginDate = Value
            Me.HasChanged = True
        End Set
    End Property

    Public Property BeginTime() As Date
        Get
            Return Utility.nz(Me.AvailabilityTable.fldBeginTime, Utility.NullDate)
        End Get
        Set(ByVal Value As Date)
            Me.AvailabilityTable.fldBeginTime = Value
            Me.HasChanged = True
        End Set
    End Property

    ''' <summary>
    ''' EndDate and EndTime are likewise separate from each other and from fldEnd.
    ''' </summary>
    Public Property EndDate() As Date
        Get
            Return Utility.nz(Me.AvailabilityTable.fldEndDate, Utility.NullDate)
        End Get
        Set(ByVal Value As Date)
            Me.AvailabilityTable.fldEndDate = Value
            Me.HasChanged = True
        End Set
    End Property

    Public Property EndTime() As Date
        Get
            Return Utility.nz(Me.AvailabilityTable.fldEndTime, Utility.NullDate)
        End Get
        Set(ByVal Value As Date)
            Me.AvailabilityTable.fldEndTime = Value
            Me.HasChanged = True
        End Set
    End Property

    Public Property DayOfWeek As Integer
        Get
            Return Utility.nz(Me.AvailabilityTable.fldDayOfWeek, 0)
        End Get
        Set(value As Integer)
            Me.AvailabilityTable.fldDayOfWeek = value
            Me.HasChanged = True
        End Set
    End Property

    Public Property Required As Boolean
        Get
            Return Utility.nz(Me.AvailabilityTable.fldRequired, False)
        End Get
        Set(value As Boolean)
            Me.AvailabilityTable.fldRequired = value
            Me.HasChanged = True
        End Set
    End Property

#End Region

    Public Overrides Function ToString() As String
        ' For example, ID 7 gives "7 : " followed by the full begin date and time, " - ", and only
        ' the short time of the end. Both parts are formatted with the current culture.
        Return String.Format("{0} : {1} - {2}", Me.AvailabilityID, Me.AvailablilityBegin.ToString, Me.AvailabilityEnd.ToShortTimeString)
    End Function

    Protected Overrides Sub Dispose(disposing As Boolean)
        ' Only the disposed flag is recorded; the backing row is neither released nor detached.
        Me.disposedValue = True
    End Sub


End Class
