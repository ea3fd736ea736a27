Option Strict On
Option Explicit On

''' <summary>
''' Row of dbo.valTblLocation. Columns are the ones LinqLayer and the other parts read or write.
''' </summary>
<Global.System.Data.Linq.Mapping.TableAttribute(Name:="dbo.valTblLocation")>  _
Partial Public Class valTblLocation
    Implements System.ComponentModel.INotifyPropertyChanging, System.ComponentModel.INotifyPropertyChanged
    
    Private Shared emptyChangingEventArgs As System.ComponentModel.PropertyChangingEventArgs = New System.ComponentModel.PropertyChangingEventArgs(String.Empty)
    
    Private _fldLocationID As Integer
    
    Private _fldCapacity As System.Nullable(Of Integer)
    
    Private _fldCurrent As System.Nullable(Of Boolean)
    
    Private _fldLocationDesc As String
    
    Private _fldLocationType As System.Nullable(Of Integer)
    
    Private _fldSortOrder As System.Nullable(Of Double)
    
    Public Sub New()
        MyBase.New
    End Sub
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldLocationID", AutoSync:=Global.System.Data.Linq.Mapping.AutoSync.OnInsert, DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=true, IsDbGenerated:=true, UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldLocationID() As Integer
        Get
            Return Me._fldLocationID
        End Get
        Set
            If ((Me._fldLocationID = value)  _
                        = false) Then
                Me.SendPropertyChanging
                Me._fldLocationID = value
                Me.SendPropertyChanged("fldLocationID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldCapacity", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldCapacity() As System.Nullable(Of Integer)
        Get
            Return Me._fldCapacity
        End Get
        Set
            If (Me._fldCapacity.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldCapacity = value
                Me.SendPropertyChanged("fldCapacity")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldCurrent", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldCurrent() As System.Nullable(Of Boolean)
        Get
            Return Me._fldCurrent
        End Get
        Set
            If (Me._fldCurrent.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldCurrent = value
                Me.SendPropertyChanged("fldCurrent")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldLocationDesc", DbType:="NVarChar(255)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldLocationDesc() As String
        Get
            Return Me._fldLocationDesc
        End Get
        Set
            If (String.Equals(Me._fldLocationDesc, value) = false) Then
                Me.SendPropertyChanging
                Me._fldLocationDesc = value
                Me.SendPropertyChanged("fldLocationDesc")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldLocationType", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldLocationType() As System.Nullable(Of Integer)
        Get
            Return Me._fldLocationType
        End Get
        Set
            If (Me._fldLocationType.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldLocationType = value
                Me.SendPropertyChanged("fldLocationType")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldSortOrder", DbType:="Float", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldSortOrder() As System.Nullable(Of Double)
        Get
            Return Me._fldSortOrder
        End Get
        Set
            If (Me._fldSortOrder.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldSortOrder = value
                Me.SendPropertyChanged("fldSortOrder")
            End If
        End Set
    End Property
    
    Public Event PropertyChanging As System.ComponentModel.PropertyChangingEventHandler Implements System.ComponentModel.INotifyPropertyChanging.PropertyChanging
    
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    
    Protected Overridable Sub SendPropertyChanging()
        If ((Not (Me.PropertyChangingEvent) Is Nothing)  _
                    = true) Then
            RaiseEvent PropertyChanging(Me, valTblLocation.emptyChangingEventArgs)
        End If
    End Sub
    
    Protected Overridable Sub SendPropertyChanged(ByVal propertyName As String)
        If ((Not (Me.PropertyChangedEvent) Is Nothing)  _
                    = true) Then
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End If
    End Sub
End Class
