Option Strict On
Option Explicit On

''' <summary>
''' Row of dbo.tblFamilyInfo. Columns are the ones LinqLayer and the other parts read or write.
''' </summary>
<Global.System.Data.Linq.Mapping.TableAttribute(Name:="dbo.tblFamilyInfo")>  _
Partial Public Class tblFamilyInfo
    Implements System.ComponentModel.INotifyPropertyChanging, System.ComponentModel.INotifyPropertyChanged
    
    Private Shared emptyChangingEventArgs As System.ComponentModel.PropertyChangingEventArgs = New System.ComponentModel.PropertyChangingEventArgs(String.Empty)
    
    Private _fldFamilyInfoID As Integer
    
    Private _AllowInFormLetters As System.Nullable(Of Boolean)
    
    Private _CreatedBy As System.Nullable(Of Integer)
    
    Private _CreatedDate As System.Nullable(Of Date)
    
    Private _DependentNumber As System.Nullable(Of Integer)
    
    Private _fldAddressLine3 As String
    
    Private _fldAudit As String
    
    Private _fldBirthDate As System.Nullable(Of Date)
    
    Private _fldContactID As System.Nullable(Of Integer)
    
    Private _fldCountry As String
    
    Private _fldCustom1 As String
    
    Private _fldCustom2 As String
    
    Private _fldCustom3 As String
    
    Private _fldCustom4 As String
    
    Private _fldCustom5 As String
    
    Private _fldDriverLicense As String
    
    Private _fldDriverLicenseExpDate As System.Nullable(Of Date)
    
    Private _fldDriverLicenseIssueDate As System.Nullable(Of Date)
    
    Private _fldDriverLicenseIssuingEntity As String
    
    Private _fldEmail As String
    
    Private _fldEmployer As String
    
    Private _fldExchangeExternalID As String
    
    Private _fldFamilyAddressLine1 As String
    
    Private _fldFamilyAddressLine2 As String
    
    Private _fldFamilyCity As String
    
    Private _fldFamilySalutation As String
    
    Private _fldFamilyState As System.Nullable(Of Integer)
    
    Private _fldFamilyZipCode As String
    
    Private _fldFaxNumber As String
    
    Private _fldFirstName As String
    
    Private _fldGender As System.Nullable(Of Integer)
    
    Private _fldGreenCard As String
    
    Private _fldGreenCardExpDate As System.Nullable(Of Date)
    
    Private _fldGreenCardIssueDate As System.Nullable(Of Date)
    
    Private _fldGreenCardIssuingEntity As String
    
    Private _fldHomePhone As String
    
    Private _fldLastName As String
    
    Private _fldMiddleInitial As String
    
    Private _fldMobileNumber As String
    
    Private _fldModifiedBy As System.Nullable(Of Integer)
    
    Private _fldModifiedDate As System.Nullable(Of Date)
    
    Private _fldNotes As String
    
    Private _fldOccupation As String
    
    Private _fldPagerNumber As String
    
    Private _fldPassport As String
    
    Private _fldPassportExpDate As System.Nullable(Of Date)
    
    Private _fldPassportIssueDate As System.Nullable(Of Date)
    
    Private _fldPassportIssuingEntity As String
    
    Private _fldProfessionID As System.Nullable(Of Integer)
    
    Private _fldRelationshipID As System.Nullable(Of Integer)
    
    Private _fldRelationshipTypeID As System.Nullable(Of Integer)
    
    Private _fldSocialSecurityNum As String
    
    Private _fldWorkAddress As String
    
    Private _fldWorkCity As String
    
    Private _fldWorkPhone As String
    
    Private _fldWorkPhoneExt As String
    
    Private _fldWorkStateID As System.Nullable(Of Integer)
    
    Private _fldWorkSuite As String
    
    Private _fldWorkZip As System.Nullable(Of Integer)
    
    Private _NumberSortOrder As System.Nullable(Of Double)
    
    Private _SortOrder As System.Nullable(Of Double)
    
    Private _SyncToLacerte As System.Nullable(Of Boolean)
    
    Private _UniqueID As System.Nullable(Of Integer)
    
    Private _tblContact As System.Data.Linq.EntityRef(Of tblContact)
    
    Public Sub New()
        MyBase.New
        Me._tblContact = CType(Nothing, System.Data.Linq.EntityRef(Of tblContact))
    End Sub
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldFamilyInfoID", AutoSync:=Global.System.Data.Linq.Mapping.AutoSync.OnInsert, DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=true, IsDbGenerated:=true, UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldFamilyInfoID() As Integer
        Get
            Return Me._fldFamilyInfoID
        End Get
        Set
            If ((Me._fldFamilyInfoID = value)  _
                        = false) Then
                Me.SendPropertyChanging
                Me._fldFamilyInfoID = value
                Me.SendPropertyChanged("fldFamilyInfoID")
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
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_DependentNumber", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property DependentNumber() As System.Nullable(Of Integer)
        Get
            Return Me._DependentNumber
        End Get
        Set
            If (Me._DependentNumber.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._DependentNumber = value
                Me.SendPropertyChanged("DependentNumber")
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
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldAudit", DbType:="NVarChar(MAX)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldAudit() As String
        Get
            Return Me._fldAudit
        End Get
        Set
            If (String.Equals(Me._fldAudit, value) = false) Then
                Me.SendPropertyChanging
                Me._fldAudit = value
                Me.SendPropertyChanged("fldAudit")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldBirthDate", DbType:="DateTime", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldBirthDate() As System.Nullable(Of Date)
        Get
            Return Me._fldBirthDate
        End Get
        Set
            If (Me._fldBirthDate.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldBirthDate = value
                Me.SendPropertyChanged("fldBirthDate")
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
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldDriverLicense", DbType:="NVarChar(50)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldDriverLicense() As String
        Get
            Return Me._fldDriverLicense
        End Get
        Set
            If (String.Equals(Me._fldDriverLicense, value) = false) Then
                Me.SendPropertyChanging
                Me._fldDriverLicense = value
                Me.SendPropertyChanged("fldDriverLicense")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldDriverLicenseExpDate", DbType:="DateTime", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldDriverLicenseExpDate() As System.Nullable(Of Date)
        Get
            Return Me._fldDriverLicenseExpDate
        End Get
        Set
            If (Me._fldDriverLicenseExpDate.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldDriverLicenseExpDate = value
                Me.SendPropertyChanged("fldDriverLicenseExpDate")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldDriverLicenseIssueDate", DbType:="DateTime", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldDriverLicenseIssueDate() As System.Nullable(Of Date)
        Get
            Return Me._fldDriverLicenseIssueDate
        End Get
        Set
            If (Me._fldDriverLicenseIssueDate.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldDriverLicenseIssueDate = value
                Me.SendPropertyChanged("fldDriverLicenseIssueDate")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldDriverLicenseIssuingEntity", DbType:="NVarChar(50)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldDriverLicenseIssuingEntity() As String
        Get
            Return Me._fldDriverLicenseIssuingEntity
        End Get
        Set
            If (String.Equals(Me._fldDriverLicenseIssuingEntity, value) = false) Then
                Me.SendPropertyChanging
                Me._fldDriverLicenseIssuingEntity = value
                Me.SendPropertyChanged("fldDriverLicenseIssuingEntity")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldEmail", DbType:="NVarChar(255)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldEmail() As String
        Get
            Return Me._fldEmail
        End Get
        Set
            If (String.Equals(Me._fldEmail, value) = false) Then
                Me.SendPropertyChanging
                Me._fldEmail = value
                Me.SendPropertyChanged("fldEmail")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldEmployer", DbType:="NVarChar(255)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldEmployer() As String
        Get
            Return Me._fldEmployer
        End Get
        Set
            If (String.Equals(Me._fldEmployer, value) = false) Then
                Me.SendPropertyChanging
                Me._fldEmployer = value
                Me.SendPropertyChanged("fldEmployer")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldExchangeExternalID", DbType:="NVarChar(MAX)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldExchangeExternalID() As String
        Get
            Return Me._fldExchangeExternalID
        End Get
        Set
            If (String.Equals(Me._fldExchangeExternalID, value) = false) Then
                Me.SendPropertyChanging
                Me._fldExchangeExternalID = value
                Me.SendPropertyChanged("fldExchangeExternalID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldFamilyAddressLine1", DbType:="NVarChar(255)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldFamilyAddressLine1() As String
        Get
            Return Me._fldFamilyAddressLine1
        End Get
        Set
            If (String.Equals(Me._fldFamilyAddressLine1, value) = false) Then
                Me.SendPropertyChanging
                Me._fldFamilyAddressLine1 = value
                Me.SendPropertyChanged("fldFamilyAddressLine1")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldFamilyAddressLine2", DbType:="NVarChar(255)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldFamilyAddressLine2() As String
        Get
            Return Me._fldFamilyAddressLine2
        End Get
        Set
            If (String.Equals(Me._fldFamilyAddressLine2, value) = false) Then
                Me.SendPropertyChanging
                Me._fldFamilyAddressLine2 = value
                Me.SendPropertyChanged("fldFamilyAddressLine2")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldFamilyCity", DbType:="NVarChar(50)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldFamilyCity() As String
        Get
            Return Me._fldFamilyCity
        End Get
        Set
            If (String.Equals(Me._fldFamilyCity, value) = false) Then
                Me.SendPropertyChanging
                Me._fldFamilyCity = value
                Me.SendPropertyChanged("fldFamilyCity")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldFamilySalutation", DbType:="NVarChar(50)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldFamilySalutation() As String
        Get
            Return Me._fldFamilySalutation
        End Get
        Set
            If (String.Equals(Me._fldFamilySalutation, value) = false) Then
                Me.SendPropertyChanging
                Me._fldFamilySalutation = value
                Me.SendPropertyChanged("fldFamilySalutation")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldFamilyState", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldFamilyState() As System.Nullable(Of Integer)
        Get
            Return Me._fldFamilyState
        End Get
        Set
            If (Me._fldFamilyState.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldFamilyState = value
                Me.SendPropertyChanged("fldFamilyState")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldFamilyZipCode", DbType:="NVarChar(255)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldFamilyZipCode() As String
        Get
            Return Me._fldFamilyZipCode
        End Get
        Set
            If (String.Equals(Me._fldFamilyZipCode, value) = false) Then
                Me.SendPropertyChanging
                Me._fldFamilyZipCode = value
                Me.SendPropertyChanged("fldFamilyZipCode")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldFaxNumber", DbType:="NVarChar(50)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldFaxNumber() As String
        Get
            Return Me._fldFaxNumber
        End Get
        Set
            If (String.Equals(Me._fldFaxNumber, value) = false) Then
                Me.SendPropertyChanging
                Me._fldFaxNumber = value
                Me.SendPropertyChanged("fldFaxNumber")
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
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldGender", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldGender() As System.Nullable(Of Integer)
        Get
            Return Me._fldGender
        End Get
        Set
            If (Me._fldGender.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldGender = value
                Me.SendPropertyChanged("fldGender")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldGreenCard", DbType:="NVarChar(50)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldGreenCard() As String
        Get
            Return Me._fldGreenCard
        End Get
        Set
            If (String.Equals(Me._fldGreenCard, value) = false) Then
                Me.SendPropertyChanging
                Me._fldGreenCard = value
                Me.SendPropertyChanged("fldGreenCard")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldGreenCardExpDate", DbType:="DateTime", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldGreenCardExpDate() As System.Nullable(Of Date)
        Get
            Return Me._fldGreenCardExpDate
        End Get
        Set
            If (Me._fldGreenCardExpDate.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldGreenCardExpDate = value
                Me.SendPropertyChanged("fldGreenCardExpDate")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldGreenCardIssueDate", DbType:="DateTime", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldGreenCardIssueDate() As System.Nullable(Of Date)
        Get
            Return Me._fldGreenCardIssueDate
        End Get
        Set
            If (Me._fldGreenCardIssueDate.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldGreenCardIssueDate = value
                Me.SendPropertyChanged("fldGreenCardIssueDate")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldGreenCardIssuingEntity", DbType:="NVarChar(50)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldGreenCardIssuingEntity() As String
        Get
            Return Me._fldGreenCardIssuingEntity
        End Get
        Set
            If (String.Equals(Me._fldGreenCardIssuingEntity, value) = false) Then
                Me.SendPropertyChanging
                Me._fldGreenCardIssuingEntity = value
                Me.SendPropertyChanged("fldGreenCardIssuingEntity")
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
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldMiddleInitial", DbType:="NVarChar(50)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldMiddleInitial() As String
        Get
            Return Me._fldMiddleInitial
        End Get
        Set
            If (String.Equals(Me._fldMiddleInitial, value) = false) Then
                Me.SendPropertyChanging
                Me._fldMiddleInitial = value
                Me.SendPropertyChanged("fldMiddleInitial")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldMobileNumber", DbType:="NVarChar(50)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldMobileNumber() As String
        Get
            Return Me._fldMobileNumber
        End Get
        Set
            If (String.Equals(Me._fldMobileNumber, value) = false) Then
                Me.SendPropertyChanging
                Me._fldMobileNumber = value
                Me.SendPropertyChanged("fldMobileNumber")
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
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldOccupation", DbType:="NVarChar(255)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldOccupation() As String
        Get
            Return Me._fldOccupation
        End Get
        Set
            If (String.Equals(Me._fldOccupation, value) = false) Then
                Me.SendPropertyChanging
                Me._fldOccupation = value
                Me.SendPropertyChanged("fldOccupation")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldPagerNumber", DbType:="NVarChar(50)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldPagerNumber() As String
        Get
            Return Me._fldPagerNumber
        End Get
        Set
            If (String.Equals(Me._fldPagerNumber, value) = false) Then
                Me.SendPropertyChanging
                Me._fldPagerNumber = value
                Me.SendPropertyChanged("fldPagerNumber")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldPassport", DbType:="NVarChar(50)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldPassport() As String
        Get
            Return Me._fldPassport
        End Get
        Set
            If (String.Equals(Me._fldPassport, value) = false) Then
                Me.SendPropertyChanging
                Me._fldPassport = value
                Me.SendPropertyChanged("fldPassport")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldPassportExpDate", DbType:="DateTime", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldPassportExpDate() As System.Nullable(Of Date)
        Get
            Return Me._fldPassportExpDate
        End Get
        Set
            If (Me._fldPassportExpDate.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldPassportExpDate = value
                Me.SendPropertyChanged("fldPassportExpDate")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldPassportIssueDate", DbType:="DateTime", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldPassportIssueDate() As System.Nullable(Of Date)
        Get
            Return Me._fldPassportIssueDate
        End Get
        Set
            If (Me._fldPassportIssueDate.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldPassportIssueDate = value
                Me.SendPropertyChanged("fldPassportIssueDate")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldPassportIssuingEntity", DbType:="NVarChar(50)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldPassportIssuingEntity() As String
        Get
            Return Me._fldPassportIssuingEntity
        End Get
        Set
            If (String.Equals(Me._fldPassportIssuingEntity, value) = false) Then
                Me.SendPropertyChanging
                Me._fldPassportIssuingEntity = value
                Me.SendPropertyChanged("fldPassportIssuingEntity")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldProfessionID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldProfessionID() As System.Nullable(Of Integer)
        Get
            Return Me._fldProfessionID
        End Get
        Set
            If (Me._fldProfessionID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldProfessionID = value
                Me.SendPropertyChanged("fldProfessionID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldRelationshipID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldRelationshipID() As System.Nullable(Of Integer)
        Get
            Return Me._fldRelationshipID
        End Get
        Set
            If (Me._fldRelationshipID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldRelationshipID = value
                Me.SendPropertyChanged("fldRelationshipID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldRelationshipTypeID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldRelationshipTypeID() As System.Nullable(Of Integer)
        Get
            Return Me._fldRelationshipTypeID
        End Get
        Set
            If (Me._fldRelationshipTypeID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldRelationshipTypeID = value
                Me.SendPropertyChanged("fldRelationshipTypeID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldSocialSecurityNum", DbType:="NVarChar(50)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldSocialSecurityNum() As String
        Get
            Return Me._fldSocialSecurityNum
        End Get
        Set
            If (String.Equals(Me._fldSocialSecurityNum, value) = false) Then
                Me.SendPropertyChanging
                Me._fldSocialSecurityNum = value
                Me.SendPropertyChanged("fldSocialSecurityNum")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldWorkAddress", DbType:="NVarChar(255)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldWorkAddress() As String
        Get
            Return Me._fldWorkAddress
        End Get
        Set
            If (String.Equals(Me._fldWorkAddress, value) = false) Then
                Me.SendPropertyChanging
                Me._fldWorkAddress = value
                Me.SendPropertyChanged("fldWorkAddress")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldWorkCity", DbType:="NVarChar(50)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldWorkCity() As String
        Get
            Return Me._fldWorkCity
        End Get
        Set
            If (String.Equals(Me._fldWorkCity, value) = false) Then
                Me.SendPropertyChanging
                Me._fldWorkCity = value
                Me.SendPropertyChanged("fldWorkCity")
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
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldWorkPhoneExt", DbType:="NVarChar(50)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldWorkPhoneExt() As String
        Get
            Return Me._fldWorkPhoneExt
        End Get
        Set
            If (String.Equals(Me._fldWorkPhoneExt, value) = false) Then
                Me.SendPropertyChanging
                Me._fldWorkPhoneExt = value
                Me.SendPropertyChanged("fldWorkPhoneExt")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldWorkStateID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldWorkStateID() As System.Nullable(Of Integer)
        Get
            Return Me._fldWorkStateID
        End Get
        Set
            If (Me._fldWorkStateID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldWorkStateID = value
                Me.SendPropertyChanged("fldWorkStateID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldWorkSuite", DbType:="NVarChar(50)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldWorkSuite() As String
        Get
            Return Me._fldWorkSuite
        End Get
        Set
            If (String.Equals(Me._fldWorkSuite, value) = false) Then
                Me.SendPropertyChanging
                Me._fldWorkSuite = value
                Me.SendPropertyChanged("fldWorkSuite")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldWorkZip", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldWorkZip() As System.Nullable(Of Integer)
        Get
            Return Me._fldWorkZip
        End Get
        Set
            If (Me._fldWorkZip.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldWorkZip = value
                Me.SendPropertyChanged("fldWorkZip")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_NumberSortOrder", DbType:="Float", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property NumberSortOrder() As System.Nullable(Of Double)
        Get
            Return Me._NumberSortOrder
        End Get
        Set
            If (Me._NumberSortOrder.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._NumberSortOrder = value
                Me.SendPropertyChanged("NumberSortOrder")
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
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_UniqueID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property UniqueID() As System.Nullable(Of Integer)
        Get
            Return Me._UniqueID
        End Get
        Set
            If (Me._UniqueID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._UniqueID = value
                Me.SendPropertyChanged("UniqueID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.AssociationAttribute(Name:="tblContact_tblFamilyInfo", Storage:="_tblContact", ThisKey:="fldContactID", OtherKey:="fldContactID", IsForeignKey:=true)>  _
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
                    previousValue.tblFamilyInfos.Remove(Me)
                End If
                Me._tblContact.Entity = value
                If ((value Is Nothing)  _
                            = false) Then
                    value.tblFamilyInfos.Add(Me)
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
            RaiseEvent PropertyChanging(Me, tblFamilyInfo.emptyChangingEventArgs)
        End If
    End Sub
    
    Protected Overridable Sub SendPropertyChanged(ByVal propertyName As String)
        If ((Not (Me.PropertyChangedEvent) Is Nothing)  _
                    = true) Then
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End If
    End Sub
End Class
