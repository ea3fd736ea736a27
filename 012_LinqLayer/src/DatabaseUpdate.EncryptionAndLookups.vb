' Holds one-off database maintenance routines for DatabaseUpdate, each marked with the
' CustomFunction attribute and run on its own. The largest moves a contact's sensitive values out
' of plain tblContacts columns into an encrypted store. It does this contact by contact, first for
' the list built with isEmployee True and then for the one built with False, saving each group of
' values before nulling its columns. The other routines are single SQL batches sent through
' Utility.RunSQL: one widens a column, one defaults null note rights, one rebuilds the tax region
' table and one prefixes file name merge fields. No routine calls another; they share only the
' database.
Imports System.Data.SqlClient

Partial Public Class DatabaseUpdate
    Implements IDisposable

#Region "Methods"

#Region "Update"
    ''' <summary>
    ''' Walks two contact lists in turn and, for each contact that has no encrypted elements yet,
    ''' copies every sensitive value into its SensitiveData, saves that through
    ''' ContactManager.SaveEncryptedData and then blanks or nulls the source. Dependants of each
    ''' contact are handled the same way and saved through ContactDependant.SaveEncryptedData.
    ''' Progress is shown per contact and hidden once both lists are done.
    ''' </summary>
    <CustomFunction(IsVisible:=True, IsCustomFunction:=True)>
    Public Sub EncryptSensitiveFields()
        ' Sensitive data no longer stored in columns in the table.
        ' They now use the SensitiveData column to store all information in the database encrypted.
        Utility.DisplayProgress("Loading Contact Data. Please Wait...", 100, 0, True, True)
        ' Set from the list's Count before the inner loop drains it, so the progress bar keeps the
        ' starting size as its maximum while items are removed.
        Dim total As Integer
        ' Pass 1 builds the employee list and pass 2 the non-employee list, so the outer loop runs
        ' exactly twice.
        Dim Dimension As Integer = 1

        Do While Dimension <= 2
            ' Restarts for each pass, so progress for each list counts from 1 up to that list's
            ' own total.
            Dim index As Integer = 0
            Dim isEmployee = (Dimension = 1)
            ' The manager is disposed at the end of each pass, before the next list is built.
            Using contacts As New ContactManager(isEmployee, -1)
                ' Example: a list of 40 contacts gives total 40, and index climbs from 1 to 40 as
                ' the list empties.
                total = contacts.Count
                ' Drains the list rather than enumerating it: each turn takes First and removes it
                ' further down, so the loop ends only because every turn shrinks Count by one.
                Do While contacts.Count > 0
                    index += 1
                    Using contact = contacts.First
                        ' Index is raised before this call, so the first contact reports 1 of
                        ' total, not 0.
                        Utility.DisplayProgress(String.Format("Encrypting fields: '{0}'", contact.FullName), total, index, True, True)
                        ' A contact whose SensitiveData already has elements is skipped, so a
                        ' second run leaves moved contacts alone instead of reading columns that
                        ' are already null or empty.
                        If contact.SensitiveData.Elements.Count = 0 Then
                            ' The Try covers one contact; a failure stops only that contact's
                            ' remaining groups, and groups saved and cleared before it stay that
                            ' way because nothing is rolled back.
                            Try
                                ' SSN and FEIN
                                contact.SocialSecurityNum = contact.ContactTable.fldSocialSecurityNum
                                ' These four values come from the loaded ContactTable row in
                                ' memory, not from DLookup, and are blanked on that row object
                                ' rather than nulled by SQL like the later groups.
                                contact.FEIN = contact.ContactTable.fldFEIN
                                contact.StateID = contact.ContactTable.fldStateID
                                contact.StateBoardNumber = contact.ContactTable.fldStateBoardNumber
                                contact.ContactTable.fldSocialSecurityNum = String.Empty
                                contact.ContactTable.fldFEIN = String.Empty
                                contact.ContactTable.fldStateID = String.Empty
                                contact.ContactTable.fldStateBoardNumber = String.Empty

                                ' Financial Info
                                contact.ContactIncome = Utility.nz(Utility.DLookup("fldContactIncome", "tblContacts", "fldContactID = @p0", New SqlParameter("@p0", contact.Identity)), 0)
                                ' Each value is read with its own DLookup keyed on
                                ' contact.Identity; nz substitutes the default when the column is
                                ' null, so a null fldContactJointIncome becomes 0.
                                contact.ContactJointIncome = Utility.nz(Utility.DLookup("fldContactJointIncome", "tblContacts", "fldContactID = @p0", New SqlParameter("@p0", contact.Identity)), 0)
                                contact.ContactLifeInsurance = Utility.nz(Utility.DLookup("fldContactLifeInsurance", "tblContacts", "fldContactID = @p0", New SqlParameter("@p0", contact.Identity)), 0)
                                contact.ContactLiquidAssets = Utility.nz(Utility.DLookup("fldContactLiquidAssets", "tblContacts", "fldContactID = @p0", New SqlParameter("@p0", contact.Identity)), 0)
                                contact.ContactNetWorth = Utility.nz(Utility.DLookup("fldContactNetWorth", "tblContacts", "fldContactID = @p0", New SqlParameter("@p0", contact.Identity)), 0)
                                ' The objective falls back to String.Empty, unlike the numeric
                                ' financial values around it, which fall back to 0.
                                contact.ContactObjective = Utility.nz(Utility.DLookup("fldContactObjective", "tblContacts", "fldContactID = @p0", New SqlParameter("@p0", contact.Identity)), String.Empty)
                                contact.ContactSpouseIncome = Utility.nz(Utility.DLookup("fldContactSpouseIncome", "tblContacts", "fldContactID = @p0", New SqlParameter("@p0", contact.Identity)), 0)
                                contact.ContactSpouseTaxBracket = Utility.nz(Utility.DLookup("fldContactSpouseTaxBracket", "tblContacts", "fldContactID = @p0", New SqlParameter("@p0", contact.Identity)), 0)
                                contact.ContactTaxBracket = Utility.nz(Utility.DLookup("fldContactTaxBracket", "tblContacts", "fldContactID = @p0", New SqlParameter("@p0", contact.Identity)), 0)
                                ' The encrypted data is saved before each group's plain columns are
                                ' cleared, so a failure part way loses no cleared value.
                                ContactManager.SaveEncryptedData(contact.ContactID, contact.SensitiveData)
                                ' clear fields from the database
                                Utility.RunSQL("UPDATE tblContacts SET fldContactIncome = null WHERE fldContactID = @p0", New SqlParameter("@p0", contact.Identity))
                                ' Each column is nulled by its own UPDATE, so the nine statements
                                ' for this group run separately, one after another.
                                Utility.RunSQL("UPDATE tblContacts SET fldContactJointIncome = null WHERE fldContactID = @p0", New SqlParameter("@p0", contact.Identity))
                                Utility.RunSQL("UPDATE tblContacts SET fldContactLifeInsurance = null WHERE fldContactID = @p0", New SqlParameter("@p0", contact.Identity))
                                Utility.RunSQL("UPDATE tblContacts SET fldContactLiquidAssets = null WHERE fldContactID = @p0", New SqlParameter("@p0", contact.Identity))
                                Utility.RunSQL("UPDATE tblContacts SET fldContactNetWorth = null WHERE fldContactID = @p0", New SqlParameter("@p0", contact.Identity))
                                Utility.RunSQL("UPDATE tblContacts SET fldContactObjective = null WHERE fldContactID = @p0", New SqlParameter("@p0", contact.Identity))
                                Utility.RunSQL("UPDATE tblContacts SET fldContactSpouseIncome = null WHERE fldContactID = @p0", New SqlParameter("@p0", contact.Identity))
                                Utility.RunSQL("UPDATE tblContacts SET fldContactSpouseTaxBracket = null WHERE fldContactID = @p0", New SqlParameter("@p0", contact.Identity))
                                Utility.RunSQL("UPDATE tblContacts SET fldContactTaxBracket = null WHERE fldContactID = @p0", New SqlParameter("@p0", contact.Identity))

                                ' Work Info
                                contact.ContactEmployer = Utility.nz(Utility.DLookup("fldContactEmployer", "tblContacts", "fldContactID = @p0", New SqlParameter("@p0", contact.Identity)), String.Empty)
                                ' Work values follow the same pattern: read all of them, save,
                                ' then null the columns.
                                contact.ContactExperience = Utility.nz(Utility.DLookup("fldContactExperience", "tblContacts", "fldContactID = @p0", New SqlParameter("@p0", contact.Identity)), String.Empty)
                                contact.ContactWorkAddress = Utility.nz(Utility.DLookup("fldContactWorkAddress", "tblContacts", "fldContactID = @p0", New SqlParameter("@p0", contact.Identity)), String.Empty)
                                contact.ContactWorkCity = Utility.nz(Utility.DLookup("fldContactWorkCity", "tblContacts", "fldContactID = @p0", New SqlParameter("@p0", contact.Identity)), String.Empty)
                                ' State ID and zip code fall back to 0, while the text work fields
                                ' fall back to String.Empty.
                                contact.ContactWorkStateID = Utility.nz(Utility.DLookup("fldContactWorkStateID", "tblContacts", "fldContactID = @p0", New SqlParameter("@p0", contact.Identity)), 0)
                                contact.ContactWorkSuite = Utility.nz(Utility.DLookup("fldContactWorkSuite", "tblContacts", "fldContactID = @p0", New SqlParameter("@p0", contact.Identity)), String.Empty)
                                contact.ContactWorkZipCode = Utility.nz(Utility.DLookup("fldContactWorkZipCode", "tblContacts", "fldContactID = @p0", New SqlParameter("@p0", contact.Identity)), 0)
                                ' Saves the same contact.SensitiveData object again now that the
                                ' work values are set, before any work column is nulled.
                                ContactManager.SaveEncryptedData(contact.ContactID, contact.SensitiveData)
                                ' clear fields
                                Utility.RunSQL("UPDATE tblContacts SET fldContactEmployer = null WHERE fldContactID = @p0", New SqlParameter("@p0", contact.Identity))
                                ' Nulls the remaining work columns one at a time, as in the
                                ' financial group.
                                Utility.RunSQL("UPDATE tblContacts SET fldContactExperience = null WHERE fldContactID = @p0", New SqlParameter("@p0", contact.Identity))
                                Utility.RunSQL("UPDATE tblContacts SET fldContactWorkAddress = null WHERE fldContactID = @p0", New SqlParameter("@p0", contact.Identity))
                                Utility.RunSQL("UPDATE tblContacts SET fldContactWorkCity = null WHERE fldContactID = @p0", New SqlParameter("@p0", contact.Identity))
                                Utility.RunSQL("UPDATE tblContacts SET fldContactWorkStateID = null WHERE fldContactID = @p0", New SqlParameter("@p0", contact.Identity))
                                Utility.RunSQL("UPDATE tblContacts SET fldContactWorkSuite = null WHERE fldContactID = @p0", New SqlParameter("@p0", contact.Identity))
                                Utility.RunSQL("UPDATE tblContacts SET fldContactWorkZipCode = null WHERE fldContactID = @p0", New SqlParameter("@p0", contact.Identity))

                                ' Bank Info
                                contact.ContactBankAddress = Utility.nz(Utility.DLookup("fldContactBankAddress", "tblContacts", "fldContactID = @p0", New SqlParameter("@p0", contact.Identity)), String.Empty)
                                ' Bank values are read with the same per-column DLookup, keyed on
                                ' contact.Identity.
                                contact.ContactBankBranch = Utility.nz(Utility.DLookup("fldContactBankBranch", "tblContacts", "fldContactID = @p0", New SqlParameter("@p0", contact.Identity)), String.Empty)
                                contact.ContactBankCity = Utility.nz(Utility.DLookup("fldContactBankCity", "tblContacts", "fldContactID = @p0", New SqlParameter("@p0", contact.Identity)), String.Empty)
                                contact.ContactBankExt = Utility.nz(Utility.DLookup("fldContactBankExt", "tblContacts", "fldContactID = @p0", New SqlParameter("@p0", contact.Identity)), String.Empty)
                                contact.ContactBankFax = Utility.nz(Utility.DLookup("fldContactBankFax", "tblContacts", "fldContactID = @p0", New SqlParameter("@p0", contact.Identity)), String.Empty)
                                contact.ContactBankName = Utility.nz(Utility.DLookup("fldContactBankName", "tblContacts", "fldContactID = @p0", New SqlParameter("@p0", contact.Identity)), String.Empty)
                                contact.ContactBankPhone = Utility.nz(Utility.DLookup("fldContactBankPhone", "tblContacts", "fldContactID = @p0", New SqlParameter("@p0", contact.Identity)), String.Empty)
                                ' Bank state ID and zip code fall back to 0; the other bank fields
                                ' fall back to String.Empty.
                                contact.ContactBankStateID = Utility.nz(Utility.DLookup("fldContactBankStateID", "tblContacts", "fldContactID = @p0", New SqlParameter("@p0", contact.Identity)), 0)
                                contact.ContactBankZipCode = Utility.nz(Utility.DLookup("fldContactBankZipCode", "tblContacts", "fldContactID = @p0", New SqlParameter("@p0", contact.Identity)), 0)
                                ' Bank values are saved before the nine bank columns are nulled
                                ' below.
                                ContactManager.SaveEncryptedData(contact.ContactID, contact.SensitiveData)
                                ' clear fields
                                Utility.RunSQL("UPDATE tblContacts SET fldContactBankAddress = null WHERE fldContactID = @p0", New SqlParameter("@p0", contact.Identity))
                                Utility.RunSQL("UPDATE tblContacts SET fldContactBankBranch = null WHERE fldContactID = @p0", New SqlParameter("@p0", contact.Identity))
                                Utility.RunSQL("UPDATE tblContacts SET fldContactBankCity = null WHERE fldContactID = @p0", New SqlParameter("@p0", contact.Identity))
                                Utility.RunSQL("UPDATE tblContacts SET fldContactBankExt = null WHERE fldContactID = @p0", New SqlParameter("@p0", contact.Identity))
                                Utility.RunSQL("UPDATE tblContacts SET fldContactBankFax = null WHERE fldContactID = @p0", New SqlParameter("@p0", contact.Identity))
                                Utility.RunSQL("UPDATE tblContacts SET fldContactBankName = null WHERE fldContactID = @p0", New SqlParameter("@p0", contact.Identity))
                                Utility.RunSQL("UPDATE tblContacts SET fldContactBankPhone = null WHERE fldContactID = @p0", New SqlParameter("@p0", contact.Identity))
                                Utility.RunSQL("UPDATE tblContacts SET fldContactBankStateID = null WHERE fldContactID = @p0", New SqlParameter("@p0", contact.Identity))
                                Utility.RunSQL("UPDATE tblContacts SET fldContactBankZipCode = null WHERE fldContactID = @p0", New SqlParameter("@p0", contact.Identity))

                                ' Identification Info
                                contact.DriverLicense = Utility.nz(Utility.DLookup("fldDriverLicense", "tblContacts", "fldContactID = @p0", New SqlParameter("@p0", contact.Identity)), String.Empty)
                                ' Date columns fall back to Nothing rather than 0 or String.Empty,
                                ' so a null expiry date yields the property type's default value.
                                contact.DriverLicenseExpDate = Utility.nz(Utility.DLookup("fldDriverLicenseExpDate", "tblContacts", "fldContactID = @p0", New SqlParameter("@p0", contact.Identity)), Nothing)
                                contact.DriverLicenseIssueDate = Utility.nz(Utility.DLookup("fldDriverLicenseIssueDate", "tblContacts", "fldContactID = @p0", New SqlParameter("@p0", contact.Identity)), Nothing)
                                contact.DriverLicenseIssuingEntity = Utility.nz(Utility.DLookup("fldDriverLicenseIssuingEntity", "tblContacts", "fldContactID = @p0", New SqlParameter("@p0", contact.Identity)), String.Empty)
                                ' Driver licence values are saved before their four columns are
                                ' nulled.
                                ContactManager.SaveEncryptedData(contact.ContactID, contact.SensitiveData)
                                ' clear fields
                                Utility.RunSQL("UPDATE tblContacts SET fldDriverLicense = null WHERE fldContactID = @p0", New SqlParameter("@p0", contact.Identity))
                                Utility.RunSQL("UPDATE tblContacts SET fldDriverLicenseExpDate = null WHERE fldContactID = @p0", New SqlParameter("@p0", contact.Identity))
                                Utility.RunSQL("UPDATE tblContacts SET fldDriverLicenseIssueDate = null WHERE fldContactID = @p0", New SqlParameter("@p0", contact.Identity))
                                Utility.RunSQL("UPDATE tblContacts SET fldDriverLicenseIssuingEntity = null WHERE fldContactID = @p0", New SqlParameter("@p0", contact.Identity))

                                ' Green card values use the same read, save and null sequence as
                                ' the driver licence group above.
                                contact.GreenCard = Utility.nz(Utility.DLookup("fldGreenCard", "tblContacts", "fldContactID = @p0", New SqlParameter("@p0", contact.Identity)), String.Empty)
                                contact.GreenCardExpDate = Utility.nz(Utility.DLookup("fldGreenCardExpDate", "tblContacts", "fldContactID = @p0", New SqlParameter("@p0", contact.Identity)), Nothing)
                                contact.GreenCardIssueDate = Utility.nz(Utility.DLookup("fldGreenCardIssueDate", "tblContacts", "fldContactID = @p0", New SqlParameter("@p0", contact.Identity)), Nothing)
                                contact.GreenCardIssuingEntity = Utility.nz(Utility.DLookup("fldGreenCardIssuingEntity", "tblContacts", "fldContactID = @p0", New SqlParameter("@p0", contact.Identity)), String.Empty)
                                ' Saves the green card values before their columns are cleared.
                                ContactManager.SaveEncryptedData(contact.ContactID, contact.SensitiveData)
                                ' clear fields
                                Utility.RunSQL("UPDATE tblContacts SET fldGreenCard = null WHERE fldContactID = @p0", New SqlParameter("@p0", contact.Identity))
                                Utility.RunSQL("UPDATE tblContacts SET fldGreenCardExpDate = null WHERE fldContactID = @p0", New SqlParameter("@p0", contact.Identity))
                                Utility.RunSQL("UPDATE tblContacts SET fldGreenCardIssueDate = null WHERE fldContactID = @p0", New SqlParameter("@p0", contact.Identity))
                                Utility.RunSQL("UPDATE tblContacts SET fldGreenCardIssuingEntity = null WHERE fldContactID = @p0", New SqlParameter("@p0", contact.Identity))

                                ' Passport values are the last contact group; after this save and
                                ' clear, the contact's plain identification columns are all null.
                                contact.Passport = Utility.nz(Utility.DLookup("fldPassport", "tblContacts", "fldContactID = @p0", New SqlParameter("@p0", contact.Identity)), String.Empty)
                                contact.PassportExpDate = Utility.nz(Utility.DLookup("fldPassportExpDate", "tblContacts", "fldContactID = @p0", New SqlParameter("@p0", contact.Identity)), Nothing)
                                contact.PassportIssueDate = Utility.nz(Utility.DLookup("fldPassportIssueDate", "tblContacts", "fldContactID = @p0", New SqlParameter("@p0", contact.Identity)), Nothing)
                                contact.PassportIssuingEntity = Utility.nz(Utility.DLookup("fldPassportIssuingEntity", "tblContacts", "fldContactID = @p0", New SqlParameter("@p0", contact.Identity)), String.Empty)
                                ContactManager.SaveEncryptedData(contact.ContactID, contact.SensitiveData)
                                ' clear fields
                                Utility.RunSQL("UPDATE tblContacts SET fldPassport = null WHERE fldContactID = @p0", New SqlParameter("@p0", contact.Identity))
                                Utility.RunSQL("UPDATE tblContacts SET fldPassportExpDate = null WHERE fldContactID = @p0", New SqlParameter("@p0", contact.Identity))
                                Utility.RunSQL("UPDATE tblContacts SET fldPassportIssueDate = null WHERE fldContactID = @p0", New SqlParameter("@p0", contact.Identity))
                                Utility.RunSQL("UPDATE tblContacts SET fldPassportIssuingEntity = null WHERE fldContactID = @p0", New SqlParameter("@p0", contact.Identity))

                                ' Dependants are saved separately, each with its own FamilyInfoID.

                                ' Dependants
                                For Each dependant In contact.Dependants
                                    'assign values
                                    dependant.SSN = dependant.FamilyInfoTable.fldSocialSecurityNum

                                    'clear values
                                    dependant.FamilyInfoTable.fldSocialSecurityNum = String.Empty

                                    'assign values
                                    dependant.Passport = dependant.FamilyInfoTable.fldPassport
                                    ' Dependant values come from each dependant's FamilyInfoTable
                                    ' row in memory, not from DLookup, and are blanked on that row
                                    ' rather than by SQL.
                                    dependant.PassportExpiration = dependant.FamilyInfoTable.fldPassportExpDate
                                    dependant.PassportIssueDate = dependant.FamilyInfoTable.fldPassportIssueDate
                                    dependant.PassportIssuingEntity = dependant.FamilyInfoTable.fldPassportIssuingEntity

                                    'clear values
                                    dependant.FamilyInfoTable.fldPassport = String.Empty
                                    ' Dates on the row are reset to Nothing and text fields to
                                    ' String.Empty, matching how the contact's own date and text
                                    ' columns are defaulted.
                                    dependant.FamilyInfoTable.fldPassportExpDate = Nothing
                                    dependant.FamilyInfoTable.fldPassportIssueDate = Nothing
                                    dependant.FamilyInfoTable.fldPassportIssuingEntity =
                                        String.Empty

                                    'assign values
                                    dependant.GreenCard = dependant.FamilyInfoTable.fldGreenCard
                                    ' Green card fields are copied before being cleared, the same
                                    ' copy-then-clear order used for the passport above.
                                    dependant.GreenCardExpiration =
                                        dependant.FamilyInfoTable.fldGreenCardExpDate
                                    dependant.GreenCardIssueDate =
                                        dependant.FamilyInfoTable.fldGreenCardIssueDate
                                    dependant.GreenCardIssuingEntity =
                                        dependant.FamilyInfoTable.fldGreenCardIssuingEntity

                                    'clear values
                                    dependant.FamilyInfoTable.fldGreenCard = String.Empty
                                    dependant.FamilyInfoTable.fldGreenCardExpDate = Nothing
                                    dependant.FamilyInfoTable.fldGreenCardIssueDate = Nothing
                                    dependant.FamilyInfoTable.fldGreenCardIssuingEntity =
                                        String.Empty

                                    'assign values
                                    dependant.DriversLicense = dependant.FamilyInfoTable.fldDriverLicense
                                    ' Driver licence fields are the last dependant group copied;
                                    ' the encrypted save for the dependant happens only after all
                                    ' three groups are moved.
                                    dependant.DriversLicenseExpiration =
                                        dependant.FamilyInfoTable.fldDriverLicenseExpDate
                                    dependant.DriversLicenseIssueDate =
                                        dependant.FamilyInfoTable.fldDriverLicenseIssueDate
                                    dependant.DriversLicenseIssuingEntity =
                                        dependant.FamilyInfoTable.fldDriverLicenseIssuingEntity

                                    'clear values
                                    dependant.FamilyInfoTable.fldDriverLicense = String.Empty
                                    ' Unlike the contact groups, each dependant is saved once,
                                    ' keyed by its FamilyInfoID, after all of its fields are
                                    ' copied and cleared.
                                    dependant.FamilyInfoTable.fldDriverLicenseExpDate = Nothing
                                    dependant.FamilyInfoTable.fldDriverLicenseIssueDate = Nothing
                                    dependant.FamilyInfoTable.fldDriverLicenseIssuingEntity =
                                        String.Empty

                                    ' Save all sensitive data to the database
                                    ContactDependant.SaveEncryptedData(dependant.FamilyInfoID, dependant.SensitiveData)
                                Next

                            Catch ex As Exception

                                ' The exception is reported and swallowed, so processing carries
                                ' on with the removal below and then the next contact.
                                Utility.HandleExceptionXML(ex)

                            End Try
                        End If
                        ' Runs outside the Try and for skipped contacts too, so every contact is
                        ' removed exactly once and the drain loop always advances. The cast
                        ' exposes Remove through IRefreshableList(Of Contact).
                        CType(contacts, IRefreshableList(Of Contact)).Remove(contact)
                        contact.Dispose()
                    End Using

                Loop
            End Using
            ' Moves on to the second list once the first is empty.
            Dimension += 1

        Loop

        ' Reached only after both passes finish.
        Utility.HideProgress()
    End Sub

    ''' <summary>
    ''' Widens ContactInformation.ProFileID to NVARCHAR(MAX); running it again sets the same type.
    ''' </summary>
    <CustomFunction(IsVisible:=True, IsCustomFunction:=True)>
    Public Sub UpdateProFileID()
        Utility.RunSQL("ALTER TABLE ContactInformation ALTER COLUMN ProFileID NVARCHAR(MAX)")
    End Sub

    ''' <summary>
    ''' Turns null project note rights into granted rights. Rows that already hold an explicit 0 or
    ''' 1 are untouched, so a rerun changes nothing.
    ''' </summary>
    <CustomFunction(IsVisible:=True, IsCustomFunction:=True)>
    Public Sub UpdateNullProjectNoteRights()
        'Null rights default to false when employee is instantiated.
        'Users should be able to add/edit/delete project notes by default (and most companies have null values
        'for these fields)
        Utility.RunSQL("UPDATE tblEmployees SET ProjectNoteAdd = 1 WHERE ProjectNoteAdd IS NULL")
        ' Edit and delete rights get the same null-only default as the add right.
        Utility.RunSQL("UPDATE tblEmployees SET ProjectNoteEdit = 1 WHERE ProjectNoteEdit IS NULL")
        Utility.RunSQL("UPDATE tblEmployees SET ProjectNoteDelete = 1 WHERE ProjectNoteDelete IS NULL")
    End Sub

    ''' <summary>
    ''' Rebuilds valtblTaxRegions from the sales tax rates in use and points every
    ''' ContactInformation row at the matching region.
    ''' </summary>
    <CustomFunction(IsVisible:=True, IsCustomFunction:=True)>
    Public Sub UpdatevaltblTaxRegions()
        ' Truncating and reseeding to 1 makes the first inserted row get ID 1, and ordering by
        ' sort inserts the Default row (sort 0) first, which is why DefaultTaxRegionID is set to
        ' 1. Contact rates equal to the company rate are excluded and grouped, so each rate gets
        ' one region. Example: company rate 7 and contact rates 7, 5 and null give regions Default
        ' at 7, then 5 and 0 named by the rate's text. A contact at 7 maps to Default and a null
        ' rate maps to the 0 region. Rerunning discards and rebuilds all regions.
        Utility.RunSQL("truncate table valtblTaxRegions DBCC CHECKIDENT(valtblTaxRegions, RESEED, 1) insert into valtblTaxRegions ( fldRegionDesc, fldPrimarySalesTax, fldUseSecondaryTax ) select name, fldSalesTaxPercentage, 0 from ( select 'Default' as name, isnull( fldSalesTaxPercentage, 0 ) as fldSalesTaxPercentage, 0 as sort from tblMyCompanyInfo union select cast( isnull( fldSalesTaxPercentage, 0 ) as nvarchar ), isnull( fldSalesTaxPercentage, 0 ), 1 from tblContacts where isnull(fldSalesTaxPercentage, 0) <> (select isnull(fldSalesTaxPercentage, 0) from tblMyCompanyInfo) group by isnull(fldSalesTaxPercentage, 0) ) x order by sort update ci set ci.TaxRegionID = fldRegionID from ContactInformation ci left join tblContacts on fldContactID = ContactID left join valtblTaxRegions on fldPrimarySalesTax = isnull( fldSalesTaxPercentage, 0 ) update tblMyCompanyInfo2 set DefaultTaxRegionID = 1 ")
    End Sub

    ''' <summary>
    ''' Puts the &lt;&lt;FilenameDesc&gt;&gt; merge token in front of every row's merge field text;
    ''' there is no WHERE clause, so each run adds the token again.
    ''' </summary>
    <CustomFunction(IsVisible:=True, IsCustomFunction:=True)>
    Public Sub UpdatePreDefFileNames()
        ' isnull turns a null field into an empty string first, so a null row ends up holding just
        ' the token, and 'Invoice' becomes '<<FilenameDesc>>Invoice'.
        Utility.RunSQL("update tblFileNames set fldFileNameMergeFields = '<<FilenameDesc>>' + isnull(fldFileNameMergeFields, '') ")
    End Sub

#End Region

#End Region

End Class
