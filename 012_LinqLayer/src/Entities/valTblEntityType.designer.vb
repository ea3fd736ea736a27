Option Strict On
Option Explicit On

''' <summary>
''' Row of dbo.valTblEntityTypes. Columns are the ones LinqLayer and the other parts read or write.
''' </summary>
<Global.System.Data.Linq.Mapping.TableAttribute(Name:="dbo.valTblEntityTypes")>  _
Partial Public Class valTblEntityType
    Implements System.ComponentModel.INotifyPropertyChanging, System.ComponentModel.INotifyPropertyChanged
    
    Private Shared emptyChangingEventArgs As System.ComponentModel.PropertyChangingEventArgs = New System.ComponentModel.PropertyChangingEventArgs(String.Empty)
    
    Private _fldEntityTypeID As Integer
    
    Private _fldCurrent As System.Nullable(Of Boolean)
    
    Private _fldEntityType As String
    
    Private _fldEntityTypeDesc As String
    
    Private _fldEntityTypeNumber As System.Nullable(Of Integer)
    
    Private _fldEntityTypeType As System.Nullable(Of Integer)
    
    Private _fldisIndividual As System.Nullable(Of Boolean)
    
    Public Sub New()
        MyBase.New
    End Sub
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldEntityTypeID", AutoSync:=Global.System.Data.Linq.Mapping.AutoSync.OnInsert, DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=true, IsDbGenerated:=true, UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldEntityTypeID() As Integer
        Get
            Return Me._fldEntityTypeID
        End Get
        Set
            If ((Me._fldEntityTypeID = value)  _
                        = false) Then
                Me.SendPropertyChanging
                Me._fldEntityTypeID = value
                Me.SendPropertyChanged("fldEntityTypeID")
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
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldEntityType", DbType:="NVarChar(255)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldEntityType() As String
        Get
            Return Me._fldEntityType
        End Get
        Set
            If (String.Equals(Me._fldEntityType, value) = false) Then
                Me.SendPropertyChanging
                Me._fldEntityType = value
                Me.SendPropertyChanged("fldEntityType")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldEntityTypeDesc", DbType:="NVarChar(255)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldEntityTypeDesc() As String
        Get
            Return Me._fldEntityTypeDesc
        End Get
        Set
            If (String.Equals(Me._fldEntityTypeDesc, value) = false) Then
                Me.SendPropertyChanging
                Me._fldEntityTypeDesc = value
                Me.SendPropertyChanged("fldEntityTypeDesc")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldEntityTypeNumber", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldEntityTypeNumber() As System.Nullable(Of Integer)
        Get
            Return Me._fldEntityTypeNumber
        End Get
        Set
            If (Me._fldEntityTypeNumber.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldEntityTypeNumber = value
                Me.SendPropertyChanged("fldEntityTypeNumber")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldEntityTypeType", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldEntityTypeType() As System.Nullable(Of Integer)
        Get
            Return Me._fldEntityTypeType
        End Get
        Set
            If (Me._fldEntityTypeType.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldEntityTypeType = value
                Me.SendPropertyChanged("fldEntityTypeType")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldisIndividual", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldisIndividual() As System.Nullable(Of Boolean)
        Get
            Return Me._fldisIndividual
        End Get
        Set
            If (Me._fldisIndividual.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldisIndividual = value
                Me.SendPropertyChanged("fldisIndividual")
            End If
        End Set
    End Property
    
    Public Event PropertyChanging As System.ComponentModel.PropertyChangingEventHandler Implements System.ComponentModel.INotifyPropertyChanging.PropertyChanging
    
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    
    Protected Overridable Sub SendPropertyChanging()
        If ((Not (Me.PropertyChangingEvent) Is Nothing)  _
                    = true) Then
            RaiseEvent PropertyChanging(Me, valTblEntityType.emptyChangingEventArgs)
        End If
    End Sub
    
    Protected Overridable Sub SendPropertyChanged(ByVal propertyName As String)
        If ((Not (Me.PropertyChangedEvent) Is Nothing)  _
                    = true) Then
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End If
    End Sub
End Class
