' Saves a contact and its related alternate contacts and dependants through the shared data
' context `db`, then adds follow-up records, re-saves encrypted data, raises events and asks for
' portal updates. Save works in a fixed order: queue inserts for unsaved rows, submit, fill in the
' billing contact, add a contact-information row if there is none, write sensitive data, then
' raise events. The add and delete helpers change a contact's child collections. Save later
' persists new children, while deletes of stored rows are submitted at once. GetLimitedContacts
' pages a filtered query into lightweight objects, and SetupDefaults prepares a new contact.
Imports System.Data.SqlClient

Imports LinqLayer.Utility
Imports Newtonsoft
Imports OTPCrypto
Imports otCryptoProvider
Imports PortalService.ServiceModel.V11
Imports RestSharp

Partial Public Class ContactManager
  Inherits IRefreshableList(Of Contact)


#Region "Constructors"

#End Region

#Region "Methods"
  ''' <summary>
  ''' Raised near the end of Save, after a changed contact that is new or flagged NeedsSync has been
  ''' submitted again.
  ''' </summary>
  Public Event ContactSaved As ContactSavedEventHandler
  ''' <summary>
  ''' The two portal events are raised only from Save when PortalNeedsUpdated is set. Exceptions
  ''' thrown by their handlers are caught and logged there.
  ''' </summary>
  Public Event ContactNeedsPortalUpdate As ContactNeedsPortalUpdateEventHandler
  Public Event ContactNeedsPortal2Update As ContactNeedsPortal2UpdateEventHandler

  Public Overrides Sub Save(ByVal c As Contact)

    Dim AltContact As AltContact
    Dim Dependent As ContactDependant
    ' Captured before any submit, because a new contact gets its ContactID during SubmitChanges
    ' and a later zero test would no longer find it.
    Dim isNew As Boolean = (c.ContactID = 0)

    If c.ContactID = 0 Then
      ' A blank PrintAs on a new contact takes the full name, so "Jane Doe" prints as "Jane Doe"
      ' unless something else was entered.
      If c.PrintAs = "" Then

        c.PrintAs = c.FullName

      End If

      ' An account number is generated only when the option is on and the user left the field
      ' empty.
      If LinqLayer.Utility.AutoGenerateAccountNumber Then
        If c.AccountNumber = "" Then
          c.AccountNumber = CreateAccountNumber(c.FullName)
        End If
      End If

      ' Only queued here; the row receives its ContactID at the first SubmitChanges below.
      db.tblContacts.InsertOnSubmit(c.ContactTable)

      'create document management folder for the new contact
      If CreateFolders(c.CompanyID) = True Then
        ' An exception from folder creation is ignored, so the contact save still goes ahead.
        Try
          Utility.CreateDocManagementFolder(c)
        Catch ex As Exception
        End Try
      End If

    End If

    ' Save changes that were made to the AltContacts collection
    If c.AltContacts IsNot Nothing Then
      For Each AltContact In c.AltContacts
        With AltContact
          ' Only children with ID 0 are queued for insert; children that already have an ID are
          ' not touched in this loop.
          If .AltContactID = 0 Then

            ' For API requests, a supplied date is copied unless it equals Utility.NullDate or
            ' DateTime.MinValue, both read as "not supplied". Otherwise ModifiedDate is stamped
            ' with the current time only if the child changed.
            If .IsOTApiRequest Then
              If Not ._otApiCreatedDate.Equals(Utility.NullDate) AndAlso Not ._otApiCreatedDate.Equals(DateTime.MinValue) Then
                .CreatedDate = ._otApiCreatedDate
              End If
              If Not ._otApiModifedDate.Equals(Utility.NullDate) AndAlso Not ._otApiModifedDate.Equals(DateTime.MinValue) Then
                .ModifiedDate = ._otApiModifedDate
              End If
            ElseIf .HasChanged Then
              .ModifiedDate = DateTime.Now
            End If
            db.tblAltContacts.InsertOnSubmit(.AltContactTable)

          End If

        End With
      Next
    End If

    ' Save changes that were made to the Dependants collection
    If c.Dependants IsNot Nothing Then
      For Each Dependent In c.Dependants
        With Dependent
          ' Dependants use FamilyInfoID as their key and follow the same date rules as alternate
          ' contacts.
          If .FamilyInfoID = 0 Then

            If .IsOTApiRequest Then
              If Not ._otApiCreatedDate.Equals(Utility.NullDate) AndAlso Not ._otApiCreatedDate.Equals(DateTime.MinValue) Then
                .CreatedDate = ._otApiCreatedDate
              End If
              If Not ._otApiModifedDate.Equals(Utility.NullDate) AndAlso Not ._otApiModifedDate.Equals(DateTime.MinValue) Then
                .ModifiedDate = ._otApiModifedDate
              End If
            ElseIf .HasChanged Then
              .ModifiedDate = DateTime.Now
            End If
            db.tblFamilyInfos.InsertOnSubmit(.FamilyInfoTable)

          End If
        End With
      Next
    End If

    ' A failed submit is logged and passed on to the caller, so the rest of Save does not run.
    Try
      ' The same date rule applies to the contact itself before the first submit.
      If c.IsOTApiRequest Then
        If Not c._otApiCreatedDate.Equals(Utility.NullDate) AndAlso Not c._otApiCreatedDate.Equals(DateTime.MinValue) Then
          c.CreatedDate = c._otApiCreatedDate
        End If
        If Not c._otApiModifedDate.Equals(Utility.NullDate) AndAlso Not c._otApiModifedDate.Equals(DateTime.MinValue) Then
          c.ModifiedDate = c._otApiModifedDate
        End If
      ElseIf c.HasChanged Then
        c.ModifiedDate = DateTime.Now
      End If
      SubmitChanges(db)
      'for existing client, set the billing contact id 
      If c.BillingContactID = 0 Then
        c.BillingContactID = c.ContactID
        ' API dates are applied again before this submit and before every later one.
        If c.IsOTApiRequest Then
          If Not c._otApiCreatedDate.Equals(Utility.NullDate) AndAlso Not c._otApiCreatedDate.Equals(DateTime.MinValue) Then
            c.CreatedDate = c._otApiCreatedDate
          End If
          If Not c._otApiModifedDate.Equals(Utility.NullDate) AndAlso Not c._otApiModifedDate.Equals(DateTime.MinValue) Then
            c.ModifiedDate = c._otApiModifedDate
          End If
        End If
        SubmitChanges(db)
      End If


    Catch ex As Exception
      Utility.HandleExceptionXML(ex)
      Throw
    End Try

    Dim m As ContactInformation
    ' Each contact gets one ContactInformation row. It is created after the submits because it
    ' needs ContactID. Its TaxRegionID comes from the company defaults, or Nothing when the lookup
    ' is null.
    If c.ContactTable.ContactInformations.Count = 0 Then
      m = New ContactInformation
      m.ContactID = c.ContactID
      m.TaxRegionID = nz(DLookup("DefaultTaxRegionID", "tblMyCompanyInfo2", "fldCompanyID = " & c.CompanyID), Nothing)
      db.ContactInformations.InsertOnSubmit(m)
      SubmitChanges(db)


      ' Adding the row to the in-memory collection makes the Count test above find it on the next
      ' Save.
      c.ContactTable.ContactInformations.Add(m)
      c.InvoicePrintStaffSource = 1
      ' The main form-letter setting comes from company info and falls back to True when the
      ' lookup gives null.
      c.IncludeInFormLetters = nz(DLookup("IncludeInFormLettersMain", "tblMyCompanyInfo2", "fldCompanyID = " & c.CompanyID), True)
      If c.IsOTApiRequest Then
        If Not c._otApiCreatedDate.Equals(Utility.NullDate) AndAlso Not c._otApiCreatedDate.Equals(DateTime.MinValue) Then
          c.CreatedDate = c._otApiCreatedDate
        End If
        If Not c._otApiModifedDate.Equals(Utility.NullDate) AndAlso Not c._otApiModifedDate.Equals(DateTime.MinValue) Then
          c.ModifiedDate = c._otApiModifedDate
        End If
      End If
      SubmitChanges(db)
    End If

    ' Sensitive data is written only if it was accessed. It runs after the submits because it is
    ' keyed by the ID the database assigned.
    If c.SensitiveDataAccessed Then
      ' Has the sensitive data been modified or should it get resaved?
      SaveEncryptedData(c.ContactID, c.SensitiveData)
    End If

    If c.Dependants IsNot Nothing Then
      For Each Dependent In c.Dependants
        ' Each dependant's encrypted data is keyed by its FamilyInfoID, which a new dependant only
        ' has after the submits above.
        If Dependent.SensitiveDataAccessed Then
          ' Has the sensitive data been modified or should it get resaved?
          ContactDependant.SaveEncryptedData(Dependent.FamilyInfoID, Dependent.SensitiveData)
        End If
      Next
    End If

    ' Trigger a refresh event if the obj was changed or if a property changed since the last read
    If c.HasChanged Then
      ' `c.IsNew` is a property of the contact and is separate from the local `isNew` captured at
      ' the start.
      If c.IsNew Then
        RaiseAdded(c)
      Else
        RaiseAppropriateSaveEvent(c)
      End If

      ' LacerteAttemptedSyncDate takes ModifiedDate, and the contact is submitted again.
      ' ContactSaved then reports Add for a contact that was new on entry and Edit otherwise.
      If (c.NeedsSync OrElse isNew) Then
        c.LacerteAttemptedSyncDate = c.ModifiedDate
        If (c.IsOTApiRequest) Then
          If Not c._otApiCreatedDate.Equals(Utility.NullDate) AndAlso Not c._otApiCreatedDate.Equals(DateTime.MinValue) Then
            c.CreatedDate = c._otApiCreatedDate
          End If
          If Not c._otApiModifedDate.Equals(Utility.NullDate) AndAlso Not c._otApiModifedDate.Equals(DateTime.MinValue) Then
            c.ModifiedDate = c._otApiModifedDate
          End If
        End If
        SubmitChanges(db)
        RaiseEvent ContactSaved(c, If(isNew, EditType.Add, EditType.Edit))
      End If

      c.RefreshInternalDB()
    End If
    ' Both flags are cleared whether or not anything changed, so the next Save starts clean.
    c.HasChanged = False
    c.NeedsSync = False

    If c.PortalNeedsUpdated Then
      ' The flag is cleared before the event is raised, so it stays cleared even if a handler
      ' throws.
      c.PortalNeedsUpdated = False
      ' The first portal is used when the contact has a portal user, a non-empty email and Portal2
      ' is off. Otherwise, any contact with a TaxEntityID above zero is sent to the Portal2 event,
      ' including portal users when Portal2 is on.
      If c.PortalUserID > 0 AndAlso c.EmailAddress > "" AndAlso Not MyCompany.Cache.MyCompany2.Portal2Enabled Then

        Try
          RaiseEvent ContactNeedsPortalUpdate(c)
        Catch ex As Exception
          ' A message box appears only when the UI is enabled; the error is logged in every case.
          If Not DisableUI Then
            MsgBox(ex.Message, MsgBoxStyle.Critical, "Failed to update the client's name on the portal")
          End If
          Utility.HandleExceptionXML(ex)
        End Try
      ElseIf c.TaxEntityID > 0 Then

        Try
          RaiseEvent ContactNeedsPortal2Update(c)
        Catch ex As Exception
          If Not DisableUI Then
            MsgBox(ex.Message, MsgBoxStyle.Critical, "Failed to update the client's information on the firmportal")
          End If
          Utility.HandleExceptionXML(ex)
        End Try
      End If

    End If
  End Sub

  ''' <summary>
  ''' The contact gets defaults and joins the list, but it keeps ContactID 0 until Save inserts it.
  ''' </summary>
  Private Function CreateNew() As Contact
    Dim c As Contact = New Contact
    SetupDefaults(c)
    Add(c)
    Return c
  End Function

#Region "Limited Contacts"

  ''' <summary>
  ''' `sqlWhere` is added verbatim after the join, so it must be a whole clause such as "WHERE ..."
  ''' using the aliases c and ci. A distinct count sets how many contacts to collect.
  ''' </summary>
  Public Shared Function GetLimitedContacts(sqlWhere As String) As List(Of LimitedContactObject)
    Dim ls As New List(Of LimitedContactObject)
    Dim i As Integer = 0
    Dim cnt As Integer = 0
    Dim str As String


    Integer.TryParse(RunScalar(String.Format("SELECT COUNT(DISTINCT c.fldContactID) FROM tblContacts c join  ContactInformation as ci on c.fldContactID = ci.ContactID {0}", sqlWhere)), cnt)
    ' Rows are read 1000 at a time, ordered by company name. OFFSET is `i`, the number of distinct
    ' contacts already added. A count of zero returns an empty list.
    While i < cnt
      str = String.Format("SELECT fldContactID, fldCompanyName, TaxEntityID, fldCompanyID, fldAccountNumber, fldEmailAddress, fldAutoreminderTextSetting, fldAllowAutoreminderEmails, fldContactTypeID, fldEntityTypeID, fldProfessionID, fldAssignedEmpID FROM tblContacts c join  ContactInformation as ci on c.fldContactID = ci.ContactID {0} ORDER BY fldCompanyName ASC OFFSET {1} ROWS FETCH NEXT 1000 ROWS ONLY", sqlWhere, i)

      Dim res As DataTable = Nothing

      res = nz(DTable(str), Nothing)
      If res IsNot Nothing Then
        For Each dr As DataRow In res.Rows
          ' `nz` turns a null column into the default given, such as 0, an empty string or False.
          Dim cid As Integer = nz(dr("fldContactID"), 0)
          Dim cname As String = nz(dr("fldCompanyName"), String.Empty)
          Dim teid As Integer = nz(dr("TaxEntityID"), 0)
          Dim coid As Integer = nz(dr("fldCompanyID"), 0)
          Dim caccnum As String = nz(dr("fldAccountNumber"), String.Empty)
          Dim cemail As String = ParseEmail(nz(dr("fldEmailAddress"), String.Empty))
          Dim cautoremtext As Boolean = nz(dr("fldAutoreminderTextSetting"), False)
          Dim callowar As Boolean = nz(dr("fldAllowAutoreminderEmails"), False)
          Dim ctypeid As Integer = nz(dr("fldContactTypeID"), 0)
          Dim centityid As Integer = nz(dr("fldEntityTypeID"), 0)
          Dim cprofid As Integer = nz(dr("fldProfessionID"), 0)
          Dim cmngr As Integer = nz(dr("fldAssignedEmpID"), 0)
          ' The join can return one contact more than once. Repeats are skipped with a linear scan
          ' and do not advance `i`.
          If Not ls.Any(Function(x) x.LimitedContactID = cid) Then
            ls.Add(New LimitedContactObject With {.LimitedContactID = cid,
                           .LimitedContactCompanyName = cname,
                           .LimitedContactTaxEntityID = teid,
                           .LimitedContactOfficeID = coid,
                           .LimitedContactAccountNumber = caccnum,
                           .LimitedContactEmailAddress = cemail,
                           .LimitedContactAutoReminderTextSettings = cautoremtext,
                           .LimitedContactAllowAutoReminderEmails = callowar,
                           .LimitedContactContactTypeID = ctypeid,
                           .LimitedContactEntityTypeID = centityid,
                           .LimitedContactProfessionID = cprofid,
                           .LimitedContactAccountManagerID = cmngr})
            i = i + 1
          End If

        Next
      End If
    End While

    Return ls
  End Function

#End Region


  Public Shared Sub SetupDefaults(ByVal c As Contact)
    ' IsCreating is true only while the defaults are being set.
    c.IsCreating = True
    ' Every invoice setting source starts as Preference.
    c.InvoiceBalanceDueDescSource = InvoiceSettingSource.Preference
    c.InvoiceBillingAddressSource = InvoiceSettingSource.Preference
    c.InvoiceClosingSource = InvoiceSettingSource.Preference
    c.InvoiceDefaultEmailSource = InvoiceSettingSource.Preference
    c.InvoiceDefaultIncludeExpenseNotesSource = InvoiceSettingSource.Preference
    c.InvoiceDiscountDescSource = InvoiceSettingSource.Preference
    c.InvoiceHeaderSource = InvoiceSettingSource.Preference
    c.InvoiceIncludeExpenseSource = InvoiceSettingSource.Preference
    c.InvoiceInlineExpensesSource = InvoiceSettingSource.Preference
    c.InvoiceLongWorkCodesSource = InvoiceSettingSource.Preference
    c.InvoicePaymentDescSource = InvoiceSettingSource.Preference
    c.InvoicePrevBalanceDescSource = InvoiceSettingSource.Preference
    c.InvoicePrintAgingSource = InvoiceSettingSource.Preference
    c.InvoicePrintAmountsSource = InvoiceSettingSource.Preference
    c.InvoicePrintColumnsSource = InvoiceSettingSource.Preference
    c.InvoicePrintHoursSource = InvoiceSettingSource.Preference
    c.InvoicePrintInvoiceNumberSource = InvoiceSettingSource.Preference
    c.InvoicePrintPrevBalancePaymentSource = InvoiceSettingSource.Preference
    c.InvoicePrintRatesSource = InvoiceSettingSource.Preference
    c.InvoicePrintTimeCardNotesSource = InvoiceSettingSource.Preference
    c.InvoicePrintWorkCodesSource = InvoiceSettingSource.Preference
    c.InvoiceShowSubtotalSource = InvoiceSettingSource.Preference
    c.InvoiceToBePrintedSource = InvoiceSettingSource.Preference
    c.InvoiceTotalLineDescExpSource = InvoiceSettingSource.Preference
    c.InvoiceTotalLineDescSource = InvoiceSettingSource.Preference
    c.InvoiceTypeSource = InvoiceSettingSource.Preference
    c.InvoiceUseClosingSource = InvoiceSettingSource.Preference
    c.InvoiceUseHeaderSource = InvoiceSettingSource.Preference
    c.InvoiceUseLetterheadGraphicSource = InvoiceSettingSource.Preference
    c.InvoiceUseLetterheadSource = InvoiceSettingSource.Preference
    c.InvoiceZeroAmountDescSource = InvoiceSettingSource.Preference

    ' The company is the current employee's company; the contact starts as type 1, current and
    ' with the default fiscal-year ending.
    c.CompanyID = GetEmployeeCompanyID(GetEmployeeID)
    c.ContactTypeID = 1
    c.FYEnding = Default_FYEnding
    c.IncludeInFormLetters = MyCompany.Cache.MyCompany2.IncludeInFormLettersMain
    c.Current = True
    c.IsCreating = False
  End Sub

  ' Add an additional contact item for the given contact
  Public Function AddAltContact(ByVal parent As Contact) As AltContact
    ' The parent's ContactID is copied, which is 0 for an unsaved parent. The alternate
    ' form-letter setting defaults to False when the lookup is null.
    Dim NewAlt As AltContact = New AltContact
    NewAlt.ContactID = parent.ContactID

    NewAlt.IncludeInFormLetters = nz(DLookup("IncludeInFormLettersAlt", "tblMyCompanyInfo2", "fldCompanyID = " & parent.CompanyID), False)
    ' Inserted at index 0, so the newest entry comes first. Marking the parent changed lets Save
    ' pick it up, and nothing is written until Save runs.
    parent.AltContacts.Insert(0, NewAlt)
    parent.HasChanged = True
    Return NewAlt
  End Function

  ' Add an additional dependent item for the given contact
  Public Function AddDependent(ByVal parent As Contact) As ContactDependant
    Dim NewDependent As ContactDependant = New ContactDependant

    ' The parent's DependentNameChanged handler receives name changes from the new dependant.
    AddHandler NewDependent.NameChanged, AddressOf parent.DependentNameChanged

    NewDependent.ContactID = parent.ContactID
    NewDependent.IncludeInFormLetters = nz(DLookup("IncludeInFormLettersAlt", "tblMyCompanyInfo2", "fldCompanyID = " & parent.CompanyID), False)
    parent.Dependants.Insert(0, NewDependent)
    parent.HasChanged = True
    Return NewDependent
  End Function

  Public Sub DeleteAltContact(ByVal parent As Contact, ByVal alt As AltContact)
    ' If this contact is in the collection, then remove it
    parent.AltContacts.Remove(alt)
    ' An unsaved alternate contact is only removed from the collection, while a stored one is
    ' deleted and submitted at once.
    If alt.AltContactID <> 0 Then
      db.tblAltContacts.DeleteOnSubmit(alt.AltContactTable)
      ' Submit the changes to the database.
      SubmitChanges(db)
    End If
  End Sub

  Public Sub DeleteDependent(ByVal parent As Contact, ByVal dependent As ContactDependant)
    ' If this contact is in the collection, then remove it
    If dependent.FamilyInfoID > 0 Then
      db.tblFamilyInfos.DeleteOnSubmit(dependent.FamilyInfoTable)
    End If
    parent.Dependants.Remove(dependent)
    ' Submit the changes to the database.
    SubmitChanges(db)

  End Sub

#End Region
End Class
