Option Strict On
Option Explicit On

''' <summary>
''' Row of dbo.ProgressBillingInvoice. Columns are the ones LinqLayer and the other parts read or write.
''' </summary>
<Global.System.Data.Linq.Mapping.TableAttribute(Name:="dbo.ProgressBillingInvoice")>  _
Partial Public Class ProgressBillingInvoice
    Implements System.ComponentModel.INotifyPropertyChanging, System.ComponentModel.INotifyPropertyChanged
    
    Private Shared emptyChangingEventArgs As System.ComponentModel.PropertyChangingEventArgs = New System.ComponentModel.PropertyChangingEventArgs(String.Empty)
    
    Private _ProgressBillInvoiceID As Integer
    
    Private _Description As String
    
    Private _InvoiceID As System.Nullable(Of Integer)
    
    Private _PreviouslyBilled As System.Nullable(Of Boolean)
    
    Private _ProgressBillID As System.Nullable(Of Integer)
    
    Public Sub New()
        MyBase.New
    End Sub
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_ProgressBillInvoiceID", AutoSync:=Global.System.Data.Linq.Mapping.AutoSync.OnInsert, DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=true, IsDbGenerated:=true, UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property ProgressBillInvoiceID() As Integer
        Get
            Return Me._ProgressBillInvoiceID
        End Get
        Set
            If ((Me._ProgressBillInvoiceID = value)  _
                        = false) Then
                Me.SendPropertyChanging
                Me._ProgressBillInvoiceID = value
                Me.SendPropertyChanged("ProgressBillInvoiceID")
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
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_PreviouslyBilled", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property PreviouslyBilled() As System.Nullable(Of Boolean)
        Get
            Return Me._PreviouslyBilled
        End Get
        Set
            If (Me._PreviouslyBilled.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._PreviouslyBilled = value
                Me.SendPropertyChanged("PreviouslyBilled")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_ProgressBillID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property ProgressBillID() As System.Nullable(Of Integer)
        Get
            Return Me._ProgressBillID
        End Get
        Set
            If (Me._ProgressBillID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._ProgressBillID = value
                Me.SendPropertyChanged("ProgressBillID")
            End If
        End Set
    End Property
    
    Public Event PropertyChanging As System.ComponentModel.PropertyChangingEventHandler Implements System.ComponentModel.INotifyPropertyChanging.PropertyChanging
    
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    
    Protected Overridable Sub SendPropertyChanging()
        If ((Not (Me.PropertyChangingEvent) Is Nothing)  _
                        = true) Then
            RaiseEvent PropertyChanging(Me, ProgressBillingInvoice.emptyChangingEventArgs)
        End If
    End Sub
    
    Protected Overridable Sub SendPropertyChanged(ByVal propertyName As String)
        If ((Not (Me.PropertyChangedEvent) Is Nothing)  _
                        = true) Then
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End If
    End Sub
End Class
