Option Strict On
Option Explicit On

''' <summary>
''' Row of dbo.ProgressBillingHeading. Columns are the ones LinqLayer and the other parts read or write.
''' </summary>
<Global.System.Data.Linq.Mapping.TableAttribute(Name:="dbo.ProgressBillingHeading")>  _
Partial Public Class ProgressBillingHeading
    Implements System.ComponentModel.INotifyPropertyChanging, System.ComponentModel.INotifyPropertyChanged
    
    Private Shared emptyChangingEventArgs As System.ComponentModel.PropertyChangingEventArgs = New System.ComponentModel.PropertyChangingEventArgs(String.Empty)
    
    Private _ProgressBillHeadingID As Integer
    
    Private _ProgressBillHeading As String
    
    Private _ProgressBillHeadingTitle As String
    
    Public Sub New()
        MyBase.New
    End Sub
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_ProgressBillHeadingID", AutoSync:=Global.System.Data.Linq.Mapping.AutoSync.OnInsert, DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=true, IsDbGenerated:=true, UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property ProgressBillHeadingID() As Integer
        Get
            Return Me._ProgressBillHeadingID
        End Get
        Set
            If ((Me._ProgressBillHeadingID = value)  _
                        = false) Then
                Me.SendPropertyChanging
                Me._ProgressBillHeadingID = value
                Me.SendPropertyChanged("ProgressBillHeadingID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_ProgressBillHeading", DbType:="NVarChar(MAX)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property ProgressBillHeading() As String
        Get
            Return Me._ProgressBillHeading
        End Get
        Set
            If (String.Equals(Me._ProgressBillHeading, value) = false) Then
                Me.SendPropertyChanging
                Me._ProgressBillHeading = value
                Me.SendPropertyChanged("ProgressBillHeading")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_ProgressBillHeadingTitle", DbType:="NVarChar(MAX)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property ProgressBillHeadingTitle() As String
        Get
            Return Me._ProgressBillHeadingTitle
        End Get
        Set
            If (String.Equals(Me._ProgressBillHeadingTitle, value) = false) Then
                Me.SendPropertyChanging
                Me._ProgressBillHeadingTitle = value
                Me.SendPropertyChanged("ProgressBillHeadingTitle")
            End If
        End Set
    End Property
    
    Public Event PropertyChanging As System.ComponentModel.PropertyChangingEventHandler Implements System.ComponentModel.INotifyPropertyChanging.PropertyChanging
    
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    
    Protected Overridable Sub SendPropertyChanging()
        If ((Not (Me.PropertyChangingEvent) Is Nothing)  _
                        = true) Then
            RaiseEvent PropertyChanging(Me, ProgressBillingHeading.emptyChangingEventArgs)
        End If
    End Sub
    
    Protected Overridable Sub SendPropertyChanged(ByVal propertyName As String)
        If ((Not (Me.PropertyChangedEvent) Is Nothing)  _
                        = true) Then
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End If
    End Sub
End Class
