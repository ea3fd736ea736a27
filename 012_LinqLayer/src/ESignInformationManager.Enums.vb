''' <summary>
''' Option flags that select which e-sign records to load and which field a filter applies to.
''' </summary>
Public Enum ESignInformationManagerOption
    LoadAll
    LoadNone
    MustHaveTemplateID
    MustHaveFormLetterID
    Viewed
    Declined
    EmailSent
    Inactive
    Expired
End Enum

Public Enum ESignInformationManagerFilterOption
    FilterByContactID
    FilterByDocumentID
    FilterByDocumentYear
    FilterByDocumentCategory
    FilterByDocumentProjectID
    FilterByFormLetterID
    FilterByTemplateID
End Enum

''' <summary>
''' Members start at 1, so an unassigned variable of this type (value 0) matches no member.
''' </summary>
Public Enum DocLoadType
    LoadDocSyncedToFirmPortal = 1
    LoadDocSyncedToOldPortal = 2
End Enum
