Option Strict On
Option Explicit On

''' <summary>
''' Row of dbo.tblCompaniesToInvoice. Columns are the ones LinqLayer and the other parts read or write.
''' </summary>
<Global.System.Data.Linq.Mapping.TableAttribute(Name:="dbo.tblCompaniesToInvoice")>  _
Partial Public Class tblCompaniesToInvoice
    Implements System.ComponentModel.INotifyPropertyChanging, System.ComponentModel.INotifyPropertyChanged
    
    Private Shared emptyChangingEventArgs As System.ComponentModel.PropertyChangingEventArgs = New System.ComponentModel.PropertyChangingEventArgs(String.Empty)
    
    Private _fldCompaniesToInvoiceID As Integer
    
    Private _fldBillingContactID As System.Nullable(Of Integer)
    
    Private _fldEmployeeID As System.Nullable(Of Integer)
    
    Private _fldProjectID As System.Nullable(Of Integer)
    
    Public Sub New()
        MyBase.New
    End Sub
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldCompaniesToInvoiceID", AutoSync:=Global.System.Data.Linq.Mapping.AutoSync.OnInsert, DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=true, IsDbGenerated:=true, UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldCompaniesToInvoiceID() As Integer
        Get
            Return Me._fldCompaniesToInvoiceID
        End Get
        Set
            If ((Me._fldCompaniesToInvoiceID = value)  _
                        = false) Then
                Me.SendPropertyChanging
                Me._fldCompaniesToInvoiceID = value
                Me.SendPropertyChanged("fldCompaniesToInvoiceID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldBillingContactID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldBillingContactID() As System.Nullable(Of Integer)
        Get
            Return Me._fldBillingContactID
        End Get
        Set
            If (Me._fldBillingContactID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldBillingContactID = value
                Me.SendPropertyChanged("fldBillingContactID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldEmployeeID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldEmployeeID() As System.Nullable(Of Integer)
        Get
            Return Me._fldEmployeeID
        End Get
        Set
            If (Me._fldEmployeeID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldEmployeeID = value
                Me.SendPropertyChanged("fldEmployeeID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldProjectID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldProjectID() As System.Nullable(Of Integer)
        Get
            Return Me._fldProjectID
        End Get
        Set
            If (Me._fldProjectID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldProjectID = value
                Me.SendPropertyChanged("fldProjectID")
            End If
        End Set
    End Property
    
    Public Event PropertyChanging As System.ComponentModel.PropertyChangingEventHandler Implements System.ComponentModel.INotifyPropertyChanging.PropertyChanging
    
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    
    Protected Overridable Sub SendPropertyChanging()
        If ((Not (Me.PropertyChangingEvent) Is Nothing)  _
                    = true) Then
            RaiseEvent PropertyChanging(Me, tblCompaniesToInvoice.emptyChangingEventArgs)
        End If
    End Sub
    
    Protected Overridable Sub SendPropertyChanged(ByVal propertyName As String)
        If ((Not (Me.PropertyChangedEvent) Is Nothing)  _
                    = true) Then
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End If
    End Sub
End Class
