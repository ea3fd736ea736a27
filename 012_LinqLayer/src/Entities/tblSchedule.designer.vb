Option Strict On
Option Explicit On

''' <summary>
''' Row of dbo.tblSchedule. Columns are the ones LinqLayer and the other parts read or write.
''' </summary>
<Global.System.Data.Linq.Mapping.TableAttribute(Name:="dbo.tblSchedule")>  _
Partial Public Class tblSchedule
    Implements System.ComponentModel.INotifyPropertyChanging, System.ComponentModel.INotifyPropertyChanged
    
    Private Shared emptyChangingEventArgs As System.ComponentModel.PropertyChangingEventArgs = New System.ComponentModel.PropertyChangingEventArgs(String.Empty)
    
    Private _fldScheduleID As Integer
    
    Private _fldScheduleBegin As System.Nullable(Of Date)
    
    Private _fldScheduleCancelled As System.Nullable(Of Boolean)
    
    Private _fldScheduleCompleted As System.Nullable(Of Boolean)
    
    Private _fldScheduleCompletedDate As System.Nullable(Of Date)
    
    Private _fldScheduleContactID As System.Nullable(Of Integer)
    
    Private _fldScheduleDate As System.Nullable(Of Date)
    
    Private _fldScheduleEmployeeID As System.Nullable(Of Integer)
    
    Private _fldScheduleMultipleID As System.Nullable(Of Integer)
    
    Private _fldScheduleProjectID As System.Nullable(Of Integer)
    
    Private _fldScheduleRepeatID As System.Nullable(Of Integer)
    
    Private _fldScheduleTypeID As System.Nullable(Of Integer)
    
    Private _fldScheduleEnd As System.Nullable(Of Date)
    
    Private _fldScheduleDurationHr As System.Nullable(Of Integer)
    
    Private _fldScheduleDurationMin As System.Nullable(Of Integer)
    
    Private _IsAllDay As System.Nullable(Of Boolean)
    
    Private _fldSchedulePopup As System.Nullable(Of Boolean)
    
    Private _fldSchedulePopupUnit As System.Nullable(Of Integer)
    
    Private _fldSchedulePopupValue As System.Nullable(Of Integer)
    
    Private _fldPriority As System.Nullable(Of Integer)
    
    Private _fldModifiedDate As System.Nullable(Of Date)
    
    Private _fldScheduleNotes As String
    
    Private _fldScheduleResults As String
    
    Private _fldDisplayAs As String
    
    Private _fldScheduleConfirmed As System.Nullable(Of Boolean)
    
    Private _fldLocation As System.Nullable(Of Integer)
    
    Private _fldContactName As String
    
    Private _fldScheduleMaker As System.Nullable(Of Integer)
    
    Private _fldScheduleBeginTime As System.Nullable(Of Date)
    
    Private _fldScheduleEndTime As System.Nullable(Of Date)
    
    Private _fldPhoneNumber As String
    
    Private _fldScheduleTypeColor As System.Nullable(Of Integer)
    
    Private _fldScheduleStatusID As System.Nullable(Of Integer)
    
    Private _fldWorkCodeID As System.Nullable(Of Integer)
    
    Private _fldSchedulePersonal As System.Nullable(Of Boolean)
    
    Private _fldPrintClientReminder As System.Nullable(Of Boolean)
    
    Private _fldScheduleRecur As System.Nullable(Of Boolean)
    
    Private _fldScheduleRecurValue As System.Nullable(Of Integer)
    
    Private _fldScheduleReminderOn As System.Nullable(Of Boolean)
    
    Private _fldScheduleReminderUnit As System.Nullable(Of Integer)
    
    Private _fldScheduleReminderValue As System.Nullable(Of Integer)
    
    Private _fldScheduleReminderTime As System.Nullable(Of Date)
    
    Private _fldScheduleConfirmedDateTime As System.Nullable(Of Date)
    
    Private _fldScheduleConfirmationCall As System.Nullable(Of Boolean)
    
    Private _fldScheduleCompletedTime As System.Nullable(Of Date)
    
    Private _fldScheduleCompletedStaffID As System.Nullable(Of Integer)
    
    Private _fldCreatedDate As System.Nullable(Of Date)
    
    Private _fldCreatedTime As System.Nullable(Of Date)
    
    Private _fldModifiedBy As System.Nullable(Of Integer)
    
    Private _fldBudgetHours As System.Nullable(Of Double)
    
    Private _valTblScheduleColor As System.Data.Linq.EntityRef(Of valTblScheduleColor)
    
    Public Sub New()
        MyBase.New
        Me._valTblScheduleColor = CType(Nothing, System.Data.Linq.EntityRef(Of valTblScheduleColor))
    End Sub
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldScheduleID", AutoSync:=Global.System.Data.Linq.Mapping.AutoSync.OnInsert, DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=true, IsDbGenerated:=true, UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldScheduleID() As Integer
        Get
            Return Me._fldScheduleID
        End Get
        Set
            If ((Me._fldScheduleID = value)  _
                        = false) Then
                Me.SendPropertyChanging
                Me._fldScheduleID = value
                Me.SendPropertyChanged("fldScheduleID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldScheduleBegin", DbType:="DateTime", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldScheduleBegin() As System.Nullable(Of Date)
        Get
            Return Me._fldScheduleBegin
        End Get
        Set
            If (Me._fldScheduleBegin.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldScheduleBegin = value
                Me.SendPropertyChanged("fldScheduleBegin")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldScheduleCancelled", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldScheduleCancelled() As System.Nullable(Of Boolean)
        Get
            Return Me._fldScheduleCancelled
        End Get
        Set
            If (Me._fldScheduleCancelled.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldScheduleCancelled = value
                Me.SendPropertyChanged("fldScheduleCancelled")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldScheduleCompleted", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldScheduleCompleted() As System.Nullable(Of Boolean)
        Get
            Return Me._fldScheduleCompleted
        End Get
        Set
            If (Me._fldScheduleCompleted.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldScheduleCompleted = value
                Me.SendPropertyChanged("fldScheduleCompleted")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldScheduleCompletedDate", DbType:="DateTime", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldScheduleCompletedDate() As System.Nullable(Of Date)
        Get
            Return Me._fldScheduleCompletedDate
        End Get
        Set
            If (Me._fldScheduleCompletedDate.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldScheduleCompletedDate = value
                Me.SendPropertyChanged("fldScheduleCompletedDate")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldScheduleContactID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldScheduleContactID() As System.Nullable(Of Integer)
        Get
            Return Me._fldScheduleContactID
        End Get
        Set
            If (Me._fldScheduleContactID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldScheduleContactID = value
                Me.SendPropertyChanged("fldScheduleContactID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldScheduleDate", DbType:="DateTime", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldScheduleDate() As System.Nullable(Of Date)
        Get
            Return Me._fldScheduleDate
        End Get
        Set
            If (Me._fldScheduleDate.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldScheduleDate = value
                Me.SendPropertyChanged("fldScheduleDate")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldScheduleEmployeeID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldScheduleEmployeeID() As System.Nullable(Of Integer)
        Get
            Return Me._fldScheduleEmployeeID
        End Get
        Set
            If (Me._fldScheduleEmployeeID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldScheduleEmployeeID = value
                Me.SendPropertyChanged("fldScheduleEmployeeID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldScheduleMultipleID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldScheduleMultipleID() As System.Nullable(Of Integer)
        Get
            Return Me._fldScheduleMultipleID
        End Get
        Set
            If (Me._fldScheduleMultipleID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldScheduleMultipleID = value
                Me.SendPropertyChanged("fldScheduleMultipleID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldScheduleProjectID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldScheduleProjectID() As System.Nullable(Of Integer)
        Get
            Return Me._fldScheduleProjectID
        End Get
        Set
            If (Me._fldScheduleProjectID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldScheduleProjectID = value
                Me.SendPropertyChanged("fldScheduleProjectID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldScheduleRepeatID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldScheduleRepeatID() As System.Nullable(Of Integer)
        Get
            Return Me._fldScheduleRepeatID
        End Get
        Set
            If (Me._fldScheduleRepeatID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldScheduleRepeatID = value
                Me.SendPropertyChanged("fldScheduleRepeatID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldScheduleTypeID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldScheduleTypeID() As System.Nullable(Of Integer)
        Get
            Return Me._fldScheduleTypeID
        End Get
        Set
            If (Me._fldScheduleTypeID.Equals(value) = false) Then
                If Me._valTblScheduleColor.HasLoadedOrAssignedValue Then
                    Throw New System.Data.Linq.ForeignKeyReferenceAlreadyHasValueException
                End If
                Me.SendPropertyChanging
                Me._fldScheduleTypeID = value
                Me.SendPropertyChanged("fldScheduleTypeID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldScheduleEnd", DbType:="DateTime", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldScheduleEnd() As System.Nullable(Of Date)
        Get
            Return Me._fldScheduleEnd
        End Get
        Set
            If (Me._fldScheduleEnd.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldScheduleEnd = value
                Me.SendPropertyChanged("fldScheduleEnd")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldScheduleDurationHr", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldScheduleDurationHr() As System.Nullable(Of Integer)
        Get
            Return Me._fldScheduleDurationHr
        End Get
        Set
            If (Me._fldScheduleDurationHr.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldScheduleDurationHr = value
                Me.SendPropertyChanged("fldScheduleDurationHr")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldScheduleDurationMin", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldScheduleDurationMin() As System.Nullable(Of Integer)
        Get
            Return Me._fldScheduleDurationMin
        End Get
        Set
            If (Me._fldScheduleDurationMin.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldScheduleDurationMin = value
                Me.SendPropertyChanged("fldScheduleDurationMin")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_IsAllDay", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property IsAllDay() As System.Nullable(Of Boolean)
        Get
            Return Me._IsAllDay
        End Get
        Set
            If (Me._IsAllDay.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._IsAllDay = value
                Me.SendPropertyChanged("IsAllDay")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldSchedulePopup", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldSchedulePopup() As System.Nullable(Of Boolean)
        Get
            Return Me._fldSchedulePopup
        End Get
        Set
            If (Me._fldSchedulePopup.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldSchedulePopup = value
                Me.SendPropertyChanged("fldSchedulePopup")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldSchedulePopupUnit", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldSchedulePopupUnit() As System.Nullable(Of Integer)
        Get
            Return Me._fldSchedulePopupUnit
        End Get
        Set
            If (Me._fldSchedulePopupUnit.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldSchedulePopupUnit = value
                Me.SendPropertyChanged("fldSchedulePopupUnit")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldSchedulePopupValue", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldSchedulePopupValue() As System.Nullable(Of Integer)
        Get
            Return Me._fldSchedulePopupValue
        End Get
        Set
            If (Me._fldSchedulePopupValue.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldSchedulePopupValue = value
                Me.SendPropertyChanged("fldSchedulePopupValue")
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
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldScheduleNotes", DbType:="NVarChar(MAX)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldScheduleNotes() As String
        Get
            Return Me._fldScheduleNotes
        End Get
        Set
            If (String.Equals(Me._fldScheduleNotes, value) = false) Then
                Me.SendPropertyChanging
                Me._fldScheduleNotes = value
                Me.SendPropertyChanged("fldScheduleNotes")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldScheduleResults", DbType:="NVarChar(MAX)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldScheduleResults() As String
        Get
            Return Me._fldScheduleResults
        End Get
        Set
            If (String.Equals(Me._fldScheduleResults, value) = false) Then
                Me.SendPropertyChanging
                Me._fldScheduleResults = value
                Me.SendPropertyChanged("fldScheduleResults")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldDisplayAs", DbType:="NVarChar(255)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldDisplayAs() As String
        Get
            Return Me._fldDisplayAs
        End Get
        Set
            If (String.Equals(Me._fldDisplayAs, value) = false) Then
                Me.SendPropertyChanging
                Me._fldDisplayAs = value
                Me.SendPropertyChanged("fldDisplayAs")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldScheduleConfirmed", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldScheduleConfirmed() As System.Nullable(Of Boolean)
        Get
            Return Me._fldScheduleConfirmed
        End Get
        Set
            If (Me._fldScheduleConfirmed.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldScheduleConfirmed = value
                Me.SendPropertyChanged("fldScheduleConfirmed")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldLocation", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldLocation() As System.Nullable(Of Integer)
        Get
            Return Me._fldLocation
        End Get
        Set
            If (Me._fldLocation.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldLocation = value
                Me.SendPropertyChanged("fldLocation")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldContactName", DbType:="NVarChar(255)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldContactName() As String
        Get
            Return Me._fldContactName
        End Get
        Set
            If (String.Equals(Me._fldContactName, value) = false) Then
                Me.SendPropertyChanging
                Me._fldContactName = value
                Me.SendPropertyChanged("fldContactName")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldScheduleMaker", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldScheduleMaker() As System.Nullable(Of Integer)
        Get
            Return Me._fldScheduleMaker
        End Get
        Set
            If (Me._fldScheduleMaker.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldScheduleMaker = value
                Me.SendPropertyChanged("fldScheduleMaker")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldScheduleBeginTime", DbType:="DateTime", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldScheduleBeginTime() As System.Nullable(Of Date)
        Get
            Return Me._fldScheduleBeginTime
        End Get
        Set
            If (Me._fldScheduleBeginTime.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldScheduleBeginTime = value
                Me.SendPropertyChanged("fldScheduleBeginTime")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldScheduleEndTime", DbType:="DateTime", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldScheduleEndTime() As System.Nullable(Of Date)
        Get
            Return Me._fldScheduleEndTime
        End Get
        Set
            If (Me._fldScheduleEndTime.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldScheduleEndTime = value
                Me.SendPropertyChanged("fldScheduleEndTime")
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
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldScheduleTypeColor", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldScheduleTypeColor() As System.Nullable(Of Integer)
        Get
            Return Me._fldScheduleTypeColor
        End Get
        Set
            If (Me._fldScheduleTypeColor.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldScheduleTypeColor = value
                Me.SendPropertyChanged("fldScheduleTypeColor")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldScheduleStatusID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldScheduleStatusID() As System.Nullable(Of Integer)
        Get
            Return Me._fldScheduleStatusID
        End Get
        Set
            If (Me._fldScheduleStatusID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldScheduleStatusID = value
                Me.SendPropertyChanged("fldScheduleStatusID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldWorkCodeID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldWorkCodeID() As System.Nullable(Of Integer)
        Get
            Return Me._fldWorkCodeID
        End Get
        Set
            If (Me._fldWorkCodeID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldWorkCodeID = value
                Me.SendPropertyChanged("fldWorkCodeID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldSchedulePersonal", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldSchedulePersonal() As System.Nullable(Of Boolean)
        Get
            Return Me._fldSchedulePersonal
        End Get
        Set
            If (Me._fldSchedulePersonal.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldSchedulePersonal = value
                Me.SendPropertyChanged("fldSchedulePersonal")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldPrintClientReminder", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldPrintClientReminder() As System.Nullable(Of Boolean)
        Get
            Return Me._fldPrintClientReminder
        End Get
        Set
            If (Me._fldPrintClientReminder.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldPrintClientReminder = value
                Me.SendPropertyChanged("fldPrintClientReminder")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldScheduleRecur", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldScheduleRecur() As System.Nullable(Of Boolean)
        Get
            Return Me._fldScheduleRecur
        End Get
        Set
            If (Me._fldScheduleRecur.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldScheduleRecur = value
                Me.SendPropertyChanged("fldScheduleRecur")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldScheduleRecurValue", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldScheduleRecurValue() As System.Nullable(Of Integer)
        Get
            Return Me._fldScheduleRecurValue
        End Get
        Set
            If (Me._fldScheduleRecurValue.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldScheduleRecurValue = value
                Me.SendPropertyChanged("fldScheduleRecurValue")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldScheduleReminderOn", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldScheduleReminderOn() As System.Nullable(Of Boolean)
        Get
            Return Me._fldScheduleReminderOn
        End Get
        Set
            If (Me._fldScheduleReminderOn.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldScheduleReminderOn = value
                Me.SendPropertyChanged("fldScheduleReminderOn")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldScheduleReminderUnit", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldScheduleReminderUnit() As System.Nullable(Of Integer)
        Get
            Return Me._fldScheduleReminderUnit
        End Get
        Set
            If (Me._fldScheduleReminderUnit.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldScheduleReminderUnit = value
                Me.SendPropertyChanged("fldScheduleReminderUnit")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldScheduleReminderValue", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldScheduleReminderValue() As System.Nullable(Of Integer)
        Get
            Return Me._fldScheduleReminderValue
        End Get
        Set
            If (Me._fldScheduleReminderValue.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldScheduleReminderValue = value
                Me.SendPropertyChanged("fldScheduleReminderValue")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldScheduleReminderTime", DbType:="DateTime", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldScheduleReminderTime() As System.Nullable(Of Date)
        Get
            Return Me._fldScheduleReminderTime
        End Get
        Set
            If (Me._fldScheduleReminderTime.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldScheduleReminderTime = value
                Me.SendPropertyChanged("fldScheduleReminderTime")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldScheduleConfirmedDateTime", DbType:="DateTime", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldScheduleConfirmedDateTime() As System.Nullable(Of Date)
        Get
            Return Me._fldScheduleConfirmedDateTime
        End Get
        Set
            If (Me._fldScheduleConfirmedDateTime.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldScheduleConfirmedDateTime = value
                Me.SendPropertyChanged("fldScheduleConfirmedDateTime")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldScheduleConfirmationCall", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldScheduleConfirmationCall() As System.Nullable(Of Boolean)
        Get
            Return Me._fldScheduleConfirmationCall
        End Get
        Set
            If (Me._fldScheduleConfirmationCall.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldScheduleConfirmationCall = value
                Me.SendPropertyChanged("fldScheduleConfirmationCall")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldScheduleCompletedTime", DbType:="DateTime", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldScheduleCompletedTime() As System.Nullable(Of Date)
        Get
            Return Me._fldScheduleCompletedTime
        End Get
        Set
            If (Me._fldScheduleCompletedTime.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldScheduleCompletedTime = value
                Me.SendPropertyChanged("fldScheduleCompletedTime")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldScheduleCompletedStaffID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldScheduleCompletedStaffID() As System.Nullable(Of Integer)
        Get
            Return Me._fldScheduleCompletedStaffID
        End Get
        Set
            If (Me._fldScheduleCompletedStaffID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldScheduleCompletedStaffID = value
                Me.SendPropertyChanged("fldScheduleCompletedStaffID")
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
    
    <Global.System.Data.Linq.Mapping.AssociationAttribute(Name:="valTblScheduleColor_tblSchedule", Storage:="_valTblScheduleColor", ThisKey:="fldScheduleTypeID", OtherKey:="fldScheduleColorID", IsForeignKey:=true)>  _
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
                    previousValue.tblSchedules.Remove(Me)
                End If
                Me._valTblScheduleColor.Entity = value
                If ((value Is Nothing)  _
                            = false) Then
                    value.tblSchedules.Add(Me)
                    Me._fldScheduleTypeID = value.fldScheduleColorID
                Else
                    Me._fldScheduleTypeID = CType(Nothing, System.Nullable(Of Integer))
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
            RaiseEvent PropertyChanging(Me, tblSchedule.emptyChangingEventArgs)
        End If
    End Sub
    
    Protected Overridable Sub SendPropertyChanged(ByVal propertyName As String)
        If ((Not (Me.PropertyChangedEvent) Is Nothing)  _
                        = true) Then
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End If
    End Sub
End Class
