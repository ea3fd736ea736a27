''' <summary>
''' Wraps one tblProjectNote record and exposes its columns as properties that read and write the
''' record directly. Setters mark HasChanged so callers can tell whether the note needs saving. A
''' note created with the parameterless constructor starts out changed, while one wrapped around an
''' existing record starts unchanged. Setting Done raises ProjectNoteCompleted or
''' ProjectNoteUnCompleted with the wrapper itself. Dispose releases the reference to the record.
''' </summary>
Public Class ProjectNotes
    Implements IDisposable
    Private _ProjectNotesTable As tblProjectNote
    Private _HasChanged As Boolean = False
    ''' <summary>
    ''' Handlers receive this wrapper, so they can read the note's other properties or change them.
    ''' </summary>
    Public Event ProjectNoteCompleted(ByRef pn As ProjectNotes)
    Public Event ProjectNoteUnCompleted(ByRef pn As ProjectNotes)
    Public Sub New(ByVal NoteTable As tblProjectNote)
        ' The record is assigned through the property, which does not touch HasChanged, so an
        ' existing record starts out unchanged.
        ProjectNotesTable = NoteTable
    End Sub

    Public Sub New()
        ProjectNotesTable = New tblProjectNote
        ' A brand-new record counts as changed before any property is set, so it is treated as
        ' needing a save.
        HasChanged = True
    End Sub
    Public Property ProjectNotesTable() As tblProjectNote
        Get
            Return _ProjectNotesTable
        End Get
        Set(ByVal value As tblProjectNote)
            _ProjectNotesTable = value
        End Set
    End Property

    Public Property HasChanged() As Boolean
        Get
            Return _HasChanged
        End Get
        Set(value As Boolean)
            _HasChanged = value
        End Set
    End Property


    Public Property ProjectNoteID() As Integer
        Get
            Return CInt(nz(ProjectNotesTable.fldProjectNoteID, 0))
        End Get
        Set(ByVal value As Integer)

        End Set
    End Property
    ''' <summary>
    ''' Unlike most getters, this returns the column directly, with no nz fallback.
    ''' </summary>
    Public Property ProjectID() As Integer
        Get
            Return ProjectNotesTable.fldProjectNoteProjectID
        End Get
        Set(ByVal value As Integer)
            ProjectNotesTable.fldProjectNoteProjectID = value
            HasChanged = True
        End Set
    End Property
    Public Property Text() As String
        Get
            Return nz(ProjectNotesTable.fldProjectNoteText, "")
        End Get
        Set(ByVal value As String)
            ProjectNotesTable.fldProjectNoteText = value
            HasChanged = True
        End Set
    End Property

    Public Property Print() As Boolean
        Get
            Return nz(ProjectNotesTable.fldProjectNotePrint, False)
        End Get
        Set(ByVal value As Boolean)
            ProjectNotesTable.fldProjectNotePrint = value
            HasChanged = True
        End Set
    End Property
    Public Property NoteDate() As Date?
        Get
            Return ProjectNotesTable.fldProjectNoteDate
        End Get
        Set(ByVal value As Date?)
            ProjectNotesTable.fldProjectNoteDate = value
            HasChanged = True
        End Set
    End Property
    Public Property NoteTime() As Date?
        Get
            Return ProjectNotesTable.fldProjectNoteTime
        End Get
        Set(ByVal value As Date?)
            ProjectNotesTable.fldProjectNoteTime = value
            HasChanged = True
        End Set
    End Property
    Public Property NoteTimeString() As String
        Get

            ' If NoteTime is Nothing, the nullable comparison gives Nothing, and If treats that as
            ' not true. So both a missing time and one equal to NullDate return "". A time of
            ' 14:30 returns the culture's short time format, for example "2:30 PM" under en-US.
            If NoteTime <> NullDate Then
                Return NoteTime.Value.ToShortTimeString
            Else
                Return ("")
            End If

        End Get
        Set(ByVal value As String)
            Try
                ' d starts as NewDate. It is stored only when ValidateTime returns True, so text
                ' that fails validation leaves NoteTime and HasChanged as they were.
                Dim d As Date = NewDate
                If ValidateTime(value, d, Nothing) Then
                    NoteTime = d
                End If
            Catch ex As Exception
                ' Errors are not rethrown. They go to a message box unless DisableUI is set, and
                ' are always passed to HandleExceptionXML.
                If Not DisableUI Then MsgBox(ex.Message)
                HandleExceptionXML(ex)
            End Try
        End Set
    End Property
    Public Property EmployeeID() As Integer?
        Get
            Return ProjectNotesTable.fldProjectNoteEmployeeID
        End Get
        Set(ByVal value As Integer?)
            ProjectNotesTable.fldProjectNoteEmployeeID = value
            HasChanged = True
        End Set
    End Property
    Public Property Estimate() As Boolean
        Get
            Return nz(ProjectNotesTable.fldProjectNoteEstimate, False)
        End Get
        Set(ByVal value As Boolean)
            ProjectNotesTable.fldProjectNoteEstimate = value
            HasChanged = True
        End Set
    End Property
    Public Property Done() As Boolean
        Get
            Return nz(_ProjectNotesTable.Done, False)
        End Get
        Set(value As Boolean)
            ' The event is raised on every assignment, even when the value is the same, and after
            ' HasChanged is set, so handlers already see the note as changed.
            _ProjectNotesTable.Done = value
            HasChanged = True
            If value Then
                RaiseEvent ProjectNoteCompleted(Me)
            Else
                RaiseEvent ProjectNoteUnCompleted(Me)
            End If

        End Set
    End Property

    Public Property Rollover() As Boolean
        Get
            ' Unlike the other flags, the fallback here is True.
            Return nz(_ProjectNotesTable.Rollover, True)
        End Get
        Set(value As Boolean)
            _ProjectNotesTable.Rollover = value
            HasChanged = True
        End Set
    End Property

    Public Property ReminderOn() As Boolean
        Get
            Return nz(_ProjectNotesTable.ReminderOn, False)
        End Get
        Set(value As Boolean)
            _ProjectNotesTable.ReminderOn = value
            HasChanged = True
        End Set
    End Property

    Public Property ReminderUnit() As Integer
        Get
            Return nz(_ProjectNotesTable.ReminderUnit, 0)
        End Get
        Set(value As Integer)
            _ProjectNotesTable.ReminderUnit = value
            HasChanged = True
        End Set
    End Property


    Public Property ReminderValue() As Integer
        Get
            Return nz(_ProjectNotesTable.ReminderValue, 0)
        End Get
        Set(value As Integer)
            _ProjectNotesTable.ReminderValue = value
            HasChanged = True
        End Set
    End Property

    Public Property Results() As String
        Get
            Return nz(_ProjectNotesTable.Results, "")
        End Get
        Set(value As String)
            _ProjectNotesTable.Results = value
            HasChanged = True
        End Set
    End Property

    Public Property SentToTimeCard() As Boolean
        Get
            Return nz(_ProjectNotesTable.SentToTimeCard, False)
        End Get
        Set(value As Boolean)
            _ProjectNotesTable.SentToTimeCard = value
            HasChanged = True
        End Set
    End Property

    Public Property Subject() As String
        Get
            Return nz(_ProjectNotesTable.Subject, "")
        End Get
        Set(value As String)
            _ProjectNotesTable.Subject = value
            HasChanged = True
        End Set
    End Property

    Property ActivityListEmployeeID() As Integer?
        Get
            ' The property is nullable, but the getter passes 0 as the fallback to nz.
            Return nz(_ProjectNotesTable.ActivityListEmployeeID, 0)
        End Get
        Set(value As Integer?)
            _ProjectNotesTable.ActivityListEmployeeID = value
            HasChanged = True
        End Set
    End Property

    Property IsResult() As Boolean

        Get
            Return nz(_ProjectNotesTable.IsResult, False)
        End Get
        Set(value As Boolean)
            ' An assignment that matches the stored value returns early, so it does not mark the
            ' note changed.
            If _ProjectNotesTable.IsResult = value Then
                Exit Property
            End If
            _ProjectNotesTable.IsResult = value
            HasChanged = True
        End Set
    End Property

    Property SentBy As Integer
        Get

            Return nz(_ProjectNotesTable.SentBy, 0)

        End Get
        Set(value As Integer)
            ' The HasValue check makes sure a missing value is always written. For example,
            ' setting 0 when SentBy is Nothing stores 0 and sets HasChanged.
            If Not _ProjectNotesTable.SentBy.HasValue OrElse _ProjectNotesTable.SentBy <> value Then
                _ProjectNotesTable.SentBy = value
                HasChanged = True
            End If
        End Set
    End Property

    Property IsReadOnly As Boolean
        Get
            Return nz(_ProjectNotesTable.IsReadOnly, False)
        End Get
        Set(value As Boolean)
            If _ProjectNotesTable.IsReadOnly = value Then
                Exit Property
            End If
            _ProjectNotesTable.IsReadOnly = value
            HasChanged = True
        End Set
    End Property

    ''' <summary>
    ''' Makes repeated Dispose calls harmless; only the first one clears the record.
    ''' </summary>
    Private disposedValue As Boolean = False

    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            ' After this, any property that reads the record throws a NullReferenceException, so
            ' the wrapper must not be used once disposed.
            ProjectNotesTable = Nothing
        End If
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region
End Class
