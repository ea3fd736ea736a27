Option Strict On
Option Explicit On

''' <summary>
''' Row of dbo.tblDeposits. Columns are the ones LinqLayer and the other parts read or write.
''' </summary>
<Global.System.Data.Linq.Mapping.TableAttribute(Name:="dbo.tblDeposit")>  _
Partial Public Class tblDeposit
    Implements System.ComponentModel.INotifyPropertyChanging, System.ComponentModel.INotifyPropertyChanged
    
    Private Shared emptyChangingEventArgs As System.ComponentModel.PropertyChangingEventArgs = New System.ComponentModel.PropertyChangingEventArgs(String.Empty)
    
    Private _fldDepositID As Integer
    
    Private _BankID As System.Nullable(Of Integer)
    
    Private _fldDepositDate As System.Nullable(Of Date)
    
    Public Sub New()
        MyBase.New
    End Sub
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldDepositID", AutoSync:=Global.System.Data.Linq.Mapping.AutoSync.OnInsert, DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=true, IsDbGenerated:=true, UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldDepositID() As Integer
        Get
            Return Me._fldDepositID
        End Get
        Set
            If ((Me._fldDepositID = value)  _
                        = false) Then
                Me.SendPropertyChanging
                Me._fldDepositID = value
                Me.SendPropertyChanged("fldDepositID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_BankID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property BankID() As System.Nullable(Of Integer)
        Get
            Return Me._BankID
        End Get
        Set
            If (Me._BankID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._BankID = value
                Me.SendPropertyChanged("BankID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldDepositDate", DbType:="DateTime", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldDepositDate() As System.Nullable(Of Date)
        Get
            Return Me._fldDepositDate
        End Get
        Set
            If (Me._fldDepositDate.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldDepositDate = value
                Me.SendPropertyChanged("fldDepositDate")
            End If
        End Set
    End Property
    
    Public Event PropertyChanging As System.ComponentModel.PropertyChangingEventHandler Implements System.ComponentModel.INotifyPropertyChanging.PropertyChanging
    
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    
    Protected Overridable Sub SendPropertyChanging()
        If ((Not (Me.PropertyChangingEvent) Is Nothing)  _
                    = true) Then
            RaiseEvent PropertyChanging(Me, tblDeposit.emptyChangingEventArgs)
        End If
    End Sub
    
    Protected Overridable Sub SendPropertyChanged(ByVal propertyName As String)
        If ((Not (Me.PropertyChangedEvent) Is Nothing)  _
                    = true) Then
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End If
    End Sub
End Class
