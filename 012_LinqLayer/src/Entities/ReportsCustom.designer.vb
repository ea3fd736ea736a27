Option Strict On
Option Explicit On

''' <summary>
''' Row of dbo.ReportsCustom. Columns are the ones LinqLayer and the other parts read or write.
''' </summary>
<Global.System.Data.Linq.Mapping.TableAttribute(Name:="dbo.ReportsCustom")>  _
Partial Public Class ReportsCustom
    Implements System.ComponentModel.INotifyPropertyChanging, System.ComponentModel.INotifyPropertyChanged
    
    Private Shared emptyChangingEventArgs As System.ComponentModel.PropertyChangingEventArgs = New System.ComponentModel.PropertyChangingEventArgs(String.Empty)
    
    Private _CustomReportID As Integer
    
    Private _ReportType As System.Nullable(Of Integer)
    
    Private _AutomationEnabled As System.Nullable(Of Boolean)
    
    Private _SerializedString As String
    
    Private _AutomationSettings As String
    
    Private _ReportID As System.Nullable(Of Integer)
    
    Public Sub New()
        MyBase.New
    End Sub
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_CustomReportID", AutoSync:=Global.System.Data.Linq.Mapping.AutoSync.OnInsert, DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=true, IsDbGenerated:=true, UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property CustomReportID() As Integer
        Get
            Return Me._CustomReportID
        End Get
        Set
            If ((Me._CustomReportID = value)  _
                        = false) Then
                Me.SendPropertyChanging
                Me._CustomReportID = value
                Me.SendPropertyChanged("CustomReportID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_ReportType", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property ReportType() As System.Nullable(Of Integer)
        Get
            Return Me._ReportType
        End Get
        Set
            If (Me._ReportType.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._ReportType = value
                Me.SendPropertyChanged("ReportType")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_ReportID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property ReportID() As System.Nullable(Of Integer)
        Get
            Return Me._ReportID
        End Get
        Set
            If (Me._ReportID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._ReportID = value
                Me.SendPropertyChanged("ReportID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_AutomationEnabled", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property AutomationEnabled() As System.Nullable(Of Boolean)
        Get
            Return Me._AutomationEnabled
        End Get
        Set
            If (Me._AutomationEnabled.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._AutomationEnabled = value
                Me.SendPropertyChanged("AutomationEnabled")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_SerializedString", DbType:="NVarChar(MAX)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property SerializedString() As String
        Get
            Return Me._SerializedString
        End Get
        Set
            If (String.Equals(Me._SerializedString, value) = false) Then
                Me.SendPropertyChanging
                Me._SerializedString = value
                Me.SendPropertyChanged("SerializedString")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_AutomationSettings", DbType:="NVarChar(MAX)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property AutomationSettings() As String
        Get
            Return Me._AutomationSettings
        End Get
        Set
            If (String.Equals(Me._AutomationSettings, value) = false) Then
                Me.SendPropertyChanging
                Me._AutomationSettings = value
                Me.SendPropertyChanged("AutomationSettings")
            End If
        End Set
    End Property
    
    Public Event PropertyChanging As System.ComponentModel.PropertyChangingEventHandler Implements System.ComponentModel.INotifyPropertyChanging.PropertyChanging
    
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    
    Protected Overridable Sub SendPropertyChanging()
        If ((Not (Me.PropertyChangingEvent) Is Nothing)  _
                        = true) Then
            RaiseEvent PropertyChanging(Me, ReportsCustom.emptyChangingEventArgs)
        End If
    End Sub
    
    Protected Overridable Sub SendPropertyChanged(ByVal propertyName As String)
        If ((Not (Me.PropertyChangedEvent) Is Nothing)  _
                        = true) Then
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End If
    End Sub
End Class
