' Wraps one valTblScheduleColor row as an event type whose properties read and write the row's
' columns. Each write sets HasChanged, so saving code can tell which types need storing. The
' scheduler background is kept as a TelerikColors value; when the row holds none, the getter
' derives one from the older colour number through getMatch and stores it. The shared functions
' turn a background into its display colour and its name. IsInUse queries three other tables every
' time it is read.
Imports System.Data.Linq
Partial Public Class EventType
    Inherits ManagedDTO

#Region "Properties"
    ''' <summary>
    ''' ScheduleColorTable exposes this same field, and the later properties read and write it
    ''' directly.
    ''' </summary>
    Private _ColorTable As valTblScheduleColor
    Public Property IsNew As Boolean = False
    Public Sub New()
        ' A new type starts with a blank row and HasChanged set, so it counts as changed before
        ' any property is assigned. IsNew is set only here.
        IsNew = True
        ScheduleColorTable = New valTblScheduleColor
        HasChanged = True
    End Sub

    Public Sub New(ByVal tbl As valTblScheduleColor)
        ' Wrapping an existing row leaves HasChanged untouched and IsNew False.
        ScheduleColorTable = tbl
    End Sub

    Public Overrides Property DataSource As Object
        Get
            Return ScheduleColorTable
        End Get
        Set(value As Object)
            ' The Object is converted implicitly to valTblScheduleColor, so assigning a value of
            ' any other type fails with a cast error at run time.
            ScheduleColorTable = value
        End Set
    End Property

    Public Property ScheduleColorTable As valTblScheduleColor
        Get
            Return _ColorTable
        End Get
        Set(value As valTblScheduleColor)
            _ColorTable = value
        End Set
    End Property
#End Region
    Public Overrides ReadOnly Property Identity As Integer
        Get
            ' Identity is the row's fldScheduleColorID, read through EventTypeID.
            Return EventTypeID
        End Get
    End Property
    Public Property EventTypeID As Integer
        Get
            Return nz(ScheduleColorTable.fldScheduleColorID, 0)
        End Get
        Set(value As Integer)
            ScheduleColorTable.fldScheduleColorID = value
            HasChanged = True
        End Set
    End Property
    Public Property Description As String
        Get
            Return nz(ScheduleColorTable.fldScheduleColorDescription, "")
        End Get
        Set(value As String)
            ' Empty input is ignored. Nothing is ignored as well, because VB compares Nothing as
            ' equal to "". So the description cannot be cleared through this setter, and no change
            ' is flagged.
            If value <> "" Then
                ScheduleColorTable.fldScheduleColorDescription = value
                HasChanged = True
            End If
        End Set
    End Property
    Public Property ColorID As Integer
        Get
            Return nz(ScheduleColorTable.fldScheduleColorNumber, 0)
        End Get
        Set(value As Integer)
            ' ColorID is the older colour number that the TelerikColorID getter falls back on.
            ' Changing it does not recompute a background that is already stored.
            ScheduleColorTable.fldScheduleColorNumber = value
            HasChanged = True
        End Set
    End Property
    Public ReadOnly Property Color As Color
        Get
            ' Reading Color goes through TelerikColorID, so as a side effect it can store a
            ' derived background and set HasChanged.
            Return getColorValue(TelerikColorID)
        End Get
    End Property
    Public Property Current As Boolean
        Get
            Return nz(ScheduleColorTable.fldCurrent, False)
        End Get
        Set(value As Boolean)
            ScheduleColorTable.fldCurrent = value
            HasChanged = True
        End Set
    End Property
    Public Property AutoRecur As Boolean
        Get
            Return nz(ScheduleColorTable.fldAutoRecur, True)
        End Get
        Set(value As Boolean)
            ScheduleColorTable.fldAutoRecur = value
            HasChanged = True
        End Set
    End Property

    ''' <summary>
    ''' Scheduler background ids. 1-11 are the scheduler's own backgrounds; Unspecified (0, no
    ''' colour: notes of a type without one) and Orange (the calls' fallback) were not in the
    ''' source: their numbers are chosen here, after the last of the others.
    ''' </summary>
    Public Enum TelerikColors
        Unspecified = 0
        Light_Blue = 1
        Light_Red = 2
        Blue = 3
        Light_Green = 4
        Grey = 5
        Light_Orange = 6
        Sea_Green = 7
        Dark_Yellow = 8
        Purple = 9
        Red = 10
        Yellow = 11
        Orange = 12
    End Enum
    Public Property TelerikColorID As TelerikColors
        Get
            ' When no background is stored, one is derived and written back through the setter, so
            ' merely reading this property can flag the type as changed. A colour number of 0
            ' gives Light_Blue, and any other number goes through getMatch.
            If nz(ScheduleColorTable.TelerikColorID, 0) = 0 Then
                Dim oldnumber = nz(ScheduleColorTable.fldScheduleColorNumber, 0)
                If oldnumber = 0 Then
                    TelerikColorID = TelerikColors.Light_Blue
                Else
                    TelerikColorID = getMatch(oldnumber)
                End If
            End If
            ' The stored integer is cast without a range check, so a value outside the enum comes
            ' back as an unnamed TelerikColors value.
            Return CType(ScheduleColorTable.TelerikColorID, TelerikColors)
        End Get
        Set(value As TelerikColors)
            ScheduleColorTable.TelerikColorID = value
            HasChanged = True
        End Set
    End Property
    Public Property SortOrder As System.Nullable(Of Double)
        Get
            ' SortOrder passes the nullable column through unchanged, so callers see Nothing for
            ' an unset order.
            Return ScheduleColorTable.fldSortOrder
        End Get
        Set(value As System.Nullable(Of Double))
            ScheduleColorTable.fldSortOrder = value
            HasChanged = True
        End Set
    End Property
    Public Property WorkCodeID As System.Nullable(Of Integer)
        Get
            Return nz(_ColorTable.WorkCodeID, 0)
        End Get
        Set(value As System.Nullable(Of Integer))
            _ColorTable.WorkCodeID = value
            Me.HasChanged = True
        End Set
    End Property
    Public Property ScheduleOnly As Boolean
        Get
            Return nz(_ColorTable.ScheduleOnly, False)
        End Get
        Set(value As Boolean)
            _ColorTable.ScheduleOnly = value
            Me.HasChanged = True
        End Set
    End Property
    Public Property ExcludeSchedule As Boolean
        Get
            Return nz(_ColorTable.ExcludeSchedule, False)
        End Get
        Set(value As Boolean)
            _ColorTable.ExcludeSchedule = value
            Me.HasChanged = True
        End Set
    End Property
    Public Property IsPrivate As Boolean
        Get
            Return nz(_ColorTable.Private, False)
        End Get
        Set(value As Boolean)
            _ColorTable.Private = value
            Me.HasChanged = True
        End Set
    End Property
    Public Property PrivateStaffID As String
        Get
            Return nz(_ColorTable.PrivateStaffID, "")
        End Get
        Set(value As String)
            _ColorTable.PrivateStaffID = value
            Me.HasChanged = True
        End Set
    End Property
    Public Property PermanentNote As Boolean
        Get
            Return nz(_ColorTable.PermanentNote, False)
        End Get
        Set(value As Boolean)
            ' The write happens only while the guard on the stored flag yields False. Once
            ' PermanentNote reads True, later assignments, False included, are dropped and
            ' HasChanged is left as it was.
            If nz(_ColorTable.PermanentNote, False) = False Then
                _ColorTable.PermanentNote = value
                Me.HasChanged = True
            End If
        End Set
    End Property

    Public Property ShowOnPortal As Boolean
        Get
            Return nz(_ColorTable.fldShowOnPortal, True)
        End Get
        Set(value As Boolean)
            ' Comparing a null column with <> yields Nothing, which If treats as false, so the Is
            ' Nothing test is what lets the first assignment through. Assigning the value already
            ' stored changes nothing and flags nothing.
            If _ColorTable.fldShowOnPortal <> value OrElse _ColorTable.fldShowOnPortal Is Nothing Then
                _ColorTable.fldShowOnPortal = value
                Me.HasChanged = True
            End If
        End Set
    End Property
    Public Property LongDescription As String
        Get
            Return nz(_ColorTable.LongDescription, [String].Empty)
        End Get
        Set(value As String)
            ' The write also runs when the stored text is empty, so assigning "" over an empty or
            ' null value still sets HasChanged. A different value always does.
            If [String].IsNullOrEmpty(_ColorTable.LongDescription) OrElse _ColorTable.LongDescription <> value Then
                _ColorTable.LongDescription = value
                Me.HasChanged = True
            End If
        End Set
    End Property
    ReadOnly Property IsInUse As Boolean
        Get
            ' Each read runs three counts, over tblToDos, tblCalls and tblSchedule, with the ID
            ' appended to the condition text. The type counts as in use if any count is above
            ' zero. A new type with ID 0 is checked against ID 0.
            Dim useCount As Integer = DCount("fldEventTypeID", "tblToDos", "fldEventTypeID = " & EventTypeID)
            Dim customerCount As Integer = DCount("fldEventTypeID", "tblCalls", "fldEventTypeID = " & EventTypeID)
            Dim scheduleCount As Integer = DCount("fldScheduleTypeColor", "tblSchedule", "fldScheduleTypeColor = " & EventTypeID)
            Return (useCount > 0 OrElse customerCount > 0 OrElse scheduleCount > 0)
        End Get
    End Property

    Overrides Function ToString() As String
        ' For example, ID 4 with the description Setup gives "4 - Setup".
        Return $"{EventTypeID} - {Description}"
    End Function
    Public Shared Function getColorValue(ByVal TelerikColorID As EventType.TelerikColors) As Color
        ' Unspecified, Orange and any unnamed value fall to Case Else and get the same colour as
        ' Light_Blue.
        Select Case TelerikColorID
            Case TelerikColors.Light_Blue
                Return Color.FromArgb(255, 215, 227, 243)
            Case TelerikColors.Light_Red
                Return Color.FromArgb(255, 233, 130, 135)
            Case TelerikColors.Blue
                Return Color.FromArgb(255, 148, 178, 227)
            Case TelerikColors.Light_Green
                Return Color.FromArgb(255, 161, 220, 153)
            Case TelerikColors.Grey
                Return Color.FromArgb(255, 199, 199, 199)
            Case TelerikColors.Light_Orange
                Return Color.FromArgb(255, 247, 178, 127)
            Case TelerikColors.Sea_Green
                Return Color.FromArgb(255, 174, 228, 209)
            Case TelerikColors.Dark_Yellow
                Return Color.FromArgb(255, 201, 168, 87)
            Case TelerikColors.Purple
                Return Color.FromArgb(255, 176, 155, 221)
            Case TelerikColors.Red
                Return Color.FromArgb(255, 197, 76, 82)
            Case TelerikColors.Yellow
                Return Color.FromArgb(255, 255, 251, 133)
            Case Else
                Return Color.FromArgb(255, 215, 227, 243)
        End Select
    End Function
    Public Shared Function getColorName(ByVal TelerikColorId As TelerikColors) As String
        ' Unspecified, Orange and unnamed values get an empty name here, whereas getColorValue
        ' still gives them a colour.
        Select Case TelerikColorId
            Case TelerikColors.Light_Blue
                Return "Light Blue"
            Case TelerikColors.Light_Red
                Return "Light Red"
            Case TelerikColors.Blue
                Return "Blue"
            Case TelerikColors.Light_Green
                Return "Light Green"
            Case TelerikColors.Grey
                Return "Grey"
            Case TelerikColors.Light_Orange
                Return "Light Orange"
            Case TelerikColors.Sea_Green
                Return "Sea Green"
            Case TelerikColors.Dark_Yellow
                Return "Dark Yellow"
            Case TelerikColors.Purple
                Return "Purple"
            Case TelerikColors.Red
                Return "Red"
            Case TelerikColors.Yellow
                Return "Yellow"
            Case Else
                Return ""
        End Select
    End Function
    Public Shared Function getMatch(ByVal oldNumber As Integer) As EventType.TelerikColors
        ' Maps groups of stored colour numbers to one background each. A number in no group gives
        ' Light_Blue, which matches what the TelerikColorID getter uses for 0.
        Select Case oldNumber
            Case 12374187, 9152882, 6324804
                Return EventType.TelerikColors.Sea_Green
            Case 4428967, 7519438, 10347508, 2125440
                Return EventType.TelerikColors.Dark_Yellow
            Case 12632256, 9474192, 16771308, 16777215
                Return EventType.TelerikColors.Grey
            Case 16763647, 15956211, 14540287, 13460941, 10893734, 16771327
                Return EventType.TelerikColors.Light_Red
            Case 3761574, 6655949, 10338548, 12901119, 14806527, 15790335
                Return EventType.TelerikColors.Light_Orange
            Case 14154491
                Return EventType.TelerikColors.Yellow
            Case 16578018, 16048029
                Return EventType.TelerikColors.Light_Blue
            Case 10329588, 4538023, 7498958
                Return EventType.TelerikColors.Red
            Case 13460857, 16763604, 16031150, 16743831
                Return EventType.TelerikColors.Purple
            Case 11109207, 8543279, 13676683
                Return EventType.TelerikColors.Blue
            Case 15465696, 12645533
                Return EventType.TelerikColors.Light_Green
            Case Else
                Return EventType.TelerikColors.Light_Blue
        End Select

    End Function

#Region "IDisposable Support"
    ' IDisposable
    Protected Overrides Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                _ColorTable = Nothing
            End If
        End If
        ' disposedValue is set outside the check, so the body runs at most once, and only an
        ' explicit dispose drops the row reference.
        Me.disposedValue = True
    End Sub
#End Region
End Class
