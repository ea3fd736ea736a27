Option Strict On
Option Explicit On

''' <summary>
''' Row of dbo.MissingInfoIssuer. Columns are the ones LinqLayer and the other parts read or write.
''' </summary>
<Global.System.Data.Linq.Mapping.TableAttribute(Name:="dbo.MissingInfoIssuer")>  _
Partial Public Class MissingInfoIssuer
    Implements System.ComponentModel.INotifyPropertyChanging, System.ComponentModel.INotifyPropertyChanged
    
    Private Shared emptyChangingEventArgs As System.ComponentModel.PropertyChangingEventArgs = New System.ComponentModel.PropertyChangingEventArgs(String.Empty)
    
    Private _IssuerID As Integer
    
    Private _DefaultIssuer As System.Nullable(Of Boolean)
    
    Private _IssuerName As String
    
    Private _NumberSortOrder As System.Nullable(Of Double)
    
    Private _SortOrder As System.Nullable(Of Double)
    
    Public Sub New()
        MyBase.New
    End Sub
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_IssuerID", AutoSync:=Global.System.Data.Linq.Mapping.AutoSync.OnInsert, DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=true, IsDbGenerated:=true, UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property IssuerID() As Integer
        Get
            Return Me._IssuerID
        End Get
        Set
            If ((Me._IssuerID = value)  _
                        = false) Then
                Me.SendPropertyChanging
                Me._IssuerID = value
                Me.SendPropertyChanged("IssuerID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_DefaultIssuer", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property DefaultIssuer() As System.Nullable(Of Boolean)
        Get
            Return Me._DefaultIssuer
        End Get
        Set
            If (Me._DefaultIssuer.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._DefaultIssuer = value
                Me.SendPropertyChanged("DefaultIssuer")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_IssuerName", DbType:="NVarChar(255)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property IssuerName() As String
        Get
            Return Me._IssuerName
        End Get
        Set
            If (String.Equals(Me._IssuerName, value) = false) Then
                Me.SendPropertyChanging
                Me._IssuerName = value
                Me.SendPropertyChanged("IssuerName")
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
            RaiseEvent PropertyChanging(Me, MissingInfoIssuer.emptyChangingEventArgs)
        End If
    End Sub
    
    Protected Overridable Sub SendPropertyChanged(ByVal propertyName As String)
        If ((Not (Me.PropertyChangedEvent) Is Nothing)  _
                        = true) Then
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End If
    End Sub
End Class
