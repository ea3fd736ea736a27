' Maps one row of the dbo.valTblProjectDescriptions table to a LINQ to SQL entity, with one
' property per column and four child collections linked by the identity key. Every column setter
' follows the same protocol: it compares the new value with the stored one and returns silently if
' they match. Otherwise it raises PropertyChanging, writes the backing field, then raises
' PropertyChanged with the property's name. The DataContext change tracker and any data bindings
' rely on that order to see original and new values. The EntitySet fields are created in the
' constructor with attach and detach callbacks, so adding or removing a child also sets or clears
' the child's back-reference to this object. Every column except the rowversion opts out of
' concurrency checks, which leaves that column as the only conflict test on update and delete.
Imports System.Data.Linq
Imports System.Data.Linq.Mapping
Imports System.Data.SqlTypes
Imports System.ComponentModel

''' <summary>
''' The Name here is what LINQ to SQL writes into generated SQL, so renaming the class or its
''' properties does not change which table is read or written.
''' </summary>
<Global.System.Data.Linq.Mapping.TableAttribute(Name:="dbo.valTblProjectDescriptions")>
Public Class valTblProjectDescription
    Implements INotifyPropertyChanging, INotifyPropertyChanged

    ''' <summary>
    ''' One shared instance with an empty property name is reused for every PropertyChanging
    ''' notification, so no argument object is allocated per set. Listeners are told only that
    ''' something on this entity is about to change, never which property.
    ''' </summary>
    Private Shared emptyChangingEventArgs As PropertyChangingEventArgs = New PropertyChangingEventArgs(String.Empty)

    ''' <summary>
    ''' Builds the four child collections before any property is read, so the association getters
    ''' never return Nothing for an instance made by this constructor. LINQ to SQL also calls this
    ''' parameterless constructor when it materializes rows from a query.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        ' Each EntitySet gets a pair of callbacks. For example, adding a tblProject to tblProjects
        ' makes the set call attach_tblProjects with it, and removing it calls detach_tblProjects.
        Me._tblProjects = New EntitySet(Of tblProject)(AddressOf Me.attach_tblProjects, AddressOf Me.detach_tblProjects)
        ' Same wiring as above for the status relationship rows; each collection has its own
        ' callback pair, so each child type gets its own back-reference update.
        Me._tblProjectDescriptionStatusRelationships = New EntitySet(Of tblProjectDescriptionStatusRelationship)(AddressOf Me.attach_tblProjectDescriptionStatusRelationships, AddressOf Me.detach_tblProjectDescriptionStatusRelationships)
        ' Group relationship rows use the same attach and detach pattern, keyed on
        ' fldProjectDescID like the other collections.
        Me._tblProjectGroupRelationships = New EntitySet(Of tblProjectGroupRelationship)(AddressOf Me.attach_tblProjectGroupRelationships, AddressOf Me.detach_tblProjectGroupRelationships)
        ' Document access rows are joined on their ObjectID column, not on a column named after
        ' this table (see the DocAccessRelations association below).
        Me._DocAccessRelations = New EntitySet(Of DocAccessRelation)(AddressOf Me.attach_DocAccessRelations, AddressOf Me.detach_DocAccessRelations)
    End Sub


    ''' <summary>
    ''' Identity primary key. It stays 0 on a new instance until SubmitChanges inserts the row;
    ''' AutoSync.OnInsert then copies the database-generated value back into this field.
    ''' </summary>
    Private _fldProjectDescID As Integer

    ''' <summary>
    ''' Unlimited in .NET but limited to 255 characters by the NVarChar(255) column; the limit is
    ''' enforced only by the database when changes are submitted.
    ''' </summary>
    Private _fldProjectDescription As String

    ''' <summary>
    ''' Nullable fields mirror columns that allow NULL. Nothing here becomes NULL in SQL, and it is
    ''' a different value from 0.
    ''' </summary>
    Private _fldProjectDescType As System.Nullable(Of Integer)

    Private _fldProjectDescDueDateCount As System.Nullable(Of Integer)

    ''' <summary>
    ''' The due-date month offsets are Double, mapped to Float, so a fractional value such as 1.5
    ''' survives a round trip. Their matching day fields are Integer.
    ''' </summary>
    Private _fldProjectDescFirstDueDateMonths As System.Nullable(Of Double)

    Private _fldProjectDescFirstDueDateDays As System.Nullable(Of Integer)

    Private _fldProjectDescSecondDueDateMonths As System.Nullable(Of Double)

    Private _fldProjectDescSecondDueDateDays As System.Nullable(Of Integer)

    Private _fldProjectDescThirdDueDateMonths As System.Nullable(Of Double)

    Private _fldProjectDescThirdDueDateDays As System.Nullable(Of Integer)

    ''' <summary>
    ''' The estimate month fields below are Integer, unlike the Double due-date months, so
    ''' fractional months cannot be stored for estimates.
    ''' </summary>
    Private _fldProjectDescEstimateCount As System.Nullable(Of Integer)

    Private _fldProjectDesc1stEstimateMonths As System.Nullable(Of Integer)

    Private _fldProjectDesc1stEstimateDays As System.Nullable(Of Integer)

    Private _fldProjectDesc2ndEstimateMonths As System.Nullable(Of Integer)

    Private _fldProjectDesc2ndEstimateDays As System.Nullable(Of Integer)

    Private _fldProjectDesc3rdEstimateMonths As System.Nullable(Of Integer)

    Private _fldProjectDesc3rdEstimateDays As System.Nullable(Of Integer)

    Private _fldProjectDesc4thEstimateMonths As System.Nullable(Of Integer)

    Private _fldProjectDesc4thEstimateDays As System.Nullable(Of Integer)

    ''' <summary>
    ''' Bit columns map to Nullable(Of Boolean), giving three states: True, False and Nothing for
    ''' NULL. Callers testing these must decide how Nothing is treated.
    ''' </summary>
    Private _fldCurrent As System.Nullable(Of Boolean)

    ''' <summary>
    ''' Bounded by the NVarChar(50) column; nothing in this class checks the length.
    ''' </summary>
    Private _fldKey As String

    Private _bolTaxProject As System.Nullable(Of Boolean)

    Private _lngReoccurValue As System.Nullable(Of Integer)

    Private _fldUseFYE As System.Nullable(Of Boolean)

    Private _fldSkipDaysOff As System.Nullable(Of Integer)

    Private _fldTaxYearFlag As System.Nullable(Of Boolean)

    Private _fldUseOffsets As System.Nullable(Of Boolean)

    Private _fldProjectUseStatusGroups As System.Nullable(Of Boolean)

    Private _fldProjectEnforceStatusOrder As System.Nullable(Of Boolean)

    Private _fldProjectAllowMultipleStatuses As System.Nullable(Of Boolean)

    Private _fldProjectCreateStatusGroups As System.Nullable(Of Boolean)

    Private _fldProjectDefaultStatusID As System.Nullable(Of Integer)

    Private _fldProjectStatusOptionsSource As System.Nullable(Of Integer)

    Private _fldDefaultBudgetHours As System.Nullable(Of Integer)

    ''' <summary>
    ''' Money columns map to Decimal, which keeps exact cents, for example 1234.56, without binary
    ''' floating-point rounding.
    ''' </summary>
    Private _fldDefaultBudgetDollars As System.Nullable(Of Decimal)

    Private _fldDefaultBudgetFee As System.Nullable(Of Decimal)

    Private _fldDefaultWorkCodeID As System.Nullable(Of Integer)

    Private _fldAutoFillStatusBegin As System.Nullable(Of Boolean)

    ''' <summary>
    ''' Holds the rowversion bytes that the database generates on every insert and update. It is
    ''' refreshed automatically and is the only value used to detect concurrent edits.
    ''' </summary>
    Private _SSMA_TimeStamp As System.Data.Linq.Binary

    Private _fldBillingDesc As String

    Private _fldUseProjectBilling As System.Nullable(Of Boolean)

    ''' <summary>
    ''' Up to 100 characters per its column mapping; the value is stored and compared as given.
    ''' </summary>
    Private _fldQBListID As String

    Private _fldQBErrorDescription As String

    Private _fldQBDirty As System.Nullable(Of Boolean)

    Private _DefaultProjectPriority As System.Nullable(Of Integer)

    Private _UseProjectDeadlineReminder As System.Nullable(Of Boolean)

    Private _AssignToPreviousStaff As System.Nullable(Of Boolean)

    Private _RolloverAutomatically As System.Nullable(Of Boolean)

    Private _RolloverProject As System.Nullable(Of Boolean)

    Private _SortOrder As System.Nullable(Of Double)

    Private _AutoPopulatePromisedDate As System.Nullable(Of Boolean)

    Private _AutoPopulatePromisedDateDays As System.Nullable(Of Integer)

    ''' <summary>
    ''' The field name is spelled differently from its property, AutoPopulatePromisedDatePeriod. The
    ''' Storage setting on that property must match this spelling exactly, because LINQ to SQL
    ''' locates the field by that name.
    ''' </summary>
    Private _AutoPopluatePromisedDatePeriod As System.Nullable(Of Integer)

    Private _CompleteProjectOnLastAssignment As System.Nullable(Of Boolean)

    Private _AlwaysUseThisDate As System.Nullable(Of Boolean)

    Private _UseProjectBudgets As System.Nullable(Of Boolean)

    Private _AddToActivityList As System.Nullable(Of Boolean)

    Private _ActivityListInterval As System.Nullable(Of Integer)

    Private _AutoFillStatusEnd As System.Nullable(Of Boolean)

    Private _PromptIfAssignedAfterDue As System.Nullable(Of Boolean)

    Private _AssignmentRequiredBeforeCompletion As System.Nullable(Of Integer)

    Private _AutoAddExpenseItems As System.Nullable(Of Boolean)

    ''' <summary>
    ''' Kept as a raw string in an nvarchar(max) column; this class does no XML parsing or
    ''' validation.
    ''' </summary>
    Private _ExpenseXML As String

    Private _ExpenseTimeCardNote As String

    Private _ProjectAddToActivityListValue As System.Nullable(Of Integer)

    Private _AddProjectToActivityList As System.Nullable(Of Boolean)

    Private _ProjectPopupReminders As System.Nullable(Of Boolean)

    Private _ProjectPopupReminderValue As System.Nullable(Of Integer)

    Private _UnprocessedTaskListOn As System.Nullable(Of Boolean)

    Private _UnprocessedTaskListValue As System.Nullable(Of Integer)

    Private _UnprocessedPopupOn As System.Nullable(Of Boolean)

    Private _UnprocessedPopupValue As System.Nullable(Of Integer)

    Private _DefaultStatusPopupOn As System.Nullable(Of Boolean)

    Private _DefaultStatusPopupValue As System.Nullable(Of Integer)

    ''' <summary>
    ''' The four EntitySet fields are assigned once in the constructor and never replaced. The
    ''' association setters copy contents into them instead, so the callbacks stay wired for the
    ''' life of the object.
    ''' </summary>
    Private _tblProjects As EntitySet(Of tblProject)

    Private _tblProjectDescriptionStatusRelationships As EntitySet(Of tblProjectDescriptionStatusRelationship)

    Private _tblProjectGroupRelationships As EntitySet(Of tblProjectGroupRelationship)

    Private _DocAccessRelations As EntitySet(Of DocAccessRelation)

    ''' <summary>
    ''' The DataContext subscribes to this event and, on the first notification, keeps a copy of the
    ''' entity's original values so it can build an UPDATE later.
    ''' </summary>
    Public Event PropertyChanging As PropertyChangingEventHandler Implements INotifyPropertyChanging.PropertyChanging

    ''' <summary>
    ''' Raised after each real change with the property name, which is the name that binding
    ''' frameworks match against.
    ''' </summary>
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Must run before a field is overwritten so the tracker can capture the old value; calling it
    ''' afterwards would record the new value as the original. Overridable, so a subclass can hook
    ''' every change in one place.
    ''' </summary>
    Protected Overridable Sub SendPropertyChanging()
        ' PropertyChangingEvent is the hidden delegate field Visual Basic generates for the event;
        ' when nothing has subscribed it is Nothing and no event is raised.
        If ((Me.PropertyChangingEvent Is Nothing) _
                        = False) Then
            RaiseEvent PropertyChanging(Me, emptyChangingEventArgs)
        End If

    End Sub

    ''' <summary>
    ''' Allocates fresh arguments per call because the name differs per property. The string must
    ''' match the public property name exactly, or bindings listening for that name will not update.
    ''' </summary>
    Protected Overridable Sub SendPropertyChanged(ByVal propertyName As [String])
        If ((Me.PropertyChangedEvent Is Nothing) _
                        = False) Then
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
        End If

    End Sub

    ''' <summary>
    ''' Because the key is database generated, it is left out of INSERT statements. It also opts out
    ''' of update checks, so it is not compared in WHERE clauses beyond identifying the row.
    ''' </summary>
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldProjectDescID", AutoSync:=AutoSync.OnInsert, DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=True, IsDbGenerated:=True, UpdateCheck:=UpdateCheck.Never)>
    Public Property fldProjectDescID() As Integer
        Get
            Return Me._fldProjectDescID
        End Get

        Set(ByVal value As Integer)
            ' The setter pattern used by every column property starts here: if the value is
            ' unchanged, both events are skipped, so assigning the same value again never marks
            ' the row as modified.
            If ((Me._fldProjectDescID = value) _
                        = False) Then
                ' Changing is raised before the assignment and Changed after it. Swapping these
                ' would let the tracker snapshot the new value as the original and miss the
                ' update.
                Me.SendPropertyChanging()
                Me._fldProjectDescID = value
                Me.SendPropertyChanged("fldProjectDescID")
            End If

        End Set
    End Property

    ''' <summary>
    ''' UpdateCheck.Never on a column leaves it out of the WHERE clause of UPDATE and DELETE, so
    ''' another user's edit to this column alone does not cause a conflict.
    ''' </summary>
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldProjectDescription", DbType:="NVarChar(255)", UpdateCheck:=UpdateCheck.Never)>
    Public Property fldProjectDescription() As String
        Get
            Return Me._fldProjectDescription
        End Get

        Set(ByVal value As String)
            ' String.Equals is ordinal and case-sensitive and treats two Nothing values as equal.
            ' Changing "abc" to "ABC", or Nothing to "", therefore counts as a change and is
            ' written to the database.
            If (String.Equals(Me._fldProjectDescription, value) = False) Then
                Me.SendPropertyChanging()
                Me._fldProjectDescription = value
                Me.SendPropertyChanged("fldProjectDescription")
            End If

        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldProjectDescType", DbType:="Int", UpdateCheck:=UpdateCheck.Never)>
    Public Property fldProjectDescType() As System.Nullable(Of Integer)
        Get
            Return Me._fldProjectDescType
        End Get

        Set(ByVal value As System.Nullable(Of Integer))
            ' Nullable.Equals treats two empty values as equal and an empty value as unequal to
            ' any number. For example, a stored Nothing replaced by 0 raises both events, while 5
            ' replaced by 5 raises none.
            If (Me._fldProjectDescType.Equals(value) = False) Then
                Me.SendPropertyChanging()
                Me._fldProjectDescType = value
                Me.SendPropertyChanged("fldProjectDescType")
            End If

        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldProjectDescDueDateCount", DbType:="Int", UpdateCheck:=UpdateCheck.Never)>
    Public Property fldProjectDescDueDateCount() As System.Nullable(Of Integer)
        Get
            Return Me._fldProjectDescDueDateCount
        End Get

        Set(ByVal value As System.Nullable(Of Integer))
            ' Same nullable comparison; the setter applies no range limits, so a negative or zero
            ' count is accepted and only the database schema could reject it.
            If (Me._fldProjectDescDueDateCount.Equals(value) = False) Then
                Me.SendPropertyChanging()
                Me._fldProjectDescDueDateCount = value
                Me.SendPropertyChanged("fldProjectDescDueDateCount")
            End If

        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldProjectDescFirstDueDateMonths", DbType:="Float", UpdateCheck:=UpdateCheck.Never)>
    Public Property fldProjectDescFirstDueDateMonths() As System.Nullable(Of Double)
        Get
            Return Me._fldProjectDescFirstDueDateMonths
        End Get

        Set(ByVal value As System.Nullable(Of Double))
            ' For Double values the comparison goes through Double.Equals, so 1.5 replaced by 1.5
            ' is no change, and NaN replaced by NaN also counts as equal and raises no events.
            If (Me._fldProjectDescFirstDueDateMonths.Equals(value) = False) Then
                Me.SendPropertyChanging()
                Me._fldProjectDescFirstDueDateMonths = value
                Me.SendPropertyChanged("fldProjectDescFirstDueDateMonths")
            End If

        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldProjectDescFirstDueDateDays", DbType:="Int", UpdateCheck:=UpdateCheck.Never)>
    Public Property fldProjectDescFirstDueDateDays() As System.Nullable(Of Integer)
        Get
            Return Me._fldProjectDescFirstDueDateDays
        End Get

        Set(ByVal value As System.Nullable(Of Integer))
            ' Day offsets are plain Int columns; a value such as 30 is stored as given, with no
            ' conversion between months and days.
            If (Me._fldProjectDescFirstDueDateDays.Equals(value) = False) Then
                Me.SendPropertyChanging()
                Me._fldProjectDescFirstDueDateDays = value
                Me.SendPropertyChanged("fldProjectDescFirstDueDateDays")
            End If

        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldProjectDescSecondDueDateMonths", DbType:="Float", UpdateCheck:=UpdateCheck.Never)>
    Public Property fldProjectDescSecondDueDateMonths() As System.Nullable(Of Double)
        Get
            Return Me._fldProjectDescSecondDueDateMonths
        End Get

        Set(ByVal value As System.Nullable(Of Double))
            ' The second due-date pair repeats the first pair's types: Double months, Integer
            ' days.
            If (Me._fldProjectDescSecondDueDateMonths.Equals(value) = False) Then
                Me.SendPropertyChanging()
                Me._fldProjectDescSecondDueDateMonths = value
                Me.SendPropertyChanged("fldProjectDescSecondDueDateMonths")
            End If

        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldProjectDescSecondDueDateDays", DbType:="Int", UpdateCheck:=UpdateCheck.Never)>
    Public Property fldProjectDescSecondDueDateDays() As System.Nullable(Of Integer)
        Get
            Return Me._fldProjectDescSecondDueDateDays
        End Get

        Set(ByVal value As System.Nullable(Of Integer))
            If (Me._fldProjectDescSecondDueDateDays.Equals(value) = False) Then
                Me.SendPropertyChanging()
                Me._fldProjectDescSecondDueDateDays = value
                Me.SendPropertyChanged("fldProjectDescSecondDueDateDays")
            End If

        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldProjectDescThirdDueDateMonths", DbType:="Float", UpdateCheck:=UpdateCheck.Never)>
    Public Property fldProjectDescThirdDueDateMonths() As System.Nullable(Of Double)
        Get
            Return Me._fldProjectDescThirdDueDateMonths
        End Get

        Set(ByVal value As System.Nullable(Of Double))
            ' The third due-date months value follows the same Double comparison rules as the
            ' first.
            If (Me._fldProjectDescThirdDueDateMonths.Equals(value) = False) Then
                Me.SendPropertyChanging()
                Me._fldProjectDescThirdDueDateMonths = value
                Me.SendPropertyChanged("fldProjectDescThirdDueDateMonths")
            End If

        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldProjectDescThirdDueDateDays", DbType:="Int", UpdateCheck:=UpdateCheck.Never)>
    Public Property fldProjectDescThirdDueDateDays() As System.Nullable(Of Integer)
        Get
            Return Me._fldProjectDescThirdDueDateDays
        End Get

        Set(ByVal value As System.Nullable(Of Integer))
            If (Me._fldProjectDescThirdDueDateDays.Equals(value) = False) Then
                Me.SendPropertyChanging()
                Me._fldProjectDescThirdDueDateDays = value
                Me.SendPropertyChanged("fldProjectDescThirdDueDateDays")
            End If

        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldProjectDescEstimateCount", DbType:="Int", UpdateCheck:=UpdateCheck.Never)>
    Public Property fldProjectDescEstimateCount() As System.Nullable(Of Integer)
        Get
            Return Me._fldProjectDescEstimateCount
        End Get

        Set(ByVal value As System.Nullable(Of Integer))
            ' This count is stored independently of the numbered estimate pairs below; the setters
            ' do not check the count against those values.
            If (Me._fldProjectDescEstimateCount.Equals(value) = False) Then
                Me.SendPropertyChanging()
                Me._fldProjectDescEstimateCount = value
                Me.SendPropertyChanged("fldProjectDescEstimateCount")
            End If

        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldProjectDesc1stEstimateMonths", DbType:="Int", UpdateCheck:=UpdateCheck.Never)>
    Public Property fldProjectDesc1stEstimateMonths() As System.Nullable(Of Integer)
        Get
            Return Me._fldProjectDesc1stEstimateMonths
        End Get

        Set(ByVal value As System.Nullable(Of Integer))
            ' The numbered estimate pairs, first through fourth, are each separate Int columns;
            ' the class offers no indexed access across them.
            If (Me._fldProjectDesc1stEstimateMonths.Equals(value) = False) Then
                Me.SendPropertyChanging()
                Me._fldProjectDesc1stEstimateMonths = value
                Me.SendPropertyChanged("fldProjectDesc1stEstimateMonths")
            End If

        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldProjectDesc1stEstimateDays", DbType:="Int", UpdateCheck:=UpdateCheck.Never)>
    Public Property fldProjectDesc1stEstimateDays() As System.Nullable(Of Integer)
        Get
            Return Me._fldProjectDesc1stEstimateDays
        End Get

        Set(ByVal value As System.Nullable(Of Integer))
            If (Me._fldProjectDesc1stEstimateDays.Equals(value) = False) Then
                Me.SendPropertyChanging()
                Me._fldProjectDesc1stEstimateDays = value
                Me.SendPropertyChanged("fldProjectDesc1stEstimateDays")
            End If

        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldProjectDesc2ndEstimateMonths", DbType:="Int", UpdateCheck:=UpdateCheck.Never)>
    Public Property fldProjectDesc2ndEstimateMonths() As System.Nullable(Of Integer)
        Get
            Return Me._fldProjectDesc2ndEstimateMonths
        End Get

        Set(ByVal value As System.Nullable(Of Integer))
            If (Me._fldProjectDesc2ndEstimateMonths.Equals(value) = False) Then
                Me.SendPropertyChanging()
                Me._fldProjectDesc2ndEstimateMonths = value
                Me.SendPropertyChanged("fldProjectDesc2ndEstimateMonths")
            End If

        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldProjectDesc2ndEstimateDays", DbType:="Int", UpdateCheck:=UpdateCheck.Never)>
    Public Property fldProjectDesc2ndEstimateDays() As System.Nullable(Of Integer)
        Get
            Return Me._fldProjectDesc2ndEstimateDays
        End Get

        Set(ByVal value As System.Nullable(Of Integer))
            If (Me._fldProjectDesc2ndEstimateDays.Equals(value) = False) Then
                Me.SendPropertyChanging()
                Me._fldProjectDesc2ndEstimateDays = value
                Me.SendPropertyChanged("fldProjectDesc2ndEstimateDays")
            End If

        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldProjectDesc3rdEstimateMonths", DbType:="Int", UpdateCheck:=UpdateCheck.Never)>
    Public Property fldProjectDesc3rdEstimateMonths() As System.Nullable(Of Integer)
        Get
            Return Me._fldProjectDesc3rdEstimateMonths
        End Get

        Set(ByVal value As System.Nullable(Of Integer))
            If (Me._fldProjectDesc3rdEstimateMonths.Equals(value) = False) Then
                Me.SendPropertyChanging()
                Me._fldProjectDesc3rdEstimateMonths = value
                Me.SendPropertyChanged("fldProjectDesc3rdEstimateMonths")
            End If

        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldProjectDesc3rdEstimateDays", DbType:="Int", UpdateCheck:=UpdateCheck.Never)>
    Public Property fldProjectDesc3rdEstimateDays() As System.Nullable(Of Integer)
        Get
            Return Me._fldProjectDesc3rdEstimateDays
        End Get

        Set(ByVal value As System.Nullable(Of Integer))
            If (Me._fldProjectDesc3rdEstimateDays.Equals(value) = False) Then
                Me.SendPropertyChanging()
                Me._fldProjectDesc3rdEstimateDays = value
                Me.SendPropertyChanged("fldProjectDesc3rdEstimateDays")
            End If

        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldProjectDesc4thEstimateMonths", DbType:="Int", UpdateCheck:=UpdateCheck.Never)>
    Public Property fldProjectDesc4thEstimateMonths() As System.Nullable(Of Integer)
        Get
            Return Me._fldProjectDesc4thEstimateMonths
        End Get

        Set(ByVal value As System.Nullable(Of Integer))
            If (Me._fldProjectDesc4thEstimateMonths.Equals(value) = False) Then
                Me.SendPropertyChanging()
                Me._fldProjectDesc4thEstimateMonths = value
                Me.SendPropertyChanged("fldProjectDesc4thEstimateMonths")
            End If

        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldProjectDesc4thEstimateDays", DbType:="Int", UpdateCheck:=UpdateCheck.Never)>
    Public Property fldProjectDesc4thEstimateDays() As System.Nullable(Of Integer)
        Get
            Return Me._fldProjectDesc4thEstimateDays
        End Get

        Set(ByVal value As System.Nullable(Of Integer))
            ' The last of the four estimate pairs; each setter raises its own notification, so
            ' setting a whole pair raises two Changing and two Changed events.
            If (Me._fldProjectDesc4thEstimateDays.Equals(value) = False) Then
                Me.SendPropertyChanging()
                Me._fldProjectDesc4thEstimateDays = value
                Me.SendPropertyChanged("fldProjectDesc4thEstimateDays")
            End If

        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldCurrent", DbType:="Bit", UpdateCheck:=UpdateCheck.Never)>
    Public Property fldCurrent() As System.Nullable(Of Boolean)
        Get
            Return Me._fldCurrent
        End Get

        Set(ByVal value As System.Nullable(Of Boolean))
            ' A Nothing value here is a valid third state, distinct from False, and both
            ' Nothing-to-False and False-to-Nothing raise change events.
            If (Me._fldCurrent.Equals(value) = False) Then
                Me.SendPropertyChanging()
                Me._fldCurrent = value
                Me.SendPropertyChanged("fldCurrent")
            End If

        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldKey", DbType:="NVarChar(50)", UpdateCheck:=UpdateCheck.Never)>
    Public Property fldKey() As String
        Get
            Return Me._fldKey
        End Get

        Set(ByVal value As String)
            ' Ordinal comparison means keys differing only in case are treated as different values
            ' by this setter.
            If (String.Equals(Me._fldKey, value) = False) Then
                Me.SendPropertyChanging()
                Me._fldKey = value
                Me.SendPropertyChanged("fldKey")
            End If

        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_bolTaxProject", DbType:="Bit", UpdateCheck:=UpdateCheck.Never)>
    Public Property bolTaxProject() As System.Nullable(Of Boolean)
        Get
            Return Me._bolTaxProject
        End Get

        Set(ByVal value As System.Nullable(Of Boolean))
            ' The column name keeps the bol prefix, so the property and the column share the same
            ' name and no Name override is needed.
            If (Me._bolTaxProject.Equals(value) = False) Then
                Me.SendPropertyChanging()
                Me._bolTaxProject = value
                Me.SendPropertyChanged("bolTaxProject")
            End If

        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_lngReoccurValue", DbType:="Int", UpdateCheck:=UpdateCheck.Never)>
    Public Property lngReoccurValue() As System.Nullable(Of Integer)
        Get
            Return Me._lngReoccurValue
        End Get

        Set(ByVal value As System.Nullable(Of Integer))
            ' Declared Integer to match the Int column despite the lng prefix in its name; values
            ' beyond Integer range cannot be stored.
            If (Me._lngReoccurValue.Equals(value) = False) Then
                Me.SendPropertyChanging()
                Me._lngReoccurValue = value
                Me.SendPropertyChanged("lngReoccurValue")
            End If

        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldUseFYE", DbType:="Bit", UpdateCheck:=UpdateCheck.Never)>
    Public Property fldUseFYE() As System.Nullable(Of Boolean)
        Get
            Return Me._fldUseFYE
        End Get

        Set(ByVal value As System.Nullable(Of Boolean))
            If (Me._fldUseFYE.Equals(value) = False) Then
                Me.SendPropertyChanging()
                Me._fldUseFYE = value
                Me.SendPropertyChanged("fldUseFYE")
            End If

        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldSkipDaysOff", DbType:="Int", UpdateCheck:=UpdateCheck.Never)>
    Public Property fldSkipDaysOff() As System.Nullable(Of Integer)
        Get
            Return Me._fldSkipDaysOff
        End Get

        Set(ByVal value As System.Nullable(Of Integer))
            ' Mapped as Int rather than Bit, so this is a number and not a flag, even though its
            ' name reads like one.
            If (Me._fldSkipDaysOff.Equals(value) = False) Then
                Me.SendPropertyChanging()
                Me._fldSkipDaysOff = value
                Me.SendPropertyChanged("fldSkipDaysOff")
            End If

        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldTaxYearFlag", DbType:="Bit", UpdateCheck:=UpdateCheck.Never)>
    Public Property fldTaxYearFlag() As System.Nullable(Of Boolean)
        Get
            Return Me._fldTaxYearFlag
        End Get

        Set(ByVal value As System.Nullable(Of Boolean))
            If (Me._fldTaxYearFlag.Equals(value) = False) Then
                Me.SendPropertyChanging()
                Me._fldTaxYearFlag = value
                Me.SendPropertyChanged("fldTaxYearFlag")
            End If

        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldUseOffsets", DbType:="Bit", UpdateCheck:=UpdateCheck.Never)>
    Public Property fldUseOffsets() As System.Nullable(Of Boolean)
        Get
            Return Me._fldUseOffsets
        End Get

        Set(ByVal value As System.Nullable(Of Boolean))
            If (Me._fldUseOffsets.Equals(value) = False) Then
                Me.SendPropertyChanging()
                Me._fldUseOffsets = value
                Me.SendPropertyChanged("fldUseOffsets")
            End If

        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldProjectUseStatusGroups", DbType:="Bit", UpdateCheck:=UpdateCheck.Never)>
    Public Property fldProjectUseStatusGroups() As System.Nullable(Of Boolean)
        Get
            Return Me._fldProjectUseStatusGroups
        End Get

        Set(ByVal value As System.Nullable(Of Boolean))
            If (Me._fldProjectUseStatusGroups.Equals(value) = False) Then
                Me.SendPropertyChanging()
                Me._fldProjectUseStatusGroups = value
                Me.SendPropertyChanged("fldProjectUseStatusGroups")
            End If

        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldProjectEnforceStatusOrder", DbType:="Bit", UpdateCheck:=UpdateCheck.Never)>
    Public Property fldProjectEnforceStatusOrder() As System.Nullable(Of Boolean)
        Get
            Return Me._fldProjectEnforceStatusOrder
        End Get

        Set(ByVal value As System.Nullable(Of Boolean))
            If (Me._fldProjectEnforceStatusOrder.Equals(value) = False) Then
                Me.SendPropertyChanging()
                Me._fldProjectEnforceStatusOrder = value
                Me.SendPropertyChanged("fldProjectEnforceStatusOrder")
            End If

        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldProjectAllowMultipleStatuses", DbType:="Bit", UpdateCheck:=UpdateCheck.Never)>
    Public Property fldProjectAllowMultipleStatuses() As System.Nullable(Of Boolean)
        Get
            Return Me._fldProjectAllowMultipleStatuses
        End Get

        Set(ByVal value As System.Nullable(Of Boolean))
            If (Me._fldProjectAllowMultipleStatuses.Equals(value) = False) Then
                Me.SendPropertyChanging()
                Me._fldProjectAllowMultipleStatuses = value
                Me.SendPropertyChanged("fldProjectAllowMultipleStatuses")
            End If

        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldProjectCreateStatusGroups", DbType:="Bit", UpdateCheck:=UpdateCheck.Never)>
    Public Property fldProjectCreateStatusGroups() As System.Nullable(Of Boolean)
        Get
            Return Me._fldProjectCreateStatusGroups
        End Get

        Set(ByVal value As System.Nullable(Of Boolean))
            If (Me._fldProjectCreateStatusGroups.Equals(value) = False) Then
                Me.SendPropertyChanging()
                Me._fldProjectCreateStatusGroups = value
                Me.SendPropertyChanged("fldProjectCreateStatusGroups")
            End If

        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldProjectDefaultStatusID", DbType:="Int", UpdateCheck:=UpdateCheck.Never)>
    Public Property fldProjectDefaultStatusID() As System.Nullable(Of Integer)
        Get
            Return Me._fldProjectDefaultStatusID
        End Get

        Set(ByVal value As System.Nullable(Of Integer))
            ' Stored as a bare nullable integer. No association to another entity is declared for
            ' it here, so no referential navigation comes from this class.
            If (Me._fldProjectDefaultStatusID.Equals(value) = False) Then
                Me.SendPropertyChanging()
                Me._fldProjectDefaultStatusID = value
                Me.SendPropertyChanged("fldProjectDefaultStatusID")
            End If

        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldProjectStatusOptionsSource", DbType:="Int", UpdateCheck:=UpdateCheck.Never)>
    Public Property fldProjectStatusOptionsSource() As System.Nullable(Of Integer)
        Get
            Return Me._fldProjectStatusOptionsSource
        End Get

        Set(ByVal value As System.Nullable(Of Integer))
            If (Me._fldProjectStatusOptionsSource.Equals(value) = False) Then
                Me.SendPropertyChanging()
                Me._fldProjectStatusOptionsSource = value
                Me.SendPropertyChanged("fldProjectStatusOptionsSource")
            End If

        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldDefaultBudgetHours", DbType:="Int", UpdateCheck:=UpdateCheck.Never)>
    Public Property fldDefaultBudgetHours() As System.Nullable(Of Integer)
        Get
            Return Me._fldDefaultBudgetHours
        End Get

        Set(ByVal value As System.Nullable(Of Integer))
            If (Me._fldDefaultBudgetHours.Equals(value) = False) Then
                Me.SendPropertyChanging()
                Me._fldDefaultBudgetHours = value
                Me.SendPropertyChanged("fldDefaultBudgetHours")
            End If

        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldDefaultBudgetDollars", DbType:="Money", UpdateCheck:=UpdateCheck.Never)>
    Public Property fldDefaultBudgetDollars() As System.Nullable(Of Decimal)
        Get
            Return Me._fldDefaultBudgetDollars
        End Get

        Set(ByVal value As System.Nullable(Of Decimal))
            ' Decimal equality ignores trailing zeros, so 10.0 replaced by 10.00 raises no change.
            If (Me._fldDefaultBudgetDollars.Equals(value) = False) Then
                Me.SendPropertyChanging()
                Me._fldDefaultBudgetDollars = value
                Me.SendPropertyChanged("fldDefaultBudgetDollars")
            End If

        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldDefaultBudgetFee", DbType:="Money", UpdateCheck:=UpdateCheck.Never)>
    Public Property fldDefaultBudgetFee() As System.Nullable(Of Decimal)
        Get
            Return Me._fldDefaultBudgetFee
        End Get

        Set(ByVal value As System.Nullable(Of Decimal))
            If (Me._fldDefaultBudgetFee.Equals(value) = False) Then
                Me.SendPropertyChanging()
                Me._fldDefaultBudgetFee = value
                Me.SendPropertyChanged("fldDefaultBudgetFee")
            End If

        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldDefaultWorkCodeID", DbType:="Int", UpdateCheck:=UpdateCheck.Never)>
    Public Property fldDefaultWorkCodeID() As System.Nullable(Of Integer)
        Get
            Return Me._fldDefaultWorkCodeID
        End Get

        Set(ByVal value As System.Nullable(Of Integer))
            If (Me._fldDefaultWorkCodeID.Equals(value) = False) Then
                Me.SendPropertyChanging()
                Me._fldDefaultWorkCodeID = value
                Me.SendPropertyChanged("fldDefaultWorkCodeID")
            End If

        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldAutoFillStatusBegin", DbType:="Bit", UpdateCheck:=UpdateCheck.Never)>
    Public Property fldAutoFillStatusBegin() As System.Nullable(Of Boolean)
        Get
            Return Me._fldAutoFillStatusBegin
        End Get

        Set(ByVal value As System.Nullable(Of Boolean))
            If (Me._fldAutoFillStatusBegin.Equals(value) = False) Then
                Me.SendPropertyChanging()
                Me._fldAutoFillStatusBegin = value
                Me.SendPropertyChanged("fldAutoFillStatusBegin")
            End If

        End Set
    End Property

    ''' <summary>
    ''' IsVersion makes LINQ to SQL add this column to the WHERE clause of UPDATE and DELETE. If
    ''' another writer has changed the row since it was read, no row matches and SubmitChanges
    ''' reports a change conflict. AutoSync.Always re-reads the new bytes after every insert and
    ''' update.
    ''' </summary>
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_SSMA_TimeStamp", AutoSync:=AutoSync.Always, DbType:="rowversion NOT NULL", CanBeNull:=False, IsDbGenerated:=True, IsVersion:=True, UpdateCheck:=UpdateCheck.Never)>
    Public Property SSMA_TimeStamp() As System.Data.Linq.Binary
        Get
            Return Me._SSMA_TimeStamp
        End Get

        Set(ByVal value As System.Data.Linq.Binary)
            ' Object.Equals handles Nothing on either side and otherwise defers to Binary's own
            ' equality, which compares the byte contents, so a fresh Binary with equal bytes is
            ' not a change.
            If (Object.Equals(Me._SSMA_TimeStamp, value) = False) Then
                Me.SendPropertyChanging()
                Me._SSMA_TimeStamp = value
                Me.SendPropertyChanged("SSMA_TimeStamp")
            End If

        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldBillingDesc", DbType:="NVarChar(MAX)", UpdateCheck:=UpdateCheck.Never)>
    Public Property fldBillingDesc() As String
        Get
            Return Me._fldBillingDesc
        End Get

        Set(ByVal value As String)
            ' nvarchar(max) leaves no practical length limit, unlike the 255 and 50 character
            ' columns above.
            If (String.Equals(Me._fldBillingDesc, value) = False) Then
                Me.SendPropertyChanging()
                Me._fldBillingDesc = value
                Me.SendPropertyChanged("fldBillingDesc")
            End If

        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldUseProjectBilling", DbType:="Bit", UpdateCheck:=UpdateCheck.Never)>
    Public Property fldUseProjectBilling() As System.Nullable(Of Boolean)
        Get
            Return Me._fldUseProjectBilling
        End Get

        Set(ByVal value As System.Nullable(Of Boolean))
            If (Me._fldUseProjectBilling.Equals(value) = False) Then
                Me.SendPropertyChanging()
                Me._fldUseProjectBilling = value
                Me.SendPropertyChanged("fldUseProjectBilling")
            End If

        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldQBListID", DbType:="NVarChar(100)", UpdateCheck:=UpdateCheck.Never)>
    Public Property fldQBListID() As String
        Get
            Return Me._fldQBListID
        End Get

        Set(ByVal value As String)
            ' An empty string and Nothing differ here, so clearing this value with "" writes an
            ' empty string, not NULL.
            If (String.Equals(Me._fldQBListID, value) = False) Then
                Me.SendPropertyChanging()
                Me._fldQBListID = value
                Me.SendPropertyChanged("fldQBListID")
            End If

        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldQBErrorDescription", DbType:="NVarChar(MAX)", UpdateCheck:=UpdateCheck.Never)>
    Public Property fldQBErrorDescription() As String
        Get
            Return Me._fldQBErrorDescription
        End Get

        Set(ByVal value As String)
            If (String.Equals(Me._fldQBErrorDescription, value) = False) Then
                Me.SendPropertyChanging()
                Me._fldQBErrorDescription = value
                Me.SendPropertyChanged("fldQBErrorDescription")
            End If

        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldQBDirty", DbType:="Bit", UpdateCheck:=UpdateCheck.Never)>
    Public Property fldQBDirty() As System.Nullable(Of Boolean)
        Get
            Return Me._fldQBDirty
        End Get

        Set(ByVal value As System.Nullable(Of Boolean))
            ' Treated like the other Bit flags: Nothing, False and True are all distinct to this
            ' setter.
            If (Me._fldQBDirty.Equals(value) = False) Then
                Me.SendPropertyChanging()
                Me._fldQBDirty = value
                Me.SendPropertyChanged("fldQBDirty")
            End If

        End Set
    End Property

    ''' <summary>
    ''' The lowercase int in DbType is read the same as Int; SQL Server type names are
    ''' case-insensitive.
    ''' </summary>
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_DefaultProjectPriority", DbType:="int", UpdateCheck:=UpdateCheck.Never)>
    Public Property DefaultProjectPriority() As System.Nullable(Of Integer)
        Get
            Return Me._DefaultProjectPriority
        End Get

        Set(ByVal value As System.Nullable(Of Integer))
            If (Me._DefaultProjectPriority.Equals(value) = False) Then
                Me.SendPropertyChanging()
                Me._DefaultProjectPriority = value
                Me.SendPropertyChanged("DefaultProjectPriority")
            End If

        End Set
    End Property

    ''' <summary>
    ''' Name overrides the column name: LINQ queries use UseProjectDeadlineReminder, while the SQL
    ''' generated against the table uses UseDeadlineReminders. Raw SQL must use the column name.
    ''' </summary>
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_UseProjectDeadlineReminder", DbType:="bit", Name:="UseDeadlineReminders", UpdateCheck:=UpdateCheck.Never)>
    Public Property UseProjectDeadlineReminder() As System.Nullable(Of Boolean)
        Get
            Return Me._UseProjectDeadlineReminder
        End Get

        Set(ByVal value As System.Nullable(Of Boolean))
            If (Me._UseProjectDeadlineReminder.Equals(value) = False) Then
                Me.SendPropertyChanging()
                Me._UseProjectDeadlineReminder = value
                Me.SendPropertyChanged("UseProjectDeadlineReminder")
            End If

        End Set
    End Property

    ''' <summary>
    ''' Another renamed column. AssignToPreviousStaff is read from and written to the
    ''' KeepPreviousStaff column.
    ''' </summary>
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_AssignToPreviousStaff", DbType:="bit", Name:="KeepPreviousStaff", UpdateCheck:=UpdateCheck.Never)>
    Public Property AssignToPreviousStaff() As System.Nullable(Of Boolean)
        Get
            Return Me._AssignToPreviousStaff
        End Get

        Set(ByVal value As System.Nullable(Of Boolean))
            If (Me._AssignToPreviousStaff.Equals(value) = False) Then
                Me.SendPropertyChanging()
                Me._AssignToPreviousStaff = value
                Me.SendPropertyChanged("AssignToPreviousStaff")
            End If

        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_RolloverAutomatically", DbType:="bit", UpdateCheck:=UpdateCheck.Never)>
    Public Property RolloverAutomatically() As System.Nullable(Of Boolean)
        Get
            Return Me._RolloverAutomatically
        End Get

        Set(ByVal value As System.Nullable(Of Boolean))
            If (Me._RolloverAutomatically.Equals(value) = False) Then
                Me.SendPropertyChanging()
                Me._RolloverAutomatically = value
                Me.SendPropertyChanged("RolloverAutomatically")
            End If

        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_RolloverProject", DbType:="bit", UpdateCheck:=UpdateCheck.Never)>
    Public Property RolloverProject() As System.Nullable(Of Boolean)
        Get
            Return Me._RolloverProject
        End Get

        Set(ByVal value As System.Nullable(Of Boolean))
            If (Me._RolloverProject.Equals(value) = False) Then
                Me.SendPropertyChanging()
                Me._RolloverProject = value
                Me.SendPropertyChanged("RolloverProject")
            End If

        End Set
    End Property

    ''' <summary>
    ''' Stored as Float, so sort keys such as 2.5 can sit between 2 and 3 without renumbering other
    ''' rows.
    ''' </summary>
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_SortOrder", DbType:="Float", UpdateCheck:=UpdateCheck.Never)>
    Public Property SortOrder() As System.Nullable(Of Double)
        Get
            Return Me._SortOrder
        End Get

        Set(ByVal value As System.Nullable(Of Double))
            If (Me._SortOrder.Equals(value) = False) Then
                Me.SendPropertyChanging()
                Me._SortOrder = value
                Me.SendPropertyChanged("SortOrder")
            End If

        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_AutoPopulatePromisedDate", DbType:="bit", UpdateCheck:=UpdateCheck.Never)>
    Public Property AutoPopulatePromisedDate() As System.Nullable(Of Boolean)
        Get
            Return Me._AutoPopulatePromisedDate
        End Get

        Set(ByVal value As System.Nullable(Of Boolean))
            If (Me._AutoPopulatePromisedDate.Equals(value) = False) Then
                Me.SendPropertyChanging()
                Me._AutoPopulatePromisedDate = value
                Me.SendPropertyChanged("AutoPopulatePromisedDate")
            End If

        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_AutoPopulatePromisedDateDays", DbType:="int", UpdateCheck:=UpdateCheck.Never)>
    Public Property AutoPopulatePromisedDateDays() As System.Nullable(Of Integer)
        Get
            Return Me._AutoPopulatePromisedDateDays
        End Get

        Set(ByVal value As System.Nullable(Of Integer))
            If (Me._AutoPopulatePromisedDateDays.Equals(value) = False) Then
                Me.SendPropertyChanging()
                Me._AutoPopulatePromisedDateDays = value
                Me.SendPropertyChanged("AutoPopulatePromisedDateDays")
            End If

        End Set
    End Property

    ''' <summary>
    ''' Storage names the misspelled backing field while the property and its notification use the
    ''' correct spelling. Renaming either the field or this Storage value alone would break the
    ''' mapping at run time, not at compile time.
    ''' </summary>
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_AutoPopluatePromisedDatePeriod", DbType:="int", UpdateCheck:=UpdateCheck.Never)>
    Public Property AutoPopulatePromisedDatePeriod() As System.Nullable(Of Integer)
        Get
            Return Me._AutoPopluatePromisedDatePeriod
        End Get

        Set(ByVal value As System.Nullable(Of Integer))
            If (Me._AutoPopluatePromisedDatePeriod.Equals(value) = False) Then
                Me.SendPropertyChanging()
                Me._AutoPopluatePromisedDatePeriod = value
                ' The name passed here is the property name, not the field name, which is what
                ' listeners bound to this property expect.
                Me.SendPropertyChanged("AutoPopulatePromisedDatePeriod")
            End If

        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_CompleteProjectOnLastAssignment", DbType:="bit", UpdateCheck:=UpdateCheck.Never)>
    Public Property CompleteProjectOnLastAssignment() As System.Nullable(Of Boolean)
        Get
            Return Me._CompleteProjectOnLastAssignment
        End Get

        Set(ByVal value As System.Nullable(Of Boolean))
            If (Me._CompleteProjectOnLastAssignment.Equals(value) = False) Then
                Me.SendPropertyChanging()
                Me._CompleteProjectOnLastAssignment = value
                Me.SendPropertyChanged("CompleteProjectOnLastAssignment")
            End If

        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_AlwaysUseThisDate", DbType:="bit", UpdateCheck:=UpdateCheck.Never)>
    Public Property AlwaysUseThisDate() As System.Nullable(Of Boolean)
        Get
            Return Me._AlwaysUseThisDate
        End Get

        Set(ByVal value As System.Nullable(Of Boolean))
            If (Me._AlwaysUseThisDate.Equals(value) = False) Then
                Me.SendPropertyChanging()
                Me._AlwaysUseThisDate = value
                Me.SendPropertyChanged("AlwaysUseThisDate")
            End If

        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_UseProjectBudgets", DbType:="bit", UpdateCheck:=UpdateCheck.Never)>
    Public Property UseProjectBudgets() As System.Nullable(Of Boolean)
        Get
            Return Me._UseProjectBudgets
        End Get

        Set(ByVal value As System.Nullable(Of Boolean))
            If (Me._UseProjectBudgets.Equals(value) = False) Then
                Me.SendPropertyChanging()
                Me._UseProjectBudgets = value
                Me.SendPropertyChanged("UseProjectBudgets")
            End If

        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_AddToActivityList", DbType:="bit", UpdateCheck:=UpdateCheck.Never)>
    Public Property AddToActivityList() As System.Nullable(Of Boolean)
        Get
            Return Me._AddToActivityList
        End Get

        Set(ByVal value As System.Nullable(Of Boolean))
            If (Me._AddToActivityList.Equals(value) = False) Then
                Me.SendPropertyChanging()
                Me._AddToActivityList = value
                Me.SendPropertyChanged("AddToActivityList")
            End If

        End Set
    End Property

    ''' <summary>
    ''' A bare integer with no unit enforced here; how it is interpreted is left to the code that
    ''' reads it.
    ''' </summary>
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_ActivityListInterval", DbType:="Int", UpdateCheck:=UpdateCheck.Never)>
    Public Property ActivityListInterval() As System.Nullable(Of Integer)
        Get
            Return Me._ActivityListInterval
        End Get

        Set(ByVal value As System.Nullable(Of Integer))
            If (Me._ActivityListInterval.Equals(value) = False) Then
                Me.SendPropertyChanging()
                Me._ActivityListInterval = value
                Me.SendPropertyChanged("ActivityListInterval")
            End If

        End Set
    End Property

    ''' <summary>
    ''' The property name AutoFillStatusEnd differs from its column, fldAutoAssignStatusEndDate. The
    ''' Name override keeps queries against the property mapped to the right column.
    ''' </summary>
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_AutoFillStatusEnd", DbType:="bit", Name:="fldAutoAssignStatusEndDate", UpdateCheck:=UpdateCheck.Never)>
    Public Property AutoFillStatusEnd() As System.Nullable(Of Boolean)
        Get
            Return Me._AutoFillStatusEnd
        End Get

        Set(ByVal value As System.Nullable(Of Boolean))
            If (Me._AutoFillStatusEnd.Equals(value) = False) Then
                Me.SendPropertyChanging()
                Me._AutoFillStatusEnd = value
                Me.SendPropertyChanged("AutoFillStatusEnd")
            End If

        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_PromptIfAssignedAfterDue", DbType:="bit", UpdateCheck:=UpdateCheck.Never)>
    Public Property PromptIfAssignedAfterDue() As System.Nullable(Of Boolean)
        Get
            Return Me._PromptIfAssignedAfterDue
        End Get

        Set(ByVal value As System.Nullable(Of Boolean))
            If (Me._PromptIfAssignedAfterDue.Equals(value) = False) Then
                Me.SendPropertyChanging()
                Me._PromptIfAssignedAfterDue = value
                Me.SendPropertyChanged("PromptIfAssignedAfterDue")
            End If

        End Set
    End Property

    ''' <summary>
    ''' An Int column despite its wording, so it holds a number rather than a yes-or-no flag.
    ''' </summary>
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_AssignmentRequiredBeforeCompletion", DbType:="int", UpdateCheck:=UpdateCheck.Never)>
    Public Property AssignmentRequiredBeforeCompletion() As System.Nullable(Of Integer)
        Get
            Return Me._AssignmentRequiredBeforeCompletion
        End Get

        Set(ByVal value As System.Nullable(Of Integer))
            If (Me._AssignmentRequiredBeforeCompletion.Equals(value) = False) Then
                Me.SendPropertyChanging()
                Me._AssignmentRequiredBeforeCompletion = value
                Me.SendPropertyChanged("AssignmentRequiredBeforeCompletion")
            End If

        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_AutoAddExpenseItems", DbType:="bit", UpdateCheck:=UpdateCheck.Never)>
    Public Property AutoAddExpenseItems() As System.Nullable(Of Boolean)
        Get
            Return Me._AutoAddExpenseItems
        End Get

        Set(ByVal value As System.Nullable(Of Boolean))
            If (Me._AutoAddExpenseItems.Equals(value) = False) Then
                Me.SendPropertyChanging()
                Me._AutoAddExpenseItems = value
                Me.SendPropertyChanged("AutoAddExpenseItems")
            End If

        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_ExpenseXML", DbType:="nvarchar(max)", UpdateCheck:=UpdateCheck.Never)>
    Public Property ExpenseXML() As String
        Get
            Return Me._ExpenseXML
        End Get

        Set(ByVal value As String)
            ' Replacing the XML with an equivalent document that differs only in whitespace still
            ' counts as a change, because the comparison is plain string equality.
            If (String.Equals(Me._ExpenseXML, value) = False) Then
                Me.SendPropertyChanging()
                Me._ExpenseXML = value
                Me.SendPropertyChanged("ExpenseXML")
            End If

        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_ExpenseTimeCardNote", DbType:="nvarchar(max)", UpdateCheck:=UpdateCheck.Never)>
    Public Property ExpenseTimeCardNote() As String
        Get
            Return Me._ExpenseTimeCardNote
        End Get

        Set(ByVal value As String)
            If (String.Equals(Me._ExpenseTimeCardNote, value) = False) Then
                Me.SendPropertyChanging()
                Me._ExpenseTimeCardNote = value
                Me.SendPropertyChanged("ExpenseTimeCardNote")
            End If

        End Set
    End Property

    ''' <summary>
    ''' Each on/value pair, such as this value and the flag below it, is two independent columns;
    ''' the setters do not require the flag to be set before the value is used.
    ''' </summary>
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_ProjectAddToActivityListValue", DbType:="int", UpdateCheck:=UpdateCheck.Never)>
    Public Property ProjectAddToActivityListValue() As System.Nullable(Of Integer)
        Get
            Return Me._ProjectAddToActivityListValue
        End Get

        Set(ByVal value As System.Nullable(Of Integer))
            If (Me._ProjectAddToActivityListValue.Equals(value) = False) Then
                Me.SendPropertyChanging()
                Me._ProjectAddToActivityListValue = value
                Me.SendPropertyChanged("ProjectAddToActivityListValue")
            End If

        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_AddProjectToActivityList", DbType:="bit", UpdateCheck:=UpdateCheck.Never)>
    Public Property AddProjectToActivityList() As System.Nullable(Of Boolean)
        Get
            Return Me._AddProjectToActivityList
        End Get

        Set(ByVal value As System.Nullable(Of Boolean))
            If (Me._AddProjectToActivityList.Equals(value) = False) Then
                Me.SendPropertyChanging()
                Me._AddProjectToActivityList = value
                Me.SendPropertyChanged("AddProjectToActivityList")
            End If

        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_ProjectPopupReminders", DbType:="bit", UpdateCheck:=UpdateCheck.Never)>
    Public Property ProjectPopupReminders() As System.Nullable(Of Boolean)
        Get
            Return Me._ProjectPopupReminders
        End Get

        Set(ByVal value As System.Nullable(Of Boolean))
            If (Me._ProjectPopupReminders.Equals(value) = False) Then
                Me.SendPropertyChanging()
                Me._ProjectPopupReminders = value
                Me.SendPropertyChanged("ProjectPopupReminders")
            End If

        End Set
    End Property

    ''' <summary>
    ''' Stored regardless of ProjectPopupReminders; nothing here clears or validates it when
    ''' reminders are off.
    ''' </summary>
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_ProjectPopupReminderValue", DbType:="int", UpdateCheck:=UpdateCheck.Never)>
    Public Property ProjectPopupReminderValue() As System.Nullable(Of Integer)
        Get
            Return Me._ProjectPopupReminderValue
        End Get

        Set(ByVal value As System.Nullable(Of Integer))
            If (Me._ProjectPopupReminderValue.Equals(value) = False) Then
                Me.SendPropertyChanging()
                Me._ProjectPopupReminderValue = value
                Me.SendPropertyChanged("ProjectPopupReminderValue")
            End If

        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_UnprocessedTaskListOn", DbType:="bit", UpdateCheck:=UpdateCheck.Never)>
    Public Property UnprocessedTaskListOn() As System.Nullable(Of Boolean)
        Get
            Return Me._UnprocessedTaskListOn
        End Get

        Set(ByVal value As System.Nullable(Of Boolean))
            If (Me._UnprocessedTaskListOn.Equals(value) = False) Then
                Me.SendPropertyChanging()
                Me._UnprocessedTaskListOn = value
                Me.SendPropertyChanged("UnprocessedTaskListOn")
            End If

        End Set
    End Property

    ''' <summary>
    ''' Pairs with UnprocessedTaskListOn; like the other value columns it accepts Nothing, zero or
    ''' negatives without checks.
    ''' </summary>
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_UnprocessedTaskListValue", DbType:="int", UpdateCheck:=UpdateCheck.Never)>
    Public Property UnprocessedTaskListValue() As System.Nullable(Of Integer)
        Get
            Return Me._UnprocessedTaskListValue
        End Get

        Set(ByVal value As System.Nullable(Of Integer))
            If (Me._UnprocessedTaskListValue.Equals(value) = False) Then
                Me.SendPropertyChanging()
                Me._UnprocessedTaskListValue = value
                Me.SendPropertyChanged("UnprocessedTaskListValue")
            End If

        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_UnprocessedPopupOn", DbType:="bit", UpdateCheck:=UpdateCheck.Never)>
    Public Property UnprocessedPopupOn() As System.Nullable(Of Boolean)
        Get
            Return Me._UnprocessedPopupOn
        End Get

        Set(ByVal value As System.Nullable(Of Boolean))
            If (Me._UnprocessedPopupOn.Equals(value) = False) Then
                Me.SendPropertyChanging()
                Me._UnprocessedPopupOn = value
                Me.SendPropertyChanged("UnprocessedPopupOn")
            End If

        End Set
    End Property

    ''' <summary>
    ''' Pairs with UnprocessedPopupOn; each setter raises only its own notifications.
    ''' </summary>
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_UnprocessedPopupValue", DbType:="int", UpdateCheck:=UpdateCheck.Never)>
    Public Property UnprocessedPopupValue() As System.Nullable(Of Integer)
        Get
            Return Me._UnprocessedPopupValue
        End Get

        Set(ByVal value As System.Nullable(Of Integer))
            If (Me._UnprocessedPopupValue.Equals(value) = False) Then
                Me.SendPropertyChanging()
                Me._UnprocessedPopupValue = value
                Me.SendPropertyChanged("UnprocessedPopupValue")
            End If

        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_DefaultStatusPopupOn", DbType:="bit", UpdateCheck:=UpdateCheck.Never)>
    Public Property DefaultStatusPopupOn() As System.Nullable(Of Boolean)
        Get
            Return Me._DefaultStatusPopupOn
        End Get

        Set(ByVal value As System.Nullable(Of Boolean))
            If (Me._DefaultStatusPopupOn.Equals(value) = False) Then
                Me.SendPropertyChanging()
                Me._DefaultStatusPopupOn = value
                Me.SendPropertyChanged("DefaultStatusPopupOn")
            End If

        End Set
    End Property

    ''' <summary>
    ''' The last column property; it follows the same compare, notify, assign, notify order as every
    ''' column above it.
    ''' </summary>
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_DefaultStatusPopupValue", DbType:="int", UpdateCheck:=UpdateCheck.Never)>
    Public Property DefaultStatusPopupValue() As System.Nullable(Of Integer)
        Get
            Return Me._DefaultStatusPopupValue
        End Get

        Set(ByVal value As System.Nullable(Of Integer))
            If (Me._DefaultStatusPopupValue.Equals(value) = False) Then
                Me.SendPropertyChanging()
                Me._DefaultStatusPopupValue = value
                Me.SendPropertyChanged("DefaultStatusPopupValue")
            End If

        End Set
    End Property

    ''' <summary>
    ''' Child tblProject rows are those whose fldProjectDescriptionID equals this fldProjectDescID.
    ''' When the entity is attached to a DataContext with deferred loading, the set is filled from
    ''' the database on first enumeration.
    ''' </summary>
    <Global.System.Data.Linq.Mapping.AssociationAttribute(Name:="valTblProjectDescription_tblProject", Storage:="_tblProjects", ThisKey:="fldProjectDescID", OtherKey:="fldProjectDescriptionID")>
    Public Property tblProjects() As EntitySet(Of tblProject)
        Get
            Return Me._tblProjects
        End Get

        Set(ByVal value As EntitySet(Of tblProject))
            ' Assign copies the given items into the existing set instead of replacing the field,
            ' which keeps the attach and detach callbacks in place. Items removed and added during
            ' the copy each pass through those callbacks.
            Me._tblProjects.Assign(value)
        End Set
    End Property

    ''' <summary>
    ''' Status relationship rows match on their fldProjectDescriptionID column, like tblProjects.
    ''' </summary>
    <Global.System.Data.Linq.Mapping.AssociationAttribute(Name:="valTblProjectDescription_tblProjectDescriptionStatusRelationship", Storage:="_tblProjectDescriptionStatusRelationships", ThisKey:="fldProjectDescID", OtherKey:="fldProjectDescriptionID")>
    Public Property tblProjectDescriptionStatusRelationships() As EntitySet(Of tblProjectDescriptionStatusRelationship)
        Get
            Return Me._tblProjectDescriptionStatusRelationships
        End Get

        Set(ByVal value As EntitySet(Of tblProjectDescriptionStatusRelationship))
            ' Setting this property replaces the collection's members, not the collection object;
            ' callers holding a reference to the old set see the new contents.
            Me._tblProjectDescriptionStatusRelationships.Assign(value)
        End Set
    End Property

    ''' <summary>
    ''' Group relationship rows are likewise keyed by fldProjectDescriptionID on the child side.
    ''' </summary>
    <Global.System.Data.Linq.Mapping.AssociationAttribute(Name:="valTblProjectDescription_tblProjectGroupRelationship", Storage:="_tblProjectGroupRelationships", ThisKey:="fldProjectDescID", OtherKey:="fldProjectDescriptionID")>
    Public Property tblProjectGroupRelationships() As EntitySet(Of tblProjectGroupRelationship)
        Get
            Return Me._tblProjectGroupRelationships
        End Get

        Set(ByVal value As EntitySet(Of tblProjectGroupRelationship))
            Me._tblProjectGroupRelationships.Assign(value)
        End Set
    End Property

    ''' <summary>
    ''' The join uses the child's generic ObjectID column, so any DocAccessRelation whose ObjectID
    ''' equals this key is loaded here. The association itself does not filter by any other column.
    ''' </summary>
    <Global.System.Data.Linq.Mapping.AssociationAttribute(Name:="valTblProjectDescription_DocAccessRelation", Storage:="_DocAccessRelations", ThisKey:="fldProjectDescID", OtherKey:="ObjectID")>
    Public Property DocAccessRelations() As EntitySet(Of DocAccessRelation)
        Get
            Return Me._DocAccessRelations
        End Get

        Set(ByVal value As EntitySet(Of DocAccessRelation))
            ' Same Assign behaviour as the other collections: the existing EntitySet is kept and
            ' its contents are swapped.
            Me._DocAccessRelations.Assign(value)
        End Set
    End Property

    ''' <summary>
    ''' Called by the EntitySet when a project is added. It first raises Changing on this parent so
    ''' the tracker records it as affected, then points the child's back-reference at this object so
    ''' both sides of the link agree.
    ''' </summary>
    Private Sub attach_tblProjects(ByVal entity As tblProject)
        Me.SendPropertyChanging()
        entity.valTblProjectDescription = Me
    End Sub

    ''' <summary>
    ''' Called when a project leaves the set; clearing the child's back-reference to Nothing keeps
    ''' it from still pointing at this description.
    ''' </summary>
    Private Sub detach_tblProjects(ByVal entity As tblProject)
        Me.SendPropertyChanging()
        entity.valTblProjectDescription = Nothing
    End Sub

    ''' <summary>
    ''' Adding a status relationship raises Changing here before linking, in the same order as for
    ''' projects.
    ''' </summary>
    Private Sub attach_tblProjectDescriptionStatusRelationships(ByVal entity As tblProjectDescriptionStatusRelationship)
        Me.SendPropertyChanging()
        entity.valTblProjectDescription = Me
    End Sub

    ''' <summary>
    ''' Removing a status relationship unlinks the child by setting its reference to Nothing.
    ''' </summary>
    Private Sub detach_tblProjectDescriptionStatusRelationships(ByVal entity As tblProjectDescriptionStatusRelationship)
        Me.SendPropertyChanging()
        entity.valTblProjectDescription = Nothing
    End Sub

    ''' <summary>
    ''' Keeps the group relationship's back-reference in step with its membership in this
    ''' collection.
    ''' </summary>
    Private Sub attach_tblProjectGroupRelationships(ByVal entity As tblProjectGroupRelationship)
        Me.SendPropertyChanging()
        entity.valTblProjectDescription = Me
    End Sub

    ''' <summary>
    ''' The reverse of the attach above; after removal the child no longer refers to this
    ''' description.
    ''' </summary>
    Private Sub detach_tblProjectGroupRelationships(ByVal entity As tblProjectGroupRelationship)
        Me.SendPropertyChanging()
        entity.valTblProjectDescription = Nothing
    End Sub

    ''' <summary>
    ''' Links a document access row to this description when it is added to DocAccessRelations.
    ''' </summary>
    Private Sub attach_DocAccessRelations(ByVal entity As DocAccessRelation)
        Me.SendPropertyChanging()
        entity.valTblProjectDescription = Me
    End Sub

    ''' <summary>
    ''' Unlinks a document access row when it is removed. Like every callback here, it raises
    ''' Changing on the parent first so the tracker sees the parent as affected.
    ''' </summary>
    Private Sub detach_DocAccessRelations(ByVal entity As DocAccessRelation)
        Me.SendPropertyChanging()
        entity.valTblProjectDescription = Nothing
    End Sub
End Class
