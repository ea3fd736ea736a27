Option Strict On
Option Explicit On

''' <summary>
''' Row of dbo.tblDeletedContactsLog. Columns are the ones LinqLayer and the other parts read or write.
''' </summary>
<Global.System.Data.Linq.Mapping.TableAttribute(Name:="dbo.tblDeletedContactsLog")>  _
Partial Public Class tblDeletedContactsLog
    Implements System.ComponentModel.INotifyPropertyChanging, System.ComponentModel.INotifyPropertyChanged
    
    Private Shared emptyChangingEventArgs As System.ComponentModel.PropertyChangingEventArgs = New System.ComponentModel.PropertyChangingEventArgs(String.Empty)
    
    Private _LogID As Integer
    
    Private _ContactID As System.Nullable(Of Integer)
    
    Private _ContactName As String
    
    Private _DeletedBy As String
    
    Private _DeletedByID As System.Nullable(Of Integer)
    
    Private _DeletedDate As System.Nullable(Of Date)
    
    Private _fldComputerID As System.Nullable(Of Integer)
    
    Private _fldComputerLoginNameID As System.Nullable(Of Integer)
    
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
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_ContactID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property ContactID() As System.Nullable(Of Integer)
        Get
            Return Me._ContactID
        End Get
        Set
            If (Me._ContactID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._ContactID = value
                Me.SendPropertyChanged("ContactID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_ContactName", DbType:="NVarChar(255)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property ContactName() As String
        Get
            Return Me._ContactName
        End Get
        Set
            If (String.Equals(Me._ContactName, value) = false) Then
                Me.SendPropertyChanging
                Me._ContactName = value
                Me.SendPropertyChanged("ContactName")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_DeletedBy", DbType:="NVarChar(50)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property DeletedBy() As String
        Get
            Return Me._DeletedBy
        End Get
        Set
            If (String.Equals(Me._DeletedBy, value) = false) Then
                Me.SendPropertyChanging
                Me._DeletedBy = value
                Me.SendPropertyChanged("DeletedBy")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_DeletedByID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property DeletedByID() As System.Nullable(Of Integer)
        Get
            Return Me._DeletedByID
        End Get
        Set
            If (Me._DeletedByID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._DeletedByID = value
                Me.SendPropertyChanged("DeletedByID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_DeletedDate", DbType:="DateTime", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property DeletedDate() As System.Nullable(Of Date)
        Get
            Return Me._DeletedDate
        End Get
        Set
            If (Me._DeletedDate.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._DeletedDate = value
                Me.SendPropertyChanged("DeletedDate")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldComputerID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldComputerID() As System.Nullable(Of Integer)
        Get
            Return Me._fldComputerID
        End Get
        Set
            If (Me._fldComputerID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldComputerID = value
                Me.SendPropertyChanged("fldComputerID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldComputerLoginNameID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldComputerLoginNameID() As System.Nullable(Of Integer)
        Get
            Return Me._fldComputerLoginNameID
        End Get
        Set
            If (Me._fldComputerLoginNameID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldComputerLoginNameID = value
                Me.SendPropertyChanged("fldComputerLoginNameID")
            End If
        End Set
    End Property
    
    Public Event PropertyChanging As System.ComponentModel.PropertyChangingEventHandler Implements System.ComponentModel.INotifyPropertyChanging.PropertyChanging
    
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    
    Protected Overridable Sub SendPropertyChanging()
        If ((Not (Me.PropertyChangingEvent) Is Nothing)  _
                    = true) Then
            RaiseEvent PropertyChanging(Me, tblDeletedContactsLog.emptyChangingEventArgs)
        End If
    End Sub
    
    Protected Overridable Sub SendPropertyChanged(ByVal propertyName As String)
        If ((Not (Me.PropertyChangedEvent) Is Nothing)  _
                    = true) Then
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End If
    End Sub
End Class
