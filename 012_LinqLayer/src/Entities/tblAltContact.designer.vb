Option Strict On
Option Explicit On

''' <summary>
''' Row of dbo.tblAltContacts. Columns are the ones LinqLayer and the other parts read or write.
''' </summary>
<Global.System.Data.Linq.Mapping.TableAttribute(Name:="dbo.tblAltContacts")>  _
Partial Public Class tblAltContact
    Implements System.ComponentModel.INotifyPropertyChanging, System.ComponentModel.INotifyPropertyChanged
    
    Private Shared emptyChangingEventArgs As System.ComponentModel.PropertyChangingEventArgs = New System.ComponentModel.PropertyChangingEventArgs(String.Empty)
    
    Private _fldAltContactID As Integer
    
    Private _AllowInFormLetters As System.Nullable(Of Boolean)
    
    Private _CreatedBy As System.Nullable(Of Integer)
    
    Private _CreatedDate As System.Nullable(Of Date)
    
    Private _fldAddressLine1 As String
    
    Private _fldAddressLine2 As String
    
    Private _fldAddressLine3 As String
    
    Private _fldAltContactDOB As System.Nullable(Of Date)
    
    Private _fldAltSalutation As String
    
    Private _fldCity As String
    
    Private _fldContactID As System.Nullable(Of Integer)
    
    Private _fldCountry As String
    
    Private _fldCustom1 As String
    
    Private _fldCustom2 As String
    
    Private _fldCustom3 As String
    
    Private _fldCustom4 As String
    
    Private _fldCustom5 As String
    
    Private _fldEmailAddress As String
    
    Private _fldFax As String
    
    Private _fldFirstName As String
    
    Private _fldHomePhone As String
    
    Private _fldLastName As String
    
    Private _fldLocation As String
    
    Private _fldMobile As String
    
    Private _fldModifiedBy As System.Nullable(Of Integer)
    
    Private _fldModifiedDate As System.Nullable(Of Date)
    
    Private _fldNotes As String
    
    Private _fldPager As String
    
    Private _fldProfession As String
    
    Private _fldStateID As System.Nullable(Of Integer)
    
    Private _fldTitle As String
    
    Private _fldWorkExt As String
    
    Private _fldWorkPhone As String
    
    Private _fldZip As String
    
    Private _LacerteRelationshipNumber As System.Nullable(Of Integer)
    
    Private _ProfessionID As System.Nullable(Of Integer)
    
    Private _SortOrder As System.Nullable(Of Double)
    
    Private _SyncToLacerte As System.Nullable(Of Boolean)
    
    Private _tblContact As System.Data.Linq.EntityRef(Of tblContact)
    
    Public Sub New()
        MyBase.New
        Me._tblContact = CType(Nothing, System.Data.Linq.EntityRef(Of tblContact))
    End Sub
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldAltContactID", AutoSync:=Global.System.Data.Linq.Mapping.AutoSync.OnInsert, DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=true, IsDbGenerated:=true, UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldAltContactID() As Integer
        Get
            Return Me._fldAltContactID
        End Get
        Set
            If ((Me._fldAltContactID = value)  _
                        = false) Then
                Me.SendPropertyChanging
                Me._fldAltContactID = value
                Me.SendPropertyChanged("fldAltContactID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_AllowInFormLetters", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property AllowInFormLetters() As System.Nullable(Of Boolean)
        Get
            Return Me._AllowInFormLetters
        End Get
        Set
            If (Me._AllowInFormLetters.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._AllowInFormLetters = value
                Me.SendPropertyChanged("AllowInFormLetters")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_CreatedBy", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property CreatedBy() As System.Nullable(Of Integer)
        Get
            Return Me._CreatedBy
        End Get
        Set
            If (Me._CreatedBy.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._CreatedBy = value
                Me.SendPropertyChanged("CreatedBy")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_CreatedDate", DbType:="DateTime", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property CreatedDate() As System.Nullable(Of Date)
        Get
            Return Me._CreatedDate
        End Get
        Set
            If (Me._CreatedDate.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._CreatedDate = value
                Me.SendPropertyChanged("CreatedDate")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldAddressLine1", DbType:="NVarChar(255)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldAddressLine1() As String
        Get
            Return Me._fldAddressLine1
        End Get
        Set
            If (String.Equals(Me._fldAddressLine1, value) = false) Then
                Me.SendPropertyChanging
                Me._fldAddressLine1 = value
                Me.SendPropertyChanged("fldAddressLine1")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldAddressLine2", DbType:="NVarChar(255)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldAddressLine2() As String
        Get
            Return Me._fldAddressLine2
        End Get
        Set
            If (String.Equals(Me._fldAddressLine2, value) = false) Then
                Me.SendPropertyChanging
                Me._fldAddressLine2 = value
                Me.SendPropertyChanged("fldAddressLine2")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldAddressLine3", DbType:="NVarChar(255)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldAddressLine3() As String
        Get
            Return Me._fldAddressLine3
        End Get
        Set
            If (String.Equals(Me._fldAddressLine3, value) = false) Then
                Me.SendPropertyChanging
                Me._fldAddressLine3 = value
                Me.SendPropertyChanged("fldAddressLine3")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldAltContactDOB", DbType:="DateTime", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldAltContactDOB() As System.Nullable(Of Date)
        Get
            Return Me._fldAltContactDOB
        End Get
        Set
            If (Me._fldAltContactDOB.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldAltContactDOB = value
                Me.SendPropertyChanged("fldAltContactDOB")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldAltSalutation", DbType:="NVarChar(50)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldAltSalutation() As String
        Get
            Return Me._fldAltSalutation
        End Get
        Set
            If (String.Equals(Me._fldAltSalutation, value) = false) Then
                Me.SendPropertyChanging
                Me._fldAltSalutation = value
                Me.SendPropertyChanged("fldAltSalutation")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldCity", DbType:="NVarChar(50)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldCity() As String
        Get
            Return Me._fldCity
        End Get
        Set
            If (String.Equals(Me._fldCity, value) = false) Then
                Me.SendPropertyChanging
                Me._fldCity = value
                Me.SendPropertyChanged("fldCity")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldContactID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldContactID() As System.Nullable(Of Integer)
        Get
            Return Me._fldContactID
        End Get
        Set
            If (Me._fldContactID.Equals(value) = false) Then
                If Me._tblContact.HasLoadedOrAssignedValue Then
                    Throw New System.Data.Linq.ForeignKeyReferenceAlreadyHasValueException()
                End If
                Me.SendPropertyChanging
                Me._fldContactID = value
                Me.SendPropertyChanged("fldContactID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldCountry", DbType:="NVarChar(50)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldCountry() As String
        Get
            Return Me._fldCountry
        End Get
        Set
            If (String.Equals(Me._fldCountry, value) = false) Then
                Me.SendPropertyChanging
                Me._fldCountry = value
                Me.SendPropertyChanged("fldCountry")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldCustom1", DbType:="NVarChar(50)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldCustom1() As String
        Get
            Return Me._fldCustom1
        End Get
        Set
            If (String.Equals(Me._fldCustom1, value) = false) Then
                Me.SendPropertyChanging
                Me._fldCustom1 = value
                Me.SendPropertyChanged("fldCustom1")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldCustom2", DbType:="NVarChar(50)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldCustom2() As String
        Get
            Return Me._fldCustom2
        End Get
        Set
            If (String.Equals(Me._fldCustom2, value) = false) Then
                Me.SendPropertyChanging
                Me._fldCustom2 = value
                Me.SendPropertyChanged("fldCustom2")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldCustom3", DbType:="NVarChar(50)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldCustom3() As String
        Get
            Return Me._fldCustom3
        End Get
        Set
            If (String.Equals(Me._fldCustom3, value) = false) Then
                Me.SendPropertyChanging
                Me._fldCustom3 = value
                Me.SendPropertyChanged("fldCustom3")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldCustom4", DbType:="NVarChar(50)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldCustom4() As String
        Get
            Return Me._fldCustom4
        End Get
        Set
            If (String.Equals(Me._fldCustom4, value) = false) Then
                Me.SendPropertyChanging
                Me._fldCustom4 = value
                Me.SendPropertyChanged("fldCustom4")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldCustom5", DbType:="NVarChar(50)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldCustom5() As String
        Get
            Return Me._fldCustom5
        End Get
        Set
            If (String.Equals(Me._fldCustom5, value) = false) Then
                Me.SendPropertyChanging
                Me._fldCustom5 = value
                Me.SendPropertyChanged("fldCustom5")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldEmailAddress", DbType:="NVarChar(255)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldEmailAddress() As String
        Get
            Return Me._fldEmailAddress
        End Get
        Set
            If (String.Equals(Me._fldEmailAddress, value) = false) Then
                Me.SendPropertyChanging
                Me._fldEmailAddress = value
                Me.SendPropertyChanged("fldEmailAddress")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldFax", DbType:="NVarChar(50)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldFax() As String
        Get
            Return Me._fldFax
        End Get
        Set
            If (String.Equals(Me._fldFax, value) = false) Then
                Me.SendPropertyChanging
                Me._fldFax = value
                Me.SendPropertyChanged("fldFax")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldFirstName", DbType:="NVarChar(255)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldFirstName() As String
        Get
            Return Me._fldFirstName
        End Get
        Set
            If (String.Equals(Me._fldFirstName, value) = false) Then
                Me.SendPropertyChanging
                Me._fldFirstName = value
                Me.SendPropertyChanged("fldFirstName")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldHomePhone", DbType:="NVarChar(50)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldHomePhone() As String
        Get
            Return Me._fldHomePhone
        End Get
        Set
            If (String.Equals(Me._fldHomePhone, value) = false) Then
                Me.SendPropertyChanging
                Me._fldHomePhone = value
                Me.SendPropertyChanged("fldHomePhone")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldLastName", DbType:="NVarChar(255)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldLastName() As String
        Get
            Return Me._fldLastName
        End Get
        Set
            If (String.Equals(Me._fldLastName, value) = false) Then
                Me.SendPropertyChanging
                Me._fldLastName = value
                Me.SendPropertyChanged("fldLastName")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldLocation", DbType:="NVarChar(255)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldLocation() As String
        Get
            Return Me._fldLocation
        End Get
        Set
            If (String.Equals(Me._fldLocation, value) = false) Then
                Me.SendPropertyChanging
                Me._fldLocation = value
                Me.SendPropertyChanged("fldLocation")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldMobile", DbType:="NVarChar(50)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldMobile() As String
        Get
            Return Me._fldMobile
        End Get
        Set
            If (String.Equals(Me._fldMobile, value) = false) Then
                Me.SendPropertyChanging
                Me._fldMobile = value
                Me.SendPropertyChanged("fldMobile")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldModifiedBy", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldModifiedBy() As System.Nullable(Of Integer)
        Get
            Return Me._fldModifiedBy
        End Get
        Set
            If (Me._fldModifiedBy.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldModifiedBy = value
                Me.SendPropertyChanged("fldModifiedBy")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldModifiedDate", DbType:="DateTime", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldModifiedDate() As System.Nullable(Of Date)
        Get
            Return Me._fldModifiedDate
        End Get
        Set
            If (Me._fldModifiedDate.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldModifiedDate = value
                Me.SendPropertyChanged("fldModifiedDate")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldNotes", DbType:="NVarChar(MAX)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldNotes() As String
        Get
            Return Me._fldNotes
        End Get
        Set
            If (String.Equals(Me._fldNotes, value) = false) Then
                Me.SendPropertyChanging
                Me._fldNotes = value
                Me.SendPropertyChanged("fldNotes")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldPager", DbType:="NVarChar(50)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldPager() As String
        Get
            Return Me._fldPager
        End Get
        Set
            If (String.Equals(Me._fldPager, value) = false) Then
                Me.SendPropertyChanging
                Me._fldPager = value
                Me.SendPropertyChanged("fldPager")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldProfession", DbType:="NVarChar(255)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldProfession() As String
        Get
            Return Me._fldProfession
        End Get
        Set
            If (String.Equals(Me._fldProfession, value) = false) Then
                Me.SendPropertyChanging
                Me._fldProfession = value
                Me.SendPropertyChanged("fldProfession")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldStateID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldStateID() As System.Nullable(Of Integer)
        Get
            Return Me._fldStateID
        End Get
        Set
            If (Me._fldStateID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldStateID = value
                Me.SendPropertyChanged("fldStateID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldTitle", DbType:="NVarChar(255)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldTitle() As String
        Get
            Return Me._fldTitle
        End Get
        Set
            If (String.Equals(Me._fldTitle, value) = false) Then
                Me.SendPropertyChanging
                Me._fldTitle = value
                Me.SendPropertyChanged("fldTitle")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldWorkExt", DbType:="NVarChar(50)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldWorkExt() As String
        Get
            Return Me._fldWorkExt
        End Get
        Set
            If (String.Equals(Me._fldWorkExt, value) = false) Then
                Me.SendPropertyChanging
                Me._fldWorkExt = value
                Me.SendPropertyChanged("fldWorkExt")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldWorkPhone", DbType:="NVarChar(50)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldWorkPhone() As String
        Get
            Return Me._fldWorkPhone
        End Get
        Set
            If (String.Equals(Me._fldWorkPhone, value) = false) Then
                Me.SendPropertyChanging
                Me._fldWorkPhone = value
                Me.SendPropertyChanged("fldWorkPhone")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldZip", DbType:="NVarChar(50)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldZip() As String
        Get
            Return Me._fldZip
        End Get
        Set
            If (String.Equals(Me._fldZip, value) = false) Then
                Me.SendPropertyChanging
                Me._fldZip = value
                Me.SendPropertyChanged("fldZip")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_LacerteRelationshipNumber", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property LacerteRelationshipNumber() As System.Nullable(Of Integer)
        Get
            Return Me._LacerteRelationshipNumber
        End Get
        Set
            If (Me._LacerteRelationshipNumber.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._LacerteRelationshipNumber = value
                Me.SendPropertyChanged("LacerteRelationshipNumber")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_ProfessionID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property ProfessionID() As System.Nullable(Of Integer)
        Get
            Return Me._ProfessionID
        End Get
        Set
            If (Me._ProfessionID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._ProfessionID = value
                Me.SendPropertyChanged("ProfessionID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_SortOrder", DbType:="Float", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property SortOrder() As System.Nullable(Of Double)
        Get
            Return Me._SortOrder
        End Get
        Set
            If (Me._SortOrder.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._SortOrder = value
                Me.SendPropertyChanged("SortOrder")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_SyncToLacerte", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property SyncToLacerte() As System.Nullable(Of Boolean)
        Get
            Return Me._SyncToLacerte
        End Get
        Set
            If (Me._SyncToLacerte.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._SyncToLacerte = value
                Me.SendPropertyChanged("SyncToLacerte")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.AssociationAttribute(Name:="tblContact_tblAltContact", Storage:="_tblContact", ThisKey:="fldContactID", OtherKey:="fldContactID", IsForeignKey:=true)>  _
    Public Property tblContact() As tblContact
        Get
            Return Me._tblContact.Entity
        End Get
        Set
            Dim previousValue As tblContact = Me._tblContact.Entity
            If ((Object.Equals(previousValue, value) = false)  _
                        OrElse (Me._tblContact.HasLoadedOrAssignedValue = false)) Then
                Me.SendPropertyChanging
                If ((previousValue Is Nothing)  _
                            = false) Then
                    Me._tblContact.Entity = Nothing
                    previousValue.tblAltContacts.Remove(Me)
                End If
                Me._tblContact.Entity = value
                If ((value Is Nothing)  _
                            = false) Then
                    value.tblAltContacts.Add(Me)
                    Me._fldContactID = value.fldContactID
                Else
                    Me._fldContactID = CType(Nothing, System.Nullable(Of Integer))
                End If
                Me.SendPropertyChanged("tblContact")
            End If
        End Set
    End Property
    
    Public Event PropertyChanging As System.ComponentModel.PropertyChangingEventHandler Implements System.ComponentModel.INotifyPropertyChanging.PropertyChanging
    
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    
    Protected Overridable Sub SendPropertyChanging()
        If ((Not (Me.PropertyChangingEvent) Is Nothing)  _
                    = true) Then
            RaiseEvent PropertyChanging(Me, tblAltContact.emptyChangingEventArgs)
        End If
    End Sub
    
    Protected Overridable Sub SendPropertyChanged(ByVal propertyName As String)
        If ((Not (Me.PropertyChangedEvent) Is Nothing)  _
                    = true) Then
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End If
    End Sub
End Class
