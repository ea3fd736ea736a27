' Maps one row of a table of contact and company details, keyed by a database-generated ID, to an
' object that LINQ to SQL can load, insert and update. The DataContext fills the private fields
' directly through the Storage names in the Column attributes, so loading a row raises no events.
' Code that edits a loaded or new object goes through the public setters instead. Each setter
' compares the incoming value with its field and, only when they differ, calls
' SendPropertyChanging, stores the value, then calls SendPropertyChanged with the property's name.
' The change tracker depends on that order to capture original values before the first edit, so
' any setter added here must keep it.
Imports System.Data.Linq.Mapping
Imports System.ComponentModel
''' <summary>
''' The Table attribute is what lets a DataContext's GetTable(Of tblContactUpdateQueue) treat the
''' class as a table. Only members that carry a Column attribute take part in queries, inserts and
''' updates; any other member added to the class is ignored by them.
''' </summary>
<Table(Name:="")>
Public Class tblContactUpdateQueue
  Implements INotifyPropertyChanging, INotifyPropertyChanged

#Region " Private "
  ''' <summary>
  ''' On a new object this stays 0 until SubmitChanges inserts the row. LINQ to SQL then writes the
  ''' generated key back into this field, because the column is marked IsDbGenerated.
  ''' </summary>
  Private _fldUpdateID As Integer = 0
  ''' <summary>
  ''' Nullable fields hold Nothing for a SQL NULL, and the String fields also start as Nothing. A
  ''' new object therefore inserts NULL into every column whose setter was never called.
  ''' </summary>
  Private _fldContactID As Nullable(Of Integer)
  Private _fldCompanyName As String
  Private _fldPrintAs As String
  Private _fldAddressLine1 As String
  Private _fldAddressLine2 As String
  Private _fldAddressLine3 As String
  Private _fldCity As String
  Private _fldState As Nullable(Of Integer)
  Private _fldZipCode As String
  Private _fldCountry As String
  Private _fldSalutation As String
  Private _fldEmailAddress As String
  Private _fldWebAddress As String
  Private _fldTwitterPageLink As String
  Private _fldFacebookPageLink As String
  Private _fldLinkedInPageLink As String
  Private _fldFirstName As String
  Private _fldLastName As String
  Private _fldTitle As String
  Private _fldWorkPhone As String
  Private _fldHomePhone As String
  Private _fldFaxPhone As String
  Private _fldMobilePhone As String
  Private _fldExtraPhone1 As String
  Private _fldIntPhone As String
  Private _fldCustom1 As String
  Private _fldCustom2 As String
  Private _fldCustom3 As String
  Private _fldCustom4 As String
  Private _fldCustom5 As String
  Private _fldProfessionID As Nullable(Of Integer)
  Private _fldDOI As Nullable(Of Date)
  Private _fldFYEnding As Nullable(Of Date)
  Private _fldFEIN As String
  Private _fldStateID As String
  Private _fldDOB As Nullable(Of Date)
  Private _fldEDDNumber As String
  Private _fldStateBoardNumber As String
  Private _fldIndustryID As Nullable(Of Integer)
  Private _fldProductLine1ID As Nullable(Of Integer)
  Private _fldProductLine2ID As Nullable(Of Integer)
  Private _fldProductLine3ID As Nullable(Of Integer)
  Private _fldCustServPhone As String
  Private _fldTechSupportPhone As String
  Private _fldExtraPhone2 As String
  Private _fldExtraPhone2Desc As String
  Private _fldTaxRegionID As Nullable(Of Integer)
  Private _fldOfficeID As Nullable(Of Integer)
#End Region
  ''' <summary>
  ''' The DataContext attaches a handler to this event when it starts tracking the object. The first
  ''' PropertyChanging it receives is its cue to copy the object's current values as the originals.
  ''' A setter that changes a field without raising it can leave that change out of the next
  ''' SubmitChanges.
  ''' </summary>
  Public Event PropertyChanging As PropertyChangingEventHandler Implements INotifyPropertyChanging.PropertyChanging
  ''' <summary>
  ''' The same instance is built once and reused for every property, so no allocation happens per
  ''' change. It does not carry the name of the property being changed, unlike the arguments that
  ''' PropertyChanged receives.
  ''' </summary>
  Private Shared emptyChangingEventArgs As PropertyChangingEventArgs = New PropertyChangingEventArgs(String.Empty)

  Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

#Region " Column Mapping "
  ''' <summary>
  ''' The primary key identifies the row in the WHERE clause of updates and deletes. Because it is
  ''' IsDbGenerated, inserts leave the column out and read the new value back afterwards. The
  ''' property has no setter, so only that read-back and row loading ever assign _fldUpdateID.
  ''' UpdateCheck.Never, here and on every column below, means updates are matched on the key alone,
  ''' without comparing original column values. A row changed by someone else in the meantime is
  ''' simply overwritten.
  ''' </summary>
  <Column(Storage:="_fldUpdateID", DbType:="int", IsPrimaryKey:=True, IsDbGenerated:=True, UpdateCheck:=UpdateCheck.Never)>
  Public ReadOnly Property fldUpdateID As Integer
    Get
      Return _fldUpdateID
    End Get
  End Property
  ''' <summary>
  ''' No Name is given in the attribute, so LINQ to SQL binds this member to a column named after
  ''' the property. That column is ContactID, whereas the storage field carries the fld prefix.
  ''' Renaming the property would also change the column it maps to.
  ''' </summary>
  <Column(Storage:="_fldContactID", DbType:="int", UpdateCheck:=UpdateCheck.Never)>
  Public Property ContactID As Nullable(Of Integer)
    Get
      Return _fldContactID
    End Get
    Set(ByVal value As Nullable(Of Integer))
      ' Nullable(Of Integer).Equals treats two Nothing values as equal and Nothing versus any
      ' number as different. For example, going from Nothing to 5 raises both events, while
      ' setting 5 again when the field already holds 5 raises neither.
      If Not _fldContactID.Equals(value) Then
        ' Raised before the assignment so that the tracker's snapshot still holds the old value.
        ' If the two calls were swapped, the snapshot would already contain the new value and the
        ' change could go undetected.
        SendPropertyChanging()
        _fldContactID = value
        ' The string passed here must match the public property name exactly, since data-binding
        ' listeners look the property up by this name. Renaming the property means editing this
        ' literal as well.
        SendPropertyChanged("ContactID")
      End If
    End Set
  End Property
  ''' <summary>
  ''' The NVarChar length in DbType is not checked by this class. A value longer than 60 characters
  ''' is accepted by the setter and only meets the limit when the database receives it.
  ''' </summary>
  <Column(Storage:="_fldCompanyName", DbType:="NVarChar(60)", UpdateCheck:=UpdateCheck.Never)>
  Public Property fldCompanyName As String
    Get
      Return _fldCompanyName
    End Get
    Set(ByVal value As String)
      ' Shared String.Equals compares ordinally and is case-sensitive, and it accepts Nothing on
      ' either side. Changing "Acme" to "ACME" counts as a change and raises events, while two
      ' Nothing values compare equal and raise none.
      If Not String.Equals(_fldCompanyName, value) Then
        SendPropertyChanging()
        _fldCompanyName = value
        SendPropertyChanged("fldCompanyName")
      End If
    End Set
  End Property
  <Column(Storage:="_fldPrintAs", DbType:="NVarChar(60)", UpdateCheck:=UpdateCheck.Never)>
  Public Property fldPrintAs As String
    Get
      Return _fldPrintAs
    End Get
    Set(ByVal value As String)
      If Not String.Equals(_fldPrintAs, value) Then
        SendPropertyChanging()
        _fldPrintAs = value
        SendPropertyChanged("fldPrintAs")
      End If
    End Set
  End Property
  ''' <summary>
  ''' The address lines have different limits: 45 for the first two lines and 50 for the third, as
  ''' the DbType values show. Check the matching column before moving text from one line to another.
  ''' </summary>
  <Column(Storage:="_fldAddressLine1", DbType:="NVarChar(45)", UpdateCheck:=UpdateCheck.Never)>
  Public Property fldAddressLine1 As String
    Get
      Return _fldAddressLine1
    End Get
    Set(ByVal value As String)
      If Not String.Equals(_fldAddressLine1, value) Then
        SendPropertyChanging()
        _fldAddressLine1 = value
        SendPropertyChanged("fldAddressLine1")
      End If
    End Set
  End Property
  <Column(Storage:="_fldAddressLine2", DbType:="NVarChar(45)", UpdateCheck:=UpdateCheck.Never)>
  Public Property fldAddressLine2 As String
    Get
      Return _fldAddressLine2
    End Get
    Set(ByVal value As String)
      If Not String.Equals(_fldAddressLine2, value) Then
        SendPropertyChanging()
        _fldAddressLine2 = value
        SendPropertyChanged("fldAddressLine2")
      End If
    End Set
  End Property
  <Column(Storage:="_fldAddressLine3", DbType:="NVarChar(50)", UpdateCheck:=UpdateCheck.Never)>
  Public Property fldAddressLine3 As String
    Get
      Return _fldAddressLine3
    End Get
    Set(ByVal value As String)
      If Not String.Equals(_fldAddressLine3, value) Then
        SendPropertyChanging()
        _fldAddressLine3 = value
        SendPropertyChanged("fldAddressLine3")
      End If
    End Set
  End Property
  <Column(Storage:="_fldCity", DbType:="NVarChar(50)", UpdateCheck:=UpdateCheck.Never)>
  Public Property fldCity As String
    Get
      Return _fldCity
    End Get
    Set(ByVal value As String)
      If Not String.Equals(_fldCity, value) Then
        SendPropertyChanging()
        _fldCity = value
        SendPropertyChanged("fldCity")
      End If
    End Set
  End Property
  ''' <summary>
  ''' fldState is an int column and a Nullable(Of Integer), so it holds a number or NULL, not text.
  ''' The separate fldStateID further down is a 17-character string column.
  ''' </summary>
  <Column(Storage:="_fldState", DbType:="int", UpdateCheck:=UpdateCheck.Never)>
  Public Property fldState As Nullable(Of Integer)
    Get
      Return _fldState
    End Get
    Set(ByVal value As Nullable(Of Integer))
      If Not _fldState.Equals(value) Then
        SendPropertyChanging()
        _fldState = value
        SendPropertyChanged("fldState")
      End If
    End Set
  End Property
  ''' <summary>
  ''' nvarchar(max) puts no practical length limit on this column, unlike the fixed-length NVarChar
  ''' columns around it.
  ''' </summary>
  <Column(Storage:="_fldZipCode", DbType:="nvarchar(max)", UpdateCheck:=UpdateCheck.Never)>
  Public Property fldZipCode As String
    Get
      Return _fldZipCode
    End Get
    Set(ByVal value As String)
      If Not String.Equals(_fldZipCode, value) Then
        SendPropertyChanging()
        _fldZipCode = value
        SendPropertyChanged("fldZipCode")
      End If
    End Set
  End Property
  <Column(Storage:="_fldCountry", DbType:="NVarChar(50)", UpdateCheck:=UpdateCheck.Never)>
  Public Property fldCountry As String
    Get
      Return _fldCountry
    End Get
    Set(ByVal value As String)
      If Not String.Equals(_fldCountry, value) Then
        SendPropertyChanging()
        _fldCountry = value
        SendPropertyChanged("fldCountry")
      End If
    End Set
  End Property
  <Column(Storage:="_fldSalutation", DbType:="NVarChar(50)", UpdateCheck:=UpdateCheck.Never)>
  Public Property fldSalutation As String
    Get
      Return _fldSalutation
    End Get
    Set(ByVal value As String)
      If Not String.Equals(_fldSalutation, value) Then
        SendPropertyChanging()
        _fldSalutation = value
        SendPropertyChanged("fldSalutation")
      End If
    End Set
  End Property
  ''' <summary>
  ''' The email column allows up to 255 characters, the same length as the three social page link
  ''' columns that follow. No format check is done here; any string, or Nothing, is stored as given.
  ''' </summary>
  <Column(Storage:="_fldEmailAddress", DbType:="NVarChar(255)", UpdateCheck:=UpdateCheck.Never)>
  Public Property fldEmailAddress As String
    Get
      Return _fldEmailAddress
    End Get
    Set(ByVal value As String)
      If Not String.Equals(_fldEmailAddress, value) Then
        SendPropertyChanging()
        _fldEmailAddress = value
        SendPropertyChanged("fldEmailAddress")
      End If
    End Set
  End Property
  <Column(Storage:="_fldWebAddress", DbType:="NVarChar(max)", UpdateCheck:=UpdateCheck.Never)>
  Public Property fldWebAddress As String
    Get
      Return _fldWebAddress
    End Get
    Set(ByVal value As String)
      If Not String.Equals(_fldWebAddress, value) Then
        SendPropertyChanging()
        _fldWebAddress = value
        SendPropertyChanged("fldWebAddress")
      End If
    End Set
  End Property
  <Column(Storage:="_fldTwitterPageLink", DbType:="NVarChar(255)", UpdateCheck:=UpdateCheck.Never)>
  Public Property fldTwitterPageLink As String
    Get
      Return _fldTwitterPageLink
    End Get
    Set(ByVal value As String)
      If Not String.Equals(_fldTwitterPageLink, value) Then
        SendPropertyChanging()
        _fldTwitterPageLink = value
        SendPropertyChanged("fldTwitterPageLink")
      End If
    End Set
  End Property
  <Column(Storage:="_fldFacebookPageLink", DbType:="NVarChar(255)", UpdateCheck:=UpdateCheck.Never)>
  Public Property fldFacebookPageLink As String
    Get
      Return _fldFacebookPageLink
    End Get
    Set(ByVal value As String)
      If Not String.Equals(_fldFacebookPageLink, value) Then
        SendPropertyChanging()
        _fldFacebookPageLink = value
        SendPropertyChanged("fldFacebookPageLink")
      End If
    End Set
  End Property
  <Column(Storage:="_fldLinkedInPageLink", DbType:="NVarChar(255)", UpdateCheck:=UpdateCheck.Never)>
  Public Property fldLinkedInPageLink As String
    Get
      Return _fldLinkedInPageLink
    End Get
    Set(ByVal value As String)
      If Not String.Equals(_fldLinkedInPageLink, value) Then
        SendPropertyChanging()
        _fldLinkedInPageLink = value
        SendPropertyChanged("fldLinkedInPageLink")
      End If
    End Set
  End Property
  ''' <summary>
  ''' At 15 characters, the first and last name columns are the narrowest text columns in the
  ''' mapping. Longer names pass through the setter unchanged and only meet the limit on submit.
  ''' </summary>
  <Column(Storage:="_fldFirstName", DbType:="NVarChar(15)", UpdateCheck:=UpdateCheck.Never)>
  Public Property fldFirstName As String
    Get
      Return _fldFirstName
    End Get
    Set(ByVal value As String)
      If Not String.Equals(_fldFirstName, value) Then
        SendPropertyChanging()
        _fldFirstName = value
        SendPropertyChanged("fldFirstName")
      End If
    End Set
  End Property
  <Column(Storage:="_fldLastName", DbType:="NVarChar(15)", UpdateCheck:=UpdateCheck.Never)>
  Public Property fldLastName As String
    Get
      Return _fldLastName
    End Get
    Set(ByVal value As String)
      If Not String.Equals(_fldLastName, value) Then
        SendPropertyChanging()
        _fldLastName = value
        SendPropertyChanged("fldLastName")
      End If
    End Set
  End Property
  <Column(Storage:="_fldTitle", DbType:="NVarChar(25)", UpdateCheck:=UpdateCheck.Never)>
  Public Property fldTitle As String
    Get
      Return _fldTitle
    End Get
    Set(ByVal value As String)
      If Not String.Equals(_fldTitle, value) Then
        SendPropertyChanging()
        _fldTitle = value
        SendPropertyChanged("fldTitle")
      End If
    End Set
  End Property
  ''' <summary>
  ''' The phone columns are plain text of up to 30 characters, so formatting such as spaces or
  ''' parentheses is kept exactly as entered. fldIntPhone below allows 50.
  ''' </summary>
  <Column(Storage:="_fldWorkPhone", DbType:="NVarChar(30)", UpdateCheck:=UpdateCheck.Never)>
  Public Property fldWorkPhone As String
    Get
      Return _fldWorkPhone
    End Get
    Set(ByVal value As String)
      If Not String.Equals(_fldWorkPhone, value) Then
        SendPropertyChanging()
        _fldWorkPhone = value
        SendPropertyChanged("fldWorkPhone")
      End If
    End Set
  End Property
  <Column(Storage:="_fldHomePhone", DbType:="NVarChar(30)", UpdateCheck:=UpdateCheck.Never)>
  Public Property fldHomePhone As String
    Get
      Return _fldHomePhone
    End Get
    Set(ByVal value As String)
      If Not String.Equals(_fldHomePhone, value) Then
        SendPropertyChanging()
        _fldHomePhone = value
        SendPropertyChanged("fldHomePhone")
      End If
    End Set
  End Property
  <Column(Storage:="_fldFaxPhone", DbType:="NVarChar(30)", UpdateCheck:=UpdateCheck.Never)>
  Public Property fldFaxPhone As String
    Get
      Return _fldFaxPhone
    End Get
    Set(ByVal value As String)
      If Not String.Equals(_fldFaxPhone, value) Then
        SendPropertyChanging()
        _fldFaxPhone = value
        SendPropertyChanged("fldFaxPhone")
      End If
    End Set
  End Property
  <Column(Storage:="_fldMobilePhone", DbType:="NVarChar(30)", UpdateCheck:=UpdateCheck.Never)>
  Public Property fldMobilePhone As String
    Get
      Return _fldMobilePhone
    End Get
    Set(ByVal value As String)
      If Not String.Equals(_fldMobilePhone, value) Then
        SendPropertyChanging()
        _fldMobilePhone = value
        SendPropertyChanged("fldMobilePhone")
      End If
    End Set
  End Property
  <Column(Storage:="_fldExtraPhone1", DbType:="NVarChar(30)", UpdateCheck:=UpdateCheck.Never)>
  Public Property fldExtraPhone1 As String
    Get
      Return _fldExtraPhone1
    End Get
    Set(ByVal value As String)
      If Not String.Equals(_fldExtraPhone1, value) Then
        SendPropertyChanging()
        _fldExtraPhone1 = value
        SendPropertyChanged("fldExtraPhone1")
      End If
    End Set
  End Property
  <Column(Storage:="_fldIntPhone", DbType:="NVarChar(50)", UpdateCheck:=UpdateCheck.Never)>
  Public Property fldIntPhone As String
    Get
      Return _fldIntPhone
    End Get
    Set(ByVal value As String)
      If Not String.Equals(_fldIntPhone, value) Then
        SendPropertyChanging()
        _fldIntPhone = value
        SendPropertyChanged("fldIntPhone")
      End If
    End Set
  End Property
  ''' <summary>
  ''' The five custom columns share one definition: NVarChar(50), nullable, no concurrency check.
  ''' Each raises PropertyChanged with its own name.
  ''' </summary>
  <Column(Storage:="_fldCustom1", DbType:="NVarChar(50)", UpdateCheck:=UpdateCheck.Never)>
  Public Property fldCustom1 As String
    Get
      Return _fldCustom1
    End Get
    Set(ByVal value As String)
      If Not String.Equals(_fldCustom1, value) Then
        SendPropertyChanging()
        _fldCustom1 = value
        SendPropertyChanged("fldCustom1")
      End If
    End Set
  End Property
  <Column(Storage:="_fldCustom2", DbType:="NVarChar(50)", UpdateCheck:=UpdateCheck.Never)>
  Public Property fldCustom2 As String
    Get
      Return _fldCustom2
    End Get
    Set(ByVal value As String)
      If Not String.Equals(_fldCustom2, value) Then
        SendPropertyChanging()
        _fldCustom2 = value
        SendPropertyChanged("fldCustom2")
      End If
    End Set
  End Property
  <Column(Storage:="_fldCustom3", DbType:="NVarChar(50)", UpdateCheck:=UpdateCheck.Never)>
  Public Property fldCustom3 As String
    Get
      Return _fldCustom3
    End Get
    Set(ByVal value As String)
      If Not String.Equals(_fldCustom3, value) Then
        SendPropertyChanging()
        _fldCustom3 = value
        SendPropertyChanged("fldCustom3")
      End If
    End Set
  End Property
  <Column(Storage:="_fldCustom4", DbType:="NVarChar(50)", UpdateCheck:=UpdateCheck.Never)>
  Public Property fldCustom4 As String
    Get
      Return _fldCustom4
    End Get
    Set(ByVal value As String)
      If Not String.Equals(_fldCustom4, value) Then
        SendPropertyChanging()
        _fldCustom4 = value
        SendPropertyChanged("fldCustom4")
      End If
    End Set
  End Property
  <Column(Storage:="_fldCustom5", DbType:="NVarChar(50)", UpdateCheck:=UpdateCheck.Never)>
  Public Property fldCustom5 As String
    Get
      Return _fldCustom5
    End Get
    Set(ByVal value As String)
      If Not String.Equals(_fldCustom5, value) Then
        SendPropertyChanging()
        _fldCustom5 = value
        SendPropertyChanged("fldCustom5")
      End If
    End Set
  End Property
  <Column(Storage:="_fldProfessionID", DbType:="int", UpdateCheck:=UpdateCheck.Never)>
  Public Property fldProfessionID As Nullable(Of Integer)
    Get
      Return _fldProfessionID
    End Get
    Set(ByVal value As Nullable(Of Integer))
      If Not _fldProfessionID.Equals(value) Then
        SendPropertyChanging()
        _fldProfessionID = value
        SendPropertyChanged("fldProfessionID")
      End If
    End Set
  End Property
  ''' <summary>
  ''' Mapped to SQL datetime, which cannot hold dates before the year 1753. A Date such as
  ''' Date.MinValue is accepted by this setter but fails when the row is submitted. Nothing maps to
  ''' NULL.
  ''' </summary>
  <Column(Storage:="_fldDOI", DbType:="datetime", UpdateCheck:=UpdateCheck.Never)>
  Public Property fldDOI As Nullable(Of Date)
    Get
      Return _fldDOI
    End Get
    Set(ByVal value As Nullable(Of Date))
      ' Nullable(Of Date).Equals compares the full value, time of day included. Setting the same
      ' calendar day with a different time therefore counts as a change.
      If Not _fldDOI.Equals(value) Then
        SendPropertyChanging()
        _fldDOI = value
        SendPropertyChanged("fldDOI")
      End If
    End Set
  End Property
  <Column(Storage:="_fldFYEnding", DbType:="datetime", UpdateCheck:=UpdateCheck.Never)>
  Public Property fldFYEnding As Nullable(Of Date)
    Get
      Return _fldFYEnding
    End Get
    Set(ByVal value As Nullable(Of Date))
      If Not _fldFYEnding.Equals(value) Then
        SendPropertyChanging()
        _fldFYEnding = value
        SendPropertyChanged("fldFYEnding")
      End If
    End Set
  End Property
  <Column(Storage:="_fldFEIN", DbType:="NVarChar(60)", UpdateCheck:=UpdateCheck.Never)>
  Public Property fldFEIN As String
    Get
      Return _fldFEIN
    End Get
    Set(ByVal value As String)
      If Not String.Equals(_fldFEIN, value) Then
        SendPropertyChanging()
        _fldFEIN = value
        SendPropertyChanged("fldFEIN")
      End If
    End Set
  End Property
  ''' <summary>
  ''' NVarChar(17) is the tightest limit among the identifier columns; fldFEIN allows 60 and the EDD
  ''' and state board numbers allow 50.
  ''' </summary>
  <Column(Storage:="_fldStateID", DbType:="NVarChar(17)", UpdateCheck:=UpdateCheck.Never)>
  Public Property fldStateID As String
    Get
      Return _fldStateID
    End Get
    Set(ByVal value As String)
      If Not String.Equals(_fldStateID, value) Then
        SendPropertyChanging()
        _fldStateID = value
        SendPropertyChanged("fldStateID")
      End If
    End Set
  End Property
  <Column(Storage:="_fldDOB", DbType:="datetime", UpdateCheck:=UpdateCheck.Never)>
  Public Property fldDOB As Nullable(Of Date)
    Get
      Return _fldDOB
    End Get
    Set(ByVal value As Nullable(Of Date))
      If Not _fldDOB.Equals(value) Then
        SendPropertyChanging()
        _fldDOB = value
        SendPropertyChanged("fldDOB")
      End If
    End Set
  End Property
  <Column(Storage:="_fldEDDNumber", DbType:="NVarChar(50)", UpdateCheck:=UpdateCheck.Never)>
  Public Property fldEDDNumber As String
    Get
      Return _fldEDDNumber
    End Get
    Set(ByVal value As String)
      If Not String.Equals(_fldEDDNumber, value) Then
        SendPropertyChanging()
        _fldEDDNumber = value
        SendPropertyChanged("fldEDDNumber")
      End If
    End Set
  End Property
  <Column(Storage:="_fldStateBoardNumber", DbType:="NVarChar(50)", UpdateCheck:=UpdateCheck.Never)>
  Public Property fldStateBoardNumber As String
    Get
      Return _fldStateBoardNumber
    End Get
    Set(ByVal value As String)
      If Not String.Equals(_fldStateBoardNumber, value) Then
        SendPropertyChanging()
        _fldStateBoardNumber = value
        SendPropertyChanged("fldStateBoardNumber")
      End If
    End Set
  End Property
  ''' <summary>
  ''' The industry and product-line columns are nullable ints. Nothing here checks that a value
  ''' refers to an existing row elsewhere; any integer or Nothing is stored.
  ''' </summary>
  <Column(Storage:="_fldIndustryID", DbType:="int", UpdateCheck:=UpdateCheck.Never)>
  Public Property fldIndustryID As Nullable(Of Integer)
    Get
      Return _fldIndustryID
    End Get
    Set(ByVal value As Nullable(Of Integer))
      If Not _fldIndustryID.Equals(value) Then
        SendPropertyChanging()
        _fldIndustryID = value
        SendPropertyChanged("fldIndustryID")
      End If
    End Set
  End Property
  <Column(Storage:="_fldProductLine1ID", DbType:="int", UpdateCheck:=UpdateCheck.Never)>
  Public Property fldProductLine1ID As Nullable(Of Integer)
    Get
      Return _fldProductLine1ID
    End Get
    Set(ByVal value As Nullable(Of Integer))
      If Not _fldProductLine1ID.Equals(value) Then
        SendPropertyChanging()
        _fldProductLine1ID = value
        SendPropertyChanged("fldProductLine1ID")
      End If
    End Set
  End Property
  <Column(Storage:="_fldProductLine2ID", DbType:="int", UpdateCheck:=UpdateCheck.Never)>
  Public Property fldProductLine2ID As Nullable(Of Integer)
    Get
      Return _fldProductLine2ID
    End Get
    Set(ByVal value As Nullable(Of Integer))
      If Not _fldProductLine2ID.Equals(value) Then
        SendPropertyChanging()
        _fldProductLine2ID = value
        SendPropertyChanged("fldProductLine2ID")
      End If
    End Set
  End Property
  <Column(Storage:="_fldProductLine3ID", DbType:="int", UpdateCheck:=UpdateCheck.Never)>
  Public Property fldProductLine3ID As Nullable(Of Integer)
    Get
      Return _fldProductLine3ID
    End Get
    Set(ByVal value As Nullable(Of Integer))
      If Not _fldProductLine3ID.Equals(value) Then
        SendPropertyChanging()
        _fldProductLine3ID = value
        SendPropertyChanged("fldProductLine3ID")
      End If
    End Set
  End Property
  <Column(Storage:="_fldCustServPhone", DbType:="NVarChar(30)", UpdateCheck:=UpdateCheck.Never)>
  Public Property fldCustServPhone As String
    Get
      Return _fldCustServPhone
    End Get
    Set(ByVal value As String)
      If Not String.Equals(_fldCustServPhone, value) Then
        SendPropertyChanging()
        _fldCustServPhone = value
        SendPropertyChanged("fldCustServPhone")
      End If
    End Set
  End Property
  <Column(Storage:="_fldTechSupportPhone", DbType:="NVarChar(30)", UpdateCheck:=UpdateCheck.Never)>
  Public Property fldTechSupportPhone As String
    Get
      Return _fldTechSupportPhone
    End Get
    Set(ByVal value As String)
      If Not String.Equals(_fldTechSupportPhone, value) Then
        SendPropertyChanging()
        _fldTechSupportPhone = value
        SendPropertyChanged("fldTechSupportPhone")
      End If
    End Set
  End Property
  ''' <summary>
  ''' fldExtraPhone2 and fldExtraPhone2Desc are independent columns. Setting one does not touch or
  ''' validate the other.
  ''' </summary>
  <Column(Storage:="_fldExtraPhone2", DbType:="NVarChar(30)", UpdateCheck:=UpdateCheck.Never)>
  Public Property fldExtraPhone2 As String
    Get
      Return _fldExtraPhone2
    End Get
    Set(ByVal value As String)
      If Not String.Equals(_fldExtraPhone2, value) Then
        SendPropertyChanging()
        _fldExtraPhone2 = value
        SendPropertyChanged("fldExtraPhone2")
      End If
    End Set
  End Property
  <Column(Storage:="_fldExtraPhone2Desc", DbType:="NVarChar(50)", UpdateCheck:=UpdateCheck.Never)>
  Public Property fldExtraPhone2Desc As String
    Get
      Return _fldExtraPhone2Desc
    End Get
    Set(ByVal value As String)
      If Not String.Equals(_fldExtraPhone2Desc, value) Then
        SendPropertyChanging()
        _fldExtraPhone2Desc = value
        SendPropertyChanged("fldExtraPhone2Desc")
      End If
    End Set
  End Property
  <Column(Storage:="_fldTaxRegionID", DbType:="int", UpdateCheck:=UpdateCheck.Never)>
  Public Property fldTaxRegionID As Nullable(Of Integer)
    Get
      Return _fldTaxRegionID
    End Get
    Set(ByVal value As Nullable(Of Integer))
      If Not _fldTaxRegionID.Equals(value) Then
        SendPropertyChanging()
        _fldTaxRegionID = value
        SendPropertyChanged("fldTaxRegionID")
      End If
    End Set
  End Property
  ''' <summary>
  ''' The last mapped column follows the same compare, notify, store, notify pattern as the others,
  ''' with a nullable int.
  ''' </summary>
  <Column(Storage:="_fldOfficeID", DbType:="int", UpdateCheck:=UpdateCheck.Never)>
  Public Property fldOfficeID As Nullable(Of Integer)
    Get
      Return _fldOfficeID
    End Get
    Set(ByVal value As Nullable(Of Integer))
      If Not _fldOfficeID.Equals(value) Then
        SendPropertyChanging()
        _fldOfficeID = value
        SendPropertyChanged("fldOfficeID")
      End If
    End Set
  End Property
#End Region

#Region "Change Property Helpers"
  ''' <summary>
  ''' Overridable so a derived class can add work before each change. An override that does not call
  ''' the base method stops PropertyChanging from reaching the DataContext, and edits made through
  ''' the setters may then not be saved.
  ''' </summary>
  Protected Overridable Sub SendPropertyChanging()
    ' PropertyChangingEvent is the delegate field VB declares behind the event, and it is Nothing
    ' while no handler is attached. An object that is not tracked by a DataContext and has no
    ' other listeners skips the raise entirely.
    If (PropertyChangingEvent IsNot Nothing) Then
      RaiseEvent PropertyChanging(Me, emptyChangingEventArgs)
    End If
  End Sub

  ''' <summary>
  ''' A new PropertyChangedEventArgs is created on each call, carrying the name passed in by the
  ''' setter. Listeners can therefore tell which property changed, which the shared changing
  ''' arguments do not allow.
  ''' </summary>
  Protected Overridable Sub SendPropertyChanged(ByVal propertyName As [String])
    ' Checked the same way as SendPropertyChanging, so the event is raised only when at least one
    ' handler is attached. Setters call this method after their field is already updated.
    If (PropertyChangedEvent IsNot Nothing) Then
      RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
    End If
  End Sub
#End Region
End Class
