Option Strict On
Option Explicit On

''' <summary>
''' Row of dbo.ClientHistory. Columns are the ones LinqLayer and the other parts read or write.
''' </summary>
<Global.System.Data.Linq.Mapping.TableAttribute(Name:="dbo.ClientHistory")>  _
Partial Public Class ClientHistory
    Implements System.ComponentModel.INotifyPropertyChanging, System.ComponentModel.INotifyPropertyChanged
    
    Private Shared emptyChangingEventArgs As System.ComponentModel.PropertyChangingEventArgs = New System.ComponentModel.PropertyChangingEventArgs(String.Empty)
    
    Private _ClientHistoryID As Integer
    
    Private _ContactID As System.Nullable(Of Integer)
    
    Private _DateTime As System.Nullable(Of Date)
    
    Private _Emailed As System.Nullable(Of Boolean)
    
    Private _EmployeeID As System.Nullable(Of Integer)
    
    Private _FormLetterID As System.Nullable(Of Integer)
    
    Private _Printed As System.Nullable(Of Boolean)
    
    Public Sub New()
        MyBase.New
    End Sub
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_ClientHistoryID", AutoSync:=Global.System.Data.Linq.Mapping.AutoSync.OnInsert, DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=true, IsDbGenerated:=true, UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property ClientHistoryID() As Integer
        Get
            Return Me._ClientHistoryID
        End Get
        Set
            If ((Me._ClientHistoryID = value)  _
                        = false) Then
                Me.SendPropertyChanging
                Me._ClientHistoryID = value
                Me.SendPropertyChanged("ClientHistoryID")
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
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_DateTime", DbType:="DateTime", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property DateTime() As System.Nullable(Of Date)
        Get
            Return Me._DateTime
        End Get
        Set
            If (Me._DateTime.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._DateTime = value
                Me.SendPropertyChanged("DateTime")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_Emailed", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property Emailed() As System.Nullable(Of Boolean)
        Get
            Return Me._Emailed
        End Get
        Set
            If (Me._Emailed.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._Emailed = value
                Me.SendPropertyChanged("Emailed")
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
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_FormLetterID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property FormLetterID() As System.Nullable(Of Integer)
        Get
            Return Me._FormLetterID
        End Get
        Set
            If (Me._FormLetterID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._FormLetterID = value
                Me.SendPropertyChanged("FormLetterID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_Printed", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property Printed() As System.Nullable(Of Boolean)
        Get
            Return Me._Printed
        End Get
        Set
            If (Me._Printed.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._Printed = value
                Me.SendPropertyChanged("Printed")
            End If
        End Set
    End Property
    
    Public Event PropertyChanging As System.ComponentModel.PropertyChangingEventHandler Implements System.ComponentModel.INotifyPropertyChanging.PropertyChanging
    
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    
    Protected Overridable Sub SendPropertyChanging()
        If ((Not (Me.PropertyChangingEvent) Is Nothing)  _
                    = true) Then
            RaiseEvent PropertyChanging(Me, ClientHistory.emptyChangingEventArgs)
        End If
    End Sub
    
    Protected Overridable Sub SendPropertyChanged(ByVal propertyName As String)
        If ((Not (Me.PropertyChangedEvent) Is Nothing)  _
                    = true) Then
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End If
    End Sub
End Class
