Option Strict On
Option Explicit On

''' <summary>
''' Row of dbo.tblReports. Columns are the ones LinqLayer and the other parts read or write.
''' </summary>
<Global.System.Data.Linq.Mapping.TableAttribute(Name:="dbo.tblReports")>  _
Partial Public Class tblReports
    Implements System.ComponentModel.INotifyPropertyChanging, System.ComponentModel.INotifyPropertyChanged
    
    Private Shared emptyChangingEventArgs As System.ComponentModel.PropertyChangingEventArgs = New System.ComponentModel.PropertyChangingEventArgs(String.Empty)
    
    Private _ReportID As Integer
    
    Private _LevelOfDetail As System.Nullable(Of Integer)
    
    Private _ReportCategory As System.Nullable(Of Integer)
    
    Private _ReportName As String
    
    Private _ReportType As System.Nullable(Of Integer)
    
    Public Sub New()
        MyBase.New
    End Sub
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_ReportID", AutoSync:=Global.System.Data.Linq.Mapping.AutoSync.OnInsert, DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=true, IsDbGenerated:=true, UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property ReportID() As Integer
        Get
            Return Me._ReportID
        End Get
        Set
            If ((Me._ReportID = value)  _
                        = false) Then
                Me.SendPropertyChanging
                Me._ReportID = value
                Me.SendPropertyChanged("ReportID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_LevelOfDetail", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property LevelOfDetail() As System.Nullable(Of Integer)
        Get
            Return Me._LevelOfDetail
        End Get
        Set
            If (Me._LevelOfDetail.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._LevelOfDetail = value
                Me.SendPropertyChanged("LevelOfDetail")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_ReportCategory", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property ReportCategory() As System.Nullable(Of Integer)
        Get
            Return Me._ReportCategory
        End Get
        Set
            If (Me._ReportCategory.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._ReportCategory = value
                Me.SendPropertyChanged("ReportCategory")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_ReportName", DbType:="NVarChar(255)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property ReportName() As String
        Get
            Return Me._ReportName
        End Get
        Set
            If (String.Equals(Me._ReportName, value) = false) Then
                Me.SendPropertyChanging
                Me._ReportName = value
                Me.SendPropertyChanged("ReportName")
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
    
    Public Event PropertyChanging As System.ComponentModel.PropertyChangingEventHandler Implements System.ComponentModel.INotifyPropertyChanging.PropertyChanging
    
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    
    Protected Overridable Sub SendPropertyChanging()
        If ((Not (Me.PropertyChangingEvent) Is Nothing)  _
                        = true) Then
            RaiseEvent PropertyChanging(Me, tblReports.emptyChangingEventArgs)
        End If
    End Sub
    
    Protected Overridable Sub SendPropertyChanged(ByVal propertyName As String)
        If ((Not (Me.PropertyChangedEvent) Is Nothing)  _
                        = true) Then
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End If
    End Sub
End Class
