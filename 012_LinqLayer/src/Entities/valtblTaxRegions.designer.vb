Option Strict On
Option Explicit On

''' <summary>
''' Row of dbo.valtblTaxRegions. Columns are the ones LinqLayer and the other parts read or write.
''' </summary>
<Global.System.Data.Linq.Mapping.TableAttribute(Name:="dbo.valtblTaxRegions")>  _
Partial Public Class valtblTaxRegions
    Implements System.ComponentModel.INotifyPropertyChanging, System.ComponentModel.INotifyPropertyChanged
    
    Private Shared emptyChangingEventArgs As System.ComponentModel.PropertyChangingEventArgs = New System.ComponentModel.PropertyChangingEventArgs(String.Empty)
    
    Private _fldRegionID As Integer
    
    Private _fldPrimarySalesTax As System.Nullable(Of Single)
    
    Private _fldRegionDesc As String
    
    Private _fldSecondarySalesTax As System.Nullable(Of Single)
    
    Private _fldUseSecondaryTax As System.Nullable(Of Boolean)
    
    Private _QBOId As String
    
    Private _QBPrimaryTaxRegionRef As String
    
    Private _QBSecondaryTaxRegionRef As String
    
    Public Sub New()
        MyBase.New
    End Sub
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldRegionID", AutoSync:=Global.System.Data.Linq.Mapping.AutoSync.OnInsert, DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=true, IsDbGenerated:=true, UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldRegionID() As Integer
        Get
            Return Me._fldRegionID
        End Get
        Set
            If ((Me._fldRegionID = value)  _
                        = false) Then
                Me.SendPropertyChanging
                Me._fldRegionID = value
                Me.SendPropertyChanged("fldRegionID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldPrimarySalesTax", DbType:="Real", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldPrimarySalesTax() As System.Nullable(Of Single)
        Get
            Return Me._fldPrimarySalesTax
        End Get
        Set
            If (Me._fldPrimarySalesTax.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldPrimarySalesTax = value
                Me.SendPropertyChanged("fldPrimarySalesTax")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldRegionDesc", DbType:="NVarChar(255)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldRegionDesc() As String
        Get
            Return Me._fldRegionDesc
        End Get
        Set
            If (String.Equals(Me._fldRegionDesc, value) = false) Then
                Me.SendPropertyChanging
                Me._fldRegionDesc = value
                Me.SendPropertyChanged("fldRegionDesc")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldSecondarySalesTax", DbType:="Real", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldSecondarySalesTax() As System.Nullable(Of Single)
        Get
            Return Me._fldSecondarySalesTax
        End Get
        Set
            If (Me._fldSecondarySalesTax.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldSecondarySalesTax = value
                Me.SendPropertyChanged("fldSecondarySalesTax")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldUseSecondaryTax", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldUseSecondaryTax() As System.Nullable(Of Boolean)
        Get
            Return Me._fldUseSecondaryTax
        End Get
        Set
            If (Me._fldUseSecondaryTax.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldUseSecondaryTax = value
                Me.SendPropertyChanged("fldUseSecondaryTax")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_QBOId", DbType:="NVarChar(255)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property QBOId() As String
        Get
            Return Me._QBOId
        End Get
        Set
            If (String.Equals(Me._QBOId, value) = false) Then
                Me.SendPropertyChanging
                Me._QBOId = value
                Me.SendPropertyChanged("QBOId")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_QBPrimaryTaxRegionRef", DbType:="NVarChar(255)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property QBPrimaryTaxRegionRef() As String
        Get
            Return Me._QBPrimaryTaxRegionRef
        End Get
        Set
            If (String.Equals(Me._QBPrimaryTaxRegionRef, value) = false) Then
                Me.SendPropertyChanging
                Me._QBPrimaryTaxRegionRef = value
                Me.SendPropertyChanged("QBPrimaryTaxRegionRef")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_QBSecondaryTaxRegionRef", DbType:="NVarChar(255)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property QBSecondaryTaxRegionRef() As String
        Get
            Return Me._QBSecondaryTaxRegionRef
        End Get
        Set
            If (String.Equals(Me._QBSecondaryTaxRegionRef, value) = false) Then
                Me.SendPropertyChanging
                Me._QBSecondaryTaxRegionRef = value
                Me.SendPropertyChanged("QBSecondaryTaxRegionRef")
            End If
        End Set
    End Property
    
    Public Event PropertyChanging As System.ComponentModel.PropertyChangingEventHandler Implements System.ComponentModel.INotifyPropertyChanging.PropertyChanging
    
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    
    Protected Overridable Sub SendPropertyChanging()
        If ((Not (Me.PropertyChangingEvent) Is Nothing)  _
                    = true) Then
            RaiseEvent PropertyChanging(Me, valtblTaxRegions.emptyChangingEventArgs)
        End If
    End Sub
    
    Protected Overridable Sub SendPropertyChanged(ByVal propertyName As String)
        If ((Not (Me.PropertyChangedEvent) Is Nothing)  _
                    = true) Then
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End If
    End Sub
End Class
