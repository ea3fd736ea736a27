/* CallerIndexTriggers: keep CallerIndex (ContactCallerIndex) current when a contact, family member or
   alternate contact is added, changed or deleted: the row's numbers of 7 digits or more, digits only. */
CREATE OR ALTER TRIGGER [dbo].[tblContacts_CallerIndex] ON [dbo].[tblContacts]
AFTER INSERT, UPDATE, DELETE
AS
BEGIN
    SET NOCOUNT ON
    DELETE FROM [dbo].[CallerIndex] WHERE AltContactID = -1 AND FamilyInfoID = -1 AND ContactID IN (SELECT fldContactID FROM deleted)
    INSERT INTO [dbo].[CallerIndex] (ContactID, AltContactID, FamilyInfoID, [Type], Phone)
    SELECT ContactID, -1, -1, [Type], Phone FROM (
        SELECT fldContactID AS ContactID, 0 AS [Type], ISNULL([dbo].[StripNonConformant](fldHomePhone, '%[^0-9]%'), '') AS Phone FROM inserted
        UNION ALL SELECT fldContactID, 1, ISNULL([dbo].[StripNonConformant](fldWorkPhone, '%[^0-9]%'), '') FROM inserted
        UNION ALL SELECT fldContactID, 2, ISNULL([dbo].[StripNonConformant](fldCustServPhone, '%[^0-9]%'), '') FROM inserted
        UNION ALL SELECT fldContactID, 3, ISNULL([dbo].[StripNonConformant](fldExtraPhone1, '%[^0-9]%'), '') FROM inserted
        UNION ALL SELECT fldContactID, 4, ISNULL([dbo].[StripNonConformant](fldExtraPhone2, '%[^0-9]%'), '') FROM inserted
        UNION ALL SELECT fldContactID, 5, ISNULL([dbo].[StripNonConformant](fldMainPhone, '%[^0-9]%'), '') FROM inserted
        UNION ALL SELECT fldContactID, 6, ISNULL([dbo].[StripNonConformant](fldIntPhone, '%[^0-9]%'), '') FROM inserted
        UNION ALL SELECT fldContactID, 7, ISNULL([dbo].[StripNonConformant](fldMobilePhone, '%[^0-9]%'), '') FROM inserted
        UNION ALL SELECT fldContactID, 8, ISNULL([dbo].[StripNonConformant](fldTechSupportPhone, '%[^0-9]%'), '') FROM inserted
        UNION ALL SELECT fldContactID, 9, ISNULL([dbo].[StripNonConformant](fldSalesPhone, '%[^0-9]%'), '') FROM inserted
        UNION ALL SELECT fldContactID, 10, ISNULL([dbo].[StripNonConformant](fldContactBankPhone, '%[^0-9]%'), '') FROM inserted
        UNION ALL SELECT fldContactID, 11, ISNULL([dbo].[StripNonConformant](fldFaxPhone, '%[^0-9]%'), '') FROM inserted
    ) AS numbers WHERE LEN(Phone) >= 7
END
GO
CREATE OR ALTER TRIGGER [dbo].[tblFamilyInfo_CallerIndex] ON [dbo].[tblFamilyInfo]
AFTER INSERT, UPDATE, DELETE
AS
BEGIN
    SET NOCOUNT ON
    DELETE FROM [dbo].[CallerIndex] WHERE FamilyInfoID IN (SELECT fldFamilyInfoID FROM deleted)
    INSERT INTO [dbo].[CallerIndex] (ContactID, AltContactID, FamilyInfoID, [Type], Phone)
    SELECT ContactID, -1, FamilyInfoID, [Type], Phone FROM (
        SELECT fldContactID AS ContactID, fldFamilyInfoID AS FamilyInfoID, 0 AS [Type], ISNULL([dbo].[StripNonConformant](fldHomePhone, '%[^0-9]%'), '') AS Phone FROM inserted
        UNION ALL SELECT fldContactID, fldFamilyInfoID, 1, ISNULL([dbo].[StripNonConformant](fldWorkPhone, '%[^0-9]%'), '') FROM inserted
        UNION ALL SELECT fldContactID, fldFamilyInfoID, 11, ISNULL([dbo].[StripNonConformant](fldFaxNumber, '%[^0-9]%'), '') FROM inserted
        UNION ALL SELECT fldContactID, fldFamilyInfoID, 7, ISNULL([dbo].[StripNonConformant](fldMobileNumber, '%[^0-9]%'), '') FROM inserted
        UNION ALL SELECT fldContactID, fldFamilyInfoID, 12, ISNULL([dbo].[StripNonConformant](fldPagerNumber, '%[^0-9]%'), '') FROM inserted
    ) AS numbers WHERE LEN(Phone) >= 7
END
GO
CREATE OR ALTER TRIGGER [dbo].[tblAltContacts_CallerIndex] ON [dbo].[tblAltContacts]
AFTER INSERT, UPDATE, DELETE
AS
BEGIN
    SET NOCOUNT ON
    DELETE FROM [dbo].[CallerIndex] WHERE AltContactID IN (SELECT fldAltContactID FROM deleted)
    INSERT INTO [dbo].[CallerIndex] (ContactID, AltContactID, FamilyInfoID, [Type], Phone)
    SELECT ContactID, AltContactID, -1, [Type], Phone FROM (
        SELECT fldContactID AS ContactID, fldAltContactID AS AltContactID, 0 AS [Type], ISNULL([dbo].[StripNonConformant](fldHomePhone, '%[^0-9]%'), '') AS Phone FROM inserted
        UNION ALL SELECT fldContactID, fldAltContactID, 1, ISNULL([dbo].[StripNonConformant](fldWorkPhone, '%[^0-9]%'), '') FROM inserted
        UNION ALL SELECT fldContactID, fldAltContactID, 11, ISNULL([dbo].[StripNonConformant](fldFax, '%[^0-9]%'), '') FROM inserted
        UNION ALL SELECT fldContactID, fldAltContactID, 7, ISNULL([dbo].[StripNonConformant](fldMobile, '%[^0-9]%'), '') FROM inserted
        UNION ALL SELECT fldContactID, fldAltContactID, 12, ISNULL([dbo].[StripNonConformant](fldPager, '%[^0-9]%'), '') FROM inserted
    ) AS numbers WHERE LEN(Phone) >= 7
END
GO
