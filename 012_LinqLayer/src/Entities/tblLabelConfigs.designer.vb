Option Strict On
Option Explicit On

''' <summary>
''' Row of dbo.tblLabelConfigs. Columns are the ones LinqLayer and the other parts read or write.
''' </summary>
<Global.System.Data.Linq.Mapping.TableAttribute(Name:="dbo.tblLabelConfigs")>  _
Partial Public Class tblLabelConfigs
    Implements System.ComponentModel.INotifyPropertyChanging, System.ComponentModel.INotifyPropertyChanged
    
    Private Shared emptyChangingEventArgs As System.ComponentModel.PropertyChangingEventArgs = New System.ComponentModel.PropertyChangingEventArgs(String.Empty)
    
    Private _ID As Integer
    
    Private _CustomHeight As System.Nullable(Of Double)
    
    Private _CustomHorizPitch As System.Nullable(Of Double)
    
    Private _CustomItemsAcross As System.Nullable(Of Integer)
    
    Private _CustomItemsDown As System.Nullable(Of Integer)
    
    Private _CustomLeftMargin As System.Nullable(Of Double)
    
    Private _CustomTopMargin As System.Nullable(Of Double)
    
    Private _CustomVertPitch As System.Nullable(Of Double)
    
    Private _CustomWidth As System.Nullable(Of Double)
    
    Private _IsCustom As System.Nullable(Of Boolean)
    
    Private _LabelContent As String
    
    Private _LabelName As String
    
    Private _LabelTypeID As System.Nullable(Of Integer)
    
    Public Sub New()
        MyBase.New
    End Sub
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_ID", AutoSync:=Global.System.Data.Linq.Mapping.AutoSync.OnInsert, DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=true, IsDbGenerated:=true, UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property ID() As Integer
        Get
            Return Me._ID
        End Get
        Set
            If ((Me._ID = value)  _
                        = false) Then
                Me.SendPropertyChanging
                Me._ID = value
                Me.SendPropertyChanged("ID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_CustomHeight", DbType:="Float", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property CustomHeight() As System.Nullable(Of Double)
        Get
            Return Me._CustomHeight
        End Get
        Set
            If (Me._CustomHeight.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._CustomHeight = value
                Me.SendPropertyChanged("CustomHeight")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_CustomHorizPitch", DbType:="Float", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property CustomHorizPitch() As System.Nullable(Of Double)
        Get
            Return Me._CustomHorizPitch
        End Get
        Set
            If (Me._CustomHorizPitch.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._CustomHorizPitch = value
                Me.SendPropertyChanged("CustomHorizPitch")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_CustomItemsAcross", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property CustomItemsAcross() As System.Nullable(Of Integer)
        Get
            Return Me._CustomItemsAcross
        End Get
        Set
            If (Me._CustomItemsAcross.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._CustomItemsAcross = value
                Me.SendPropertyChanged("CustomItemsAcross")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_CustomItemsDown", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property CustomItemsDown() As System.Nullable(Of Integer)
        Get
            Return Me._CustomItemsDown
        End Get
        Set
            If (Me._CustomItemsDown.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._CustomItemsDown = value
                Me.SendPropertyChanged("CustomItemsDown")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_CustomLeftMargin", DbType:="Float", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property CustomLeftMargin() As System.Nullable(Of Double)
        Get
            Return Me._CustomLeftMargin
        End Get
        Set
            If (Me._CustomLeftMargin.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._CustomLeftMargin = value
                Me.SendPropertyChanged("CustomLeftMargin")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_CustomTopMargin", DbType:="Float", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property CustomTopMargin() As System.Nullable(Of Double)
        Get
            Return Me._CustomTopMargin
        End Get
        Set
            If (Me._CustomTopMargin.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._CustomTopMargin = value
                Me.SendPropertyChanged("CustomTopMargin")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_CustomVertPitch", DbType:="Float", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property CustomVertPitch() As System.Nullable(Of Double)
        Get
            Return Me._CustomVertPitch
        End Get
        Set
            If (Me._CustomVertPitch.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._CustomVertPitch = value
                Me.SendPropertyChanged("CustomVertPitch")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_CustomWidth", DbType:="Float", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property CustomWidth() As System.Nullable(Of Double)
        Get
            Return Me._CustomWidth
        End Get
        Set
            If (Me._CustomWidth.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._CustomWidth = value
                Me.SendPropertyChanged("CustomWidth")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_IsCustom", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property IsCustom() As System.Nullable(Of Boolean)
        Get
            Return Me._IsCustom
        End Get
        Set
            If (Me._IsCustom.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._IsCustom = value
                Me.SendPropertyChanged("IsCustom")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_LabelContent", DbType:="NVarChar(MAX)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property LabelContent() As String
        Get
            Return Me._LabelContent
        End Get
        Set
            If (String.Equals(Me._LabelContent, value) = false) Then
                Me.SendPropertyChanging
                Me._LabelContent = value
                Me.SendPropertyChanged("LabelContent")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_LabelName", DbType:="NVarChar(255)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property LabelName() As String
        Get
            Return Me._LabelName
        End Get
        Set
            If (String.Equals(Me._LabelName, value) = false) Then
                Me.SendPropertyChanging
                Me._LabelName = value
                Me.SendPropertyChanged("LabelName")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_LabelTypeID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property LabelTypeID() As System.Nullable(Of Integer)
        Get
            Return Me._LabelTypeID
        End Get
        Set
            If (Me._LabelTypeID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._LabelTypeID = value
                Me.SendPropertyChanged("LabelTypeID")
            End If
        End Set
    End Property
    
    Public Event PropertyChanging As System.ComponentModel.PropertyChangingEventHandler Implements System.ComponentModel.INotifyPropertyChanging.PropertyChanging
    
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    
    Protected Overridable Sub SendPropertyChanging()
        If ((Not (Me.PropertyChangingEvent) Is Nothing)  _
                    = true) Then
            RaiseEvent PropertyChanging(Me, tblLabelConfigs.emptyChangingEventArgs)
        End If
    End Sub
    
    Protected Overridable Sub SendPropertyChanged(ByVal propertyName As String)
        If ((Not (Me.PropertyChangedEvent) Is Nothing)  _
                    = true) Then
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End If
    End Sub
End Class
