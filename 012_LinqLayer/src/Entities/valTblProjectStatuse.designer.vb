Option Strict On
Option Explicit On

''' <summary>
''' Row of dbo.valTblProjectStatuses. Columns are the ones LinqLayer and the other parts read or write.
''' </summary>
<Global.System.Data.Linq.Mapping.TableAttribute(Name:="dbo.valTblProjectStatuses")>  _
Partial Public Class valTblProjectStatuse
    Implements System.ComponentModel.INotifyPropertyChanging, System.ComponentModel.INotifyPropertyChanged
    
    Private Shared emptyChangingEventArgs As System.ComponentModel.PropertyChangingEventArgs = New System.ComponentModel.PropertyChangingEventArgs(String.Empty)
    
    Private _fldProjectStatusDescID As Integer
    
    Private _AllowViewOnPortal As System.Nullable(Of Boolean)
    
    Private _fldCurrent As System.Nullable(Of Boolean)
    
    Private _fldDefaultStatusWorkCodeID As System.Nullable(Of Integer)
    
    Private _fldProjectStatusDesc As String
    
    Private _fldSortOrder As System.Nullable(Of Double)
    
    Private _LacerteID As System.Nullable(Of Integer)
    
    Public Sub New()
        MyBase.New
    End Sub
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldProjectStatusDescID", AutoSync:=Global.System.Data.Linq.Mapping.AutoSync.OnInsert, DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=true, IsDbGenerated:=true, UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldProjectStatusDescID() As Integer
        Get
            Return Me._fldProjectStatusDescID
        End Get
        Set
            If ((Me._fldProjectStatusDescID = value)  _
                        = false) Then
                Me.SendPropertyChanging
                Me._fldProjectStatusDescID = value
                Me.SendPropertyChanged("fldProjectStatusDescID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_AllowViewOnPortal", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property AllowViewOnPortal() As System.Nullable(Of Boolean)
        Get
            Return Me._AllowViewOnPortal
        End Get
        Set
            If (Me._AllowViewOnPortal.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._AllowViewOnPortal = value
                Me.SendPropertyChanged("AllowViewOnPortal")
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
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldDefaultStatusWorkCodeID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldDefaultStatusWorkCodeID() As System.Nullable(Of Integer)
        Get
            Return Me._fldDefaultStatusWorkCodeID
        End Get
        Set
            If (Me._fldDefaultStatusWorkCodeID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldDefaultStatusWorkCodeID = value
                Me.SendPropertyChanged("fldDefaultStatusWorkCodeID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldProjectStatusDesc", DbType:="NVarChar(255)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldProjectStatusDesc() As String
        Get
            Return Me._fldProjectStatusDesc
        End Get
        Set
            If (String.Equals(Me._fldProjectStatusDesc, value) = false) Then
                Me.SendPropertyChanging
                Me._fldProjectStatusDesc = value
                Me.SendPropertyChanged("fldProjectStatusDesc")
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
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_LacerteID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property LacerteID() As System.Nullable(Of Integer)
        Get
            Return Me._LacerteID
        End Get
        Set
            If (Me._LacerteID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._LacerteID = value
                Me.SendPropertyChanged("LacerteID")
            End If
        End Set
    End Property
    
    Public Event PropertyChanging As System.ComponentModel.PropertyChangingEventHandler Implements System.ComponentModel.INotifyPropertyChanging.PropertyChanging
    
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    
    Protected Overridable Sub SendPropertyChanging()
        If ((Not (Me.PropertyChangingEvent) Is Nothing)  _
                    = true) Then
            RaiseEvent PropertyChanging(Me, valTblProjectStatuse.emptyChangingEventArgs)
        End If
    End Sub
    
    Protected Overridable Sub SendPropertyChanged(ByVal propertyName As String)
        If ((Not (Me.PropertyChangedEvent) Is Nothing)  _
                    = true) Then
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End If
    End Sub
End Class
