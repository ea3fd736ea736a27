Option Strict On
Option Explicit On

''' <summary>
''' Row of dbo.tblToDos. Columns are the ones LinqLayer and the other parts read or write.
''' </summary>
<Global.System.Data.Linq.Mapping.TableAttribute(Name:="dbo.tblToDos")>  _
Partial Public Class tblToDo
    Implements System.ComponentModel.INotifyPropertyChanging, System.ComponentModel.INotifyPropertyChanged
    
    Private Shared emptyChangingEventArgs As System.ComponentModel.PropertyChangingEventArgs = New System.ComponentModel.PropertyChangingEventArgs(String.Empty)
    
    Private _fldToDoID As Integer
    
    Private _IsArchived As System.Nullable(Of Boolean)
    
    Private _IsCalendarReminder As System.Nullable(Of Boolean)
    
    Private _IsDeleted As System.Nullable(Of Boolean)
    
    Private _IsDirty As System.Nullable(Of Boolean)
    
    Private _IsPrivate As System.Nullable(Of Boolean)
    
    Private _RecurOn As System.Nullable(Of Boolean)
    
    Private _RecurUnit As System.Nullable(Of Integer)
    
    Private _RecurValue As System.Nullable(Of Integer)
    
    Private _ShowOnCalendar As System.Nullable(Of Boolean)
    
    Private _UniqueID As System.Nullable(Of Integer)
    
    Private _fldActivityUnit As System.Nullable(Of Integer)
    
    Private _fldActivityValue As System.Nullable(Of Integer)
    
    Private _fldActualHours As System.Nullable(Of Double)
    
    Private _fldAudit As String
    
    Private _fldBudgetHours As System.Nullable(Of Double)
    
    Private _fldCompletedTime As System.Nullable(Of Date)
    
    Private _fldCreatedBy As System.Nullable(Of Integer)
    
    Private _fldCreatedDate As System.Nullable(Of Date)
    
    Private _fldCreatedTime As System.Nullable(Of Date)
    
    Private _fldEventTypeID As System.Nullable(Of Integer)
    
    Private _fldHistoryID As System.Nullable(Of Integer)
    
    Private _fldModifiedBy As System.Nullable(Of Integer)
    
    Private _fldModifiedDate As System.Nullable(Of Date)
    
    Private _fldOutlookDirty As System.Nullable(Of Boolean)
    
    Private _fldOutlookEntryID As String
    
    Private _fldOutlookLastModified As System.Nullable(Of Date)
    
    Private _fldPhoneNumber As String
    
    Private _fldSentToTimeCard As System.Nullable(Of Boolean)
    
    Private _fldStartTime As System.Nullable(Of Date)
    
    Private _fldStopTime As System.Nullable(Of Date)
    
    Private _fldToDoCompleted As System.Nullable(Of Boolean)
    
    Private _fldToDoCompletedStaffID As System.Nullable(Of Integer)
    
    Private _fldToDoContactID As System.Nullable(Of Integer)
    
    Private _fldToDoCreatedByID As System.Nullable(Of Integer)
    
    Private _fldToDoCreatedStaffID As System.Nullable(Of Integer)
    
    Private _fldToDoDate As System.Nullable(Of Date)
    
    Private _fldToDoDateCompleted As System.Nullable(Of Date)
    
    Private _fldToDoEditedDateTime As System.Nullable(Of Date)
    
    Private _fldToDoEditedStaffID As System.Nullable(Of Integer)
    
    Private _fldToDoEmployeeID As System.Nullable(Of Integer)
    
    Private _fldToDoFor As String
    
    Private _fldToDoMaker As System.Nullable(Of Integer)
    
    Private _fldToDoNew As System.Nullable(Of Boolean)
    
    Private _fldToDoNotes As String
    
    Private _fldToDoPopup As System.Nullable(Of Boolean)
    
    Private _fldToDoPriority As System.Nullable(Of Integer)
    
    Private _fldToDoProjectID As System.Nullable(Of Integer)
    
    Private _fldToDoRecuring As System.Nullable(Of Boolean)
    
    Private _fldToDoReminderDateTime As System.Nullable(Of Date)
    
    Private _fldToDoReminderOn As System.Nullable(Of Boolean)
    
    Private _fldToDoReminderUnit As System.Nullable(Of Integer)
    
    Private _fldToDoReminderValue As System.Nullable(Of Integer)
    
    Private _fldToDoResults As String
    
    Private _fldToDoSubject As String
    
    Private _fldToDoTime As System.Nullable(Of Date)
    
    Private _RecurToDoID As System.Nullable(Of Integer)
    
    Private _fldToDoDueDate As System.Nullable(Of Date)
    
    Private _valTblScheduleColor As System.Data.Linq.EntityRef(Of valTblScheduleColor)
    
    Public Sub New()
        MyBase.New
        Me._valTblScheduleColor = CType(Nothing, System.Data.Linq.EntityRef(Of valTblScheduleColor))
    End Sub
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldToDoID", AutoSync:=Global.System.Data.Linq.Mapping.AutoSync.OnInsert, DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=true, IsDbGenerated:=true, UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldToDoID() As Integer
        Get
            Return Me._fldToDoID
        End Get
        Set
            If ((Me._fldToDoID = value)  _
                        = false) Then
                Me.SendPropertyChanging
                Me._fldToDoID = value
                Me.SendPropertyChanged("fldToDoID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_IsArchived", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property IsArchived() As System.Nullable(Of Boolean)
        Get
            Return Me._IsArchived
        End Get
        Set
            If (Me._IsArchived.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._IsArchived = value
                Me.SendPropertyChanged("IsArchived")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_IsCalendarReminder", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property IsCalendarReminder() As System.Nullable(Of Boolean)
        Get
            Return Me._IsCalendarReminder
        End Get
        Set
            If (Me._IsCalendarReminder.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._IsCalendarReminder = value
                Me.SendPropertyChanged("IsCalendarReminder")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_IsDeleted", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property IsDeleted() As System.Nullable(Of Boolean)
        Get
            Return Me._IsDeleted
        End Get
        Set
            If (Me._IsDeleted.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._IsDeleted = value
                Me.SendPropertyChanged("IsDeleted")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_IsDirty", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property IsDirty() As System.Nullable(Of Boolean)
        Get
            Return Me._IsDirty
        End Get
        Set
            If (Me._IsDirty.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._IsDirty = value
                Me.SendPropertyChanged("IsDirty")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_IsPrivate", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property IsPrivate() As System.Nullable(Of Boolean)
        Get
            Return Me._IsPrivate
        End Get
        Set
            If (Me._IsPrivate.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._IsPrivate = value
                Me.SendPropertyChanged("IsPrivate")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_RecurOn", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property RecurOn() As System.Nullable(Of Boolean)
        Get
            Return Me._RecurOn
        End Get
        Set
            If (Me._RecurOn.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._RecurOn = value
                Me.SendPropertyChanged("RecurOn")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_RecurUnit", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property RecurUnit() As System.Nullable(Of Integer)
        Get
            Return Me._RecurUnit
        End Get
        Set
            If (Me._RecurUnit.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._RecurUnit = value
                Me.SendPropertyChanged("RecurUnit")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_RecurValue", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property RecurValue() As System.Nullable(Of Integer)
        Get
            Return Me._RecurValue
        End Get
        Set
            If (Me._RecurValue.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._RecurValue = value
                Me.SendPropertyChanged("RecurValue")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_ShowOnCalendar", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property ShowOnCalendar() As System.Nullable(Of Boolean)
        Get
            Return Me._ShowOnCalendar
        End Get
        Set
            If (Me._ShowOnCalendar.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._ShowOnCalendar = value
                Me.SendPropertyChanged("ShowOnCalendar")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_UniqueID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property UniqueID() As System.Nullable(Of Integer)
        Get
            Return Me._UniqueID
        End Get
        Set
            If (Me._UniqueID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._UniqueID = value
                Me.SendPropertyChanged("UniqueID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldActivityUnit", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldActivityUnit() As System.Nullable(Of Integer)
        Get
            Return Me._fldActivityUnit
        End Get
        Set
            If (Me._fldActivityUnit.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldActivityUnit = value
                Me.SendPropertyChanged("fldActivityUnit")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldActivityValue", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldActivityValue() As System.Nullable(Of Integer)
        Get
            Return Me._fldActivityValue
        End Get
        Set
            If (Me._fldActivityValue.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldActivityValue = value
                Me.SendPropertyChanged("fldActivityValue")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldActualHours", DbType:="Float", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldActualHours() As System.Nullable(Of Double)
        Get
            Return Me._fldActualHours
        End Get
        Set
            If (Me._fldActualHours.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldActualHours = value
                Me.SendPropertyChanged("fldActualHours")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldAudit", DbType:="NVarChar(MAX)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldAudit() As String
        Get
            Return Me._fldAudit
        End Get
        Set
            If (String.Equals(Me._fldAudit, value) = false) Then
                Me.SendPropertyChanging
                Me._fldAudit = value
                Me.SendPropertyChanged("fldAudit")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldBudgetHours", DbType:="Float", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldBudgetHours() As System.Nullable(Of Double)
        Get
            Return Me._fldBudgetHours
        End Get
        Set
            If (Me._fldBudgetHours.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldBudgetHours = value
                Me.SendPropertyChanged("fldBudgetHours")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldCompletedTime", DbType:="DateTime", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldCompletedTime() As System.Nullable(Of Date)
        Get
            Return Me._fldCompletedTime
        End Get
        Set
            If (Me._fldCompletedTime.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldCompletedTime = value
                Me.SendPropertyChanged("fldCompletedTime")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldCreatedBy", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldCreatedBy() As System.Nullable(Of Integer)
        Get
            Return Me._fldCreatedBy
        End Get
        Set
            If (Me._fldCreatedBy.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldCreatedBy = value
                Me.SendPropertyChanged("fldCreatedBy")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldCreatedDate", DbType:="DateTime", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldCreatedDate() As System.Nullable(Of Date)
        Get
            Return Me._fldCreatedDate
        End Get
        Set
            If (Me._fldCreatedDate.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldCreatedDate = value
                Me.SendPropertyChanged("fldCreatedDate")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldCreatedTime", DbType:="DateTime", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldCreatedTime() As System.Nullable(Of Date)
        Get
            Return Me._fldCreatedTime
        End Get
        Set
            If (Me._fldCreatedTime.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldCreatedTime = value
                Me.SendPropertyChanged("fldCreatedTime")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldEventTypeID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldEventTypeID() As System.Nullable(Of Integer)
        Get
            Return Me._fldEventTypeID
        End Get
        Set
            If (Me._fldEventTypeID.Equals(value) = false) Then
                If Me._valTblScheduleColor.HasLoadedOrAssignedValue Then
                    Throw New System.Data.Linq.ForeignKeyReferenceAlreadyHasValueException
                End If
                Me.SendPropertyChanging
                Me._fldEventTypeID = value
                Me.SendPropertyChanged("fldEventTypeID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldHistoryID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldHistoryID() As System.Nullable(Of Integer)
        Get
            Return Me._fldHistoryID
        End Get
        Set
            If (Me._fldHistoryID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldHistoryID = value
                Me.SendPropertyChanged("fldHistoryID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldModifiedBy", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldModifiedBy() As System.Nullable(Of Integer)
        Get
            Return Me._fldModifiedBy
        End Get
        Set
            If (Me._fldModifiedBy.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldModifiedBy = value
                Me.SendPropertyChanged("fldModifiedBy")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldModifiedDate", DbType:="DateTime", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldModifiedDate() As System.Nullable(Of Date)
        Get
            Return Me._fldModifiedDate
        End Get
        Set
            If (Me._fldModifiedDate.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldModifiedDate = value
                Me.SendPropertyChanged("fldModifiedDate")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldOutlookDirty", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldOutlookDirty() As System.Nullable(Of Boolean)
        Get
            Return Me._fldOutlookDirty
        End Get
        Set
            If (Me._fldOutlookDirty.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldOutlookDirty = value
                Me.SendPropertyChanged("fldOutlookDirty")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldOutlookEntryID", DbType:="NVarChar(MAX)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldOutlookEntryID() As String
        Get
            Return Me._fldOutlookEntryID
        End Get
        Set
            If (String.Equals(Me._fldOutlookEntryID, value) = false) Then
                Me.SendPropertyChanging
                Me._fldOutlookEntryID = value
                Me.SendPropertyChanged("fldOutlookEntryID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldOutlookLastModified", DbType:="DateTime", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldOutlookLastModified() As System.Nullable(Of Date)
        Get
            Return Me._fldOutlookLastModified
        End Get
        Set
            If (Me._fldOutlookLastModified.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldOutlookLastModified = value
                Me.SendPropertyChanged("fldOutlookLastModified")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldPhoneNumber", DbType:="NVarChar(255)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldPhoneNumber() As String
        Get
            Return Me._fldPhoneNumber
        End Get
        Set
            If (String.Equals(Me._fldPhoneNumber, value) = false) Then
                Me.SendPropertyChanging
                Me._fldPhoneNumber = value
                Me.SendPropertyChanged("fldPhoneNumber")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldSentToTimeCard", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldSentToTimeCard() As System.Nullable(Of Boolean)
        Get
            Return Me._fldSentToTimeCard
        End Get
        Set
            If (Me._fldSentToTimeCard.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldSentToTimeCard = value
                Me.SendPropertyChanged("fldSentToTimeCard")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldStartTime", DbType:="DateTime", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldStartTime() As System.Nullable(Of Date)
        Get
            Return Me._fldStartTime
        End Get
        Set
            If (Me._fldStartTime.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldStartTime = value
                Me.SendPropertyChanged("fldStartTime")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldStopTime", DbType:="DateTime", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldStopTime() As System.Nullable(Of Date)
        Get
            Return Me._fldStopTime
        End Get
        Set
            If (Me._fldStopTime.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldStopTime = value
                Me.SendPropertyChanged("fldStopTime")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldToDoCompleted", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldToDoCompleted() As System.Nullable(Of Boolean)
        Get
            Return Me._fldToDoCompleted
        End Get
        Set
            If (Me._fldToDoCompleted.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldToDoCompleted = value
                Me.SendPropertyChanged("fldToDoCompleted")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldToDoCompletedStaffID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldToDoCompletedStaffID() As System.Nullable(Of Integer)
        Get
            Return Me._fldToDoCompletedStaffID
        End Get
        Set
            If (Me._fldToDoCompletedStaffID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldToDoCompletedStaffID = value
                Me.SendPropertyChanged("fldToDoCompletedStaffID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldToDoContactID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldToDoContactID() As System.Nullable(Of Integer)
        Get
            Return Me._fldToDoContactID
        End Get
        Set
            If (Me._fldToDoContactID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldToDoContactID = value
                Me.SendPropertyChanged("fldToDoContactID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldToDoCreatedByID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldToDoCreatedByID() As System.Nullable(Of Integer)
        Get
            Return Me._fldToDoCreatedByID
        End Get
        Set
            If (Me._fldToDoCreatedByID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldToDoCreatedByID = value
                Me.SendPropertyChanged("fldToDoCreatedByID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldToDoCreatedStaffID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldToDoCreatedStaffID() As System.Nullable(Of Integer)
        Get
            Return Me._fldToDoCreatedStaffID
        End Get
        Set
            If (Me._fldToDoCreatedStaffID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldToDoCreatedStaffID = value
                Me.SendPropertyChanged("fldToDoCreatedStaffID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldToDoDate", DbType:="DateTime", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldToDoDate() As System.Nullable(Of Date)
        Get
            Return Me._fldToDoDate
        End Get
        Set
            If (Me._fldToDoDate.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldToDoDate = value
                Me.SendPropertyChanged("fldToDoDate")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldToDoDateCompleted", DbType:="DateTime", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldToDoDateCompleted() As System.Nullable(Of Date)
        Get
            Return Me._fldToDoDateCompleted
        End Get
        Set
            If (Me._fldToDoDateCompleted.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldToDoDateCompleted = value
                Me.SendPropertyChanged("fldToDoDateCompleted")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldToDoEditedDateTime", DbType:="DateTime", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldToDoEditedDateTime() As System.Nullable(Of Date)
        Get
            Return Me._fldToDoEditedDateTime
        End Get
        Set
            If (Me._fldToDoEditedDateTime.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldToDoEditedDateTime = value
                Me.SendPropertyChanged("fldToDoEditedDateTime")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldToDoEditedStaffID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldToDoEditedStaffID() As System.Nullable(Of Integer)
        Get
            Return Me._fldToDoEditedStaffID
        End Get
        Set
            If (Me._fldToDoEditedStaffID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldToDoEditedStaffID = value
                Me.SendPropertyChanged("fldToDoEditedStaffID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldToDoEmployeeID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldToDoEmployeeID() As System.Nullable(Of Integer)
        Get
            Return Me._fldToDoEmployeeID
        End Get
        Set
            If (Me._fldToDoEmployeeID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldToDoEmployeeID = value
                Me.SendPropertyChanged("fldToDoEmployeeID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldToDoFor", DbType:="NVarChar(MAX)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldToDoFor() As String
        Get
            Return Me._fldToDoFor
        End Get
        Set
            If (String.Equals(Me._fldToDoFor, value) = false) Then
                Me.SendPropertyChanging
                Me._fldToDoFor = value
                Me.SendPropertyChanged("fldToDoFor")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldToDoMaker", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldToDoMaker() As System.Nullable(Of Integer)
        Get
            Return Me._fldToDoMaker
        End Get
        Set
            If (Me._fldToDoMaker.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldToDoMaker = value
                Me.SendPropertyChanged("fldToDoMaker")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldToDoNew", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldToDoNew() As System.Nullable(Of Boolean)
        Get
            Return Me._fldToDoNew
        End Get
        Set
            If (Me._fldToDoNew.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldToDoNew = value
                Me.SendPropertyChanged("fldToDoNew")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldToDoNotes", DbType:="NVarChar(MAX)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldToDoNotes() As String
        Get
            Return Me._fldToDoNotes
        End Get
        Set
            If (String.Equals(Me._fldToDoNotes, value) = false) Then
                Me.SendPropertyChanging
                Me._fldToDoNotes = value
                Me.SendPropertyChanged("fldToDoNotes")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldToDoPopup", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldToDoPopup() As System.Nullable(Of Boolean)
        Get
            Return Me._fldToDoPopup
        End Get
        Set
            If (Me._fldToDoPopup.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldToDoPopup = value
                Me.SendPropertyChanged("fldToDoPopup")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldToDoPriority", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldToDoPriority() As System.Nullable(Of Integer)
        Get
            Return Me._fldToDoPriority
        End Get
        Set
            If (Me._fldToDoPriority.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldToDoPriority = value
                Me.SendPropertyChanged("fldToDoPriority")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldToDoProjectID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldToDoProjectID() As System.Nullable(Of Integer)
        Get
            Return Me._fldToDoProjectID
        End Get
        Set
            If (Me._fldToDoProjectID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldToDoProjectID = value
                Me.SendPropertyChanged("fldToDoProjectID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldToDoRecuring", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldToDoRecuring() As System.Nullable(Of Boolean)
        Get
            Return Me._fldToDoRecuring
        End Get
        Set
            If (Me._fldToDoRecuring.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldToDoRecuring = value
                Me.SendPropertyChanged("fldToDoRecuring")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldToDoReminderDateTime", DbType:="DateTime", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldToDoReminderDateTime() As System.Nullable(Of Date)
        Get
            Return Me._fldToDoReminderDateTime
        End Get
        Set
            If (Me._fldToDoReminderDateTime.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldToDoReminderDateTime = value
                Me.SendPropertyChanged("fldToDoReminderDateTime")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldToDoReminderOn", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldToDoReminderOn() As System.Nullable(Of Boolean)
        Get
            Return Me._fldToDoReminderOn
        End Get
        Set
            If (Me._fldToDoReminderOn.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldToDoReminderOn = value
                Me.SendPropertyChanged("fldToDoReminderOn")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldToDoReminderUnit", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldToDoReminderUnit() As System.Nullable(Of Integer)
        Get
            Return Me._fldToDoReminderUnit
        End Get
        Set
            If (Me._fldToDoReminderUnit.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldToDoReminderUnit = value
                Me.SendPropertyChanged("fldToDoReminderUnit")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldToDoReminderValue", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldToDoReminderValue() As System.Nullable(Of Integer)
        Get
            Return Me._fldToDoReminderValue
        End Get
        Set
            If (Me._fldToDoReminderValue.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldToDoReminderValue = value
                Me.SendPropertyChanged("fldToDoReminderValue")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldToDoResults", DbType:="NVarChar(MAX)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldToDoResults() As String
        Get
            Return Me._fldToDoResults
        End Get
        Set
            If (String.Equals(Me._fldToDoResults, value) = false) Then
                Me.SendPropertyChanging
                Me._fldToDoResults = value
                Me.SendPropertyChanged("fldToDoResults")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldToDoSubject", DbType:="NVarChar(MAX)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldToDoSubject() As String
        Get
            Return Me._fldToDoSubject
        End Get
        Set
            If (String.Equals(Me._fldToDoSubject, value) = false) Then
                Me.SendPropertyChanging
                Me._fldToDoSubject = value
                Me.SendPropertyChanged("fldToDoSubject")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldToDoTime", DbType:="DateTime", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldToDoTime() As System.Nullable(Of Date)
        Get
            Return Me._fldToDoTime
        End Get
        Set
            If (Me._fldToDoTime.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldToDoTime = value
                Me.SendPropertyChanged("fldToDoTime")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_RecurToDoID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property RecurToDoID() As System.Nullable(Of Integer)
        Get
            Return Me._RecurToDoID
        End Get
        Set
            If (Me._RecurToDoID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._RecurToDoID = value
                Me.SendPropertyChanged("RecurToDoID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldToDoDueDate", DbType:="DateTime", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldToDoDueDate() As System.Nullable(Of Date)
        Get
            Return Me._fldToDoDueDate
        End Get
        Set
            If (Me._fldToDoDueDate.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldToDoDueDate = value
                Me.SendPropertyChanged("fldToDoDueDate")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.AssociationAttribute(Name:="valTblScheduleColor_tblToDo", Storage:="_valTblScheduleColor", ThisKey:="fldEventTypeID", OtherKey:="fldScheduleColorID", IsForeignKey:=true)>  _
    Public Property valTblScheduleColor() As valTblScheduleColor
        Get
            Return Me._valTblScheduleColor.Entity
        End Get
        Set
            Dim previousValue As valTblScheduleColor = Me._valTblScheduleColor.Entity
            If ((Object.Equals(previousValue, value) = false)  _
                        OrElse (Me._valTblScheduleColor.HasLoadedOrAssignedValue = false)) Then
                Me.SendPropertyChanging
                If ((previousValue Is Nothing)  _
                            = false) Then
                    Me._valTblScheduleColor.Entity = Nothing
                    previousValue.tblToDos.Remove(Me)
                End If
                Me._valTblScheduleColor.Entity = value
                If ((value Is Nothing)  _
                            = false) Then
                    value.tblToDos.Add(Me)
                    Me._fldEventTypeID = value.fldScheduleColorID
                Else
                    Me._fldEventTypeID = CType(Nothing, System.Nullable(Of Integer))
                End If
                Me.SendPropertyChanged("valTblScheduleColor")
            End If
        End Set
    End Property
    
    Public Event PropertyChanging As System.ComponentModel.PropertyChangingEventHandler Implements System.ComponentModel.INotifyPropertyChanging.PropertyChanging
    
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    
    Protected Overridable Sub SendPropertyChanging()
        If ((Not (Me.PropertyChangingEvent) Is Nothing)  _
                        = true) Then
            RaiseEvent PropertyChanging(Me, tblToDo.emptyChangingEventArgs)
        End If
    End Sub
    
    Protected Overridable Sub SendPropertyChanged(ByVal propertyName As String)
        If ((Not (Me.PropertyChangedEvent) Is Nothing)  _
                        = true) Then
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End If
    End Sub
End Class
