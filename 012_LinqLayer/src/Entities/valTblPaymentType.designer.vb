Option Strict On
Option Explicit On

''' <summary>
''' Row of dbo.valTblPaymentType. Columns are the ones LinqLayer and the other parts read or write.
''' </summary>
<Global.System.Data.Linq.Mapping.TableAttribute(Name:="dbo.valTblPaymentType")>  _
Partial Public Class valTblPaymentType
    Implements System.ComponentModel.INotifyPropertyChanging, System.ComponentModel.INotifyPropertyChanged
    
    Private Shared emptyChangingEventArgs As System.ComponentModel.PropertyChangingEventArgs = New System.ComponentModel.PropertyChangingEventArgs(String.Empty)
    
    Private _fldPaymentTypeID As Integer
    
    Private _fldCurrent As System.Nullable(Of Boolean)
    
    Private _fldPaymentCreditCard As System.Nullable(Of Boolean)
    
    Private _fldPaymentTypeDesc As String
    
    Private _QBListID As String
    
    Private _QBOId As String
    
    Public Sub New()
        MyBase.New
    End Sub
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldPaymentTypeID", AutoSync:=Global.System.Data.Linq.Mapping.AutoSync.OnInsert, DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=true, IsDbGenerated:=true, UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldPaymentTypeID() As Integer
        Get
            Return Me._fldPaymentTypeID
        End Get
        Set
            If ((Me._fldPaymentTypeID = value)  _
                        = false) Then
                Me.SendPropertyChanging
                Me._fldPaymentTypeID = value
                Me.SendPropertyChanged("fldPaymentTypeID")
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
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldPaymentCreditCard", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldPaymentCreditCard() As System.Nullable(Of Boolean)
        Get
            Return Me._fldPaymentCreditCard
        End Get
        Set
            If (Me._fldPaymentCreditCard.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldPaymentCreditCard = value
                Me.SendPropertyChanged("fldPaymentCreditCard")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldPaymentTypeDesc", DbType:="NVarChar(255)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldPaymentTypeDesc() As String
        Get
            Return Me._fldPaymentTypeDesc
        End Get
        Set
            If (String.Equals(Me._fldPaymentTypeDesc, value) = false) Then
                Me.SendPropertyChanging
                Me._fldPaymentTypeDesc = value
                Me.SendPropertyChanged("fldPaymentTypeDesc")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_QBListID", DbType:="NVarChar(255)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property QBListID() As String
        Get
            Return Me._QBListID
        End Get
        Set
            If (String.Equals(Me._QBListID, value) = false) Then
                Me.SendPropertyChanging
                Me._QBListID = value
                Me.SendPropertyChanged("QBListID")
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
    
    Public Event PropertyChanging As System.ComponentModel.PropertyChangingEventHandler Implements System.ComponentModel.INotifyPropertyChanging.PropertyChanging
    
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    
    Protected Overridable Sub SendPropertyChanging()
        If ((Not (Me.PropertyChangingEvent) Is Nothing)  _
                    = true) Then
            RaiseEvent PropertyChanging(Me, valTblPaymentType.emptyChangingEventArgs)
        End If
    End Sub
    
    Protected Overridable Sub SendPropertyChanged(ByVal propertyName As String)
        If ((Not (Me.PropertyChangedEvent) Is Nothing)  _
                    = true) Then
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End If
    End Sub
End Class
