Option Strict On
Option Explicit On

''' <summary>
''' Row of dbo.MissingInfoItems. Columns are the ones LinqLayer and the other parts read or write.
''' </summary>
<Global.System.Data.Linq.Mapping.TableAttribute(Name:="dbo.MissingInfoItems")>  _
Partial Public Class MissingInfoItem
    Implements System.ComponentModel.INotifyPropertyChanging, System.ComponentModel.INotifyPropertyChanged
    
    Private Shared emptyChangingEventArgs As System.ComponentModel.PropertyChangingEventArgs = New System.ComponentModel.PropertyChangingEventArgs(String.Empty)
    
    Private _ItemID As Integer
    
    Private _ItemDescription As String
    
    Private _NumberSortOrder As System.Nullable(Of Double)
    
    Private _SortOrder As System.Nullable(Of Double)
    
    Public Sub New()
        MyBase.New
    End Sub
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_ItemID", AutoSync:=Global.System.Data.Linq.Mapping.AutoSync.OnInsert, DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=true, IsDbGenerated:=true, UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property ItemID() As Integer
        Get
            Return Me._ItemID
        End Get
        Set
            If ((Me._ItemID = value)  _
                        = false) Then
                Me.SendPropertyChanging
                Me._ItemID = value
                Me.SendPropertyChanged("ItemID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_ItemDescription", DbType:="NVarChar(MAX)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property ItemDescription() As String
        Get
            Return Me._ItemDescription
        End Get
        Set
            If (String.Equals(Me._ItemDescription, value) = false) Then
                Me.SendPropertyChanging
                Me._ItemDescription = value
                Me.SendPropertyChanged("ItemDescription")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_NumberSortOrder", DbType:="Float", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property NumberSortOrder() As System.Nullable(Of Double)
        Get
            Return Me._NumberSortOrder
        End Get
        Set
            If (Me._NumberSortOrder.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._NumberSortOrder = value
                Me.SendPropertyChanged("NumberSortOrder")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_SortOrder", DbType:="Float", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property SortOrder() As System.Nullable(Of Double)
        Get
            Return Me._SortOrder
        End Get
        Set
            If (Me._SortOrder.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._SortOrder = value
                Me.SendPropertyChanged("SortOrder")
            End If
        End Set
    End Property
    
    Public Event PropertyChanging As System.ComponentModel.PropertyChangingEventHandler Implements System.ComponentModel.INotifyPropertyChanging.PropertyChanging
    
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    
    Protected Overridable Sub SendPropertyChanging()
        If ((Not (Me.PropertyChangingEvent) Is Nothing)  _
                        = true) Then
            RaiseEvent PropertyChanging(Me, MissingInfoItem.emptyChangingEventArgs)
        End If
    End Sub
    
    Protected Overridable Sub SendPropertyChanged(ByVal propertyName As String)
        If ((Not (Me.PropertyChangedEvent) Is Nothing)  _
                        = true) Then
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End If
    End Sub
End Class
