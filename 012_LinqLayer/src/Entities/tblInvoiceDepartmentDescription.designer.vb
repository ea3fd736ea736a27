Option Strict On
Option Explicit On

''' <summary>
''' Row of dbo.tblInvoiceDepartmentDescription. Columns are the ones LinqLayer and the other parts read or write.
''' </summary>
<Global.System.Data.Linq.Mapping.TableAttribute(Name:="dbo.tblInvoiceDepartmentDescription")>  _
Partial Public Class tblInvoiceDepartmentDescription
    Implements System.ComponentModel.INotifyPropertyChanging, System.ComponentModel.INotifyPropertyChanged
    
    Private Shared emptyChangingEventArgs As System.ComponentModel.PropertyChangingEventArgs = New System.ComponentModel.PropertyChangingEventArgs(String.Empty)
    
    Private _fldInvoiceDepartmentDescriptionID As Integer
    
    Private _fldInvoiceID As System.Nullable(Of Integer)
    
    Private _fldDepartmentDescription As String
    
    Private _fldDepartmentOverride As System.Nullable(Of Decimal)
    
    Public Sub New()
        MyBase.New
    End Sub
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldInvoiceDepartmentDescriptionID", AutoSync:=Global.System.Data.Linq.Mapping.AutoSync.OnInsert, DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=true, IsDbGenerated:=true, UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldInvoiceDepartmentDescriptionID() As Integer
        Get
            Return Me._fldInvoiceDepartmentDescriptionID
        End Get
        Set
            If ((Me._fldInvoiceDepartmentDescriptionID = value)  _
                        = false) Then
                Me.SendPropertyChanging
                Me._fldInvoiceDepartmentDescriptionID = value
                Me.SendPropertyChanged("fldInvoiceDepartmentDescriptionID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldInvoiceID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldInvoiceID() As System.Nullable(Of Integer)
        Get
            Return Me._fldInvoiceID
        End Get
        Set
            If (Me._fldInvoiceID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldInvoiceID = value
                Me.SendPropertyChanged("fldInvoiceID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldDepartmentDescription", DbType:="NVarChar(MAX)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldDepartmentDescription() As String
        Get
            Return Me._fldDepartmentDescription
        End Get
        Set
            If (String.Equals(Me._fldDepartmentDescription, value) = false) Then
                Me.SendPropertyChanging
                Me._fldDepartmentDescription = value
                Me.SendPropertyChanged("fldDepartmentDescription")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldDepartmentOverride", DbType:="Money", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldDepartmentOverride() As System.Nullable(Of Decimal)
        Get
            Return Me._fldDepartmentOverride
        End Get
        Set
            If (Me._fldDepartmentOverride.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldDepartmentOverride = value
                Me.SendPropertyChanged("fldDepartmentOverride")
            End If
        End Set
    End Property
    
    Public Event PropertyChanging As System.ComponentModel.PropertyChangingEventHandler Implements System.ComponentModel.INotifyPropertyChanging.PropertyChanging
    
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    
    Protected Overridable Sub SendPropertyChanging()
        If ((Not (Me.PropertyChangingEvent) Is Nothing)  _
                        = true) Then
            RaiseEvent PropertyChanging(Me, tblInvoiceDepartmentDescription.emptyChangingEventArgs)
        End If
    End Sub
    
    Protected Overridable Sub SendPropertyChanged(ByVal propertyName As String)
        If ((Not (Me.PropertyChangedEvent) Is Nothing)  _
                        = true) Then
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End If
    End Sub
End Class
