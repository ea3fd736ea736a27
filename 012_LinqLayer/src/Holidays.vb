' Wraps one valTblHoliday record and exposes its columns as typed properties. Each getter reads
' its column through nz with a fallback value, and each setter writes straight back to the record,
' so the wrapper keeps no separate copy of the column data. The record is either passed in by the
' caller or created empty by the parameterless constructor. The background picture is stored in
' the record as bytes, and BackgroundImage keeps a cached Image built from those bytes. Dispose
' releases that Image and detaches the record.
Imports System.IO
Imports System.Drawing.Imaging
Public Class Holidays
    Implements IDisposable

    ''' <summary>
    ''' Backing field for HolidayTable. Every column property dereferences it, so once Dispose has
    ''' set it to Nothing those properties throw NullReferenceException.
    ''' </summary>
    Private _HoidayTable As valTblHoliday
    ''' <summary>
    ''' Holds the decoded background. It stays Nothing until BackgroundImage is read while bytes are
    ''' present, or until BackgroundImage is assigned.
    ''' </summary>
    Private _img As Image
    Public Property HolidayTable() As valTblHoliday
        Get
            Return _HoidayTable
        End Get
        Set(ByVal obj As valTblHoliday)
            _HoidayTable = obj
        End Set
    End Property
    Public Property HolidayID() As Integer
        Get
            Return nz(HolidayTable.fldHolidayID, 0)
        End Get
        Set(ByVal obj As Integer)
            HolidayTable.fldHolidayID = obj
        End Set
    End Property
    Public Property Name() As String
        Get
            Return nz(HolidayTable.fldHolidayName, "")
        End Get
        Set(ByVal obj As String)
            HolidayTable.fldHolidayName = obj
        End Set
    End Property
    Public Property HolidayDate() As DateTime
        Get
            ' A missing date is returned as NullDate rather than failing, so callers detect an
            ' unset date by comparing with NullDate.
            Return nz(HolidayTable.fldHolidayDate, NullDate)
        End Get
        Set(ByVal obj As DateTime)
            HolidayTable.fldHolidayDate = obj
        End Set
    End Property
    Public Property HolidayMonth() As Integer
        Get
            Return nz(HolidayTable.fldHolidayMonth, 0)
        End Get
        Set(ByVal obj As Integer)
            HolidayTable.fldHolidayMonth = obj
        End Set
    End Property
    Public Property HolidayWeek() As Integer
        Get
            Return nz(HolidayTable.fldHolidayWeek, 0)
        End Get
        Set(ByVal obj As Integer)
            HolidayTable.fldHolidayWeek = obj
        End Set
    End Property
    Public Property HolidayDay() As Integer
        Get
            Return nz(HolidayTable.fldHolidayDay, 0)
        End Get
        Set(ByVal obj As Integer)
            HolidayTable.fldHolidayDay = obj
        End Set
    End Property
    Public Property HolidayType() As Integer
        Get
            Return nz(HolidayTable.fldHolidayType, 0)
        End Get
        Set(ByVal obj As Integer)
            HolidayTable.fldHolidayType = obj
        End Set
    End Property
    Public Property ShowHoliday() As Boolean
        Get
            Return nz(HolidayTable.fldHolidayShow, False)
        End Get
        Set(ByVal obj As Boolean)
            HolidayTable.fldHolidayShow = obj
        End Set
    End Property
    Public Property HolidayCategory() As Integer
        Get
            Return nz(HolidayTable.fldHolidayCategory, 0)
        End Get
        Set(ByVal obj As Integer)
            HolidayTable.fldHolidayCategory = obj
        End Set
    End Property
    ''' <summary>
    ''' Writing the bytes here leaves _img untouched. The cached Image is only replaced through the
    ''' BackgroundImage setter.
    ''' </summary>
    Public Property Background() As Byte()
        Get
            Return HolidayTable.BackgroundImage
        End Get
        Set(ByVal obj As Byte())
            HolidayTable.BackgroundImage = obj
        End Set
    End Property
    Public Property BackgroundImage() As Image

        Get
            ' The bytes are decoded only on the first read. Later reads return the same Image
            ' object, which Dispose will dispose.
            If _img Is Nothing Then
                If Background Is Nothing Then
                    Return Nothing
                End If
                ' The stream must stay open for as long as the image created from it is used.
                Dim ms As New MemoryStream(Background)
                _img = Image.FromStream(ms)
            End If

            Return _img
        End Get
        Set(ByVal value As Image)
            If value Is Nothing Then
                Background = Nothing
                _img = Nothing
            Else
                ' Any incoming image is re-encoded as PNG, so the record holds PNG bytes whatever
                ' the source format was; a JPEG assigned here, for example, is stored as PNG data.
                Using ms As New System.IO.MemoryStream()
                    value.Save(ms, ImageFormat.Png)
                    Background = ms.ToArray()
                End Using
                ' The caller's own Image becomes the cache, so disposing this wrapper also
                ' disposes that Image.
                _img = value
            End If
        End Set
    End Property
    Private disposedValue As Boolean = False        ' To detect redundant calls

    Public Sub New()
        ' A fresh, empty record lets the properties be filled in before the record is ever stored.
        HolidayTable = New valTblHoliday
    End Sub

    Public Sub New(ByVal HolidaysTable As valTblHoliday)
        HolidayTable = HolidaysTable
    End Sub

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' The flag turns a second Dispose call into a no-op.
        If Not Me.disposedValue Then
            If disposing Then
                If _img IsNot Nothing Then _img.Dispose()
            End If
            HolidayTable = Nothing
        End If
        Me.disposedValue = True
    End Sub

    Public Overrides Function ToString() As String
        ' For example, ID 3 named New Year gives "3 - New Year".
        Return String.Format("{0} - {1}", HolidayID, Name)
    End Function

#Region " IDisposable Support "
    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
