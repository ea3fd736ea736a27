Imports System.Data.SqlClient

''' <summary>
''' The core of ContactManager: its constructors, deleting and refreshing contacts, the hooks that
''' let a Contact ask its manager to save or refresh it, and the encrypted-data store of a contact
''' (the SensitiveInfo XML column of its ContactInformation row).
''' </summary>
Partial Public Class ContactManager
    Inherits IRefreshableList(Of Contact)

#Region "Types"
    Public Enum ID_Type
        ContactID
    End Enum

    ''' <summary>
    ''' The custom fields a list can be loaded by.
    ''' </summary>
    Public Enum Field
        Custom1
        Custom2
        Custom5
    End Enum

    Public Enum EditType
        Add
        Edit
    End Enum

    Public Delegate Sub ContactSavedEventHandler(c As Contact, editType As EditType)
    Public Delegate Sub ContactNeedsPortalUpdateEventHandler(c As Contact)
    Public Delegate Sub ContactNeedsPortal2UpdateEventHandler(c As Contact)
#End Region

#Region "Constructors"
    ''' <summary>
    ''' Every contact.
    ''' </summary>
    Public Sub New()
        LoadQuery(From x In db.tblContacts)
    End Sub

    ''' <summary>
    ''' Current (or not current) contacts of one company; companyID -1 (the default) means every
    ''' company.
    ''' </summary>
    Public Sub New(current As Boolean, Optional companyID As Integer = -1)
        LoadQuery(From x In db.tblContacts
                  Where If(x.fldCurrent, False) = current AndAlso (companyID = -1 OrElse x.fldCompanyID = companyID))
    End Sub

    ''' <summary>
    ''' The contact with this ID; companyID -1 accepts any company.
    ''' </summary>
    Public Sub New(id As Integer, idType As ID_Type, companyID As Integer)
        Select Case idType
            Case ID_Type.ContactID
                LoadQuery(From x In db.tblContacts
                          Where x.fldContactID = id AndAlso (companyID = -1 OrElse x.fldCompanyID = companyID))
        End Select
    End Sub
#End Region

#Region "List maintenance"
    ''' <summary>
    ''' Adding a contact lets it reach this manager through its Save and Refresh calls.
    ''' </summary>
    Public Overrides Sub Add(ByVal item As Contact)
        MyBase.Add(item)
        AddHandler item.SaveRequested, SaveRequestedHandler
        AddHandler item.RefreshRequested, RefreshRequestedHandler
    End Sub

    Private Sub OnRefreshRequested(c As Contact)
        RefreshItem(c)
    End Sub

    Public Overrides Sub RefreshItem(itemID As Integer)
        Dim itm As Contact = FirstOrDefault(itemID)
        If itm Is Nothing Then
            Dim row As tblContact = db.tblContacts.FirstOrDefault(Function(x) x.fldContactID = itemID)
            If row IsNot Nothing Then Add(New Contact(row))
        Else
            RefreshItem(itm)
        End If
    End Sub

    ''' <summary>
    ''' Unsaved edits are replaced by the stored values.
    ''' </summary>
    Public Overrides Sub RefreshItem(itm As Contact)
        If itm Is Nothing OrElse itm.ContactID = 0 Then Return
        db.Refresh(Data.Linq.RefreshMode.OverwriteCurrentValues, itm.ContactTable)
        itm.RefreshSensitiveData()
        itm.HasChanged = False
    End Sub

    ''' <summary>
    ''' A modified contact tells listeners with its change severity and makes open invoices reload
    ''' their copy of it.
    ''' </summary>
    Private Sub RaiseAppropriateSaveEvent(c As Contact)
        RaiseModified(c, c.ChangeSeverity)
        Contact.OnRefreshInvoiceContactObject(c.ContactID)
    End Sub
#End Region

#Region "Delete"
    Public Overrides Sub Delete(ByVal c As Contact)
        Delete(c, False)
    End Sub

    ''' <summary>
    ''' Deletes the contact with its alternate contacts, dependants and information row, and logs
    ''' the deletion. With askConfirmation the user is asked first (unless DisableUI is set), and
    ''' "No" leaves everything as it was.
    ''' </summary>
    Public Overloads Sub Delete(ByVal c As Contact, ByVal askConfirmation As Boolean)
        If askConfirmation AndAlso Not DisableUI Then
            If MsgBox(String.Format("Delete {0}?", c.FullName), MsgBoxStyle.YesNo, "Delete contact") <> MsgBoxResult.Yes Then Return
        End If

        RaiseDeleted(c)
        If c.ContactID <> 0 Then
            Using log As New DeletedContactsLog(c.ContactID, GetEmployeeID())
                log.Save()
            End Using
            db.tblAltContacts.DeleteAllOnSubmit(c.ContactTable.tblAltContacts)
            db.tblFamilyInfos.DeleteAllOnSubmit(c.ContactTable.tblFamilyInfos)
            db.ContactInformations.DeleteAllOnSubmit(c.ContactTable.ContactInformations)
            db.tblContacts.DeleteOnSubmit(c.ContactTable)
            SubmitChanges(db)
            DataStoreRepository.ResetContact(c.ContactID)
        End If

        If Contains(c) Then Remove(c)
    End Sub
#End Region

#Region "Encrypted data"
    ''' <summary>
    ''' The contact's encrypted values. A contact without any gets an empty SensitiveInfo root
    ''' written back, as ContactDependant does for dependants.
    ''' </summary>
    Friend Shared Function GetEncryptedData(ByVal contactID As Integer) As XElement
        Dim s As String = CStr(nz(DLookup("SensitiveInfo", "ContactInformation", "ContactID = @p0", New SqlParameter("@p0", contactID)), ""))
        Dim x As New XElement("SensitiveInfo")
        If s = "" Then
            SaveEncryptedData(contactID, x)
        Else
            x = XElement.Parse(s)
        End If
        Return x
    End Function

    Friend Shared Sub SaveEncryptedData(ByVal contactID As Integer, ByVal data As XElement)
        ScalarConnection.RunSQL("UPDATE ContactInformation SET SensitiveInfo = @xNew WHERE ContactID = @contactid",
                                New SqlParameter("@contactid", contactID),
                                New SqlParameter("@xNew", data.ToString))
    End Sub
#End Region

End Class
