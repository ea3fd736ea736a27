Option Strict On
Option Explicit On

''' <summary>
''' Row of dbo.ContactGroupContact. Columns are the ones LinqLayer and the other parts read or write.
''' </summary>
<Global.System.Data.Linq.Mapping.TableAttribute(Name:="dbo.ContactGroupContact")>  _
Partial Public Class ContactGroupContact
    Implements System.ComponentModel.INotifyPropertyChanging, System.ComponentModel.INotifyPropertyChanged
    
    Private Shared emptyChangingEventArgs As System.ComponentModel.PropertyChangingEventArgs = New System.ComponentModel.PropertyChangingEventArgs(String.Empty)
    
    Private _ContactGroupContactID As Integer
    
    Private _ContactGroupID As System.Nullable(Of Integer)
    
    Private _ContactID As System.Nullable(Of Integer)
    
    Private _ContactTypeID As System.Nullable(Of Integer)
    
    Public Sub New()
        MyBase.New
    End Sub
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_ContactGroupContactID", AutoSync:=Global.System.Data.Linq.Mapping.AutoSync.OnInsert, DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=true, IsDbGenerated:=true, UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property ContactGroupContactID() As Integer
        Get
            Return Me._ContactGroupContactID
        End Get
        Set
            If ((Me._ContactGroupContactID = value)  _
                        = false) Then
                Me.SendPropertyChanging
                Me._ContactGroupContactID = value
                Me.SendPropertyChanged("ContactGroupContactID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_ContactGroupID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property ContactGroupID() As System.Nullable(Of Integer)
        Get
            Return Me._ContactGroupID
        End Get
        Set
            If (Me._ContactGroupID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._ContactGroupID = value
                Me.SendPropertyChanged("ContactGroupID")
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
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_ContactTypeID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property ContactTypeID() As System.Nullable(Of Integer)
        Get
            Return Me._ContactTypeID
        End Get
        Set
            If (Me._ContactTypeID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._ContactTypeID = value
                Me.SendPropertyChanged("ContactTypeID")
            End If
        End Set
    End Property
    
    Public Event PropertyChanging As System.ComponentModel.PropertyChangingEventHandler Implements System.ComponentModel.INotifyPropertyChanging.PropertyChanging
    
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    
    Protected Overridable Sub SendPropertyChanging()
        If ((Not (Me.PropertyChangingEvent) Is Nothing)  _
                    = true) Then
            RaiseEvent PropertyChanging(Me, ContactGroupContact.emptyChangingEventArgs)
        End If
    End Sub
    
    Protected Overridable Sub SendPropertyChanged(ByVal propertyName As String)
        If ((Not (Me.PropertyChangedEvent) Is Nothing)  _
                    = true) Then
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End If
    End Sub
End Class
