Option Strict On
Option Explicit On

''' <summary>
''' Row of dbo.EmployeeReviewData. Columns are the ones LinqLayer and the other parts read or write.
''' </summary>
<Global.System.Data.Linq.Mapping.TableAttribute(Name:="dbo.EmployeeReviewData")>  _
Partial Public Class EmployeeReviewData
    Implements System.ComponentModel.INotifyPropertyChanging, System.ComponentModel.INotifyPropertyChanged
    
    Private Shared emptyChangingEventArgs As System.ComponentModel.PropertyChangingEventArgs = New System.ComponentModel.PropertyChangingEventArgs(String.Empty)
    
    Private _ReviewID As Integer
    
    Private _isLocked As System.Nullable(Of Boolean)
    
    Private _ReviewDate As System.Nullable(Of Date)
    
    Private _ReviewedEmployeeID As System.Nullable(Of Integer)
    
    Private _ReviewerEmployeeID As System.Nullable(Of Integer)
    
    Public Sub New()
        MyBase.New
    End Sub
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_ReviewID", AutoSync:=Global.System.Data.Linq.Mapping.AutoSync.OnInsert, DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=true, IsDbGenerated:=true, UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property ReviewID() As Integer
        Get
            Return Me._ReviewID
        End Get
        Set
            If ((Me._ReviewID = value)  _
                        = false) Then
                Me.SendPropertyChanging
                Me._ReviewID = value
                Me.SendPropertyChanged("ReviewID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_isLocked", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property isLocked() As System.Nullable(Of Boolean)
        Get
            Return Me._isLocked
        End Get
        Set
            If (Me._isLocked.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._isLocked = value
                Me.SendPropertyChanged("isLocked")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_ReviewDate", DbType:="DateTime", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property ReviewDate() As System.Nullable(Of Date)
        Get
            Return Me._ReviewDate
        End Get
        Set
            If (Me._ReviewDate.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._ReviewDate = value
                Me.SendPropertyChanged("ReviewDate")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_ReviewedEmployeeID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property ReviewedEmployeeID() As System.Nullable(Of Integer)
        Get
            Return Me._ReviewedEmployeeID
        End Get
        Set
            If (Me._ReviewedEmployeeID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._ReviewedEmployeeID = value
                Me.SendPropertyChanged("ReviewedEmployeeID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_ReviewerEmployeeID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property ReviewerEmployeeID() As System.Nullable(Of Integer)
        Get
            Return Me._ReviewerEmployeeID
        End Get
        Set
            If (Me._ReviewerEmployeeID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._ReviewerEmployeeID = value
                Me.SendPropertyChanged("ReviewerEmployeeID")
            End If
        End Set
    End Property
    
    Public Event PropertyChanging As System.ComponentModel.PropertyChangingEventHandler Implements System.ComponentModel.INotifyPropertyChanging.PropertyChanging
    
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    
    Protected Overridable Sub SendPropertyChanging()
        If ((Not (Me.PropertyChangingEvent) Is Nothing)  _
                    = true) Then
            RaiseEvent PropertyChanging(Me, EmployeeReviewData.emptyChangingEventArgs)
        End If
    End Sub
    
    Protected Overridable Sub SendPropertyChanged(ByVal propertyName As String)
        If ((Not (Me.PropertyChangedEvent) Is Nothing)  _
                    = true) Then
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End If
    End Sub
End Class
