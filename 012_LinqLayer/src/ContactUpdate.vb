' Wraps one tblContactUpdateQueue row and exposes its columns as typed properties, sending each
' write through a CompareValues overload. That overload decides whether the value is stored and
' whether HasChanged is raised. The parameterless constructor builds a fresh row and sets IsNew,
' while the other constructor adopts an existing row. ContactUpdateTable and DataSource read and
' replace the same row field, so every property works on whichever row was assigned last. Once a
' string column or a nullable column holds a value, its setter refuses empty input, so those
' columns can be filled or changed but not cleared. The read-only description properties resolve
' IDs to text through DLookup or DataStoreRepository on every read rather than caching the result.
Partial Public Class ContactUpdate
    Inherits ManagedDTO
    ''' <summary>
    ''' The single row that every property reads and writes; ContactUpdateTable and DataSource
    ''' return and replace this same field.
    ''' </summary>
    Private _ContactUpdateTable As tblContactUpdateQueue
    ''' <summary>
    ''' Only the parameterless constructor sets this to True; rows passed to the other constructor
    ''' keep False unless a caller sets IsNew.
    ''' </summary>
    Private _isnew As Boolean = False
    ''' <summary>
    ''' Starts from a newly constructed row and marks the entry as new.
    ''' </summary>
    Public Sub New()
        _isnew = True
        _ContactUpdateTable = New tblContactUpdateQueue
    End Sub
    ''' <summary>
    ''' Adopts an existing row as it is, through the property setter; this constructor touches
    ''' neither IsNew nor HasChanged.
    ''' </summary>
    Public Sub New(cuTable As tblContactUpdateQueue)
        ContactUpdateTable = cuTable
    End Sub
    ''' <summary>
    ''' A plain flag; no getter or setter in this class reads it.
    ''' </summary>
    Public Property IsNew As Boolean
        Get
            Return _isnew
        End Get
        Set(value As Boolean)
            _isnew = value
        End Set
    End Property
    ''' <summary>
    ''' Replacing the row here swaps the data behind every property at once, without touching IsNew
    ''' or HasChanged.
    ''' </summary>
    Public Property ContactUpdateTable() As tblContactUpdateQueue
        Get
            Return _ContactUpdateTable
        End Get
        Set(value As tblContactUpdateQueue)
            _ContactUpdateTable = value
        End Set
    End Property
    ''' <summary>
    ''' The identity comes from the row's fldUpdateID, with 0 passed to nz as the fallback argument.
    ''' </summary>
    Public Overrides ReadOnly Property Identity As Integer
        Get
            Return nz(ContactUpdateTable.fldUpdateID, 0)
        End Get
    End Property
    ''' <summary>
    ''' Gives untyped access to the same row as ContactUpdateTable. The DirectCast throws
    ''' InvalidCastException for any object that is not a tblContactUpdateQueue. Nothing passes
    ''' through, and every later property access then fails on the null row.
    ''' </summary>
    Public Overrides Property DataSource() As Object
        Get
            Return _ContactUpdateTable
        End Get
        Set(value As Object)
            _ContactUpdateTable = DirectCast(value, tblContactUpdateQueue)
        End Set
    End Property
    ''' <summary>
    ''' Uses the Integer? and Integer overload, so with no stored ID any value, 0 included, is
    ''' written and HasChanged is raised. An equal value leaves the row alone.
    ''' </summary>
    Public Property ContactID() As Integer
        Get
            Return nz(_ContactUpdateTable.ContactID, 0)
        End Get
        Set(value As Integer)
            If CompareValues(_ContactUpdateTable.ContactID, value) Then
                _ContactUpdateTable.ContactID = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Not read from the queued row: each read asks DataStoreRepository for the company name of the
    ''' current ContactID, so it can differ from CompanyName, which holds the queued value.
    ''' </summary>
    Public ReadOnly Property UnchangedCompanyName As String
        Get
            Return DataStoreRepository.GetCompanyName(ContactID)
        End Get
    End Property
    ''' <summary>
    ''' Like every string setter here, this writes only when CompareValues returns True. Trace:
    ''' stored "X" and new "X" gives no write; new "" is refused; new "Y" is written and HasChanged
    ''' is set. A string column therefore cannot be cleared through these setters.
    ''' </summary>
    Public Property CompanyName() As String
        Get
            Return nz(_ContactUpdateTable.fldCompanyName, String.Empty)
        End Get
        Set(value As String)
            If CompareValues(_ContactUpdateTable.fldCompanyName, value, setChanged:=True) Then
                _ContactUpdateTable.fldCompanyName = value
            End If
        End Set
    End Property
    Public Property PrintAs() As String
        Get
            Return nz(_ContactUpdateTable.fldPrintAs, String.Empty)
        End Get
        Set(value As String)
            If CompareValues(_ContactUpdateTable.fldPrintAs, value, setChanged:=True) Then
                _ContactUpdateTable.fldPrintAs = value
            End If
        End Set
    End Property
    Public Property AddressLine1() As String
        Get
            Return nz(_ContactUpdateTable.fldAddressLine1, String.Empty)
        End Get
        Set(value As String)
            If CompareValues(_ContactUpdateTable.fldAddressLine1, value, setChanged:=True) Then
                _ContactUpdateTable.fldAddressLine1 = value
            End If
        End Set
    End Property
    Public Property AddressLine2() As String
        Get
            Return nz(_ContactUpdateTable.fldAddressLine2, String.Empty)
        End Get
        Set(value As String)
            If CompareValues(_ContactUpdateTable.fldAddressLine2, value, setChanged:=True) Then
                _ContactUpdateTable.fldAddressLine2 = value
            End If
        End Set
    End Property
    Public Property AddressLine3() As String
        Get
            Return nz(_ContactUpdateTable.fldAddressLine3, String.Empty)
        End Get
        Set(value As String)
            If CompareValues(_ContactUpdateTable.fldAddressLine3, value, setChanged:=True) Then
                _ContactUpdateTable.fldAddressLine3 = value
            End If
        End Set
    End Property
    Public Property City() As String
        Get
            Return nz(_ContactUpdateTable.fldCity, String.Empty)
        End Get
        Set(value As String)
            If CompareValues(_ContactUpdateTable.fldCity, value, setChanged:=True) Then
                _ContactUpdateTable.fldCity = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Unlike the other properties, the getter returns the column raw, without nz, so a missing
    ''' state reads as Nothing.
    ''' </summary>
    Public Property State() As Integer?
        Get
            Return _ContactUpdateTable.fldState
        End Get
        Set(value As Integer?)
            ' While the column is empty, any value is stored, Nothing included, and HasChanged is
            ' raised even when Nothing replaces Nothing. Every nullable setter below follows this
            ' same pattern.
            If Not _ContactUpdateTable.fldState.HasValue Then
                _ContactUpdateTable.fldState = value
                HasChanged = True
            Else
                ' Once a state is stored, the Integer? and Integer? overload returns Nothing for a
                ' Nothing value. This If treats that as false, so the state cannot be cleared, and
                ' an equal value also skips the write.
                If CompareValues(_ContactUpdateTable.fldState, value) Then
                    _ContactUpdateTable.fldState = value
                End If
            End If
        End Set
    End Property
    Public Property ZipCode() As String
        Get
            Return nz(_ContactUpdateTable.fldZipCode, "")
        End Get
        Set(value As String)
            If CompareValues(_ContactUpdateTable.fldZipCode, value, setChanged:=True) Then
                _ContactUpdateTable.fldZipCode = value
            End If
        End Set
    End Property
    Public Property Country() As String
        Get
            Return nz(_ContactUpdateTable.fldCountry, String.Empty)
        End Get
        Set(value As String)
            If CompareValues(_ContactUpdateTable.fldCountry, value, setChanged:=True) Then
                _ContactUpdateTable.fldCountry = value
            End If
        End Set
    End Property
    Public Property Salutation() As String
        Get
            Return nz(_ContactUpdateTable.fldSalutation, String.Empty)
        End Get
        Set(value As String)
            If CompareValues(_ContactUpdateTable.fldSalutation, value, setChanged:=True) Then
                _ContactUpdateTable.fldSalutation = value
            End If
        End Set
    End Property
    Public Property EmailAddress() As String
        Get
            Return nz(_ContactUpdateTable.fldEmailAddress, String.Empty)
        End Get
        Set(value As String)
            If CompareValues(_ContactUpdateTable.fldEmailAddress, value, setChanged:=True) Then
                _ContactUpdateTable.fldEmailAddress = value
            End If
        End Set
    End Property
    Public Property WebAddress() As String
        Get
            Return nz(_ContactUpdateTable.fldWebAddress, String.Empty)
        End Get
        Set(value As String)
            If CompareValues(_ContactUpdateTable.fldWebAddress, value, setChanged:=True) Then
                _ContactUpdateTable.fldWebAddress = value
            End If
        End Set
    End Property
    Public Property TwitterPageLink() As String
        Get
            Return nz(_ContactUpdateTable.fldTwitterPageLink, String.Empty)
        End Get
        Set(value As String)
            If CompareValues(_ContactUpdateTable.fldTwitterPageLink, value, setChanged:=True) Then
                _ContactUpdateTable.fldTwitterPageLink = value
            End If
        End Set
    End Property
    Public Property FacebookPageLink() As String
        Get
            Return nz(_ContactUpdateTable.fldFacebookPageLink, String.Empty)
        End Get
        Set(value As String)
            If CompareValues(_ContactUpdateTable.fldFacebookPageLink, value, setChanged:=True) Then
                _ContactUpdateTable.fldFacebookPageLink = value
            End If
        End Set
    End Property
    Public Property LinkedInPageLink() As String
        Get
            Return nz(_ContactUpdateTable.fldLinkedInPageLink, String.Empty)
        End Get
        Set(value As String)
            If CompareValues(_ContactUpdateTable.fldLinkedInPageLink, value, setChanged:=True) Then
                _ContactUpdateTable.fldLinkedInPageLink = value
            End If
        End Set
    End Property
    Public Property FirstName() As String
        Get
            Return nz(_ContactUpdateTable.fldFirstName, String.Empty)
        End Get
        Set(value As String)
            If CompareValues(_ContactUpdateTable.fldFirstName, value, setChanged:=True) Then
                _ContactUpdateTable.fldFirstName = value
            End If
        End Set
    End Property
    Public Property LastName() As String
        Get
            Return nz(_ContactUpdateTable.fldLastName, String.Empty)
        End Get
        Set(value As String)
            If CompareValues(_ContactUpdateTable.fldLastName, value, setChanged:=True) Then
                _ContactUpdateTable.fldLastName = value
            End If
        End Set
    End Property
    Public Property Title() As String
        Get
            Return nz(_ContactUpdateTable.fldTitle, String.Empty)
        End Get
        Set(value As String)
            If CompareValues(_ContactUpdateTable.fldTitle, value, setChanged:=True) Then
                _ContactUpdateTable.fldTitle = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' The phone properties store text as given; no format is checked before the write.
    ''' </summary>
    Public Property WorkPhone() As String
        Get
            Return nz(_ContactUpdateTable.fldWorkPhone, String.Empty)
        End Get
        Set(value As String)
            If CompareValues(_ContactUpdateTable.fldWorkPhone, value, setChanged:=True) Then
                _ContactUpdateTable.fldWorkPhone = value
            End If
        End Set
    End Property
    Public Property HomePhone() As String
        Get
            Return nz(_ContactUpdateTable.fldHomePhone, String.Empty)
        End Get
        Set(value As String)
            If CompareValues(_ContactUpdateTable.fldHomePhone, value, setChanged:=True) Then
                _ContactUpdateTable.fldHomePhone = value
            End If
        End Set
    End Property
    Public Property FaxPhone() As String
        Get
            Return nz(_ContactUpdateTable.fldFaxPhone, String.Empty)
        End Get
        Set(value As String)
            If CompareValues(_ContactUpdateTable.fldFaxPhone, value, setChanged:=True) Then
                _ContactUpdateTable.fldFaxPhone = value
            End If
        End Set
    End Property
    Public Property MobilePhone() As String
        Get
            Return nz(_ContactUpdateTable.fldMobilePhone, String.Empty)
        End Get
        Set(value As String)
            If CompareValues(_ContactUpdateTable.fldMobilePhone, value, setChanged:=True) Then
                _ContactUpdateTable.fldMobilePhone = value
            End If
        End Set
    End Property
    Public Property ExtraPhone1() As String
        Get
            Return nz(_ContactUpdateTable.fldExtraPhone1, String.Empty)
        End Get
        Set(value As String)
            If CompareValues(_ContactUpdateTable.fldExtraPhone1, value, setChanged:=True) Then
                _ContactUpdateTable.fldExtraPhone1 = value
            End If
        End Set
    End Property
    Public Property IntPhone() As String
        Get
            Return nz(_ContactUpdateTable.fldIntPhone, String.Empty)
        End Get
        Set(value As String)
            If CompareValues(_ContactUpdateTable.fldIntPhone, value, setChanged:=True) Then
                _ContactUpdateTable.fldIntPhone = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' The five custom columns are plain strings with no lookup behind them, and they follow the
    ''' same no-clear rule as the other string fields.
    ''' </summary>
    Public Property Custom1() As String
        Get
            Return nz(_ContactUpdateTable.fldCustom1, String.Empty)
        End Get
        Set(value As String)
            If CompareValues(_ContactUpdateTable.fldCustom1, value, setChanged:=True) Then
                _ContactUpdateTable.fldCustom1 = value
            End If
        End Set
    End Property
    Public Property Custom2() As String
        Get
            Return nz(_ContactUpdateTable.fldCustom2, String.Empty)
        End Get
        Set(value As String)
            If CompareValues(_ContactUpdateTable.fldCustom2, value, setChanged:=True) Then
                _ContactUpdateTable.fldCustom2 = value
            End If
        End Set
    End Property
    Public Property Custom3() As String
        Get
            Return nz(_ContactUpdateTable.fldCustom3, String.Empty)
        End Get
        Set(value As String)
            If CompareValues(_ContactUpdateTable.fldCustom3, value, setChanged:=True) Then
                _ContactUpdateTable.fldCustom3 = value
            End If
        End Set
    End Property
    Public Property Custom4() As String
        Get
            Return nz(_ContactUpdateTable.fldCustom4, String.Empty)
        End Get
        Set(value As String)
            If CompareValues(_ContactUpdateTable.fldCustom4, value, setChanged:=True) Then
                _ContactUpdateTable.fldCustom4 = value
            End If
        End Set
    End Property
    Public Property Custom5() As String
        Get
            Return nz(_ContactUpdateTable.fldCustom5, String.Empty)
        End Get
        Set(value As String)
            If CompareValues(_ContactUpdateTable.fldCustom5, value, setChanged:=True) Then
                _ContactUpdateTable.fldCustom5 = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' The getter passes 0 to nz as the fallback, while the setter's empty-column test reads the
    ''' raw column. ProfessionIDString builds its lookup from this getter.
    ''' </summary>
    Public Property ProfessionID() As Integer?
        Get
            Return nz(_ContactUpdateTable.fldProfessionID, 0)
        End Get
        Set(value As Integer?)
            If Not _ContactUpdateTable.fldProfessionID.HasValue Then
                _ContactUpdateTable.fldProfessionID = value
                HasChanged = True
            Else
                If CompareValues(_ContactUpdateTable.fldProfessionID, value) Then
                    _ContactUpdateTable.fldProfessionID = value
                End If
            End If
        End Set
    End Property
    Public ReadOnly Property ProfessionIDString As String
        Get
            ' Runs a DLookup on each read, with criteria built by joining the ID onto the text:
            ' ProfessionID 7 gives "fldProfessionID = 7".
            Return nz(DLookup("fldProfession", "valTblProfessions", "fldProfessionID = " & ProfessionID), "")
        End Get
    End Property
    Public Property DOI() As Date?
        Get
            Return nz(_ContactUpdateTable.fldDOI, NullDate)
        End Get
        Set(value As Date?)
            If Not _ContactUpdateTable.fldDOI.HasValue Then
                _ContactUpdateTable.fldDOI = value
                HasChanged = True
            Else
                ' With a date already stored, an empty value is refused, as the other setters
                ' refuse one. An unchanged date returns early and leaves the row and HasChanged as
                ' they were.
                If Not value.HasValue OrElse Not CompareValues(_ContactUpdateTable.fldDOI.Value, value.Value) Then
                    Return
                End If
                _ContactUpdateTable.fldDOI = value
            End If
        End Set
    End Property
    Public Property FYEnding() As Date?
        Get
            Return nz(_ContactUpdateTable.fldFYEnding, NullDate)
        End Get
        Set(value As Date?)
            If Not _ContactUpdateTable.fldFYEnding.HasValue Then
                _ContactUpdateTable.fldFYEnding = value
                HasChanged = True
            Else
                ' Follows the same rules as DOI: an empty column takes anything, and a stored date
                ' refuses Nothing and is rewritten only when CompareValues reports a difference.
                If Not value.HasValue OrElse Not CompareValues(_ContactUpdateTable.fldFYEnding.Value, value.Value) Then
                    Return
                End If
                _ContactUpdateTable.fldFYEnding = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Stored as text, like StateID, EDDNumber and StateBoardNumber, under the same no-clear string
    ''' rule.
    ''' </summary>
    Public Property FEIN() As String
        Get
            Return nz(_ContactUpdateTable.fldFEIN, String.Empty)
        End Get
        Set(value As String)
            If CompareValues(_ContactUpdateTable.fldFEIN, value, setChanged:=True) Then
                _ContactUpdateTable.fldFEIN = value
            End If
        End Set
    End Property
    Public Property StateID() As String
        Get
            Return nz(_ContactUpdateTable.fldStateID, String.Empty)
        End Get
        Set(value As String)
            If CompareValues(_ContactUpdateTable.fldStateID, value, setChanged:=True) Then
                _ContactUpdateTable.fldStateID = value
            End If
        End Set
    End Property
    Public Property DOB() As Date?
        Get
            Return nz(_ContactUpdateTable.fldDOB, NullDate)
        End Get
        Set(value As Date?)
            If Not _ContactUpdateTable.fldDOB.HasValue Then
                _ContactUpdateTable.fldDOB = value
                HasChanged = True
            Else
                ' Follows the same guard as DOI and FYEnding, so a stored birth date can be
                ' replaced by a different date but never emptied.
                If Not value.HasValue OrElse Not CompareValues(_ContactUpdateTable.fldDOB.Value, value.Value) Then
                    Return
                End If
                _ContactUpdateTable.fldDOB = value
            End If
        End Set
    End Property
    Public Property EDDNumber() As String
        Get
            Return nz(_ContactUpdateTable.fldEDDNumber, String.Empty)
        End Get
        Set(value As String)
            If CompareValues(_ContactUpdateTable.fldEDDNumber, value, setChanged:=True) Then
                _ContactUpdateTable.fldEDDNumber = value
            End If
        End Set
    End Property
    Public Property StateBoardNumber() As String
        Get
            Return nz(_ContactUpdateTable.fldStateBoardNumber, String.Empty)
        End Get
        Set(value As String)
            If CompareValues(_ContactUpdateTable.fldStateBoardNumber, value, setChanged:=True) Then
                _ContactUpdateTable.fldStateBoardNumber = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Non-nullable like ContactID and OfficeID, so a 0 sent to an empty column is stored and
    ''' counted as a change. IndustryDesc looks up whatever this getter returns.
    ''' </summary>
    Public Property IndustryID() As Integer
        Get
            Return nz(_ContactUpdateTable.fldIndustryID, 0)
        End Get
        Set(value As Integer)
            If CompareValues(_ContactUpdateTable.fldIndustryID, value) Then
                _ContactUpdateTable.fldIndustryID = value
            End If
        End Set
    End Property
    Public ReadOnly Property IndustryDesc As String
        Get
            ' Queries valTblIndustry on every read; for example, IndustryID 3 gives the criteria
            ' "fldIndustryID = 3".
            Return nz(DLookup("fldIndustry", "valTblIndustry", "fldIndustryID = " & IndustryID), "")
        End Get
    End Property
    ''' <summary>
    ''' The three product line IDs share one lookup table, valTblProductLines, and each has its own
    ''' Desc property built from its getter.
    ''' </summary>
    Public Property ProductLine1ID() As Integer?
        Get
            Return nz(_ContactUpdateTable.fldProductLine1ID, 0)
        End Get
        Set(value As Integer?)
            If Not _ContactUpdateTable.fldProductLine1ID.HasValue Then
                _ContactUpdateTable.fldProductLine1ID = value
                HasChanged = True
            Else
                If CompareValues(_ContactUpdateTable.fldProductLine1ID, value) Then
                    _ContactUpdateTable.fldProductLine1ID = value
                End If
            End If
        End Set
    End Property
    Public ReadOnly Property ProductLine1Desc As String
        Get
            Return nz(DLookup("fldProductLine", "valTblProductLines", "fldProductLineID = " & ProductLine1ID), "")
        End Get
    End Property
    Public Property ProductLine2ID() As Integer?
        Get
            Return nz(_ContactUpdateTable.fldProductLine2ID, 0)
        End Get
        Set(value As Integer?)
            If Not _ContactUpdateTable.fldProductLine2ID.HasValue Then
                _ContactUpdateTable.fldProductLine2ID = value
                HasChanged = True
            Else
                If CompareValues(_ContactUpdateTable.fldProductLine2ID, value) Then
                    _ContactUpdateTable.fldProductLine2ID = value
                End If
            End If
        End Set
    End Property
    Public ReadOnly Property ProductLine2Desc As String
        Get
            Return nz(DLookup("fldProductLine", "valTblProductLines", "fldProductLineID = " & ProductLine2ID), "")
        End Get
    End Property
    Public Property ProductLine3ID() As Integer?
        Get
            Return nz(_ContactUpdateTable.fldProductLine3ID, 0)
        End Get
        Set(value As Integer?)
            If Not _ContactUpdateTable.fldProductLine3ID.HasValue Then
                _ContactUpdateTable.fldProductLine3ID = value
                HasChanged = True
            Else
                If CompareValues(_ContactUpdateTable.fldProductLine3ID, value) Then
                    _ContactUpdateTable.fldProductLine3ID = value
                End If
            End If
        End Set
    End Property
    Public ReadOnly Property ProductLine3Desc As String
        Get
            Return nz(DLookup("fldProductLine", "valTblProductLines", "fldProductLineID = " & ProductLine3ID), "")
        End Get
    End Property
    Public Property CustServPhone() As String
        Get
            Return nz(_ContactUpdateTable.fldCustServPhone, String.Empty)
        End Get
        Set(value As String)
            If CompareValues(_ContactUpdateTable.fldCustServPhone, value, setChanged:=True) Then
                _ContactUpdateTable.fldCustServPhone = value
            End If
        End Set
    End Property
    Public Property TechSupportPhone() As String
        Get
            Return nz(_ContactUpdateTable.fldTechSupportPhone, String.Empty)
        End Get
        Set(value As String)
            If CompareValues(_ContactUpdateTable.fldTechSupportPhone, value, setChanged:=True) Then
                _ContactUpdateTable.fldTechSupportPhone = value
            End If
        End Set
    End Property
    Public Property ExtraPhone2() As String
        Get
            Return nz(_ContactUpdateTable.fldExtraPhone2, String.Empty)
        End Get
        Set(value As String)
            If CompareValues(_ContactUpdateTable.fldExtraPhone2, value, setChanged:=True) Then
                _ContactUpdateTable.fldExtraPhone2 = value
            End If
        End Set
    End Property
    Public Property ExtraPhone2Desc() As String
        Get
            Return nz(_ContactUpdateTable.fldExtraPhone2Desc, String.Empty)
        End Get
        Set(value As String)
            If CompareValues(_ContactUpdateTable.fldExtraPhone2Desc, value, setChanged:=True) Then
                _ContactUpdateTable.fldExtraPhone2Desc = value
            End If
        End Set
    End Property
    Public Property TaxRegionID() As Integer?
        Get
            Return nz(_ContactUpdateTable.fldTaxRegionID, 0)
        End Get
        Set(value As Integer?)
            If Not _ContactUpdateTable.fldTaxRegionID.HasValue Then
                _ContactUpdateTable.fldTaxRegionID = value
                HasChanged = True
            Else
                If CompareValues(_ContactUpdateTable.fldTaxRegionID, value) Then
                    _ContactUpdateTable.fldTaxRegionID = value
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Non-nullable, so it uses the same overload and trace as ContactID: (Nothing, 0) writes 0 and
    ''' raises HasChanged.
    ''' </summary>
    Public Property OfficeID() As Integer
        Get
            Return nz(_ContactUpdateTable.fldOfficeID, 0)
        End Get
        Set(value As Integer)
            If CompareValues(_ContactUpdateTable.fldOfficeID, value) Then
                _ContactUpdateTable.fldOfficeID = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Decides both whether a string setter may write and whether HasChanged is raised. No return
    ''' type is declared, so the Boolean comes back as Object and the callers' If converts it.
    ''' allowNullOrEmpty is never passed by any caller in this class. Traces: ("", "a") returns True
    ''' and sets the flag; ("a", "a") returns False; ("a", "") returns False and sets nothing.
    ''' </summary>
    Private Function CompareValues(val1 As String, val2 As String, Optional allowNullOrEmpty As Boolean = False, Optional setChanged As Boolean = True)
        ' A null or empty stored string makes any incoming value a change; otherwise the two
        ' strings are compared with <>.
        Dim changed As Boolean = If(val1.IsNullOrEmpty, True, val1 <> val2)
        ' The refusal is checked before the change test, so empty input never raises HasChanged,
        ' even when the stored value is empty too.
        If val2.IsNullOrEmpty AndAlso Not allowNullOrEmpty Then
            ' The new value is null or empty
            Return False
        ElseIf changed Then
            ' it is a change and is not restricted
            If setChanged Then HasChanged = True
        End If
        ' Return has changed even if restricted
        Return changed
    End Function
    ''' <summary>
    ''' Used by the non-nullable setters: an empty stored value always counts as a change, and
    ''' otherwise the two values are compared. Trace: (Nothing, 0) returns True; (5, 5) returns
    ''' False; (5, 6) returns True and sets HasChanged. Unlike the string version, it has no refusal
    ''' branch.
    ''' </summary>
    Private Function CompareValues(val1 As Integer?, val2 As Integer, Optional setChanged As Boolean = True)
        Dim i As Integer? = val1
        ' In the comparison branch i is not Nothing, so i = val2 yields a plain True or False.
        Dim changed As Boolean = If(val1 Is Nothing, True, Not (i = val2))
        If changed Then
            ' it is a change and is not restricted
            If setChanged Then HasChanged = True
        End If
        ' Return has changed even if restricted
        Return changed
    End Function
    ''' <summary>
    ''' Gives a three-state result for the nullable setters: Nothing when either side is Nothing,
    ''' otherwise whether they differ. HasChanged is raised only for a definite difference. Trace:
    ''' (5, Nothing) returns Nothing with no flag; (5, 5) returns False; (5, 8) returns True and
    ''' sets the flag.
    ''' </summary>
    Private Function CompareValues(val1 As Integer?, val2 As Integer?, Optional setChanged As Boolean = True)
        Dim i As Integer? = val1
        Dim j As Integer? = val2
        ' Or evaluates both tests. With either operand Nothing the result is Nothing rather than
        ' True, so a missing value is never reported as a change.
        Dim changed As Boolean? = If(i Is Nothing Or j Is Nothing, Nothing, Not (i = j))
        ' The Nothing case enters this block only to be filtered out by the inner test, so it
        ' never raises HasChanged.
        If changed = True OrElse changed Is Nothing Then
            If setChanged AndAlso changed IsNot Nothing Then
                HasChanged = True
            End If
        End If
        ' Return has changed even if restricted
        Return changed
    End Function


    ''' <summary>
    ''' Only records disposal in disposedValue. Nothing this object holds, the row included, is
    ''' released here, and later calls find the flag already set and have no other effect.
    ''' </summary>
    Protected Overrides Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
        End If
        Me.disposedValue = True
    End Sub


End Class
