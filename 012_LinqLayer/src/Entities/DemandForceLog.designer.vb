Option Strict On
Option Explicit On

''' <summary>
''' Row of dbo.DemandForceLog. Columns are the ones LinqLayer and the other parts read or write.
''' </summary>
<Global.System.Data.Linq.Mapping.TableAttribute(Name:="dbo.DemandForceLog")>  _
Partial Public Class DemandForceLog
    Implements System.ComponentModel.INotifyPropertyChanging, System.ComponentModel.INotifyPropertyChanged
    
    Private Shared emptyChangingEventArgs As System.ComponentModel.PropertyChangingEventArgs = New System.ComponentModel.PropertyChangingEventArgs(String.Empty)
    
    Private _LogID As Integer
    
    Private _ActionDate As System.Nullable(Of Date)
    
    Private _AppointmentsSynced As System.Nullable(Of Integer)
    
    Private _ContactsSynced As System.Nullable(Of Integer)
    
    Private _ErrorMessage As String
    
    Private _IssueAddressed As System.Nullable(Of Boolean)
    
    Private _RawData As String
    
    Private _Successful As System.Nullable(Of Boolean)
    
    Private _TaxesSynced As System.Nullable(Of Integer)
    
    Private _TransactionsSynced As System.Nullable(Of Integer)
    
    Public Sub New()
        MyBase.New
    End Sub
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_LogID", AutoSync:=Global.System.Data.Linq.Mapping.AutoSync.OnInsert, DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=true, IsDbGenerated:=true, UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property LogID() As Integer
        Get
            Return Me._LogID
        End Get
        Set
            If ((Me._LogID = value)  _
                        = false) Then
                Me.SendPropertyChanging
                Me._LogID = value
                Me.SendPropertyChanged("LogID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_ActionDate", DbType:="DateTime", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property ActionDate() As System.Nullable(Of Date)
        Get
            Return Me._ActionDate
        End Get
        Set
            If (Me._ActionDate.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._ActionDate = value
                Me.SendPropertyChanged("ActionDate")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_AppointmentsSynced", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property AppointmentsSynced() As System.Nullable(Of Integer)
        Get
            Return Me._AppointmentsSynced
        End Get
        Set
            If (Me._AppointmentsSynced.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._AppointmentsSynced = value
                Me.SendPropertyChanged("AppointmentsSynced")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_ContactsSynced", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property ContactsSynced() As System.Nullable(Of Integer)
        Get
            Return Me._ContactsSynced
        End Get
        Set
            If (Me._ContactsSynced.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._ContactsSynced = value
                Me.SendPropertyChanged("ContactsSynced")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_ErrorMessage", DbType:="NVarChar(MAX)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property ErrorMessage() As String
        Get
            Return Me._ErrorMessage
        End Get
        Set
            If (String.Equals(Me._ErrorMessage, value) = false) Then
                Me.SendPropertyChanging
                Me._ErrorMessage = value
                Me.SendPropertyChanged("ErrorMessage")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_IssueAddressed", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property IssueAddressed() As System.Nullable(Of Boolean)
        Get
            Return Me._IssueAddressed
        End Get
        Set
            If (Me._IssueAddressed.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._IssueAddressed = value
                Me.SendPropertyChanged("IssueAddressed")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_RawData", DbType:="NVarChar(MAX)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property RawData() As String
        Get
            Return Me._RawData
        End Get
        Set
            If (String.Equals(Me._RawData, value) = false) Then
                Me.SendPropertyChanging
                Me._RawData = value
                Me.SendPropertyChanged("RawData")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_Successful", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property Successful() As System.Nullable(Of Boolean)
        Get
            Return Me._Successful
        End Get
        Set
            If (Me._Successful.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._Successful = value
                Me.SendPropertyChanged("Successful")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_TaxesSynced", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property TaxesSynced() As System.Nullable(Of Integer)
        Get
            Return Me._TaxesSynced
        End Get
        Set
            If (Me._TaxesSynced.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._TaxesSynced = value
                Me.SendPropertyChanged("TaxesSynced")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_TransactionsSynced", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property TransactionsSynced() As System.Nullable(Of Integer)
        Get
            Return Me._TransactionsSynced
        End Get
        Set
            If (Me._TransactionsSynced.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._TransactionsSynced = value
                Me.SendPropertyChanged("TransactionsSynced")
            End If
        End Set
    End Property
    
    Public Event PropertyChanging As System.ComponentModel.PropertyChangingEventHandler Implements System.ComponentModel.INotifyPropertyChanging.PropertyChanging
    
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    
    Protected Overridable Sub SendPropertyChanging()
        If ((Not (Me.PropertyChangingEvent) Is Nothing)  _
                    = true) Then
            RaiseEvent PropertyChanging(Me, DemandForceLog.emptyChangingEventArgs)
        End If
    End Sub
    
    Protected Overridable Sub SendPropertyChanged(ByVal propertyName As String)
        If ((Not (Me.PropertyChangedEvent) Is Nothing)  _
                    = true) Then
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End If
    End Sub
End Class
