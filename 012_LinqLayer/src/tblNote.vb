' Maps one row of the dbo.tblNotes table to an object for LINQ to SQL. Each Column-tagged property
' keeps its value in the private field named by its Storage setting, and two Association
' properties tie the note to a tblEmployee and a tblContact through the fldEmployeeID and
' fldContactID keys. Every setter runs the same steps in order: skip an unchanged value, raise
' PropertyChanging, write the field, then raise PropertyChanged with the property name. That order
' lets a change tracker capture the old state before the write. The key properties and the
' association properties share the same key fields, and setting an association also updates the
' other object's tblNotes collection.
Imports System.Data.Linq.Mapping
Imports System.Collections.Generic

''' <summary>
''' LINQ to SQL takes the table name from this attribute, so queries, inserts, updates and deletes
''' for this type all go to dbo.tblNotes.
''' </summary>
<Table(Name:="dbo.tblNotes")> _
Public Class tblNote
    Implements System.ComponentModel.INotifyPropertyChanging, System.ComponentModel.INotifyPropertyChanged

    ''' <summary>
    ''' One shared instance is reused for every PropertyChanging event, since the event carries no
    ''' property name. A listener can only learn that the object is about to change, not which
    ''' member, so it must snapshot the whole object.
    ''' </summary>
    Private Shared emptyChangingEventArgs As New System.ComponentModel.PropertyChangingEventArgs(String.Empty)

    ''' <summary>
    ''' These are the fields named by Storage in the Column attributes. LINQ to SQL writes them
    ''' directly when it materializes a row, so loading from the database raises no change events
    ''' and skips the setter checks below.
    ''' </summary>
    Private _fldNoteID As Integer  'PK
    Private _fldContactID As System.Nullable(Of Integer)   'FK	int
    Private _fldNoteSubject As String    'nvarchar(95)
    Private _fldNoteMemo As String    'nvarchar(MAX)
    Private _fldNoteDate As System.Nullable(Of Date)   'datetime	
    Private _fldNoteTime As String    'nvarchar(50)
    Private _fldEmployeeID As System.Nullable(Of Integer)   'FK	int
    Private _IsArchived As System.Nullable(Of Boolean)   'bit
    Private _IsDeleted As System.Nullable(Of Boolean)   'bit
    Private _IsDirty As System.Nullable(Of Boolean)   'bit
    Private _IsNew As System.Nullable(Of Boolean)   'bit
    Private _IsPrivate As System.Nullable(Of Boolean)   'bit
    Private _UniqueID As System.Nullable(Of Integer)   'Int
    Private _fldSyncWithPalm As System.Nullable(Of Boolean)   'bit	
    Private _fldSentToTimeCard As System.Nullable(Of Boolean)   'bit	
    Private _fldModifiedDate As System.Nullable(Of Date)   'datetime	
    Private _fldModifiedBy As System.Nullable(Of Integer)   'int	
    Private _fldCreatedBy As System.Nullable(Of Integer)   'int	
    Private _fldCreatedDate As System.Nullable(Of Date)   'datetime	
    Private _fldAudit As String    'nvarchar(MAX)
    Private _fldOutlookDirty As System.Nullable(Of Boolean)   'bit	
    Private _fldOutlookEntryID As String    'nvarchar(48)
    Private _fldOutlookLastModified As System.Nullable(Of Date)   'datetime	
    Private _EventTypeID As System.Nullable(Of Integer)   'int
    ''' <summary>
    ''' Link(Of T) wraps the value of a column that LINQ to SQL can load on first access. The
    ''' property reads and writes go through .Value rather than the field itself. On an object built
    ''' with New, the Link has no source and Value starts as Nothing.
    ''' </summary>
    Private _ReminderOn As System.Data.Linq.Link(Of System.Nullable(Of Boolean)) 'bit
    Private _ActivityListEmployeeID As System.Nullable(Of Integer)   'int
    ''' <summary>
    ''' Unlike the nullable flags around it, this field is a plain Boolean. A new note starts with
    ''' False here, while the other bit columns start as Nothing.
    ''' </summary>
    Private _Completed As Boolean  'bit
    Private _CompletedStaffID As System.Data.Linq.Link(Of System.Nullable(Of Integer))   'int
    Private _CompletedDate As System.Data.Linq.Link(Of System.Nullable(Of Date))   'datetime
    Private _CompletedTime As System.Data.Linq.Link(Of System.Nullable(Of Date))   'datetime
    Private _ShowOnCalendar As System.Nullable(Of Boolean)   'bit
    Private _IsCalendarReminder As System.Nullable(Of Boolean)   'bit
    Private _IsPermanent As System.Nullable(Of Boolean)   'bit
    Private _ActivityValue As System.Nullable(Of Integer)   'Int
    Private _ActivityUnit As System.Nullable(Of Integer)    'Int

    ''' <summary>
    ''' EntityRef holds the related object and whether it has been loaded or assigned yet. The
    ''' association setters and the key setters both consult that flag.
    ''' </summary>
    Private _tblEmployee As System.Data.Linq.EntityRef(Of LinqLayer.tblEmployee)
    Private _tblContact As System.Data.Linq.EntityRef(Of LinqLayer.tblContact)

    ''' <summary>
    ''' The EntityRef fields are reset to empty references, so HasLoadedOrAssignedValue is False on
    ''' a new note. That leaves the key properties settable until an association is assigned.
    ''' </summary>
    Public Sub New()
        Me._tblEmployee = New System.Data.Linq.EntityRef(Of LinqLayer.tblEmployee)
        Me._tblContact = New System.Data.Linq.EntityRef(Of LinqLayer.tblContact)
    End Sub

    ''' <summary>
    ''' The key is an IDENTITY column. The database supplies it on insert, and AutoSync.OnInsert
    ''' copies the generated number back into _fldNoteID after the insert is submitted. A new note
    ''' therefore reads 0 until then.
    ''' </summary>
    <Column(Storage:="_fldNoteID", AutoSync:=AutoSync.OnInsert, DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=True, IsDbGenerated:=True, UpdateCheck:=UpdateCheck.Never)> _
    Public Property fldNoteID() As Integer
        Get
            Return Me._fldNoteID
        End Get
        Set(ByVal value As Integer)
            ' Integer comparison. Assigning the same number again, such as 5 over 5, raises no
            ' events and records no change.
            If (Me._fldNoteID <> value) Then
                ' Raised before the field is written, so a listener still sees the old value.
                ' Moving this call after the write would let a tracker record the new value as the
                ' original.
                Me.SendPropertyChanging()
                Me._fldNoteID = value
                Me.SendPropertyChanged("fldNoteID")
            End If
        End Set
    End Property

    ''' <summary>
    ''' The Association attribute below names this property as ThisKey for tblContact. This number
    ''' and the tblContact entity must stay in agreement.
    ''' </summary>
    <Column(Storage:="_fldContactID", DbType:="Int", UpdateCheck:=UpdateCheck.Never)> _
    Public Property fldContactID() As System.Nullable(Of Integer)
        Get
            Return Me._fldContactID
        End Get
        Set(ByVal value As System.Nullable(Of Integer))
            ' Nullable Equals treats two Nothing values as equal and Nothing as unequal to any
            ' number. Setting Nothing over Nothing is a no-op, while 7 over Nothing counts as a
            ' change.
            If Not Me._fldContactID.Equals(value) Then
                ' Once tblContact has been loaded or assigned, the key can no longer be changed
                ' directly. Changing it would leave the key and the entity pointing at different
                ' contacts, so the change must go through the tblContact property instead.
                If Me._tblContact.HasLoadedOrAssignedValue Then
                    Throw New System.Data.Linq.ForeignKeyReferenceAlreadyHasValueException()
                End If
                Me.SendPropertyChanging()
                Me._fldContactID = value
                Me.SendPropertyChanged("fldContactID")
            End If
        End Set
    End Property

    ''' <summary>
    ''' With UpdateCheck.Never on this and every other column, LINQ to SQL puts only the primary key
    ''' in the WHERE clause of UPDATE and DELETE. A change made by someone else since loading is not
    ''' detected, and the later submit overwrites it. The setter does not check length, so the
    ''' 95-character limit is enforced only when the database receives the value.
    ''' </summary>
    <Column(Storage:="_fldNoteSubject", DbType:="NVarChar(95)", UpdateCheck:=UpdateCheck.Never)> _
    Public Property fldNoteSubject() As String
        Get
            Return Me._fldNoteSubject
        End Get
        Set(ByVal value As String)
            ' Shared String.Equals accepts Nothing on either side and compares ordinally. Changing
            ' "memo" to "Memo" counts as a change, while Nothing over Nothing does not. Nothing
            ' and an empty string count as different values.
            If (String.Equals(Me._fldNoteSubject, value) = False) Then
                Me.SendPropertyChanging()
                Me._fldNoteSubject = value
                Me.SendPropertyChanged("fldNoteSubject")
            End If
        End Set
    End Property

    <Column(Storage:="_fldNoteMemo", DbType:="NVarChar(MAX)", UpdateCheck:=UpdateCheck.Never)> _
    Public Property fldNoteMemo() As String
        Get
            Return Me._fldNoteMemo
        End Get
        Set(ByVal value As String)
            If (String.Equals(Me._fldNoteMemo, value) = False) Then
                Me.SendPropertyChanging()
                Me._fldNoteMemo = value
                Me.SendPropertyChanged("fldNoteMemo")
            End If
        End Set
    End Property

    ''' <summary>
    ''' The stored date keeps any time portion it is given. This class does not combine it with
    ''' fldNoteTime, which is kept separately as text.
    ''' </summary>
    <Column(Storage:="_fldNoteDate", DbType:="DateTime", UpdateCheck:=UpdateCheck.Never)> _
    Public Property fldNoteDate() As System.Nullable(Of Date)
        Get
            Return Me._fldNoteDate
        End Get
        Set(ByVal value As System.Nullable(Of Date))
            ' Date values compare by exact ticks. A value that differs only by milliseconds still
            ' raises both events and marks the note as changed.
            If Not Me._fldNoteDate.Equals(value) Then
                Me.SendPropertyChanging()
                Me._fldNoteDate = value
                Me.SendPropertyChanged("fldNoteDate")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Stored as free text up to 50 characters. Nothing here parses it or checks that it holds a
    ''' time.
    ''' </summary>
    <Column(Storage:="_fldNoteTime", DbType:="NVarChar(50)", UpdateCheck:=UpdateCheck.Never)> _
    Public Property fldNoteTime() As String
        Get
            Return Me._fldNoteTime
        End Get
        Set(ByVal value As String)
            If (String.Equals(Me._fldNoteTime, value) = False) Then
                Me.SendPropertyChanging()
                Me._fldNoteTime = value
                Me.SendPropertyChanged("fldNoteTime")
            End If
        End Set
    End Property

    ''' <summary>
    ''' The Association attribute for tblEmployee uses this as ThisKey, so this value and that
    ''' entity must refer to the same employee.
    ''' </summary>
    <Column(Storage:="_fldEmployeeID", DbType:="Int", UpdateCheck:=UpdateCheck.Never)> _
    Public Property fldEmployeeID() As System.Nullable(Of Integer)
        Get
            Return Me._fldEmployeeID
        End Get
        Set(ByVal value As System.Nullable(Of Integer))
            If Not Me._fldEmployeeID.Equals(value) Then
                ' Same guard as for fldContactID. After tblEmployee is loaded or assigned, a
                ' direct key change throws, and the employee must be changed through the
                ' tblEmployee property.
                If Me._tblEmployee.HasLoadedOrAssignedValue Then
                    Throw New System.Data.Linq.ForeignKeyReferenceAlreadyHasValueException()
                End If
                Me.SendPropertyChanging()
                Me._fldEmployeeID = value
                Me.SendPropertyChanged("fldEmployeeID")
            End If
        End Set
    End Property

    ''' <summary>
    ''' The remaining bit flags hold three states: True, False and Nothing for a database null. Code
    ''' that reads them must handle Nothing, for example with GetValueOrDefault.
    ''' </summary>
    <Column(Storage:="_IsArchived", DbType:="Bit", UpdateCheck:=UpdateCheck.Never)> _
    Public Property IsArchived() As System.Nullable(Of Boolean)
        Get
            Return Me._IsArchived
        End Get
        Set(ByVal value As System.Nullable(Of Boolean))
            If Not Me._IsArchived.Equals(value) Then
                Me.SendPropertyChanging()
                Me._IsArchived = value
                Me.SendPropertyChanged("IsArchived")
            End If
        End Set
    End Property

    <Column(Storage:="_IsDeleted", DbType:="Bit", UpdateCheck:=UpdateCheck.Never)> _
    Public Property IsDeleted() As System.Nullable(Of Boolean)
        Get
            Return Me._IsDeleted
        End Get
        Set(ByVal value As System.Nullable(Of Boolean))
            If Not Me._IsDeleted.Equals(value) Then
                Me.SendPropertyChanging()
                Me._IsDeleted = value
                Me.SendPropertyChanged("IsDeleted")
            End If
        End Set
    End Property

    <Column(Storage:="_IsDirty", DbType:="Bit", UpdateCheck:=UpdateCheck.Never)> _
    Public Property IsDirty() As System.Nullable(Of Boolean)
        Get
            Return Me._IsDirty
        End Get
        Set(ByVal value As System.Nullable(Of Boolean))
            If Not Me._IsDirty.Equals(value) Then
                Me.SendPropertyChanging()
                Me._IsDirty = value
                Me.SendPropertyChanged("IsDirty")
            End If
        End Set
    End Property

    <Column(Storage:="_IsNew", DbType:="Bit", UpdateCheck:=UpdateCheck.Never)> _
    Public Property IsNew() As System.Nullable(Of Boolean)
        Get
            Return Me._IsNew
        End Get
        Set(ByVal value As System.Nullable(Of Boolean))
            If Not Me._IsNew.Equals(value) Then
                Me.SendPropertyChanging()
                Me._IsNew = value
                Me.SendPropertyChanged("IsNew")
            End If
        End Set
    End Property

    <Column(Storage:="_IsPrivate", DbType:="Bit", UpdateCheck:=UpdateCheck.Never)> _
    Public Property IsPrivate() As System.Nullable(Of Boolean)
        Get
            Return Me._IsPrivate
        End Get
        Set(ByVal value As System.Nullable(Of Boolean))
            If Not Me._IsPrivate.Equals(value) Then
                Me.SendPropertyChanging()
                Me._IsPrivate = value
                Me.SendPropertyChanged("IsPrivate")
            End If
        End Set
    End Property


    ''' <summary>
    ''' A plain nullable column with no generation or key settings, so its value is whatever the
    ''' caller or the loaded row supplies.
    ''' </summary>
    <Column(Storage:="_UniqueID", DbType:="Int", UpdateCheck:=UpdateCheck.Never)> _
    Public Property UniqueID() As System.Nullable(Of Integer)
        Get
            Return Me._UniqueID
        End Get
        Set(ByVal value As System.Nullable(Of Integer))
            If Not Me._UniqueID.Equals(value) Then
                Me.SendPropertyChanging()
                Me._UniqueID = value
                Me.SendPropertyChanged("UniqueID")
            End If
        End Set
    End Property

    <Column(Storage:="_fldSyncWithPalm", DbType:="Bit", UpdateCheck:=UpdateCheck.Never)> _
    Public Property fldSyncWithPalm() As System.Nullable(Of Boolean)
        Get
            Return Me._fldSyncWithPalm
        End Get
        Set(ByVal value As System.Nullable(Of Boolean))
            If Not Me._fldSyncWithPalm.Equals(value) Then
                Me.SendPropertyChanging()
                Me._fldSyncWithPalm = value
                Me.SendPropertyChanged("fldSyncWithPalm")
            End If
        End Set
    End Property

    <Column(Storage:="_fldSentToTimeCard", DbType:="Bit", UpdateCheck:=UpdateCheck.Never)> _
    Public Property fldSentToTimeCard() As System.Nullable(Of Boolean)
        Get
            Return Me._fldSentToTimeCard
        End Get
        Set(ByVal value As System.Nullable(Of Boolean))
            If Not Me._fldSentToTimeCard.Equals(value) Then
                Me.SendPropertyChanging()
                Me._fldSentToTimeCard = value
                Me.SendPropertyChanged("fldSentToTimeCard")
            End If
        End Set
    End Property

    <Column(Storage:="_fldModifiedDate", DbType:="DateTime", UpdateCheck:=UpdateCheck.Never)> _
    Public Property fldModifiedDate() As System.Nullable(Of Date)
        Get
            Return Me._fldModifiedDate
        End Get
        Set(ByVal value As System.Nullable(Of Date))
            If Not Me._fldModifiedDate.Equals(value) Then
                Me.SendPropertyChanging()
                Me._fldModifiedDate = value
                Me.SendPropertyChanged("fldModifiedDate")
            End If
        End Set
    End Property

    <Column(Storage:="_fldModifiedBy", DbType:="Int", UpdateCheck:=UpdateCheck.Never)> _
    Public Property fldModifiedBy() As System.Nullable(Of Integer)
        Get
            Return Me._fldModifiedBy
        End Get
        Set(ByVal value As System.Nullable(Of Integer))
            If Not Me._fldModifiedBy.Equals(value) Then
                Me.SendPropertyChanging()
                Me._fldModifiedBy = value
                Me.SendPropertyChanged("fldModifiedBy")
            End If
        End Set
    End Property

    <Column(Storage:="_fldCreatedBy", DbType:="Int", UpdateCheck:=UpdateCheck.Never)> _
    Public Property fldCreatedBy() As System.Nullable(Of Integer)
        Get
            Return Me._fldCreatedBy
        End Get
        Set(ByVal value As System.Nullable(Of Integer))
            If Not Me._fldCreatedBy.Equals(value) Then
                Me.SendPropertyChanging()
                Me._fldCreatedBy = value
                Me.SendPropertyChanged("fldCreatedBy")
            End If
        End Set
    End Property

    <Column(Storage:="_fldCreatedDate", DbType:="DateTime", UpdateCheck:=UpdateCheck.Never)> _
    Public Property fldCreatedDate() As System.Nullable(Of Date)
        Get
            Return Me._fldCreatedDate
        End Get
        Set(ByVal value As System.Nullable(Of Date))
            If Not Me._fldCreatedDate.Equals(value) Then
                Me.SendPropertyChanging()
                Me._fldCreatedDate = value
                Me.SendPropertyChanged("fldCreatedDate")
            End If
        End Set
    End Property

    <Column(Storage:="_fldAudit", DbType:="NVarChar(MAX)", UpdateCheck:=UpdateCheck.Never)> _
    Public Property fldAudit() As String
        Get
            Return Me._fldAudit
        End Get
        Set(ByVal value As String)
            If (String.Equals(Me._fldAudit, value) = False) Then
                Me.SendPropertyChanging()
                Me._fldAudit = value
                Me.SendPropertyChanged("fldAudit")
            End If
        End Set
    End Property

    <Column(Storage:="_fldOutlookDirty", DbType:="Bit", UpdateCheck:=UpdateCheck.Never)> _
    Public Property fldOutlookDirty() As System.Nullable(Of Boolean)
        Get
            Return Me._fldOutlookDirty
        End Get
        Set(ByVal value As System.Nullable(Of Boolean))
            If Not Me._fldOutlookDirty.Equals(value) Then
                Me.SendPropertyChanging()
                Me._fldOutlookDirty = value
                Me.SendPropertyChanged("fldOutlookDirty")
            End If
        End Set
    End Property

    <Column(Storage:="_fldOutlookEntryID", DbType:="NVarChar(48)", UpdateCheck:=UpdateCheck.Never)> _
    Public Property fldOutlookEntryID() As String
        Get
            Return Me._fldOutlookEntryID
        End Get
        Set(ByVal value As String)
            If (String.Equals(Me._fldOutlookEntryID, value) = False) Then
                Me.SendPropertyChanging()
                Me._fldOutlookEntryID = value
                Me.SendPropertyChanged("fldOutlookEntryID")
            End If
        End Set
    End Property

    <Column(Storage:="_fldOutlookLastModified", DbType:="DateTime", UpdateCheck:=UpdateCheck.Never)> _
    Public Property fldOutlookLastModified() As System.Nullable(Of Date)
        Get
            Return Me._fldOutlookLastModified
        End Get
        Set(ByVal value As System.Nullable(Of Date))
            If Not Me._fldOutlookLastModified.Equals(value) Then
                Me.SendPropertyChanging()
                Me._fldOutlookLastModified = value
                Me.SendPropertyChanged("fldOutlookLastModified")
            End If
        End Set
    End Property

    <Column(Storage:="_EventTypeID", DbType:="Int", UpdateCheck:=UpdateCheck.Never)> _
    Public Property EventTypeID() As System.Nullable(Of Integer)
        Get
            Return Me._EventTypeID
        End Get
        Set(ByVal value As System.Nullable(Of Integer))
            If Not Me._EventTypeID.Equals(value) Then
                Me.SendPropertyChanging()
                Me._EventTypeID = value
                Me.SendPropertyChanged("EventTypeID")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Stored through a Link, so the getter returns the Link's Value and may trigger a load from
    ''' the database on first read.
    ''' </summary>
    <Column(Storage:="_ReminderOn", DbType:="Bit", UpdateCheck:=UpdateCheck.Never)> _
    Public Property ReminderOn() As System.Nullable(Of Boolean)
        Get
            Return Me._ReminderOn.Value
        End Get
        Set(ByVal value As System.Nullable(Of Boolean))
            ' The comparison reads Value first. Setting this property therefore forces any pending
            ' load before the new value is compared and written.
            If Not Me._ReminderOn.Value.Equals(value) Then
                Me.SendPropertyChanging()
                ' Writing Link.Value marks the value as assigned. Any load that has not yet
                ' happened is then replaced by this value.
                Me._ReminderOn.Value = value
                Me.SendPropertyChanged("ReminderOn")
            End If
        End Set
    End Property

    <Column(Storage:="_ActivityListEmployeeID", DbType:="Int", UpdateCheck:=UpdateCheck.Never)> _
    Public Property ActivityListEmployeeID() As System.Nullable(Of Integer)
        Get
            Return Me._ActivityListEmployeeID
        End Get
        Set(ByVal value As System.Nullable(Of Integer))
            If Not Me._ActivityListEmployeeID.Equals(value) Then
                Me.SendPropertyChanging()
                Me._ActivityListEmployeeID = value
                Me.SendPropertyChanged("ActivityListEmployeeID")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Non-nullable, so the check is a plain Boolean comparison. Setting False on a new note raises
    ''' nothing, because the field already holds False.
    ''' </summary>
    <Column(Storage:="_Completed", DbType:="Bit", UpdateCheck:=UpdateCheck.Never)> _
    Public Property Completed() As Boolean
        Get
            Return Me._Completed
        End Get
        Set(ByVal value As Boolean)
            If (Me._Completed <> value) Then
                Me.SendPropertyChanging()
                Me._Completed = value
                Me.SendPropertyChanged("Completed")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Like ReminderOn, the three Completed values after Completed itself are held in Links, and
    ''' their setters read Value before comparing.
    ''' </summary>
    <Column(Storage:="_CompletedStaffID", DbType:="Int", UpdateCheck:=UpdateCheck.Never)> _
    Public Property CompletedStaffID() As System.Nullable(Of Integer)
        Get
            Return Me._CompletedStaffID.Value
        End Get
        Set(ByVal value As System.Nullable(Of Integer))
            ' Nothing versus Nothing is equal here as well. Clearing an already empty staff ID
            ' raises no events.
            If Not Me._CompletedStaffID.Value.Equals(value) Then
                Me.SendPropertyChanging()
                Me._CompletedStaffID.Value = value
                Me.SendPropertyChanged("CompletedStaffID")
            End If
        End Set
    End Property

    <Column(Storage:="_CompletedDate", DbType:="DateTime", UpdateCheck:=UpdateCheck.Never)> _
    Public Property CompletedDate() As System.Nullable(Of Date)
        Get
            Return Me._CompletedDate.Value
        End Get
        Set(ByVal value As System.Nullable(Of Date))
            ' Comparing through Value means a date that has not yet been fetched is loaded first,
            ' then compared by exact ticks.
            If Not Me._CompletedDate.Value.Equals(value) Then
                Me.SendPropertyChanging()
                Me._CompletedDate.Value = value
                Me.SendPropertyChanged("CompletedDate")
            End If
        End Set
    End Property

    <Column(Storage:="_CompletedTime", DbType:="DateTime", UpdateCheck:=UpdateCheck.Never)> _
    Public Property CompletedTime() As System.Nullable(Of Date)
        Get
            Return Me._CompletedTime.Value
        End Get
        Set(ByVal value As System.Nullable(Of Date))
            ' CompletedTime is a full DateTime, unlike fldNoteTime, which is text. The two are not
            ' kept in step by this class.
            If Not Me._CompletedTime.Value.Equals(value) Then
                Me.SendPropertyChanging()
                Me._CompletedTime.Value = value
                Me.SendPropertyChanged("CompletedTime")
            End If
        End Set
    End Property

    ''' <summary>
    ''' The lowercase "bit" names the same SQL type as "Bit" elsewhere, since SQL type names are not
    ''' case-sensitive.
    ''' </summary>
    <Column(Storage:="_ShowOnCalendar", DbType:="bit", UpdateCheck:=UpdateCheck.Never)> _
    Public Property ShowOnCalendar() As System.Nullable(Of Boolean)
        Get
            Return Me._ShowOnCalendar
        End Get
        Set(ByVal value As System.Nullable(Of Boolean))
            If Not Me._ShowOnCalendar.Equals(value) Then
                Me.SendPropertyChanging()
                Me._ShowOnCalendar = value
                Me.SendPropertyChanged("ShowOnCalendar")
            End If
        End Set
    End Property

    <Column(Storage:="_IsCalendarReminder", DbType:="bit", UpdateCheck:=UpdateCheck.Never)> _
    Public Property IsCalendarReminder() As System.Nullable(Of Boolean)
        Get
            Return Me._IsCalendarReminder
        End Get
        Set(ByVal value As System.Nullable(Of Boolean))
            If Not Me._IsCalendarReminder.Equals(value) Then
                Me.SendPropertyChanging()
                Me._IsCalendarReminder = value
                Me.SendPropertyChanged("IsCalendarReminder")
            End If
        End Set
    End Property

    <Column(Storage:="_IsPermanent", DbType:="Bit", UpdateCheck:=UpdateCheck.Never)> _
    Public Property IsPermanent() As System.Nullable(Of Boolean)
        Get
            Return Me._IsPermanent
        End Get
        Set(ByVal value As System.Nullable(Of Boolean))
            If Not Me._IsPermanent.Equals(value) Then
                Me.SendPropertyChanging()
                Me._IsPermanent = value
                Me.SendPropertyChanged("IsPermanent")
            End If
        End Set
    End Property

    <Column(Storage:="_ActivityValue", DbType:="Int", UpdateCheck:=UpdateCheck.Never)> _
    Public Property ActivityValue() As System.Nullable(Of Integer)
        Get
            Return Me._ActivityValue
        End Get
        Set(ByVal value As System.Nullable(Of Integer))
            If Not Me._ActivityValue.Equals(value) Then
                Me.SendPropertyChanging()
                Me._ActivityValue = value
                Me.SendPropertyChanged("ActivityValue")
            End If
        End Set
    End Property

    <Column(Storage:="_ActivityUnit", DbType:="Int", UpdateCheck:=UpdateCheck.Never)> _
    Public Property ActivityUnit() As System.Nullable(Of Integer)
        Get
            Return Me._ActivityUnit
        End Get
        Set(ByVal value As System.Nullable(Of Integer))
            If Not Me._ActivityUnit.Equals(value) Then
                Me.SendPropertyChanging()
                Me._ActivityUnit = value
                Me.SendPropertyChanged("ActivityUnit")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Links the note to a tblEmployee whose fldEmployeeID matches this note's fldEmployeeID.
    ''' IsForeignKey marks this side as the one that holds the key.
    ''' </summary>
    <Association(Name:="tblEmployee_tblNote", Storage:="_tblEmployee", ThisKey:="fldEmployeeID", OtherKey:="fldEmployeeID", IsForeignKey:=True)> _
    Public Property tblEmployee() As LinqLayer.tblEmployee
        Get
            Return Me._tblEmployee.Entity
        End Get
        Set
            ' The previous employee is captured before any change, so it can be detached from its
            ' tblNotes collection afterwards.
            Dim previousValue As LinqLayer.tblEmployee = Me._tblEmployee.Entity
            ' The body also runs when the value is unchanged but nothing was loaded or assigned
            ' yet. For example, setting Nothing on a new note still records the assignment and
            ' clears fldEmployeeID. After that, the fldEmployeeID setter throws on change.
            If Not Object.Equals(previousValue, value) OrElse Not Me._tblEmployee.HasLoadedOrAssignedValue Then
                Me.SendPropertyChanging()
                ' The entity is cleared before calling Remove. A handler on the collection that
                ' sets this property back to Nothing then finds no previous value and does not
                ' re-enter this branch.
                If (Not previousValue Is Nothing) Then
                    Me._tblEmployee.Entity = Nothing
                    previousValue.tblNotes.Remove(Me)
                End If
                ' The new entity is stored before Add, so a handler on the other collection that
                ' reads this property sees the new employee.
                Me._tblEmployee.Entity = value
                If (Not value Is Nothing) Then
                    ' Adds this note to the new employee's collection, keeping both sides of the
                    ' relation in step.
                    value.tblNotes.Add(Me)
                    ' Copies the employee's key at assignment time. If the employee's
                    ' fldEmployeeID is 12, this note's key becomes 12. This writes the field
                    ' directly, so the foreign-key guard in fldEmployeeID is not triggered and no
                    ' separate event is raised for the key.
                    Me._fldEmployeeID = New System.Nullable(Of Integer)(value.fldEmployeeID)
                Else
                    ' Detaching the employee also clears the key, so the row is saved with a null
                    ' employee reference.
                    Me._fldEmployeeID = CType(Nothing, System.Nullable(Of Integer))
                End If
                ' Only the association name is reported. Listeners bound to fldEmployeeID get no
                ' PropertyChanged event even though its value changed.
                Me.SendPropertyChanged("tblEmployee")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same pattern as tblEmployee, but for contacts through fldContactID. Any change to one
    ''' setter's steps should be mirrored in the other.
    ''' </summary>
    <Association(Name:="tblContact_tblNote", Storage:="_tblContact", ThisKey:="fldContactID", OtherKey:="fldContactID", IsForeignKey:=True)> _
    Public Property tblContact() As LinqLayer.tblContact
        Get
            Return Me._tblContact.Entity
        End Get
        Set
            Dim previousValue As LinqLayer.tblContact = Me._tblContact.Entity
            ' As with the employee, a first assignment runs even when the new and old values are
            ' equal, so it records the association and sets the key.
            If Not Object.Equals(previousValue, value) OrElse Not Me._tblContact.HasLoadedOrAssignedValue Then
                Me.SendPropertyChanging()
                If (Not previousValue Is Nothing) Then
                    Me._tblContact.Entity = Nothing
                    ' The contact is detached after this side is cleared, for the same re-entry
                    ' reason as with the employee.
                    previousValue.tblNotes.Remove(Me)
                End If
                Me._tblContact.Entity = value
                If (Not value Is Nothing) Then
                    value.tblNotes.Add(Me)
                    ' The contact key is copied at this point. If the contact's fldContactID is
                    ' 40, the note's key becomes 40, written directly without the guard or its own
                    ' event.
                    Me._fldContactID = New System.Nullable(Of Integer)(value.fldContactID)
                Else
                    ' Clearing the contact also sets the key to Nothing.
                    Me._fldContactID = CType(Nothing, System.Nullable(Of Integer))
                End If
                Me.SendPropertyChanged("tblContact")
            End If
        End Set
    End Property

    ''' <summary>
    ''' The data context subscribes to these events to track changes. PropertyChanging tells it to
    ''' keep the old state before the first write.
    ''' </summary>
    Public Event PropertyChanging As System.ComponentModel.PropertyChangingEventHandler Implements System.ComponentModel.INotifyPropertyChanging.PropertyChanging
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Overridable, so a derived class can add work around the change notice.
    ''' </summary>
    Protected Overridable Sub SendPropertyChanging()
        ' PropertyChangingEvent is the hidden backing field of the event. It is Nothing when no
        ' handler is attached, and then nothing is raised.
        If Not (Me.PropertyChangingEvent Is Nothing) Then
            RaiseEvent PropertyChanging(Me, emptyChangingEventArgs)
        End If
    End Sub

    ''' <summary>
    ''' Called by every setter after its field write, with the public property name, not the Storage
    ''' field name.
    ''' </summary>
    Protected Overridable Sub SendPropertyChanged(ByVal propertyName As String)
        If Not (Me.PropertyChangedEvent Is Nothing) Then
            ' A new args object is built per call because, unlike PropertyChanging, each notice
            ' carries its own property name.
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End If
    End Sub

End Class
