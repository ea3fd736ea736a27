Option Strict On
Option Explicit On

''' <summary>
''' Row of dbo.DocumentReviewRelationships. Columns are the ones LinqLayer and the other parts read or write.
''' </summary>
<Global.System.Data.Linq.Mapping.TableAttribute(Name:="dbo.DocumentReviewRelationships")>  _
Partial Public Class DocumentReviewRelationship
    Implements System.ComponentModel.INotifyPropertyChanging, System.ComponentModel.INotifyPropertyChanged
    
    Private Shared emptyChangingEventArgs As System.ComponentModel.PropertyChangingEventArgs = New System.ComponentModel.PropertyChangingEventArgs(String.Empty)
    
    Private _ID As Integer
    
    Private _DocumentID As System.Nullable(Of Integer)
    
    Private _ReviewID As System.Nullable(Of Integer)
    
    Private _tblDocumentReview As System.Data.Linq.EntityRef(Of tblDocumentReview)
    
    Public Sub New()
        MyBase.New
        Me._tblDocumentReview = CType(Nothing, System.Data.Linq.EntityRef(Of tblDocumentReview))
    End Sub
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_ID", AutoSync:=Global.System.Data.Linq.Mapping.AutoSync.OnInsert, DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=true, IsDbGenerated:=true, UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property ID() As Integer
        Get
            Return Me._ID
        End Get
        Set
            If ((Me._ID = value)  _
                        = false) Then
                Me.SendPropertyChanging
                Me._ID = value
                Me.SendPropertyChanged("ID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_DocumentID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property DocumentID() As System.Nullable(Of Integer)
        Get
            Return Me._DocumentID
        End Get
        Set
            If (Me._DocumentID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._DocumentID = value
                Me.SendPropertyChanged("DocumentID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_ReviewID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property ReviewID() As System.Nullable(Of Integer)
        Get
            Return Me._ReviewID
        End Get
        Set
            If (Me._ReviewID.Equals(value) = false) Then
                If Me._tblDocumentReview.HasLoadedOrAssignedValue Then
                    Throw New System.Data.Linq.ForeignKeyReferenceAlreadyHasValueException
                End If
                Me.SendPropertyChanging
                Me._ReviewID = value
                Me.SendPropertyChanged("ReviewID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.AssociationAttribute(Name:="tblDocumentReview_DocumentReviewRelationship", Storage:="_tblDocumentReview", ThisKey:="ReviewID", OtherKey:="fldDocumentReviewID", IsForeignKey:=true)>  _
    Public Property tblDocumentReview() As tblDocumentReview
        Get
            Return Me._tblDocumentReview.Entity
        End Get
        Set
            Dim previousValue As tblDocumentReview = Me._tblDocumentReview.Entity
            If ((Object.Equals(previousValue, value) = false)  _
                        OrElse (Me._tblDocumentReview.HasLoadedOrAssignedValue = false)) Then
                Me.SendPropertyChanging
                Me._tblDocumentReview.Entity = value
                If ((value Is Nothing)  _
                            = false) Then
                    Me._ReviewID = value.fldDocumentReviewID
                Else
                    Me._ReviewID = CType(Nothing, System.Nullable(Of Integer))
                End If
                Me.SendPropertyChanged("tblDocumentReview")
            End If
        End Set
    End Property
    
    Public Event PropertyChanging As System.ComponentModel.PropertyChangingEventHandler Implements System.ComponentModel.INotifyPropertyChanging.PropertyChanging
    
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    
    Protected Overridable Sub SendPropertyChanging()
        If ((Not (Me.PropertyChangingEvent) Is Nothing)  _
                        = true) Then
            RaiseEvent PropertyChanging(Me, DocumentReviewRelationship.emptyChangingEventArgs)
        End If
    End Sub
    
    Protected Overridable Sub SendPropertyChanged(ByVal propertyName As String)
        If ((Not (Me.PropertyChangedEvent) Is Nothing)  _
                        = true) Then
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End If
    End Sub
End Class
