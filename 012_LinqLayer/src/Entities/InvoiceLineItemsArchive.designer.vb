Option Strict On
Option Explicit On

''' <summary>
''' Row of dbo.InvoiceLineItemsArchive. Columns are the ones LinqLayer and the other parts read or write.
''' </summary>
<Global.System.Data.Linq.Mapping.TableAttribute(Name:="dbo.InvoiceLineItemsArchive")>  _
Partial Public Class InvoiceLineItemsArchive
    Implements System.ComponentModel.INotifyPropertyChanging, System.ComponentModel.INotifyPropertyChanged
    
    Private Shared emptyChangingEventArgs As System.ComponentModel.PropertyChangingEventArgs = New System.ComponentModel.PropertyChangingEventArgs(String.Empty)
    
    Private _LineID As Integer
    
    Private _Description As String
    
    Private _EmployeeID As System.Nullable(Of Integer)
    
    Private _InvoiceID As System.Nullable(Of Integer)
    
    Private _LevelOfDetail As System.Nullable(Of Integer)
    
    Private _LineItemID As System.Nullable(Of Integer)
    
    Private _LineItemTypeID As System.Nullable(Of Integer)
    
    Private _ProjectID As System.Nullable(Of Integer)
    
    Private _TimeCardIDs As String
    
    Private _WorkCodeID As System.Nullable(Of Integer)
    
    Public Sub New()
        MyBase.New
    End Sub
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_LineID", AutoSync:=Global.System.Data.Linq.Mapping.AutoSync.OnInsert, DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=true, IsDbGenerated:=true, UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property LineID() As Integer
        Get
            Return Me._LineID
        End Get
        Set
            If ((Me._LineID = value)  _
                        = false) Then
                Me.SendPropertyChanging
                Me._LineID = value
                Me.SendPropertyChanged("LineID")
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
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_InvoiceID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property InvoiceID() As System.Nullable(Of Integer)
        Get
            Return Me._InvoiceID
        End Get
        Set
            If (Me._InvoiceID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._InvoiceID = value
                Me.SendPropertyChanged("InvoiceID")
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
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_LineItemID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property LineItemID() As System.Nullable(Of Integer)
        Get
            Return Me._LineItemID
        End Get
        Set
            If (Me._LineItemID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._LineItemID = value
                Me.SendPropertyChanged("LineItemID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_LineItemTypeID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property LineItemTypeID() As System.Nullable(Of Integer)
        Get
            Return Me._LineItemTypeID
        End Get
        Set
            If (Me._LineItemTypeID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._LineItemTypeID = value
                Me.SendPropertyChanged("LineItemTypeID")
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
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_TimeCardIDs", DbType:="NVarChar(MAX)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property TimeCardIDs() As String
        Get
            Return Me._TimeCardIDs
        End Get
        Set
            If (String.Equals(Me._TimeCardIDs, value) = false) Then
                Me.SendPropertyChanging
                Me._TimeCardIDs = value
                Me.SendPropertyChanged("TimeCardIDs")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_WorkCodeID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property WorkCodeID() As System.Nullable(Of Integer)
        Get
            Return Me._WorkCodeID
        End Get
        Set
            If (Me._WorkCodeID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._WorkCodeID = value
                Me.SendPropertyChanged("WorkCodeID")
            End If
        End Set
    End Property
    
    Public Event PropertyChanging As System.ComponentModel.PropertyChangingEventHandler Implements System.ComponentModel.INotifyPropertyChanging.PropertyChanging
    
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    
    Protected Overridable Sub SendPropertyChanging()
        If ((Not (Me.PropertyChangingEvent) Is Nothing)  _
                        = true) Then
            RaiseEvent PropertyChanging(Me, InvoiceLineItemsArchive.emptyChangingEventArgs)
        End If
    End Sub
    
    Protected Overridable Sub SendPropertyChanged(ByVal propertyName As String)
        If ((Not (Me.PropertyChangedEvent) Is Nothing)  _
                        = true) Then
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End If
    End Sub
End Class
