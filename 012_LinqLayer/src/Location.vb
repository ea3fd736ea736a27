''' <summary>
''' Wraps one valTblScheduleColor record as a location, mapping its ID, description, colour number
''' and current flag to typed properties that read and write the record directly. The colour is
''' stored as one ARGB integer and converted to and from a Drawing.Color on every access, with
''' white's ARGB value passed to nz as the fallback. A new instance wraps either a caller's record
''' or a new empty one; LocationManager inserts that empty record when it saves an entry whose ID is
''' still 0. Dispose only detaches the record.
''' </summary>
Public Class Location
    Implements IDisposable

    ''' <summary>
    ''' Every property dereferences this field, so they all throw NullReferenceException after
    ''' Dispose has set it to Nothing.
    ''' </summary>
    Private _LocationTable As valTblScheduleColor

    Public Sub New()
        _LocationTable = New valTblScheduleColor
    End Sub
    Public Sub New(ByVal LocTable As valTblScheduleColor)
        _LocationTable = LocTable
    End Sub

    Public Property LocationTable() As valTblScheduleColor
        Get
            Return _LocationTable
        End Get
        Set(ByVal obj As valTblScheduleColor)
            _LocationTable = obj
        End Set
    End Property
    Public Property LocationID() As Integer
        Get
            Return nz(_LocationTable.fldScheduleColorID, 0)
        End Get
        Set(ByVal obj As Integer)
            _LocationTable.fldScheduleColorID = obj
        End Set
    End Property

    Public Property Description() As String
        Get
            Return nz(_LocationTable.fldScheduleColorDescription, "")
        End Get
        Set(ByVal obj As String)
            _LocationTable.fldScheduleColorDescription = obj
        End Set
    End Property

    Public Property LocationColor() As Drawing.Color
        Get
            ' A stored value of Color.Red.ToArgb(), which is -65536, reads back as opaque red.
            ' Color.FromArgb drops the colour name, however, so the result is not equal to the
            ' named Color.Red even though the channels match.
            Return Drawing.Color.FromArgb(nz(_LocationTable.fldScheduleColorNumber, Drawing.Color.White.ToArgb))
        End Get
        Set(ByVal obj As Drawing.Color)
            ' Only the ARGB integer is kept, so a colour name does not survive the round trip.
            _LocationTable.fldScheduleColorNumber = obj.ToArgb
        End Set
    End Property

    Public Property Current() As Boolean
        Get
            Return nz(_LocationTable.fldCurrent, False)
        End Get
        Set(ByVal obj As Boolean)
            _LocationTable.fldCurrent = obj
        End Set
    End Property
#Region " IDisposable Support "
    Private disposedValue As Boolean = False        ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            LocationTable = Nothing
        End If
        Me.disposedValue = True
    End Sub
    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region
End Class
