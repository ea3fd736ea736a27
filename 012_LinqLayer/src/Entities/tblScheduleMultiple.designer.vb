Option Strict On
Option Explicit On

''' <summary>
''' Row of dbo.tblScheduleMultiple. Columns are the ones LinqLayer and the other parts read or write.
''' </summary>
<Global.System.Data.Linq.Mapping.TableAttribute(Name:="dbo.tblScheduleMultiple")>  _
Partial Public Class tblScheduleMultiple
    Implements System.ComponentModel.INotifyPropertyChanging, System.ComponentModel.INotifyPropertyChanged
    
    Private Shared emptyChangingEventArgs As System.ComponentModel.PropertyChangingEventArgs = New System.ComponentModel.PropertyChangingEventArgs(String.Empty)
    
    Private _fldScheduleMultipleID As Integer
    
    Private _IsAllDay As System.Nullable(Of Boolean)
    
    Private _fldContactID As System.Nullable(Of Integer)
    
    Private _fldContactName As String
    
    Private _fldCreatedBy As System.Nullable(Of Integer)
    
    Private _fldCreationDate As System.Nullable(Of Date)
    
    Private _fldDisplayAs As String
    
    Private _fldDurationHr As System.Nullable(Of Integer)
    
    Private _fldDurationMin As System.Nullable(Of Integer)
    
    Private _fldEndDate As System.Nullable(Of Date)
    
    Private _fldNotes As String
    
    Private _fldPersonal As System.Nullable(Of Boolean)
    
    Private _fldPopup As System.Nullable(Of Boolean)
    
    Private _fldPrintClientReminder As System.Nullable(Of Boolean)
    
    Private _fldProjectID As System.Nullable(Of Integer)
    
    Private _fldRemindEveryDay As System.Nullable(Of Boolean)
    
    Private _fldReminderOn As System.Nullable(Of Boolean)
    
    Private _fldReminderTime As System.Nullable(Of Date)
    
    Private _fldReminderUnit As System.Nullable(Of Integer)
    
    Private _fldReminderValue As System.Nullable(Of Integer)
    
    Private _fldScheduleTypeID As System.Nullable(Of Integer)
    
    Private _fldStartDate As System.Nullable(Of Date)
    
    Private _fldTime As System.Nullable(Of Date)
    
    Public Sub New()
        MyBase.New
    End Sub
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldScheduleMultipleID", AutoSync:=Global.System.Data.Linq.Mapping.AutoSync.OnInsert, DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=true, IsDbGenerated:=true, UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldScheduleMultipleID() As Integer
        Get
            Return Me._fldScheduleMultipleID
        End Get
        Set
            If ((Me._fldScheduleMultipleID = value)  _
                        = false) Then
                Me.SendPropertyChanging
                Me._fldScheduleMultipleID = value
                Me.SendPropertyChanged("fldScheduleMultipleID")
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
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldCreationDate", DbType:="DateTime", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldCreationDate() As System.Nullable(Of Date)
        Get
            Return Me._fldCreationDate
        End Get
        Set
            If (Me._fldCreationDate.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldCreationDate = value
                Me.SendPropertyChanged("fldCreationDate")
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
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldDurationHr", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldDurationHr() As System.Nullable(Of Integer)
        Get
            Return Me._fldDurationHr
        End Get
        Set
            If (Me._fldDurationHr.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldDurationHr = value
                Me.SendPropertyChanged("fldDurationHr")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldDurationMin", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldDurationMin() As System.Nullable(Of Integer)
        Get
            Return Me._fldDurationMin
        End Get
        Set
            If (Me._fldDurationMin.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldDurationMin = value
                Me.SendPropertyChanged("fldDurationMin")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldEndDate", DbType:="DateTime", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldEndDate() As System.Nullable(Of Date)
        Get
            Return Me._fldEndDate
        End Get
        Set
            If (Me._fldEndDate.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldEndDate = value
                Me.SendPropertyChanged("fldEndDate")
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
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldPersonal", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldPersonal() As System.Nullable(Of Boolean)
        Get
            Return Me._fldPersonal
        End Get
        Set
            If (Me._fldPersonal.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldPersonal = value
                Me.SendPropertyChanged("fldPersonal")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldPopup", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldPopup() As System.Nullable(Of Boolean)
        Get
            Return Me._fldPopup
        End Get
        Set
            If (Me._fldPopup.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldPopup = value
                Me.SendPropertyChanged("fldPopup")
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
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldProjectID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldProjectID() As System.Nullable(Of Integer)
        Get
            Return Me._fldProjectID
        End Get
        Set
            If (Me._fldProjectID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldProjectID = value
                Me.SendPropertyChanged("fldProjectID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldRemindEveryDay", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldRemindEveryDay() As System.Nullable(Of Boolean)
        Get
            Return Me._fldRemindEveryDay
        End Get
        Set
            If (Me._fldRemindEveryDay.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldRemindEveryDay = value
                Me.SendPropertyChanged("fldRemindEveryDay")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldReminderOn", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldReminderOn() As System.Nullable(Of Boolean)
        Get
            Return Me._fldReminderOn
        End Get
        Set
            If (Me._fldReminderOn.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldReminderOn = value
                Me.SendPropertyChanged("fldReminderOn")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldReminderTime", DbType:="DateTime", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldReminderTime() As System.Nullable(Of Date)
        Get
            Return Me._fldReminderTime
        End Get
        Set
            If (Me._fldReminderTime.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldReminderTime = value
                Me.SendPropertyChanged("fldReminderTime")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldReminderUnit", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldReminderUnit() As System.Nullable(Of Integer)
        Get
            Return Me._fldReminderUnit
        End Get
        Set
            If (Me._fldReminderUnit.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldReminderUnit = value
                Me.SendPropertyChanged("fldReminderUnit")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldReminderValue", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldReminderValue() As System.Nullable(Of Integer)
        Get
            Return Me._fldReminderValue
        End Get
        Set
            If (Me._fldReminderValue.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldReminderValue = value
                Me.SendPropertyChanged("fldReminderValue")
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
                Me.SendPropertyChanging
                Me._fldScheduleTypeID = value
                Me.SendPropertyChanged("fldScheduleTypeID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldStartDate", DbType:="DateTime", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldStartDate() As System.Nullable(Of Date)
        Get
            Return Me._fldStartDate
        End Get
        Set
            If (Me._fldStartDate.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldStartDate = value
                Me.SendPropertyChanged("fldStartDate")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldTime", DbType:="DateTime", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldTime() As System.Nullable(Of Date)
        Get
            Return Me._fldTime
        End Get
        Set
            If (Me._fldTime.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldTime = value
                Me.SendPropertyChanged("fldTime")
            End If
        End Set
    End Property
    
    Public Event PropertyChanging As System.ComponentModel.PropertyChangingEventHandler Implements System.ComponentModel.INotifyPropertyChanging.PropertyChanging
    
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    
    Protected Overridable Sub SendPropertyChanging()
        If ((Not (Me.PropertyChangingEvent) Is Nothing)  _
                        = true) Then
            RaiseEvent PropertyChanging(Me, tblScheduleMultiple.emptyChangingEventArgs)
        End If
    End Sub
    
    Protected Overridable Sub SendPropertyChanged(ByVal propertyName As String)
        If ((Not (Me.PropertyChangedEvent) Is Nothing)  _
                        = true) Then
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End If
    End Sub
End Class
