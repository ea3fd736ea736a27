Option Strict On
Option Explicit On

''' <summary>
''' Row of dbo.tblCalls. Columns are the ones LinqLayer and the other parts read or write.
''' </summary>
<Global.System.Data.Linq.Mapping.TableAttribute(Name:="dbo.tblCalls")>  _
Partial Public Class tblCall
    Implements System.ComponentModel.INotifyPropertyChanging, System.ComponentModel.INotifyPropertyChanged
    
    Private Shared emptyChangingEventArgs As System.ComponentModel.PropertyChangingEventArgs = New System.ComponentModel.PropertyChangingEventArgs(String.Empty)
    
    Private _fldCallID As Integer
    
    Private _IsCalendarReminder As System.Nullable(Of Boolean)
    
    Private _ShowOnCalendar As System.Nullable(Of Boolean)
    
    Private _fldActualHours As System.Nullable(Of Double)
    
    Private _fldAudit As String
    
    Private _fldBudgetHours As System.Nullable(Of Double)
    
    Private _fldCallActivityUnit As System.Nullable(Of Integer)
    
    Private _fldCallActivityValue As System.Nullable(Of Integer)
    
    Private _fldCallCompletedStaffID As System.Nullable(Of Integer)
    
    Private _fldCallDate As System.Nullable(Of Date)
    
    Private _fldCallDateCompleted As System.Nullable(Of Date)
    
    Private _fldCallDueDate As System.Nullable(Of Date)
    
    Private _fldCallEditedDateTime As System.Nullable(Of Date)
    
    Private _fldCallEditedStaffID As System.Nullable(Of Integer)
    
    Private _fldCallOutGoing As System.Nullable(Of Boolean)
    
    Private _fldCallPopup As System.Nullable(Of Boolean)
    
    Private _fldCallProjectID As System.Nullable(Of Integer)
    
    Private _fldCallReminderDateTime As System.Nullable(Of Date)
    
    Private _fldCallReminderUnit As System.Nullable(Of Integer)
    
    Private _fldCallReminderValue As System.Nullable(Of Integer)
    
    Private _fldCallResults As String
    
    Private _fldCallTaker As System.Nullable(Of Integer)
    
    Private _fldCallTime As System.Nullable(Of Date)
    
    Private _fldCameToSeeYou As System.Nullable(Of Boolean)
    
    Private _fldCompleted As System.Nullable(Of Boolean)
    
    Private _fldCompletedTime As System.Nullable(Of Date)
    
    Private _fldContactID As System.Nullable(Of Integer)
    
    Private _fldCreatedByID As System.Nullable(Of Integer)
    
    Private _fldCreatedDate As System.Nullable(Of Date)
    
    Private _fldCreatedTime As System.Nullable(Of Date)
    
    Private _fldEventID As System.Nullable(Of Integer)
    
    Private _fldEventTypeID As System.Nullable(Of Integer)
    
    Private _fldFor As System.Nullable(Of Integer)
    
    Private _fldFrom As String
    
    Private _fldHistoryID As System.Nullable(Of Integer)
    
    Private _fldModifiedBy As System.Nullable(Of Integer)
    
    Private _fldModifiedDate As System.Nullable(Of Date)
    
    Private _fldNotes As String
    
    Private _fldOutlookDirty As System.Nullable(Of Boolean)
    
    Private _fldOutlookEntryID As String
    
    Private _fldOutlookLastModified As System.Nullable(Of Date)
    
    Private _fldPhoneNumber As String
    
    Private _fldPleaseCall As System.Nullable(Of Boolean)
    
    Private _fldPleaseCallBack As System.Nullable(Of Boolean)
    
    Private _fldPriority As System.Nullable(Of Integer)
    
    Private _fldReturnedYourCall As System.Nullable(Of Boolean)
    
    Private _fldScheduleSource As System.Nullable(Of Integer)
    
    Private _fldScheduleSourceID As System.Nullable(Of Integer)
    
    Private _fldSentToTimeCard As System.Nullable(Of Boolean)
    
    Private _fldStartTime As System.Nullable(Of Date)
    
    Private _fldStopTime As System.Nullable(Of Date)
    
    Private _fldSubject As String
    
    Private _fldTaskList As System.Nullable(Of Boolean)
    
    Private _fldTelephoned As System.Nullable(Of Boolean)
    
    Private _fldWantsToSeeYou As System.Nullable(Of Boolean)
    
    Private _fldWillCallAgain As System.Nullable(Of Boolean)
    
    Public Sub New()
        MyBase.New
    End Sub
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldCallID", AutoSync:=Global.System.Data.Linq.Mapping.AutoSync.OnInsert, DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=true, IsDbGenerated:=true, UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldCallID() As Integer
        Get
            Return Me._fldCallID
        End Get
        Set
            If ((Me._fldCallID = value)  _
                        = false) Then
                Me.SendPropertyChanging
                Me._fldCallID = value
                Me.SendPropertyChanged("fldCallID")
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
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldCallActivityUnit", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldCallActivityUnit() As System.Nullable(Of Integer)
        Get
            Return Me._fldCallActivityUnit
        End Get
        Set
            If (Me._fldCallActivityUnit.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldCallActivityUnit = value
                Me.SendPropertyChanged("fldCallActivityUnit")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldCallActivityValue", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldCallActivityValue() As System.Nullable(Of Integer)
        Get
            Return Me._fldCallActivityValue
        End Get
        Set
            If (Me._fldCallActivityValue.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldCallActivityValue = value
                Me.SendPropertyChanged("fldCallActivityValue")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldCallCompletedStaffID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldCallCompletedStaffID() As System.Nullable(Of Integer)
        Get
            Return Me._fldCallCompletedStaffID
        End Get
        Set
            If (Me._fldCallCompletedStaffID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldCallCompletedStaffID = value
                Me.SendPropertyChanged("fldCallCompletedStaffID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldCallDate", DbType:="DateTime", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldCallDate() As System.Nullable(Of Date)
        Get
            Return Me._fldCallDate
        End Get
        Set
            If (Me._fldCallDate.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldCallDate = value
                Me.SendPropertyChanged("fldCallDate")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldCallDateCompleted", DbType:="DateTime", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldCallDateCompleted() As System.Nullable(Of Date)
        Get
            Return Me._fldCallDateCompleted
        End Get
        Set
            If (Me._fldCallDateCompleted.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldCallDateCompleted = value
                Me.SendPropertyChanged("fldCallDateCompleted")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldCallDueDate", DbType:="DateTime", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldCallDueDate() As System.Nullable(Of Date)
        Get
            Return Me._fldCallDueDate
        End Get
        Set
            If (Me._fldCallDueDate.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldCallDueDate = value
                Me.SendPropertyChanged("fldCallDueDate")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldCallEditedDateTime", DbType:="DateTime", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldCallEditedDateTime() As System.Nullable(Of Date)
        Get
            Return Me._fldCallEditedDateTime
        End Get
        Set
            If (Me._fldCallEditedDateTime.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldCallEditedDateTime = value
                Me.SendPropertyChanged("fldCallEditedDateTime")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldCallEditedStaffID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldCallEditedStaffID() As System.Nullable(Of Integer)
        Get
            Return Me._fldCallEditedStaffID
        End Get
        Set
            If (Me._fldCallEditedStaffID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldCallEditedStaffID = value
                Me.SendPropertyChanged("fldCallEditedStaffID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldCallOutGoing", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldCallOutGoing() As System.Nullable(Of Boolean)
        Get
            Return Me._fldCallOutGoing
        End Get
        Set
            If (Me._fldCallOutGoing.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldCallOutGoing = value
                Me.SendPropertyChanged("fldCallOutGoing")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldCallPopup", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldCallPopup() As System.Nullable(Of Boolean)
        Get
            Return Me._fldCallPopup
        End Get
        Set
            If (Me._fldCallPopup.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldCallPopup = value
                Me.SendPropertyChanged("fldCallPopup")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldCallProjectID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldCallProjectID() As System.Nullable(Of Integer)
        Get
            Return Me._fldCallProjectID
        End Get
        Set
            If (Me._fldCallProjectID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldCallProjectID = value
                Me.SendPropertyChanged("fldCallProjectID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldCallReminderDateTime", DbType:="DateTime", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldCallReminderDateTime() As System.Nullable(Of Date)
        Get
            Return Me._fldCallReminderDateTime
        End Get
        Set
            If (Me._fldCallReminderDateTime.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldCallReminderDateTime = value
                Me.SendPropertyChanged("fldCallReminderDateTime")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldCallReminderUnit", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldCallReminderUnit() As System.Nullable(Of Integer)
        Get
            Return Me._fldCallReminderUnit
        End Get
        Set
            If (Me._fldCallReminderUnit.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldCallReminderUnit = value
                Me.SendPropertyChanged("fldCallReminderUnit")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldCallReminderValue", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldCallReminderValue() As System.Nullable(Of Integer)
        Get
            Return Me._fldCallReminderValue
        End Get
        Set
            If (Me._fldCallReminderValue.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldCallReminderValue = value
                Me.SendPropertyChanged("fldCallReminderValue")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldCallResults", DbType:="NVarChar(MAX)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldCallResults() As String
        Get
            Return Me._fldCallResults
        End Get
        Set
            If (String.Equals(Me._fldCallResults, value) = false) Then
                Me.SendPropertyChanging
                Me._fldCallResults = value
                Me.SendPropertyChanged("fldCallResults")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldCallTaker", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldCallTaker() As System.Nullable(Of Integer)
        Get
            Return Me._fldCallTaker
        End Get
        Set
            If (Me._fldCallTaker.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldCallTaker = value
                Me.SendPropertyChanged("fldCallTaker")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldCallTime", DbType:="DateTime", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldCallTime() As System.Nullable(Of Date)
        Get
            Return Me._fldCallTime
        End Get
        Set
            If (Me._fldCallTime.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldCallTime = value
                Me.SendPropertyChanged("fldCallTime")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldCameToSeeYou", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldCameToSeeYou() As System.Nullable(Of Boolean)
        Get
            Return Me._fldCameToSeeYou
        End Get
        Set
            If (Me._fldCameToSeeYou.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldCameToSeeYou = value
                Me.SendPropertyChanged("fldCameToSeeYou")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldCompleted", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldCompleted() As System.Nullable(Of Boolean)
        Get
            Return Me._fldCompleted
        End Get
        Set
            If (Me._fldCompleted.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldCompleted = value
                Me.SendPropertyChanged("fldCompleted")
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
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldContactID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldContactID() As System.Nullable(Of Integer)
        Get
            Return Me._fldContactID
        End Get
        Set
            If (Me._fldContactID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldContactID = value
                Me.SendPropertyChanged("fldContactID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldCreatedByID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldCreatedByID() As System.Nullable(Of Integer)
        Get
            Return Me._fldCreatedByID
        End Get
        Set
            If (Me._fldCreatedByID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldCreatedByID = value
                Me.SendPropertyChanged("fldCreatedByID")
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
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldEventID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldEventID() As System.Nullable(Of Integer)
        Get
            Return Me._fldEventID
        End Get
        Set
            If (Me._fldEventID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldEventID = value
                Me.SendPropertyChanged("fldEventID")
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
                Me.SendPropertyChanging
                Me._fldEventTypeID = value
                Me.SendPropertyChanged("fldEventTypeID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldFor", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldFor() As System.Nullable(Of Integer)
        Get
            Return Me._fldFor
        End Get
        Set
            If (Me._fldFor.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldFor = value
                Me.SendPropertyChanged("fldFor")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldFrom", DbType:="NVarChar(MAX)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldFrom() As String
        Get
            Return Me._fldFrom
        End Get
        Set
            If (String.Equals(Me._fldFrom, value) = false) Then
                Me.SendPropertyChanging
                Me._fldFrom = value
                Me.SendPropertyChanged("fldFrom")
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
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldNotes", DbType:="NVarChar(MAX)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldNotes() As String
        Get
            Return Me._fldNotes
        End Get
        Set
            If (String.Equals(Me._fldNotes, value) = false) Then
                Me.SendPropertyChanging
                Me._fldNotes = value
                Me.SendPropertyChanged("fldNotes")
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
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldPleaseCall", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldPleaseCall() As System.Nullable(Of Boolean)
        Get
            Return Me._fldPleaseCall
        End Get
        Set
            If (Me._fldPleaseCall.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldPleaseCall = value
                Me.SendPropertyChanged("fldPleaseCall")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldPleaseCallBack", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldPleaseCallBack() As System.Nullable(Of Boolean)
        Get
            Return Me._fldPleaseCallBack
        End Get
        Set
            If (Me._fldPleaseCallBack.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldPleaseCallBack = value
                Me.SendPropertyChanged("fldPleaseCallBack")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldPriority", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldPriority() As System.Nullable(Of Integer)
        Get
            Return Me._fldPriority
        End Get
        Set
            If (Me._fldPriority.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldPriority = value
                Me.SendPropertyChanged("fldPriority")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldReturnedYourCall", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldReturnedYourCall() As System.Nullable(Of Boolean)
        Get
            Return Me._fldReturnedYourCall
        End Get
        Set
            If (Me._fldReturnedYourCall.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldReturnedYourCall = value
                Me.SendPropertyChanged("fldReturnedYourCall")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldScheduleSource", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldScheduleSource() As System.Nullable(Of Integer)
        Get
            Return Me._fldScheduleSource
        End Get
        Set
            If (Me._fldScheduleSource.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldScheduleSource = value
                Me.SendPropertyChanged("fldScheduleSource")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldScheduleSourceID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldScheduleSourceID() As System.Nullable(Of Integer)
        Get
            Return Me._fldScheduleSourceID
        End Get
        Set
            If (Me._fldScheduleSourceID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldScheduleSourceID = value
                Me.SendPropertyChanged("fldScheduleSourceID")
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
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldSubject", DbType:="NVarChar(MAX)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldSubject() As String
        Get
            Return Me._fldSubject
        End Get
        Set
            If (String.Equals(Me._fldSubject, value) = false) Then
                Me.SendPropertyChanging
                Me._fldSubject = value
                Me.SendPropertyChanged("fldSubject")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldTaskList", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldTaskList() As System.Nullable(Of Boolean)
        Get
            Return Me._fldTaskList
        End Get
        Set
            If (Me._fldTaskList.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldTaskList = value
                Me.SendPropertyChanged("fldTaskList")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldTelephoned", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldTelephoned() As System.Nullable(Of Boolean)
        Get
            Return Me._fldTelephoned
        End Get
        Set
            If (Me._fldTelephoned.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldTelephoned = value
                Me.SendPropertyChanged("fldTelephoned")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldWantsToSeeYou", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldWantsToSeeYou() As System.Nullable(Of Boolean)
        Get
            Return Me._fldWantsToSeeYou
        End Get
        Set
            If (Me._fldWantsToSeeYou.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldWantsToSeeYou = value
                Me.SendPropertyChanged("fldWantsToSeeYou")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldWillCallAgain", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldWillCallAgain() As System.Nullable(Of Boolean)
        Get
            Return Me._fldWillCallAgain
        End Get
        Set
            If (Me._fldWillCallAgain.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldWillCallAgain = value
                Me.SendPropertyChanged("fldWillCallAgain")
            End If
        End Set
    End Property
    
    Public Event PropertyChanging As System.ComponentModel.PropertyChangingEventHandler Implements System.ComponentModel.INotifyPropertyChanging.PropertyChanging
    
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    
    Protected Overridable Sub SendPropertyChanging()
        If ((Not (Me.PropertyChangingEvent) Is Nothing)  _
                        = true) Then
            RaiseEvent PropertyChanging(Me, tblCall.emptyChangingEventArgs)
        End If
    End Sub
    
    Protected Overridable Sub SendPropertyChanged(ByVal propertyName As String)
        If ((Not (Me.PropertyChangedEvent) Is Nothing)  _
                        = true) Then
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End If
    End Sub
End Class
