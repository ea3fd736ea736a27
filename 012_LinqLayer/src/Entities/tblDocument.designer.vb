Option Strict On
Option Explicit On

''' <summary>
''' Row of dbo.tblDocuments. Columns are the ones LinqLayer and the other parts read or write.
''' </summary>
<Global.System.Data.Linq.Mapping.TableAttribute(Name:="dbo.tblDocuments")>  _
Partial Public Class tblDocument
    Implements System.ComponentModel.INotifyPropertyChanging, System.ComponentModel.INotifyPropertyChanged
    
    Private Shared emptyChangingEventArgs As System.ComponentModel.PropertyChangingEventArgs = New System.ComponentModel.PropertyChangingEventArgs(String.Empty)
    
    Private _fldDocumentID As Integer
    
    Private _Portal2ID As System.Nullable(Of Integer)
    
    Private _UploadDate As System.Nullable(Of Date)
    
    Private _fldDocumentAccessedDate As System.Nullable(Of Date)
    
    Private _fldDocumentActionDate As System.Nullable(Of Date)
    
    Private _fldDocumentArchiveDate As System.Nullable(Of Date)
    
    Private _fldDocumentAssignedStaffID As System.Nullable(Of Integer)
    
    Private _fldDocumentAssignmentID As System.Nullable(Of Integer)
    
    Private _fldDocumentCompanyID As System.Nullable(Of Integer)
    
    Private _fldDocumentDate As System.Nullable(Of Date)
    
    Private _fldDocumentDeliveryID As System.Nullable(Of Integer)
    
    Private _fldDocumentFileExtension As String
    
    Private _fldDocumentFileName As String
    
    Private _fldDocumentFileType As String
    
    Private _fldDocumentFileTypeID As System.Nullable(Of Integer)
    
    Private _fldDocumentHasAttachment As System.Nullable(Of Boolean)
    
    Private _fldDocumentModifiedDate As System.Nullable(Of Date)
    
    Private _fldDocumentNote As String
    
    Private _fldDocumentPath As String
    
    Private _fldDocumentPrivate As System.Nullable(Of Boolean)
    
    Private _fldDocumentPrivateList As String
    
    Private _fldDocumentProjectID As System.Nullable(Of Integer)
    
    Private _fldDocumentScanPath As String
    
    Private _fldDocumentStaffID As System.Nullable(Of Integer)
    
    Private _fldDocumentYear As System.Nullable(Of Integer)
    
    Private _fldOutlookEntryID As String
    
    Private _fldSentToTimeCard As System.Nullable(Of Boolean)
    
    Private _PortalID As System.Nullable(Of Integer)
    
    Private _fldIsDeleted As Boolean
    
    Private _fldHidden As Boolean
    
    Private _fldDestructionDate As System.Nullable(Of Date)
    
    Private _valTblFileType As System.Data.Linq.EntityRef(Of valTblFileType)
    
    Private _tblDocumentEventRelationships As System.Data.Linq.EntitySet(Of tblDocumentEventRelationship)
    
    Public Sub New()
        MyBase.New
        Me._valTblFileType = CType(Nothing, System.Data.Linq.EntityRef(Of valTblFileType))
        Me._tblDocumentEventRelationships = New System.Data.Linq.EntitySet(Of tblDocumentEventRelationship)(AddressOf Me.attach_tblDocumentEventRelationships, AddressOf Me.detach_tblDocumentEventRelationships)
    End Sub
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldDocumentID", AutoSync:=Global.System.Data.Linq.Mapping.AutoSync.OnInsert, DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=true, IsDbGenerated:=true, UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldDocumentID() As Integer
        Get
            Return Me._fldDocumentID
        End Get
        Set
            If ((Me._fldDocumentID = value)  _
                        = false) Then
                Me.SendPropertyChanging
                Me._fldDocumentID = value
                Me.SendPropertyChanged("fldDocumentID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_Portal2ID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property Portal2ID() As System.Nullable(Of Integer)
        Get
            Return Me._Portal2ID
        End Get
        Set
            If (Me._Portal2ID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._Portal2ID = value
                Me.SendPropertyChanged("Portal2ID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_UploadDate", DbType:="DateTime", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property UploadDate() As System.Nullable(Of Date)
        Get
            Return Me._UploadDate
        End Get
        Set
            If (Me._UploadDate.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._UploadDate = value
                Me.SendPropertyChanged("UploadDate")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldDocumentAccessedDate", DbType:="DateTime", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldDocumentAccessedDate() As System.Nullable(Of Date)
        Get
            Return Me._fldDocumentAccessedDate
        End Get
        Set
            If (Me._fldDocumentAccessedDate.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldDocumentAccessedDate = value
                Me.SendPropertyChanged("fldDocumentAccessedDate")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldDocumentActionDate", DbType:="DateTime", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldDocumentActionDate() As System.Nullable(Of Date)
        Get
            Return Me._fldDocumentActionDate
        End Get
        Set
            If (Me._fldDocumentActionDate.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldDocumentActionDate = value
                Me.SendPropertyChanged("fldDocumentActionDate")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldDocumentArchiveDate", DbType:="DateTime", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldDocumentArchiveDate() As System.Nullable(Of Date)
        Get
            Return Me._fldDocumentArchiveDate
        End Get
        Set
            If (Me._fldDocumentArchiveDate.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldDocumentArchiveDate = value
                Me.SendPropertyChanged("fldDocumentArchiveDate")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldDocumentAssignedStaffID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldDocumentAssignedStaffID() As System.Nullable(Of Integer)
        Get
            Return Me._fldDocumentAssignedStaffID
        End Get
        Set
            If (Me._fldDocumentAssignedStaffID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldDocumentAssignedStaffID = value
                Me.SendPropertyChanged("fldDocumentAssignedStaffID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldDocumentAssignmentID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldDocumentAssignmentID() As System.Nullable(Of Integer)
        Get
            Return Me._fldDocumentAssignmentID
        End Get
        Set
            If (Me._fldDocumentAssignmentID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldDocumentAssignmentID = value
                Me.SendPropertyChanged("fldDocumentAssignmentID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldDocumentCompanyID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldDocumentCompanyID() As System.Nullable(Of Integer)
        Get
            Return Me._fldDocumentCompanyID
        End Get
        Set
            If (Me._fldDocumentCompanyID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldDocumentCompanyID = value
                Me.SendPropertyChanged("fldDocumentCompanyID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldDocumentDate", DbType:="DateTime", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldDocumentDate() As System.Nullable(Of Date)
        Get
            Return Me._fldDocumentDate
        End Get
        Set
            If (Me._fldDocumentDate.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldDocumentDate = value
                Me.SendPropertyChanged("fldDocumentDate")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldDocumentDeliveryID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldDocumentDeliveryID() As System.Nullable(Of Integer)
        Get
            Return Me._fldDocumentDeliveryID
        End Get
        Set
            If (Me._fldDocumentDeliveryID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldDocumentDeliveryID = value
                Me.SendPropertyChanged("fldDocumentDeliveryID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldDocumentFileExtension", DbType:="NVarChar(255)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldDocumentFileExtension() As String
        Get
            Return Me._fldDocumentFileExtension
        End Get
        Set
            If (String.Equals(Me._fldDocumentFileExtension, value) = false) Then
                Me.SendPropertyChanging
                Me._fldDocumentFileExtension = value
                Me.SendPropertyChanged("fldDocumentFileExtension")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldDocumentFileName", DbType:="NVarChar(MAX)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldDocumentFileName() As String
        Get
            Return Me._fldDocumentFileName
        End Get
        Set
            If (String.Equals(Me._fldDocumentFileName, value) = false) Then
                Me.SendPropertyChanging
                Me._fldDocumentFileName = value
                Me.SendPropertyChanged("fldDocumentFileName")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldDocumentFileType", DbType:="NVarChar(255)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldDocumentFileType() As String
        Get
            Return Me._fldDocumentFileType
        End Get
        Set
            If (String.Equals(Me._fldDocumentFileType, value) = false) Then
                Me.SendPropertyChanging
                Me._fldDocumentFileType = value
                Me.SendPropertyChanged("fldDocumentFileType")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldDocumentFileTypeID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldDocumentFileTypeID() As System.Nullable(Of Integer)
        Get
            Return Me._fldDocumentFileTypeID
        End Get
        Set
            If (Me._fldDocumentFileTypeID.Equals(value) = false) Then
                If Me._valTblFileType.HasLoadedOrAssignedValue Then
                    Throw New System.Data.Linq.ForeignKeyReferenceAlreadyHasValueException
                End If
                Me.SendPropertyChanging
                Me._fldDocumentFileTypeID = value
                Me.SendPropertyChanged("fldDocumentFileTypeID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldDocumentHasAttachment", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldDocumentHasAttachment() As System.Nullable(Of Boolean)
        Get
            Return Me._fldDocumentHasAttachment
        End Get
        Set
            If (Me._fldDocumentHasAttachment.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldDocumentHasAttachment = value
                Me.SendPropertyChanged("fldDocumentHasAttachment")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldDocumentModifiedDate", DbType:="DateTime", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldDocumentModifiedDate() As System.Nullable(Of Date)
        Get
            Return Me._fldDocumentModifiedDate
        End Get
        Set
            If (Me._fldDocumentModifiedDate.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldDocumentModifiedDate = value
                Me.SendPropertyChanged("fldDocumentModifiedDate")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldDocumentNote", DbType:="NVarChar(MAX)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldDocumentNote() As String
        Get
            Return Me._fldDocumentNote
        End Get
        Set
            If (String.Equals(Me._fldDocumentNote, value) = false) Then
                Me.SendPropertyChanging
                Me._fldDocumentNote = value
                Me.SendPropertyChanged("fldDocumentNote")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldDocumentPath", DbType:="NVarChar(MAX)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldDocumentPath() As String
        Get
            Return Me._fldDocumentPath
        End Get
        Set
            If (String.Equals(Me._fldDocumentPath, value) = false) Then
                Me.SendPropertyChanging
                Me._fldDocumentPath = value
                Me.SendPropertyChanged("fldDocumentPath")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldDocumentPrivate", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldDocumentPrivate() As System.Nullable(Of Boolean)
        Get
            Return Me._fldDocumentPrivate
        End Get
        Set
            If (Me._fldDocumentPrivate.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldDocumentPrivate = value
                Me.SendPropertyChanged("fldDocumentPrivate")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldDocumentPrivateList", DbType:="NVarChar(MAX)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldDocumentPrivateList() As String
        Get
            Return Me._fldDocumentPrivateList
        End Get
        Set
            If (String.Equals(Me._fldDocumentPrivateList, value) = false) Then
                Me.SendPropertyChanging
                Me._fldDocumentPrivateList = value
                Me.SendPropertyChanged("fldDocumentPrivateList")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldDocumentProjectID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldDocumentProjectID() As System.Nullable(Of Integer)
        Get
            Return Me._fldDocumentProjectID
        End Get
        Set
            If (Me._fldDocumentProjectID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldDocumentProjectID = value
                Me.SendPropertyChanged("fldDocumentProjectID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldDocumentScanPath", DbType:="NVarChar(MAX)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldDocumentScanPath() As String
        Get
            Return Me._fldDocumentScanPath
        End Get
        Set
            If (String.Equals(Me._fldDocumentScanPath, value) = false) Then
                Me.SendPropertyChanging
                Me._fldDocumentScanPath = value
                Me.SendPropertyChanged("fldDocumentScanPath")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldDocumentStaffID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldDocumentStaffID() As System.Nullable(Of Integer)
        Get
            Return Me._fldDocumentStaffID
        End Get
        Set
            If (Me._fldDocumentStaffID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldDocumentStaffID = value
                Me.SendPropertyChanged("fldDocumentStaffID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldDocumentYear", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldDocumentYear() As System.Nullable(Of Integer)
        Get
            Return Me._fldDocumentYear
        End Get
        Set
            If (Me._fldDocumentYear.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldDocumentYear = value
                Me.SendPropertyChanged("fldDocumentYear")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldOutlookEntryID", DbType:="NVarChar(MAX)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldOutlookEntryID() As String
        Get
            Return Me._fldOutlookEntryID
        End Get
        Set
            If (String.Equals(Me._fldOutlookEntryID, value) = false) Then
                Me.SendPropertyChanging
                Me._fldOutlookEntryID = value
                Me.SendPropertyChanged("fldOutlookEntryID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldSentToTimeCard", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldSentToTimeCard() As System.Nullable(Of Boolean)
        Get
            Return Me._fldSentToTimeCard
        End Get
        Set
            If (Me._fldSentToTimeCard.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldSentToTimeCard = value
                Me.SendPropertyChanged("fldSentToTimeCard")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_PortalID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property PortalID() As System.Nullable(Of Integer)
        Get
            Return Me._PortalID
        End Get
        Set
            If (Me._PortalID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._PortalID = value
                Me.SendPropertyChanged("PortalID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldIsDeleted", DbType:="Bit NOT NULL", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldIsDeleted() As Boolean
        Get
            Return Me._fldIsDeleted
        End Get
        Set
            If ((Me._fldIsDeleted = value)  _
                        = false) Then
                Me.SendPropertyChanging
                Me._fldIsDeleted = value
                Me.SendPropertyChanged("fldIsDeleted")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldHidden", DbType:="Bit NOT NULL", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldHidden() As Boolean
        Get
            Return Me._fldHidden
        End Get
        Set
            If ((Me._fldHidden = value)  _
                        = false) Then
                Me.SendPropertyChanging
                Me._fldHidden = value
                Me.SendPropertyChanged("fldHidden")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldDestructionDate", DbType:="DateTime", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldDestructionDate() As System.Nullable(Of Date)
        Get
            Return Me._fldDestructionDate
        End Get
        Set
            If (Me._fldDestructionDate.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldDestructionDate = value
                Me.SendPropertyChanged("fldDestructionDate")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.AssociationAttribute(Name:="valTblFileType_tblDocument", Storage:="_valTblFileType", ThisKey:="fldDocumentFileTypeID", OtherKey:="fldFileTypeID", IsForeignKey:=true)>  _
    Public Property valTblFileType() As valTblFileType
        Get
            Return Me._valTblFileType.Entity
        End Get
        Set
            Dim previousValue As valTblFileType = Me._valTblFileType.Entity
            If ((Object.Equals(previousValue, value) = false)  _
                        OrElse (Me._valTblFileType.HasLoadedOrAssignedValue = false)) Then
                Me.SendPropertyChanging
                If ((previousValue Is Nothing)  _
                            = false) Then
                    Me._valTblFileType.Entity = Nothing
                    previousValue.tblDocuments.Remove(Me)
                End If
                Me._valTblFileType.Entity = value
                If ((value Is Nothing)  _
                            = false) Then
                    value.tblDocuments.Add(Me)
                    Me._fldDocumentFileTypeID = value.fldFileTypeID
                Else
                    Me._fldDocumentFileTypeID = CType(Nothing, System.Nullable(Of Integer))
                End If
                Me.SendPropertyChanged("valTblFileType")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.AssociationAttribute(Name:="tblDocument_tblDocumentEventRelationship", Storage:="_tblDocumentEventRelationships", ThisKey:="fldDocumentID", OtherKey:="fldDocumentID")>  _
    Public Property tblDocumentEventRelationships() As System.Data.Linq.EntitySet(Of tblDocumentEventRelationship)
        Get
            Return Me._tblDocumentEventRelationships
        End Get
        Set
            Me._tblDocumentEventRelationships.Assign(value)
        End Set
    End Property
    
    Public Event PropertyChanging As System.ComponentModel.PropertyChangingEventHandler Implements System.ComponentModel.INotifyPropertyChanging.PropertyChanging
    
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    
    Protected Overridable Sub SendPropertyChanging()
        If ((Not (Me.PropertyChangingEvent) Is Nothing)  _
                        = true) Then
            RaiseEvent PropertyChanging(Me, tblDocument.emptyChangingEventArgs)
        End If
    End Sub
    
    Protected Overridable Sub SendPropertyChanged(ByVal propertyName As String)
        If ((Not (Me.PropertyChangedEvent) Is Nothing)  _
                        = true) Then
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End If
    End Sub
    
    Private Sub attach_tblDocumentEventRelationships(ByVal entity As tblDocumentEventRelationship)
        Me.SendPropertyChanging
        entity.tblDocument = Me
    End Sub
    
    Private Sub detach_tblDocumentEventRelationships(ByVal entity As tblDocumentEventRelationship)
        Me.SendPropertyChanging
        entity.tblDocument = Nothing
    End Sub
End Class
