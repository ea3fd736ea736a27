' Flattens three kinds of person records (a contact row, an alternate contact row and a
' family-info row) into one shape so callers can treat them alike. Each constructor tags the
' result with a Category constant and copies the name and location fields. It then gathers the
' non-empty address and phone columns into lists in a fixed order and formats a nine-character SSN
' read from the SensitiveData element. SensitiveData loads lazily and caches in _sInfo, but the
' family-info constructor fills that cache itself from a different source, so the getter's lookup
' by ContactID is not used there. The search helpers and first-item properties read the two lists.
Imports System.Runtime.CompilerServices

Public Class BasicContact

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Builds a Category 1 record; besides the shared fields it copies the type, entity, profession
    ''' and company columns and the Current flag, which the other constructors leave at their
    ''' defaults.
    ''' </summary>
    Public Sub New(source As LinqLayer.tblContact)

        Me.Category = BasicContact.CONTACT
        Me.FirstName = nz(source.fldFirstName, "")
        Me.LastName = nz(source.fldLastName, "")

        If nz(source.fldAddressLine1, "") <> "" Then
            Me.Address.Add(source.fldAddressLine1)
        End If
        If nz(source.fldAddressLine2, "") <> "" Then
            Me.Address.Add(source.fldAddressLine2)
        End If
        If nz(source.fldAddressLine3, "") <> "" Then
            Me.Address.Add(source.fldAddressLine3)
        End If

        ' Phones go in the order main, home, work, mobile, int, extra, fax; PhoneNumber returns
        ' whichever of these comes first after empty ones are skipped.
        If nz(source.fldMainPhone, "") <> "" Then
            Me.Phone.Add(source.fldMainPhone)
        End If
        If nz(source.fldHomePhone, "") <> "" Then
            Me.Phone.Add(source.fldHomePhone)
        End If
        If nz(source.fldWorkPhone, "") <> "" Then
            Me.Phone.Add(source.fldWorkPhone)
        End If
        If nz(source.fldMobilePhone, "") <> "" Then
            Me.Phone.Add(source.fldMobilePhone)
        End If

        If nz(source.fldIntPhone, "") <> "" Then
            Me.Phone.Add(source.fldIntPhone)
        End If
        If nz(source.fldExtraPhone1, "") <> "" Then
            Me.Phone.Add(source.fldExtraPhone1)
        End If
        If nz(source.fldFaxPhone, "") <> "" Then
            Me.Phone.Add(source.fldFaxPhone)
        End If


        Me.City = nz(source.fldCity, "")
        Me.Country = nz(source.fldCountry, "")
        Me.ZipCode = nz(source.fldZipCode, "")
        Me.State = nz(source.fldState, 0)
        Me.Email = nz(source.fldEmailAddress, "")

        ' ContactID must be assigned before SensitiveData is first read below, because the getter
        ' loads the data by ContactID.
        Me.ContactID = nz(source.fldContactID, 0)
        Me.ContactTypeID = nz(source.fldContactTypeID, 0)
        Me.EntityTypeID = nz(source.fldEntityTypeID, 0)
        Me.ProfessionID = nz(source.fldProfessionID, 0)
        Dim ssnText As String = String.Empty
        If Not Me.SensitiveData.Element("SocialSecurityNum") Is Nothing Then
            ssnText = Me.SensitiveData.Element("SocialSecurityNum").Value.Decrypt
        End If

        ' check for canada 
        If ssnText.Length = 9 Then
            ' Only a nine-character value is reformatted; any other length is stored as decrypted.
            ' Canada gets 3-3-3 grouping: "123456789" becomes "123-456789" after Insert(3) and
            ' "123-456-789" after Insert(7), since index 7 counts the first hyphen.
            Select Case Me.Country
                Case "Canada"
                    ssnText = ssnText.Insert(3, "-")
                    ssnText = ssnText.Insert(7, "-")
                ' Other countries get 3-2-4 grouping: Insert(3) then Insert(6) turns "123456789"
                ' into "123-45-6789".
                Case Else
                    ssnText = ssnText.Insert(3, "-")
                    ssnText = ssnText.Insert(6, "-")
            End Select


        End If

        Me.SSN = nz(ssnText, "")
        Me.CompanyName = nz(source.fldCompanyName, "")
        Me.Current = nz(source.fldCurrent, False)

    End Sub

    ''' <summary>
    ''' Builds a Category 2 record from the alternate-contact row, which supplies one address line
    ''' and four phone columns in the order home, work, mobile, fax.
    ''' </summary>
    Public Sub New(source As LinqLayer.tblAltContact)

        Me.Category = BasicContact.ALT

        Me.FirstName = nz(source.fldFirstName, "")
        Me.LastName = nz(source.fldLastName, "")

        If nz(source.fldAddressLine1, "") <> "" Then
            Me.Address.Add(source.fldAddressLine1)
        End If

        If nz(source.fldHomePhone, "") <> "" Then
            Me.Phone.Add(source.fldHomePhone)
        End If
        If nz(source.fldWorkPhone, "") <> "" Then
            Me.Phone.Add(source.fldWorkPhone)
        End If
        If nz(source.fldMobile, "") <> "" Then
            Me.Phone.Add(source.fldMobile)
        End If
        If nz(source.fldFax, "") <> "" Then
            Me.Phone.Add(source.fldFax)
        End If


        Me.City = nz(source.fldCity, "")
        Me.Country = nz(source.fldCountry, "")
        Me.ZipCode = nz(source.fldZip, "")
        Me.State = nz(source.fldStateID, 0)
        Me.Email = nz(source.fldEmailAddress, "")

        Dim ssnText As String = String.Empty
        If Not Me.SensitiveData.Element("SocialSecurityNum") Is Nothing Then
            ssnText = Me.SensitiveData.Element("SocialSecurityNum").Value.Decrypt
        End If

        ' check for canada 
        If ssnText.Length = 9 Then
            Select Case Me.Country
                Case "Canada"
                    ssnText = ssnText.Insert(3, "-")
                    ssnText = ssnText.Insert(7, "-")
                Case Else
                    ssnText = ssnText.Insert(3, "-")
                    ssnText = ssnText.Insert(6, "-")
            End Select


        End If
        Me.SSN = nz(ssnText, "")

        Me.ContactID = nz(source.fldContactID, 0)

    End Sub

    ''' <summary>
    ''' Builds a Category 3 record from a family-info row, taking its sensitive data from a lookup
    ''' by the family row's own ID.
    ''' </summary>
    Public Sub New(source As LinqLayer.tblFamilyInfo)

        Me.Category = BasicContact.DEPENDENT
        Me.FirstName = nz(source.fldFirstName, "")
        Me.LastName = nz(source.fldLastName, "")

        If nz(source.fldFamilyAddressLine1, "") <> "" Then
            Me.Address.Add(source.fldFamilyAddressLine1)
        End If
        If nz(source.fldFamilyAddressLine2, "") <> "" Then
            Me.Address.Add(source.fldFamilyAddressLine2)
        End If
        If nz(source.fldAddressLine3, "") <> "" Then
            Me.Address.Add(source.fldAddressLine3)
        End If
        If nz(source.fldHomePhone, "") <> "" Then
            Me.Phone.Add(source.fldHomePhone)
        End If
        If nz(source.fldMobileNumber, "") <> "" Then
            Me.Phone.Add(source.fldMobileNumber)
        End If
        If nz(source.fldWorkPhone, "") <> "" Then
            Me.Phone.Add(source.fldWorkPhone)
        End If
        If nz(source.fldFaxNumber, "") <> "" Then
            Me.Phone.Add(source.fldFaxNumber)
        End If


        Me.City = nz(source.fldFamilyCity, "")
        Me.Country = nz(source.fldCountry, "")
        Me.ZipCode = nz(source.fldFamilyZipCode, "")
        Me.State = nz(source.fldFamilyState, 0)
        Me.Email = nz(source.fldEmail, "")

        ' Setting _sInfo directly fills the SensitiveData cache, so the getter never calls
        ' ContactManager for this record; note the element read here is named "SSN", not
        ' "SocialSecurityNum".
        Me._sInfo = ContactDependant.GetEncryptedData(source.fldFamilyInfoID)
        Dim ssnText As String = String.Empty
        If Not Me.SensitiveData.Element("SSN") Is Nothing Then
            ssnText = Me.SensitiveData.Element("SSN").Value.Decrypt
        End If

        ' check for canada 
        If ssnText.Length = 9 Then
            Select Case Me.Country
                Case "Canada"
                    ssnText = ssnText.Insert(3, "-")
                    ssnText = ssnText.Insert(7, "-")
                Case Else
                    ssnText = ssnText.Insert(3, "-")
                    ssnText = ssnText.Insert(6, "-")
            End Select


        End If
        Me.SSN = nz(ssnText, "")

        ' ContactID comes from the row's fldContactID, while the sensitive data above was keyed by
        ' fldFamilyInfoID.
        Me.ContactID = nz(source.fldContactID, 0)

    End Sub

    ''' <summary>
    ''' Category values set by the three constructors; the parameterless constructor leaves Category
    ''' at 0.
    ''' </summary>
    Public Const CONTACT As Integer = 1
    Public Const ALT As Integer = 2
    Public Const DEPENDENT As Integer = 3

    Public Property FirstName As String = ""
    Public Property LastName As String = ""
    Public Property Address As List(Of String) = New List(Of String)
    Public Property Phone As List(Of String) = New List(Of String)

    ''' <summary>
    ''' Each stored entry is lowercased before the substring test but value is not, so callers must
    ''' pass lowercase text to match case-insensitively. An empty list returns False, and an empty
    ''' value matches any entry.
    ''' </summary>
    Public Function ContainsAddress(value As String)
        For Each s As String In Address
            If s.ToLower.Contains(value) Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' Same matching rules as ContainsAddress, applied to the phone list, so separators such as
    ''' dashes in a stored number must also appear in value.
    ''' </summary>
    Public Function ContainsPhone(value As String)
        For Each s As String In Phone
            If s.ToLower.Contains(value) Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' Returns Nothing when no phone column was filled.
    ''' </summary>
    Public ReadOnly Property PhoneNumber As String
        Get
            Return Phone.FirstOrDefault
        End Get
    End Property

    ''' <summary>
    ''' Returns Nothing when no address line was filled.
    ''' </summary>
    Public ReadOnly Property AddressLine As String

        Get
            Return Address.FirstOrDefault
        End Get
    End Property

    Public Property City As String = ""
    Public Property Country As String = ""
    Public Property ZipCode As String = ""
    Public Property State As Integer = 0
    Public Property Email As String = ""

    Public Property Category As Integer = 0
    Public Property ContactID As Integer = 0
    Public Property ContactTypeID As Integer = 0
    Public Property EntityTypeID As Integer = 0
    Public Property ProfessionID As Integer = 0
    Public Property SSN As String = ""

    Public Property CompanyName As String = ""
    Public Property Current As Boolean = False
    ''' <summary>
    ''' No constructor sets Hidden; it stays False until a caller changes it.
    ''' </summary>
    Public Property Hidden As Boolean = False


    Private _sInfo As XElement
    ''' <summary>
    ''' Loads on first read and caches in _sInfo; if the loader returns Nothing, each later read
    ''' calls it again.
    ''' </summary>
    Public ReadOnly Property SensitiveData As XElement
        Get
            If Me._sInfo Is Nothing Then
                Me._sInfo = ContactManager.GetEncryptedData(Me.ContactID)
            End If
            Return Me._sInfo
        End Get
    End Property

End Class
