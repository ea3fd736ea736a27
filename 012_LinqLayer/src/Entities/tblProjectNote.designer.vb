Option Strict On
Option Explicit On

''' <summary>
''' Row of dbo.tblProjectNotes. Columns are the ones LinqLayer and the other parts read or write.
''' </summary>
<Global.System.Data.Linq.Mapping.TableAttribute(Name:="dbo.tblProjectNotes")>  _
Partial Public Class tblProjectNote
    Implements System.ComponentModel.INotifyPropertyChanging, System.ComponentModel.INotifyPropertyChanged
    
    Private Shared emptyChangingEventArgs As System.ComponentModel.PropertyChangingEventArgs = New System.ComponentModel.PropertyChangingEventArgs(String.Empty)
    
    Private _fldProjectNoteID As Integer
    
    Private _ActivityListEmployeeID As System.Nullable(Of Integer)
    
    Private _Done As System.Nullable(Of Boolean)
    
    Private _IsReadOnly As System.Nullable(Of Boolean)
    
    Private _IsResult As System.Nullable(Of Boolean)
    
    Private _ReminderOn As System.Nullable(Of Boolean)
    
    Private _ReminderUnit As System.Nullable(Of Integer)
    
    Private _ReminderValue As System.Nullable(Of Integer)
    
    Private _Results As String
    
    Private _Rollover As System.Nullable(Of Boolean)
    
    Private _SentBy As System.Nullable(Of Integer)
    
    Private _SentToTimeCard As System.Nullable(Of Boolean)
    
    Private _Subject As String
    
    Private _fldProjectNoteDate As System.Nullable(Of Date)
    
    Private _fldProjectNoteEmployeeID As System.Nullable(Of Integer)
    
    Private _fldProjectNoteEstimate As System.Nullable(Of Boolean)
    
    Private _fldProjectNotePrint As System.Nullable(Of Boolean)
    
    Private _fldProjectNoteProjectID As System.Nullable(Of Integer)
    
    Private _fldProjectNoteText As String
    
    Private _fldProjectNoteTime As System.Nullable(Of Date)
    
    Public Sub New()
        MyBase.New
    End Sub
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldProjectNoteID", AutoSync:=Global.System.Data.Linq.Mapping.AutoSync.OnInsert, DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=true, IsDbGenerated:=true, UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldProjectNoteID() As Integer
        Get
            Return Me._fldProjectNoteID
        End Get
        Set
            If ((Me._fldProjectNoteID = value)  _
                        = false) Then
                Me.SendPropertyChanging
                Me._fldProjectNoteID = value
                Me.SendPropertyChanged("fldProjectNoteID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_ActivityListEmployeeID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property ActivityListEmployeeID() As System.Nullable(Of Integer)
        Get
            Return Me._ActivityListEmployeeID
        End Get
        Set
            If (Me._ActivityListEmployeeID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._ActivityListEmployeeID = value
                Me.SendPropertyChanged("ActivityListEmployeeID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_Done", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property Done() As System.Nullable(Of Boolean)
        Get
            Return Me._Done
        End Get
        Set
            If (Me._Done.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._Done = value
                Me.SendPropertyChanged("Done")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_IsReadOnly", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property IsReadOnly() As System.Nullable(Of Boolean)
        Get
            Return Me._IsReadOnly
        End Get
        Set
            If (Me._IsReadOnly.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._IsReadOnly = value
                Me.SendPropertyChanged("IsReadOnly")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_IsResult", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property IsResult() As System.Nullable(Of Boolean)
        Get
            Return Me._IsResult
        End Get
        Set
            If (Me._IsResult.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._IsResult = value
                Me.SendPropertyChanged("IsResult")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_ReminderOn", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property ReminderOn() As System.Nullable(Of Boolean)
        Get
            Return Me._ReminderOn
        End Get
        Set
            If (Me._ReminderOn.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._ReminderOn = value
                Me.SendPropertyChanged("ReminderOn")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_ReminderUnit", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property ReminderUnit() As System.Nullable(Of Integer)
        Get
            Return Me._ReminderUnit
        End Get
        Set
            If (Me._ReminderUnit.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._ReminderUnit = value
                Me.SendPropertyChanged("ReminderUnit")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_ReminderValue", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property ReminderValue() As System.Nullable(Of Integer)
        Get
            Return Me._ReminderValue
        End Get
        Set
            If (Me._ReminderValue.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._ReminderValue = value
                Me.SendPropertyChanged("ReminderValue")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_Results", DbType:="NVarChar(MAX)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property Results() As String
        Get
            Return Me._Results
        End Get
        Set
            If (String.Equals(Me._Results, value) = false) Then
                Me.SendPropertyChanging
                Me._Results = value
                Me.SendPropertyChanged("Results")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_Rollover", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property Rollover() As System.Nullable(Of Boolean)
        Get
            Return Me._Rollover
        End Get
        Set
            If (Me._Rollover.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._Rollover = value
                Me.SendPropertyChanged("Rollover")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_SentBy", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property SentBy() As System.Nullable(Of Integer)
        Get
            Return Me._SentBy
        End Get
        Set
            If (Me._SentBy.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._SentBy = value
                Me.SendPropertyChanged("SentBy")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_SentToTimeCard", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property SentToTimeCard() As System.Nullable(Of Boolean)
        Get
            Return Me._SentToTimeCard
        End Get
        Set
            If (Me._SentToTimeCard.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._SentToTimeCard = value
                Me.SendPropertyChanged("SentToTimeCard")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_Subject", DbType:="NVarChar(MAX)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property Subject() As String
        Get
            Return Me._Subject
        End Get
        Set
            If (String.Equals(Me._Subject, value) = false) Then
                Me.SendPropertyChanging
                Me._Subject = value
                Me.SendPropertyChanged("Subject")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldProjectNoteDate", DbType:="DateTime", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldProjectNoteDate() As System.Nullable(Of Date)
        Get
            Return Me._fldProjectNoteDate
        End Get
        Set
            If (Me._fldProjectNoteDate.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldProjectNoteDate = value
                Me.SendPropertyChanged("fldProjectNoteDate")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldProjectNoteEmployeeID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldProjectNoteEmployeeID() As System.Nullable(Of Integer)
        Get
            Return Me._fldProjectNoteEmployeeID
        End Get
        Set
            If (Me._fldProjectNoteEmployeeID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldProjectNoteEmployeeID = value
                Me.SendPropertyChanged("fldProjectNoteEmployeeID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldProjectNoteEstimate", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldProjectNoteEstimate() As System.Nullable(Of Boolean)
        Get
            Return Me._fldProjectNoteEstimate
        End Get
        Set
            If (Me._fldProjectNoteEstimate.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldProjectNoteEstimate = value
                Me.SendPropertyChanged("fldProjectNoteEstimate")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldProjectNotePrint", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldProjectNotePrint() As System.Nullable(Of Boolean)
        Get
            Return Me._fldProjectNotePrint
        End Get
        Set
            If (Me._fldProjectNotePrint.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldProjectNotePrint = value
                Me.SendPropertyChanged("fldProjectNotePrint")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldProjectNoteProjectID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldProjectNoteProjectID() As System.Nullable(Of Integer)
        Get
            Return Me._fldProjectNoteProjectID
        End Get
        Set
            If (Me._fldProjectNoteProjectID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldProjectNoteProjectID = value
                Me.SendPropertyChanged("fldProjectNoteProjectID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldProjectNoteText", DbType:="NVarChar(MAX)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldProjectNoteText() As String
        Get
            Return Me._fldProjectNoteText
        End Get
        Set
            If (String.Equals(Me._fldProjectNoteText, value) = false) Then
                Me.SendPropertyChanging
                Me._fldProjectNoteText = value
                Me.SendPropertyChanged("fldProjectNoteText")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldProjectNoteTime", DbType:="DateTime", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldProjectNoteTime() As System.Nullable(Of Date)
        Get
            Return Me._fldProjectNoteTime
        End Get
        Set
            If (Me._fldProjectNoteTime.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldProjectNoteTime = value
                Me.SendPropertyChanged("fldProjectNoteTime")
            End If
        End Set
    End Property
    
    Public Event PropertyChanging As System.ComponentModel.PropertyChangingEventHandler Implements System.ComponentModel.INotifyPropertyChanging.PropertyChanging
    
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    
    Protected Overridable Sub SendPropertyChanging()
        If ((Not (Me.PropertyChangingEvent) Is Nothing)  _
                        = true) Then
            RaiseEvent PropertyChanging(Me, tblProjectNote.emptyChangingEventArgs)
        End If
    End Sub
    
    Protected Overridable Sub SendPropertyChanged(ByVal propertyName As String)
        If ((Not (Me.PropertyChangedEvent) Is Nothing)  _
                        = true) Then
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End If
    End Sub
End Class
