Option Strict On
Option Explicit On

''' <summary>
''' Row of dbo.ProjectMissingInfo. Columns are the ones LinqLayer and the other parts read or write.
''' </summary>
<Global.System.Data.Linq.Mapping.TableAttribute(Name:="dbo.ProjectMissingInfo")>  _
Partial Public Class ProjectMissingInfo
    Implements System.ComponentModel.INotifyPropertyChanging, System.ComponentModel.INotifyPropertyChanged
    
    Private Shared emptyChangingEventArgs As System.ComponentModel.PropertyChangingEventArgs = New System.ComponentModel.PropertyChangingEventArgs(String.Empty)
    
    Private _fldID As Integer
    
    Private _Description As String
    
    Private _EmployeeID As System.Nullable(Of Integer)
    
    Private _Issuer As String
    
    Private _ItemID As System.Nullable(Of Integer)
    
    Private _ProjectID As System.Nullable(Of Integer)
    
    Private _Received As System.Nullable(Of Boolean)
    
    Private _ReceivedDate As System.Nullable(Of Date)
    
    Public Sub New()
        MyBase.New
    End Sub
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldID", AutoSync:=Global.System.Data.Linq.Mapping.AutoSync.OnInsert, DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=true, IsDbGenerated:=true, UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldID() As Integer
        Get
            Return Me._fldID
        End Get
        Set
            If ((Me._fldID = value)  _
                        = false) Then
                Me.SendPropertyChanging
                Me._fldID = value
                Me.SendPropertyChanged("fldID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_Description", DbType:="NVarChar(MAX)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property Description() As String
        Get
            Return Me._Description
        End Get
        Set
            If (String.Equals(Me._Description, value) = false) Then
                Me.SendPropertyChanging
                Me._Description = value
                Me.SendPropertyChanged("Description")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_EmployeeID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property EmployeeID() As System.Nullable(Of Integer)
        Get
            Return Me._EmployeeID
        End Get
        Set
            If (Me._EmployeeID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._EmployeeID = value
                Me.SendPropertyChanged("EmployeeID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_Issuer", DbType:="NVarChar(255)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property Issuer() As String
        Get
            Return Me._Issuer
        End Get
        Set
            If (String.Equals(Me._Issuer, value) = false) Then
                Me.SendPropertyChanging
                Me._Issuer = value
                Me.SendPropertyChanged("Issuer")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_ItemID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property ItemID() As System.Nullable(Of Integer)
        Get
            Return Me._ItemID
        End Get
        Set
            If (Me._ItemID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._ItemID = value
                Me.SendPropertyChanged("ItemID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_ProjectID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property ProjectID() As System.Nullable(Of Integer)
        Get
            Return Me._ProjectID
        End Get
        Set
            If (Me._ProjectID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._ProjectID = value
                Me.SendPropertyChanged("ProjectID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_Received", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property Received() As System.Nullable(Of Boolean)
        Get
            Return Me._Received
        End Get
        Set
            If (Me._Received.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._Received = value
                Me.SendPropertyChanged("Received")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_ReceivedDate", DbType:="DateTime", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property ReceivedDate() As System.Nullable(Of Date)
        Get
            Return Me._ReceivedDate
        End Get
        Set
            If (Me._ReceivedDate.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._ReceivedDate = value
                Me.SendPropertyChanged("ReceivedDate")
            End If
        End Set
    End Property
    
    Public Event PropertyChanging As System.ComponentModel.PropertyChangingEventHandler Implements System.ComponentModel.INotifyPropertyChanging.PropertyChanging
    
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    
    Protected Overridable Sub SendPropertyChanging()
        If ((Not (Me.PropertyChangingEvent) Is Nothing)  _
                        = true) Then
            RaiseEvent PropertyChanging(Me, ProjectMissingInfo.emptyChangingEventArgs)
        End If
    End Sub
    
    Protected Overridable Sub SendPropertyChanged(ByVal propertyName As String)
        If ((Not (Me.PropertyChangedEvent) Is Nothing)  _
                        = true) Then
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End If
    End Sub
End Class
