Option Strict On
Option Explicit On

''' <summary>
''' Row of dbo.tblDocumentEventRelationship. Columns are the ones LinqLayer and the other parts read or write.
''' </summary>
<Global.System.Data.Linq.Mapping.TableAttribute(Name:="dbo.tblDocumentEventRelationship")>  _
Partial Public Class tblDocumentEventRelationship
    Implements System.ComponentModel.INotifyPropertyChanging, System.ComponentModel.INotifyPropertyChanged
    
    Private Shared emptyChangingEventArgs As System.ComponentModel.PropertyChangingEventArgs = New System.ComponentModel.PropertyChangingEventArgs(String.Empty)
    
    Private _fldDocRelationID As Integer
    
    Private _fldDocumentID As System.Nullable(Of Integer)
    
    Private _fldEventDesc As String
    
    Private _fldEventID As System.Nullable(Of Integer)
    
    Private _fldEventTypeID As System.Nullable(Of Integer)
    
    Private _tblDocument As System.Data.Linq.EntityRef(Of tblDocument)
    
    Public Sub New()
        MyBase.New
        Me._tblDocument = CType(Nothing, System.Data.Linq.EntityRef(Of tblDocument))
    End Sub
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldDocRelationID", AutoSync:=Global.System.Data.Linq.Mapping.AutoSync.OnInsert, DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=true, IsDbGenerated:=true, UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldDocRelationID() As Integer
        Get
            Return Me._fldDocRelationID
        End Get
        Set
            If ((Me._fldDocRelationID = value)  _
                        = false) Then
                Me.SendPropertyChanging
                Me._fldDocRelationID = value
                Me.SendPropertyChanged("fldDocRelationID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldDocumentID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldDocumentID() As System.Nullable(Of Integer)
        Get
            Return Me._fldDocumentID
        End Get
        Set
            If (Me._fldDocumentID.Equals(value) = false) Then
                If Me._tblDocument.HasLoadedOrAssignedValue Then
                    Throw New System.Data.Linq.ForeignKeyReferenceAlreadyHasValueException
                End If
                Me.SendPropertyChanging
                Me._fldDocumentID = value
                Me.SendPropertyChanged("fldDocumentID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldEventDesc", DbType:="NVarChar(MAX)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldEventDesc() As String
        Get
            Return Me._fldEventDesc
        End Get
        Set
            If (String.Equals(Me._fldEventDesc, value) = false) Then
                Me.SendPropertyChanging
                Me._fldEventDesc = value
                Me.SendPropertyChanged("fldEventDesc")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldEventID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldEventID() As System.Nullable(Of Integer)
        Get
            Return Me._fldEventID
        End Get
        Set
            If (Me._fldEventID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldEventID = value
                Me.SendPropertyChanged("fldEventID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldEventTypeID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldEventTypeID() As System.Nullable(Of Integer)
        Get
            Return Me._fldEventTypeID
        End Get
        Set
            If (Me._fldEventTypeID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldEventTypeID = value
                Me.SendPropertyChanged("fldEventTypeID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.AssociationAttribute(Name:="tblDocument_tblDocumentEventRelationship", Storage:="_tblDocument", ThisKey:="fldDocumentID", OtherKey:="fldDocumentID", IsForeignKey:=true)>  _
    Public Property tblDocument() As tblDocument
        Get
            Return Me._tblDocument.Entity
        End Get
        Set
            Dim previousValue As tblDocument = Me._tblDocument.Entity
            If ((Object.Equals(previousValue, value) = false)  _
                        OrElse (Me._tblDocument.HasLoadedOrAssignedValue = false)) Then
                Me.SendPropertyChanging
                If ((previousValue Is Nothing)  _
                            = false) Then
                    Me._tblDocument.Entity = Nothing
                    previousValue.tblDocumentEventRelationships.Remove(Me)
                End If
                Me._tblDocument.Entity = value
                If ((value Is Nothing)  _
                            = false) Then
                    value.tblDocumentEventRelationships.Add(Me)
                    Me._fldDocumentID = value.fldDocumentID
                Else
                    Me._fldDocumentID = CType(Nothing, System.Nullable(Of Integer))
                End If
                Me.SendPropertyChanged("tblDocument")
            End If
        End Set
    End Property
    
    Public Event PropertyChanging As System.ComponentModel.PropertyChangingEventHandler Implements System.ComponentModel.INotifyPropertyChanging.PropertyChanging
    
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    
    Protected Overridable Sub SendPropertyChanging()
        If ((Not (Me.PropertyChangingEvent) Is Nothing)  _
                        = true) Then
            RaiseEvent PropertyChanging(Me, tblDocumentEventRelationship.emptyChangingEventArgs)
        End If
    End Sub
    
    Protected Overridable Sub SendPropertyChanged(ByVal propertyName As String)
        If ((Not (Me.PropertyChangedEvent) Is Nothing)  _
                        = true) Then
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End If
    End Sub
End Class
