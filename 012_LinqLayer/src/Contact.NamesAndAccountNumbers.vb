Imports System.ComponentModel
Imports PortalServiceModel

Partial Public Class Contact
    Inherits ManagedDTO
    Implements INotifyPropertyChanged, IQbRefItem

    Private Shared _internalDB As PelriNorDataContext
    Private _AltContacts As List(Of AltContact)
    Private _Relationships As List(Of ContactRelationship)
    Private _Dependants As List(Of ContactDependant)
    Private _askedSpouseNameUpdate As Boolean

    Private Function GetFormattedFileAs(Optional sp As ContactDependant = Nothing) As String
        ForceDependantsRefresh = True
        'the sp variable needs to be passed in if we are reformatting a spouse name from a rename.
        'if it's not specified, find the spouse here
        If sp Is Nothing Then
            ' getSpouseRelationshipTypeID runs a query on every call, so inside this lambda it
            ' runs once per dependant.
            sp = Dependants.Where(Function(s) s.RelationshipTypeID = getSpouseRelationshipTypeID).FirstOrDefault
        End If

        Dim fileAs As String
        Dim spFirst As String = ""
        Dim spLast As String = ""
        If sp IsNot Nothing Then
            spFirst = sp.FirstName
            spLast = sp.LastName
        End If

        ' Example: "Smith, John and Jane" when the last names match or the spouse has none,
        ' and "Smith, John and Jane Doe" when they differ.
        If Trim(spFirst & spLast) > "" Then
            Dim spAppend As String = " and "
            'if the name is uppercase, force the case of "and" to be uppercase as well.
            If FirstName = FirstName.ToUpper AndAlso LastName = LastName.ToUpper Then
                spAppend = spAppend.ToUpper
            End If
            If LastName <> spLast AndAlso spLast <> "" Then
                ' husband and wife have different last names - fully qualify the spouse name (last, first)
                fileAs = LastName & ", " & FirstName & spAppend & spFirst & " " & spLast
            Else
                'only show the spouse's first name
                fileAs = LastName & ", " & FirstName & spAppend & spFirst
            End If
        Else
            fileAs = LastName & ", " & FirstName
        End If
        Return fileAs
    End Function

    Private Function GetFormattedPrintAs(Optional sp As ContactDependant = Nothing) As String

        'the sp variable needs to be passed in if we are reformatting a spouse name from a rename.
        'if it's not specified, find the spouse here
        If sp Is Nothing Then
            sp = Dependants.Where(Function(s) s.RelationshipTypeID = getSpouseRelationshipTypeID).FirstOrDefault
        End If

        Dim printAs As String
        Dim spFirst As String = ""
        Dim spLast As String = ""
        If sp IsNot Nothing Then
            spFirst = sp.FirstName
            spLast = sp.LastName
        End If

        If Trim(spFirst & spLast) > "" Then
            Dim spAppend As String = " and "
            'if the name is uppercase, force the case of "and" to be uppercase as well.
            If FirstName = FirstName.ToUpper AndAlso LastName = LastName.ToUpper Then
                spAppend = spAppend.ToUpper
            End If
            If LastName <> spLast AndAlso spLast <> "" Then
                ' husband and wife have different last names - fully qualify both their names
                printAs = Trim(FirstName & " " & LastName) & spAppend & Trim(spFirst & " " & spLast)
            Else
                ' spouse has same last name - only show the first name of the spouse
                printAs = Trim(FirstName & spAppend & spFirst & " " & LastName)
            End If
        Else
            ' This is not trimmed, so an empty first name leaves a leading space.
            printAs = FirstName & " " & LastName
        End If

        Return printAs
    End Function

    Public Sub ResetDependents()
        _Dependants = Nothing
    End Sub

    Public Sub ResetAltContacts()
        _AltContacts = Nothing
    End Sub

    Private Function getSpouseFirst(contactID As Integer) As String
        Return nz(RunScalar(String.Format("SELECT fldFirstName FROM tblFamilyInfo WHERE fldFamilyInfoID = {0}", getSpouseID(contactID))), "").ToString
    End Function

    Private Function getSpouseLast(contactID As Integer) As String
        Return nz(RunScalar(String.Format("SELECT fldLastName FROM tblFamilyInfo WHERE fldFamilyInfoID = {0}", getSpouseID(contactID))), "").ToString
    End Function

    Private Function getSpouseID(contactID As Integer) As Integer
        ' Returns 0 when there is no spouse row, and getSpouseFirst and getSpouseLast then
        ' query for ID 0.
        Return Convert.ToInt32(nz(RunScalar(String.Format("SELECT fldFamilyInfoID FROM tblFamilyInfo WHERE fldContactID = {0} AND fldRelationshipTypeID = {1}", contactID, getSpouseRelationshipTypeID())), 0))
    End Function

    Private Function getSpouseRelationshipTypeID() As Integer
        Return Convert.ToInt32(nz(RunScalar("SELECT fldFamilyRelationID FROM valTblFamilyRelationships WHERE fldFamilyRelationDesc = 'Spouse'"), 0))
    End Function

    'asks if the spouse FirstName needs to be updated, then updates the contact's File As
    Public Sub DependentNameChanged(dependent As ContactDependant, e As System.EventArgs)
        ' This is set before the early exits, so it is true even when no prompt is shown.
        _askedSpouseNameUpdate = True
        If IsImporting OrElse Identity <= 0 Then Exit Sub
        ' Checking OldRelationshipTypeID as well means a dependant that has just stopped being
        ' the spouse also triggers the update.
        If SyncEntityToLacerte(EntityTypeID, CompanyID) AndAlso LacerteTaxType = "Individual" AndAlso (dependent.RelationshipTypeID = getSpouseRelationshipTypeID OrElse dependent.OldRelationshipTypeID = getSpouseRelationshipTypeID) Then
            Dim disablePrintAs = nz(DLookup("DisablePrintAsOnLacerteSync", "tblMyCompanyInfo2", "fldCompanyID = @p0", New SqlClient.SqlParameter("@p0", CompanyID)), False) = True
            Dim promptString = "The taxpayer and spouse are different than the File As"
            If Not disablePrintAs Then promptString &= " & Print As." Else promptString &= "."

            ' API requests and disabled UI apply the change without asking, and only an
            ' explicit No skips it.
            If IsOTApiRequest OrElse DisableUI OrElse MsgBox(promptString & vbCrLf & "Do you want to update the contact with these changes?", vbYesNo, "Spouse name changed") <> MsgBoxResult.No Then
                ' The changed dependant is passed in so its new name is used directly;
                ' otherwise the spouse is looked up again from Dependants.
                If dependent.RelationshipTypeID = getSpouseRelationshipTypeID Then
                    'the spouse FN changed but not the LN.

                    FormatFileAs(dependent)
                    FormatPrintAs(dependent)
                Else
                    'the dependent became a spouse and their LN is different.  
                    'if the File As & Print As have already been modified, this modifies it to the spouse's name. 
                    'otherwise it updates the format to FN LN and spouse FN SpouseLN.

                    FormatFileAs()
                    FormatPrintAs()
                End If
            End If
        End If
    End Sub

    Public Shared Function AccountNumberExists(acctNum As String) As Boolean
        Return DCount("fldContactID", "tblContacts", $"fldAccountNumber = '{acctNum.SQLSafe()}'") > 0
    End Function
    Public Shared Function AccountNumberExists(acctNum As String, otherThanId As Integer) As Boolean
        ' Leaving out otherThanId lets an existing contact keep its own number without
        ' matching itself.
        Return DCount("fldContactID", "tblContacts", $"fldAccountNumber = '{acctNum.SQLSafe()}' AND fldContactID <> {otherThanId}") > 0
    End Function
    Public Shared Function IncrementAccountNumber(acctNum As String) As String
        Dim returnVal = acctNum
        ' A number that is not taken comes back unchanged, and the company lookup only runs
        ' when there is a clash.
        If AccountNumberExists(acctNum) Then
            Dim maxChars As Integer = CInt(DLookup("IsNull(fldAGANLetters,0) + IsNull(fldAGANNumbers,0)", "tblMyCompanyInfo", ""))
            Dim i As Integer = 0
            While AccountNumberExists(returnVal)
                ' The length test is on the current candidate, not on acctNum, so once a
                ' candidate reaches maxChars every later try cuts acctNum down to make room
                ' for the digits of i.
                If returnVal.Length < maxChars Then
                    returnVal = acctNum & i.ToString
                Else
                    ' Example with maxChars 5 and acctNum "AB12": "AB120" has reached 5
                    ' characters, so the next try is "AB12".Substring(0, 4) & "1" = "AB121",
                    ' and at i = 10 it is "AB1" & "10" = "AB110".
                    returnVal = acctNum.Substring(0, maxChars - i.ToString.Length) & i.ToString
                End If
                i += 1
            End While
        End If
        Return returnVal
    End Function

#Region " IDisposable Support "
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then

                If _AltContacts IsNot Nothing Then
                    _AltContacts.ForEach(Sub(X) X.Dispose())
                    _AltContacts.Clear()
                    _AltContacts = Nothing
                End If

                If _Dependants IsNot Nothing Then
                    For Each dep In _Dependants
                        ' The handler is removed before Dispose so the dependant no longer
                        ' holds a reference back to this contact.
                        RemoveHandler dep.NameChanged, AddressOf DependentNameChanged
                        dep.Dispose()
                    Next
                    _Dependants.Clear()
                    _Dependants = Nothing
                End If

                If _Relationships IsNot Nothing Then
                    _Relationships.Clear()
                    _Relationships = Nothing
                End If
                If ContactTable IsNot Nothing Then
                    ContactTable.tblAltContacts = Nothing
                    ContactTable.fly = Nothing
                    ContactTable.tblFamilyInfos = Nothing
                    ContactTable = Nothing
                End If

                ' _internalDB is Shared, so this disposes and clears the context for every
                ' Contact, not just this one.
                If _internalDB IsNot Nothing Then
                    _internalDB.Dispose()
                    _internalDB = Nothing
                End If
            End If

        End If
        ' This is set even when disposing is False, so a second call does nothing.
        Me.disposedValue = True
    End Sub
#End Region

    Public Delegate Sub RefreshInvoiceContactObjectEventHandler(contactID As Integer)
    Public Delegate Sub RefreshRequestedEventHandler(c As Contact)
    Friend Delegate Sub SaveRequestedEventHandler(c As Contact)

End Class
