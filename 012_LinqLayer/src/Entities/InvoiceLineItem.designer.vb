Option Strict On
Option Explicit On

''' <summary>
''' Row of dbo.InvoiceLineItems. Columns are the ones LinqLayer and the other parts read or write.
''' </summary>
<Global.System.Data.Linq.Mapping.TableAttribute(Name:="dbo.InvoiceLineItems")>  _
Partial Public Class InvoiceLineItem
    Implements System.ComponentModel.INotifyPropertyChanging, System.ComponentModel.INotifyPropertyChanged
    
    Private Shared emptyChangingEventArgs As System.ComponentModel.PropertyChangingEventArgs = New System.ComponentModel.PropertyChangingEventArgs(String.Empty)
    
    Private _LineItemID As Integer
    
    Private _Amount As System.Nullable(Of Double)
    
    Private _Description As String
    
    Private _EmployeeID As System.Nullable(Of Integer)
    
    Private _GroupByID As System.Nullable(Of Integer)
    
    Private _GroupByID2 As System.Nullable(Of Integer)
    
    Private _GroupHeaderName As String
    
    Private _InvoiceID As System.Nullable(Of Integer)
    
    Private _IsCustomLineItem As System.Nullable(Of Boolean)
    
    Private _LineItemTypeID As System.Nullable(Of Integer)
    
    Private _ProjectID As System.Nullable(Of Integer)
    
    Private _Quantity As System.Nullable(Of Double)
    
    Private _ServiceDate As System.Nullable(Of Date)
    
    Private _ShowQuantity As System.Nullable(Of Boolean)
    
    Private _SortOrder As System.Nullable(Of Double)
    
    Private _WorkCodeID As System.Nullable(Of Integer)
    
    Public Sub New()
        MyBase.New
    End Sub
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_LineItemID", AutoSync:=Global.System.Data.Linq.Mapping.AutoSync.OnInsert, DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=true, IsDbGenerated:=true, UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property LineItemID() As Integer
        Get
            Return Me._LineItemID
        End Get
        Set
            If ((Me._LineItemID = value)  _
                        = false) Then
                Me.SendPropertyChanging
                Me._LineItemID = value
                Me.SendPropertyChanged("LineItemID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_Amount", DbType:="Float", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property Amount() As System.Nullable(Of Double)
        Get
            Return Me._Amount
        End Get
        Set
            If (Me._Amount.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._Amount = value
                Me.SendPropertyChanged("Amount")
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
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_GroupByID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property GroupByID() As System.Nullable(Of Integer)
        Get
            Return Me._GroupByID
        End Get
        Set
            If (Me._GroupByID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._GroupByID = value
                Me.SendPropertyChanged("GroupByID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_GroupByID2", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property GroupByID2() As System.Nullable(Of Integer)
        Get
            Return Me._GroupByID2
        End Get
        Set
            If (Me._GroupByID2.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._GroupByID2 = value
                Me.SendPropertyChanged("GroupByID2")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_GroupHeaderName", DbType:="NVarChar(255)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property GroupHeaderName() As String
        Get
            Return Me._GroupHeaderName
        End Get
        Set
            If (String.Equals(Me._GroupHeaderName, value) = false) Then
                Me.SendPropertyChanging
                Me._GroupHeaderName = value
                Me.SendPropertyChanged("GroupHeaderName")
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
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_IsCustomLineItem", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property IsCustomLineItem() As System.Nullable(Of Boolean)
        Get
            Return Me._IsCustomLineItem
        End Get
        Set
            If (Me._IsCustomLineItem.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._IsCustomLineItem = value
                Me.SendPropertyChanged("IsCustomLineItem")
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
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_Quantity", DbType:="Float", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property Quantity() As System.Nullable(Of Double)
        Get
            Return Me._Quantity
        End Get
        Set
            If (Me._Quantity.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._Quantity = value
                Me.SendPropertyChanged("Quantity")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_ServiceDate", DbType:="DateTime", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property ServiceDate() As System.Nullable(Of Date)
        Get
            Return Me._ServiceDate
        End Get
        Set
            If (Me._ServiceDate.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._ServiceDate = value
                Me.SendPropertyChanged("ServiceDate")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_ShowQuantity", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property ShowQuantity() As System.Nullable(Of Boolean)
        Get
            Return Me._ShowQuantity
        End Get
        Set
            If (Me._ShowQuantity.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._ShowQuantity = value
                Me.SendPropertyChanged("ShowQuantity")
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
            RaiseEvent PropertyChanging(Me, InvoiceLineItem.emptyChangingEventArgs)
        End If
    End Sub
    
    Protected Overridable Sub SendPropertyChanged(ByVal propertyName As String)
        If ((Not (Me.PropertyChangedEvent) Is Nothing)  _
                        = true) Then
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End If
    End Sub
End Class
