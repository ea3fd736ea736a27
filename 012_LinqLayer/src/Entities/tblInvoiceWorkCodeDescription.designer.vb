Option Strict On
Option Explicit On

''' <summary>
''' Row of dbo.tblInvoiceWorkCodeDescription. Columns are the ones LinqLayer and the other parts read or write.
''' </summary>
<Global.System.Data.Linq.Mapping.TableAttribute(Name:="dbo.tblInvoiceWorkCodeDescription")>  _
Partial Public Class tblInvoiceWorkCodeDescription
    Implements System.ComponentModel.INotifyPropertyChanging, System.ComponentModel.INotifyPropertyChanged
    
    Private Shared emptyChangingEventArgs As System.ComponentModel.PropertyChangingEventArgs = New System.ComponentModel.PropertyChangingEventArgs(String.Empty)
    
    Private _fldID As Integer
    
    Private _fldIWCDInvoiceID As System.Nullable(Of Integer)
    
    Private _fldIWCDDescription As String
    
    Private _TotalBillableDollars As System.Nullable(Of Decimal)
    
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
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldIWCDInvoiceID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldIWCDInvoiceID() As System.Nullable(Of Integer)
        Get
            Return Me._fldIWCDInvoiceID
        End Get
        Set
            If (Me._fldIWCDInvoiceID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldIWCDInvoiceID = value
                Me.SendPropertyChanged("fldIWCDInvoiceID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldIWCDDescription", DbType:="NVarChar(MAX)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldIWCDDescription() As String
        Get
            Return Me._fldIWCDDescription
        End Get
        Set
            If (String.Equals(Me._fldIWCDDescription, value) = false) Then
                Me.SendPropertyChanging
                Me._fldIWCDDescription = value
                Me.SendPropertyChanged("fldIWCDDescription")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_TotalBillableDollars", DbType:="Money", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property TotalBillableDollars() As System.Nullable(Of Decimal)
        Get
            Return Me._TotalBillableDollars
        End Get
        Set
            If (Me._TotalBillableDollars.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._TotalBillableDollars = value
                Me.SendPropertyChanged("TotalBillableDollars")
            End If
        End Set
    End Property
    
    Public Event PropertyChanging As System.ComponentModel.PropertyChangingEventHandler Implements System.ComponentModel.INotifyPropertyChanging.PropertyChanging
    
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    
    Protected Overridable Sub SendPropertyChanging()
        If ((Not (Me.PropertyChangingEvent) Is Nothing)  _
                        = true) Then
            RaiseEvent PropertyChanging(Me, tblInvoiceWorkCodeDescription.emptyChangingEventArgs)
        End If
    End Sub
    
    Protected Overridable Sub SendPropertyChanged(ByVal propertyName As String)
        If ((Not (Me.PropertyChangedEvent) Is Nothing)  _
                        = true) Then
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End If
    End Sub
End Class
