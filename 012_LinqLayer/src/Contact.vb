' Presents one contact as typed, bindable properties. The values live in three places: a
' ContactTable row, the first row of its ContactInformations collection, and encrypted elements in
' the SensitiveData XML. Getters use nz to turn null columns into defaults, and the row-0 getters
' also return defaults when the collection is empty. Setters clean up the input first, for example
' by cutting it to a column length, removing dashes or formatting a phone number. They write only
' when the value differs, then set HasChanged and raise NotifyPropertyChanged. Some setters also
' set NeedsSync, PortalNeedsUpdated or a Major ChangeSeverity, and the row-0 setters need that row
' to already exist.
Imports System.ComponentModel
Imports System.Data.Linq
Imports PortalServiceModel.PortalLink

Partial Public Class Contact
    Inherits ManagedDTO
    Implements INotifyPropertyChanged
    Implements IQbRefItem

    ''' <summary>
    ''' Backing field for IsSelected only. No column holds it, so selecting a contact never marks it
    ''' changed.
    ''' </summary>
    Private _IsSelected As Boolean

#Region "Properties (Read-write)"

    ''' <summary>
    ''' Setter pattern used by most column properties: the "OrElse column Is Nothing" test lets the
    ''' first write reach a null column even when the value equals the getter's default. For
    ''' example, with fldSalutation null the getter returns "", and setting "" still stores "" and
    ''' sets HasChanged.
    ''' </summary>
    Public Property Salutation As String
        Get
            Return nz(ContactTable.fldSalutation, "")
        End Get
        Set(ByVal Value As String)
            If Value <> Salutation OrElse (ContactTable.fldSalutation Is Nothing) Then
                ContactTable.fldSalutation = Value
                HasChanged = True
                NotifyPropertyChanged("Salutation")
            End If
        End Set
    End Property

    Public Property SendDemo As Boolean
        Get
            Return nz(ContactTable.fldSendDemo, False)
        End Get
        Set(ByVal Value As Boolean)
            If Value <> SendDemo OrElse (ContactTable.fldSendDemo Is Nothing) Then
                ContactTable.fldSendDemo = Value
                HasChanged = True
                NotifyPropertyChanged("SendDemo")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Reads row 0 of ContactInformations and returns False when there are no rows. The setter
    ''' compares against this getter and then indexes row 0, so it needs an existing row once the
    ''' value differs.
    ''' </summary>
    Public Property PrintGrandSubtotal As Boolean
        Get
            If ContactTable.ContactInformations.Count = 0 Then
                Return False
            Else
                Return nz(ContactTable.ContactInformations(0).PrintGrandSubtotal, False)
            End If
        End Get
        Set(ByVal value As Boolean)
            If PrintGrandSubtotal <> value Then
                ContactTable.ContactInformations(0).PrintGrandSubtotal = value
                HasChanged = True
                NotifyPropertyChanged("PrintGrandSubtotal")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Defaults to 1 both when no ContactInformations row exists and when the column is null. The
    ''' setter writes row 0 only when the value differs from that result.
    ''' </summary>
    Public Property PrintGrandSubtotalSource As Integer
        Get
            If ContactTable.ContactInformations.Count = 0 Then
                Return 1
            Else
                Return nz(ContactTable.ContactInformations(0).PrintGrandSubtotalSource, 1)
            End If
        End Get
        Set(ByVal value As Integer)
            If PrintGrandSubtotalSource <> value Then
                ContactTable.ContactInformations(0).PrintGrandSubtotalSource = value
                HasChanged = True
                NotifyPropertyChanged("PrintGrandSubtotalSource")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Held encrypted in SensitiveData under the "SocialSecurityNum" element, so the getter
    ''' decrypts it and the setter encrypts it. The getter also adds dashes for display, and the
    ''' setter removes them before storing.
    ''' </summary>
    Public Property SocialSecurityNum As String
        Get
            Dim retVal As String = String.Empty
            If SensitiveData.Element("SocialSecurityNum") IsNot Nothing Then
                retVal = SensitiveData.Element("SocialSecurityNum").Value.Decrypt
            End If

            ' Only a decrypted value of exactly 9 characters gets dashes. Missing elements give
            ' "", and values of any other length are returned as stored.
            If retVal.Length = 9 Then
                Select Case Country
                    Case "Canada"
                        ' The Canada grouping is 3-3-3. "123456789" becomes "123-456789" after the
                        ' first insert, then index 7 falls after "123-456", giving "123-456-789".
                        retVal = retVal.Insert(3, "-")
                        retVal = retVal.Insert(7, "-")
                    Case Else
                        ' Every other country uses 3-2-4. The first insert gives "123-456789",
                        ' then index 6 gives "123-45-6789".
                        retVal = retVal.Insert(3, "-")
                        retVal = retVal.Insert(6, "-")
                End Select

            End If

            Return retVal
        End Get
        Set(ByVal Value As String)
            ' A null input is treated as empty so the dash-stripping loop and the comparison below
            ' can run.
            If Value Is Nothing Then
                Value = String.Empty
            End If
            ' Removes every dash, so "123-45-6789" and "123456789" are stored identically as the
            ' bare digits.
            Do While Value.Contains("-")
                Value = Value.Remove(Value.IndexOf("-"), 1)
            Loop

            ' Removes the dashes the getter inserted before comparing. Re-entering the displayed
            ' value therefore counts as no change and writes nothing.
            Dim currentVal = SocialSecurityNum
            Do While currentVal.Contains("-")
                currentVal = currentVal.Remove(currentVal.IndexOf("-"), 1)
            Loop

            If Value <> currentVal Then
                ' The element is created on the first write and updated in place afterwards, so
                ' SensitiveData holds at most one element with this name from this setter.
                If SensitiveData.Element("SocialSecurityNum") Is Nothing Then
                    SensitiveData.Add(New XElement("SocialSecurityNum", Value.Encrypt))
                Else
                    SensitiveData.Element("SocialSecurityNum").Value = Value.Encrypt
                End If
                HasChanged = True
                ' Unlike StateBoardNumber and StateID, a change here also sets NeedsSync.
                NeedsSync = True
                NotifyPropertyChanged("SocialSecurityNum")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Read from fldSpeedDial with "" for null. The setter keeps at most 3 characters, so "12345"
    ''' is stored as "123".
    ''' </summary>
    Public Property SpeedDial As String
        Get
            Return nz(ContactTable.fldSpeedDial, "")
        End Get
        Set(ByVal Value As String)
            If Value Is Nothing Then
                Value = ""
            End If
            If Value.Length > 3 Then
                Value = Value.Substring(0, 3)
            End If
            If Value <> SpeedDial OrElse (ContactTable.fldSpeedDial Is Nothing) Then
                ContactTable.fldSpeedDial = Value
                HasChanged = True
                NotifyPropertyChanged("SpeedDial")
            End If
        End Set
    End Property

    Public Property SpouseID As Integer
        Get
            Return nz(ContactTable.fldSpouseID, 0)
        End Get
        Set(ByVal Value As Integer)
            If Value <> SpouseID OrElse (ContactTable.fldSpouseID Is Nothing) Then
                ContactTable.fldSpouseID = Value
                HasChanged = True
                NotifyPropertyChanged("SpouseID")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Nullable so callers can clear the column. The getter still passes fldState through nz with a
    ''' default of 0.
    ''' </summary>
    Public Property State As Integer?
        Get
            Return nz(ContactTable.fldState, 0)
        End Get
        Set(value As Integer?)
            ' With Nullable operands, "State <> value" gives Nothing when either side is null, and
            ' OrElse treats that as False. The Xor term catches a change into or out of null, so
            ' both kinds of transition are written.
            If ((value Is Nothing) Xor (Me.State Is Nothing)) OrElse State <> value Then
                ContactTable.fldState = value
                HasChanged = True
                NeedsSync = True
                NotifyPropertyChanged("State")
                PortalNeedsUpdated = True
                ' A state change sets NeedsSync, PortalNeedsUpdated and a Major ChangeSeverity, as
                ' WorkPhone and ZipCode changes do.
                Me.ChangeSeverity = SeverityLevel.Major
            End If
        End Set
    End Property

    ''' <summary>
    ''' Encrypted in SensitiveData like SocialSecurityNum, but kept exactly as entered, with no dash
    ''' handling. A change sets only HasChanged and the notification, not NeedsSync.
    ''' </summary>
    Public Property StateBoardNumber As String
        Get
            Dim retVal As String = String.Empty
            If SensitiveData.Element("StateBoardNumber") IsNot Nothing Then
                retVal = SensitiveData.Element("StateBoardNumber").Value.Decrypt
            End If

            Return retVal
        End Get
        Set(ByVal Value As String)
            ' Compares the plain new value with the decrypted current one. The element is added on
            ' the first change and updated afterwards.
            If Value <> StateBoardNumber Then
                If SensitiveData.Element("StateBoardNumber") Is Nothing Then
                    SensitiveData.Add(New XElement("StateBoardNumber", Value.Encrypt))
                Else
                    SensitiveData.Element("StateBoardNumber").Value = Value.Encrypt
                End If
                HasChanged = True
                NotifyPropertyChanged("StateBoardNumber")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Decrypted from the "StateID" element, or "" when that element is absent. The setter encrypts
    ''' into the same element and adds it on the first change.
    ''' </summary>
    Public Property StateID As String
        Get
            Dim retVal As String = String.Empty
            If SensitiveData.Element("StateID") IsNot Nothing Then
                retVal = SensitiveData.Element("StateID").Value.Decrypt
            End If
            Return retVal
        End Get
        Set(ByVal Value As String)
            If StateID <> Value Then
                If SensitiveData.Element("StateID") Is Nothing Then
                    SensitiveData.Add(New XElement("StateID", Value.Encrypt))
                Else
                    SensitiveData.Element("StateID").Value = Value.Encrypt
                End If
                HasChanged = True
                NotifyPropertyChanged("StateID")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Looks up a display name for the numeric State through GetStateName and returns "" when nz
    ''' replaces a null result.
    ''' </summary>
    Public ReadOnly Property StateName As String
        Get
            Return nz(GetStateName(State.Value), String.Empty)
        End Get
    End Property

    ''' <summary>
    ''' Row-0 flag that defaults to False when no ContactInformations row exists. Its companion
    ''' SummarizeExpenseSource defaults to 1 in the same way.
    ''' </summary>
    Public Property SummarizeExpense As Boolean
        Get
            If ContactTable.ContactInformations.Count = 0 Then
                Return False
            Else
                Return nz(ContactTable.ContactInformations(0).SummarizeExpense, False)
            End If
        End Get
        Set(ByVal value As Boolean)
            If SummarizeExpense <> value Then
                ContactTable.ContactInformations(0).SummarizeExpense = value
                HasChanged = True
                NotifyPropertyChanged("SummarizeExpense")
            End If
        End Set
    End Property

    Public Property SummarizeExpenseSource As Integer
        Get
            If ContactTable.ContactInformations.Count = 0 Then
                Return 1
            Else
                Return nz(ContactTable.ContactInformations(0).SummarizeExpenseSource, 1)
            End If
        End Get
        Set(ByVal value As Integer)
            If SummarizeExpenseSource <> value Then
                ContactTable.ContactInformations(0).SummarizeExpenseSource = value
                HasChanged = True
                NotifyPropertyChanged("SummarizeExpenseSource")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Column-backed integer that defaults to 0. It follows the same write-if-different-or-null
    ''' pattern as Salutation.
    ''' </summary>
    Public Property SyncEmployeeID As Integer
        Get
            Return nz(ContactTable.fldSyncEmployeeID, 0)
        End Get
        Set(ByVal Value As Integer)
            If Value <> SyncEmployeeID OrElse (ContactTable.fldSyncEmployeeID Is Nothing) Then
                ContactTable.fldSyncEmployeeID = Value
                HasChanged = True
                NotifyPropertyChanged("SyncEmployeeID")
            End If
        End Set
    End Property

    ''' <summary>
    ''' This and the next two Boolean properties default to False and use the same null-aware write
    ''' test.
    ''' </summary>
    Public Property SyncToOutlook As Boolean
        Get
            Return nz(ContactTable.fldSyncToOutlook, False)
        End Get
        Set(ByVal Value As Boolean)
            If Value <> SyncToOutlook OrElse (ContactTable.fldSyncToOutlook Is Nothing) Then
                ContactTable.fldSyncToOutlook = Value
                HasChanged = True
                NotifyPropertyChanged("SyncToOutlook")
            End If
        End Set
    End Property

    Public Property SyncToQuickBooks As Boolean
        Get
            Return nz(ContactTable.fldSyncToQuickBooks, False)
        End Get
        Set(ByVal Value As Boolean)
            If Value <> SyncToQuickBooks OrElse (ContactTable.fldSyncToQuickBooks Is Nothing) Then
                ContactTable.fldSyncToQuickBooks = Value
                HasChanged = True
                NotifyPropertyChanged("SyncToQuickBooks")
            End If
        End Set
    End Property

    Public Property TaxLabel As Boolean
        Get
            Return nz(ContactTable.fldTaxLabel, False)
        End Get
        Set(ByVal Value As Boolean)
            If Value <> TaxLabel OrElse (ContactTable.fldTaxLabel Is Nothing) Then
                ContactTable.fldTaxLabel = Value
                HasChanged = True
                NotifyPropertyChanged("TaxLabel")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Defaults to 0R (a Double zero) when fldTaxPrepFee is null. A change is written when it
    ''' differs from that default or when the column is still null.
    ''' </summary>
    Public Property TaxPrepFee As Double
        Get
            Return nz(ContactTable.fldTaxPrepFee, 0R)
        End Get
        Set(ByVal Value As Double)
            If Value <> TaxPrepFee OrElse (ContactTable.fldTaxPrepFee Is Nothing) Then
                ContactTable.fldTaxPrepFee = Value
                HasChanged = True
                NotifyPropertyChanged("TaxPrepFee")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Cut to 30 characters and stored as entered. Unlike WorkPhone, this value is not passed
    ''' through FormatPhoneNumber.
    ''' </summary>
    Public Property TechSupportPhone As String
        Get
            Return nz(ContactTable.fldTechSupportPhone, "")
        End Get
        Set(ByVal Value As String)
            If Value Is Nothing Then
                Value = ""
            End If
            If Value.Length > 30 Then
                Value = Value.Substring(0, 30)
            End If
            If Value <> TechSupportPhone OrElse (ContactTable.fldTechSupportPhone Is Nothing) Then
                ContactTable.fldTechSupportPhone = Value
                HasChanged = True
                NotifyPropertyChanged("TechSupportPhone")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Cut to 25 characters. A change also sets PortalNeedsUpdated.
    ''' </summary>
    Public Property Title As String
        Get
            Return nz(ContactTable.fldTitle, "")
        End Get
        Set(ByVal Value As String)
            If Value Is Nothing Then
                Value = ""
            End If
            If Value.Length > 25 Then
                Value = Value.Substring(0, 25)
            End If
            If Title <> Value OrElse (ContactTable.fldTitle Is Nothing) Then
                ContactTable.fldTitle = Value
                HasChanged = True
                PortalNeedsUpdated = True
                NotifyPropertyChanged("Title")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Defaults to 3600 when there is no ContactInformations row or the column is null. Assigning
    ''' 3600 to a null column is therefore not written, because the comparison is against that
    ''' default.
    ''' </summary>
    Public Property TopMargin As Integer
        Get
            If ContactTable.ContactInformations.Count = 0 Then
                Return 3600
            Else
                Return nz(ContactTable.ContactInformations(0).TopMargin, 3600)
            End If
        End Get
        Set(ByVal value As Integer)
            If value <> TopMargin Then
                ContactTable.ContactInformations(0).TopMargin = value
                HasChanged = True
                NotifyPropertyChanged("TopMargin")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Defaults to 1 like the other row-0 "Source" properties. The setter writes row 0 only when
    ''' the value differs.
    ''' </summary>
    Public Property TopMarginSource As Integer
        Get
            If ContactTable.ContactInformations.Count = 0 Then
                Return 1
            Else
                Return nz(ContactTable.ContactInformations(0).TopMarginSource, 1)
            End If
        End Get
        Set(ByVal value As Integer)
            If value <> TopMarginSource Then
                ContactTable.ContactInformations(0).TopMarginSource = value
                HasChanged = True
                NotifyPropertyChanged("TopMarginSource")
            End If
        End Set
    End Property

    ''' <summary>
    ''' UD1Label through UD8Label are independent Boolean columns that all default to False and
    ''' share the Salutation write pattern.
    ''' </summary>
    Public Property UD1Label As Boolean
        Get
            Return nz(ContactTable.fldUD1Label, False)
        End Get
        Set(ByVal Value As Boolean)
            If Value <> UD1Label OrElse (ContactTable.fldUD1Label Is Nothing) Then
                ContactTable.fldUD1Label = Value
                HasChanged = True
                NotifyPropertyChanged("UD1Label")
            End If
        End Set
    End Property

    Public Property UD2Label As Boolean
        Get
            Return nz(ContactTable.fldUD2Label, False)
        End Get
        Set(ByVal Value As Boolean)
            If Value <> UD2Label OrElse (ContactTable.fldUD2Label Is Nothing) Then
                ContactTable.fldUD2Label = Value
                HasChanged = True
                NotifyPropertyChanged("UD2Label")
            End If
        End Set
    End Property

    Public Property UD3Label As Boolean
        Get
            Return nz(ContactTable.fldUD3Label, False)
        End Get
        Set(ByVal Value As Boolean)
            If Value <> UD3Label OrElse (ContactTable.fldUD3Label Is Nothing) Then
                ContactTable.fldUD3Label = Value
                HasChanged = True
                NotifyPropertyChanged("UD3Label")
            End If
        End Set
    End Property

    Public Property UD4Label As Boolean
        Get
            Return nz(ContactTable.fldUD4Label, False)
        End Get
        Set(ByVal Value As Boolean)
            If Value <> UD4Label OrElse (ContactTable.fldUD4Label Is Nothing) Then
                ContactTable.fldUD4Label = Value
                HasChanged = True
                NotifyPropertyChanged("UD4Label")
            End If
        End Set
    End Property

    Public Property UD5Label As Boolean
        Get
            Return nz(ContactTable.fldUD5Label, False)
        End Get
        Set(ByVal Value As Boolean)
            If Value <> UD5Label OrElse (ContactTable.fldUD5Label Is Nothing) Then
                ContactTable.fldUD5Label = Value
                HasChanged = True
                NotifyPropertyChanged("UD5Label")
            End If
        End Set
    End Property

    Public Property UD6Label As Boolean
        Get
            Return nz(ContactTable.fldUD6Label, False)
        End Get
        Set(ByVal Value As Boolean)
            If Value <> UD6Label OrElse (ContactTable.fldUD6Label Is Nothing) Then
                ContactTable.fldUD6Label = Value
                HasChanged = True
                NotifyPropertyChanged("UD6Label")
            End If
        End Set
    End Property

    Public Property UD7Label As Boolean
        Get
            Return nz(ContactTable.fldUD7Label, False)
        End Get
        Set(ByVal Value As Boolean)
            If Value <> UD7Label OrElse (ContactTable.fldUD7Label Is Nothing) Then
                ContactTable.fldUD7Label = Value
                HasChanged = True
                NotifyPropertyChanged("UD7Label")
            End If
        End Set
    End Property

    Public Property UD8Label As Boolean
        Get
            Return nz(ContactTable.fldUD8Label, False)
        End Get
        Set(ByVal Value As Boolean)
            If Value <> UD8Label OrElse (ContactTable.fldUD8Label Is Nothing) Then
                ContactTable.fldUD8Label = Value
                HasChanged = True
                NotifyPropertyChanged("UD8Label")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Defaults to 0 when the column is null. Assigning 0 to a null column still writes it because
    ''' of the null check.
    ''' </summary>
    Public Property UniqueID As Integer
        Get
            Return nz(ContactTable.UniqueID, 0)
        End Get
        Set(ByVal Value As Integer)
            If Value <> UniqueID OrElse (ContactTable.UniqueID Is Nothing) Then
                ContactTable.UniqueID = Value
                HasChanged = True
                NotifyPropertyChanged("UniqueID")
            End If
        End Set
    End Property

    ''' <summary>
    ''' The stored text and the shown text differ. The getter passes the column through
    ''' ParseWebsite, and the setter builds the stored form with CreateWebLink.
    ''' </summary>
    Public Property WebAddress As String
        Get
            Return ParseWebsite(nz(ContactTable.fldWebAddress, ""))
        End Get
        Set(ByVal Value As String)
            ' Input that already contains "#" is kept unchanged. Anything else is converted by
            ' CreateWebLink before being compared and stored.
            If Not (Value.Contains("#")) Then Value = CreateWebLink(Value)
            If Value <> WebAddress OrElse (ContactTable.fldWebAddress Is Nothing) Then
                ContactTable.fldWebAddress = Value
                HasChanged = True
                PortalNeedsUpdated = True
                NotifyPropertyChanged("WebAddress")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Cut to 50 characters. Stored in fldContactWorkAddress, with "" returned for null.
    ''' </summary>
    Public Property WorkAddress As String
        Get
            Return nz(ContactTable.fldContactWorkAddress, "")
        End Get
        Set(ByVal Value As String)
            If Value Is Nothing Then
                Value = ""
            End If
            If Value.Length > 50 Then
                Value = Value.Substring(0, 50)
            End If
            If Value <> WorkAddress OrElse (ContactTable.fldContactWorkAddress Is Nothing) Then
                ContactTable.fldContactWorkAddress = Value
                HasChanged = True
                NotifyPropertyChanged("WorkAddress")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Cut to 5 characters, so "123456" is stored as "12345".
    ''' </summary>
    Public Property WorkExtension As String
        Get
            Return nz(ContactTable.fldWorkExtension, "")
        End Get
        Set(ByVal Value As String)
            If Value Is Nothing Then
                Value = ""
            End If
            If Value.Length > 5 Then
                Value = Value.Substring(0, 5)
            End If
            ' Unlike most setters, this compares only with the getter's "" default. Assigning ""
            ' to a null column therefore leaves it null.
            If WorkExtension <> Value Then
                ContactTable.fldWorkExtension = Value
                HasChanged = True
                NotifyPropertyChanged("WorkExtension")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Adds "x " in front of a non-empty extension, so "12" becomes "x 12". An empty or null
    ''' extension gives "".
    ''' </summary>
    Public ReadOnly Property WorkExtensionLabel As String
        Get
            If nz(ContactTable.fldWorkExtension, "") <> "" Then
                Return nz("x " & ContactTable.fldWorkExtension, "")
            Else
                Return nz(ContactTable.fldWorkExtension, "")
            End If
        End Get
    End Property

    ''' <summary>
    ''' Stored already formatted. The setter cuts the input to 30 characters, then applies
    ''' FormatPhoneNumber, then compares, so input that formats to the current value is not a
    ''' change.
    ''' </summary>
    Public Property WorkPhone As String
        Get
            Return nz(ContactTable.fldWorkPhone, "")
        End Get
        Set(ByVal Value As String)
            If Value Is Nothing Then
                Value = ""
            End If
            If Value.Length > 30 Then
                Value = Value.Substring(0, 30)
            End If

            ' Formatting comes after the 30-character cut, so the stored string can differ in
            ' length from what was entered.
            Value = FormatPhoneNumber(Value)
            If WorkPhone <> Value Then
                ContactTable.fldWorkPhone = Value
                HasChanged = True
                PortalNeedsUpdated = True
                NeedsSync = True
                NotifyPropertyChanged("WorkPhone")
                ' A work phone change sets every flag the State setter sets, including the Major
                ' severity.
                Me.ChangeSeverity = SeverityLevel.Major
            End If
        End Set
    End Property

    ''' <summary>
    ''' Combines WorkPhone and WorkExtension as "phone xext", so "555-1234" and "12" give "555-1234
    ''' x12". With no extension only the phone is returned.
    ''' </summary>
    Public Property WorkPhoneString As String
        Get
            Dim ret = WorkPhone
            If WorkExtension <> "" Then ret = ret & " x" & WorkExtension
            Return ret
        End Get
        Set(ByVal Value As String)
            Dim xp As String
            Dim wp As String
            ' Lower-casing first makes an upper-case "X" act as the separator too. The last "x" in
            ' the text is the one used.
            If Value.ToLower.Contains("x") Then
                ' The extension is everything after the separator, without trimming. The
                ' WorkExtension setter then keeps at most 5 characters of it.
                xp = Value.Substring(Value.ToLower.LastIndexOf("x") + 1)
                ' Everything before the "x" is the phone number, with surrounding spaces trimmed.
                ' That matches the " x" the getter writes: "555-1234 x12" has "x" at 9,
                ' giving "555-1234" and "12".
                wp = FormatPhoneNumber(Value.Substring(0, Value.ToLower.LastIndexOf("x")).Trim)

            Else
                ' Text without an "x" clears the extension and treats the whole value as the phone
                ' number.
                xp = ""
                wp = FormatPhoneNumber(Value)
            End If
            ' Both assignments go through the normal setters, so length limits, formatting, change
            ' flags and notifications apply to each part separately. WorkPhone formats a value
            ' that has already been formatted above.
            WorkPhone = wp
            WorkExtension = xp
        End Set
    End Property

    ''' <summary>
    ''' Microsoft.VisualBasic.Left keeps at most 30 characters and returns "" for a null input. A
    ''' change sets NeedsSync, PortalNeedsUpdated and a Major severity.
    ''' </summary>
    Public Property ZipCode As String
        Get
            Return nz(ContactTable.fldZipCode, "")
        End Get
        Set(ByVal Value As String)
            Dim newValue = Microsoft.VisualBasic.Left(Value, 30)

            If ZipCode <> newValue Then
                ContactTable.fldZipCode = newValue
                HasChanged = True
                NeedsSync = True
                NotifyPropertyChanged("ZipCode")
                PortalNeedsUpdated = True
                Me.ChangeSeverity = SeverityLevel.Major
            End If
        End Set
    End Property

#End Region

#Region "Properties (Read-only)"

    ''' <summary>
    ''' Builds a per-contact folder path from GetMainDocManagementFolder. It returns "" when that
    ''' main folder is empty.
    ''' </summary>
    Public ReadOnly Property DocumentManagementFolder As String
        Get
            Dim mainFolder = GetMainDocManagementFolder()
            If mainFolder <> "" Then
                ' Removing one trailing backslash before appending avoids a doubled separator.
                ' "C:\Docs\" and "C:\Docs" both become "C:\Docs\<name>\".
                If mainFolder.Substring(mainFolder.Length - 1) = "\" Then
                    mainFolder = mainFolder.Substring(0, mainFolder.Length - 1)
                End If
                ' The contact's FullName is passed through MakeStringPathFriendly and placed
                ' between backslashes, so the result always ends in "\".
                mainFolder = mainFolder & String.Format("\{0}\", MakeStringPathFriendly(FullName))
                Return mainFolder
            Else
                Return ""
            End If
        End Get
    End Property

    ''' <summary>
    ''' Raises the notification on every assignment, even an unchanged one, and never sets
    ''' HasChanged.
    ''' </summary>
    Public Property IsSelected As Boolean
        Get
            Return _IsSelected
        End Get
        Set(value As Boolean)
            _IsSelected = value
            Me.NotifyPropertyChanged("IsSelected")
        End Set
    End Property

#End Region

#Region "Properties (Mapped to Contact Information)"
    ''' <summary>
    ''' This and the next two link properties read row 0 and return "" when there are no rows. Their
    ''' setters write unconditionally and set only PortalNeedsUpdated, with no HasChanged and no
    ''' notification.
    ''' </summary>
    Public Property TwitterPage As String
        Get
            If ContactTable.ContactInformations.Count = 0 Then
                Return ""
            Else
                Return ContactTable.ContactInformations(0).TwitterPageLink
            End If
        End Get
        Set(value As String)
            ContactTable.ContactInformations(0).TwitterPageLink = value
            PortalNeedsUpdated = True
        End Set
    End Property

    Public Property FacebookPage As String
        Get
            If ContactTable.ContactInformations.Count = 0 Then
                Return ""
            Else
                Return ContactTable.ContactInformations(0).FacebookPageLink
            End If
        End Get
        Set(value As String)
            ContactTable.ContactInformations(0).FacebookPageLink = value
            PortalNeedsUpdated = True
        End Set
    End Property

    Public Property LinkedInPage As String
        Get
            If ContactTable.ContactInformations.Count = 0 Then
                Return ""
            Else
                Return ContactTable.ContactInformations(0).LinkedInPageLink
            End If
        End Get
        Set(value As String)
            ContactTable.ContactInformations(0).LinkedInPageLink = value
            PortalNeedsUpdated = True
        End Set
    End Property

    ''' <summary>
    ''' Raw image bytes on row 0, or Nothing with no row. The setter writes directly with no change
    ''' flag, and ContactPortrait sets HasChanged itself after assigning here.
    ''' </summary>
    Public Property ContactImage As Binary
        Get
            If ContactTable.ContactInformations.Count = 0 Then
                Return Nothing
            Else
                Return ContactTable.ContactInformations(0).ContactImage
            End If
        End Get
        Set(value As Binary)
            ContactTable.ContactInformations(0).ContactImage = value
        End Set
    End Property

    ''' <summary>
    ''' Mirrors ContactImage for the map bytes: Nothing when no row exists, and a bare row-0 write
    ''' in the setter.
    ''' </summary>
    Public Property MapImage As Binary
        Get
            If ContactTable.ContactInformations.Count = 0 Then
                Return Nothing
            Else
                Return ContactTable.ContactInformations(0).MapImage
            End If
        End Get
        Set(value As Binary)
            ContactTable.ContactInformations(0).MapImage = value
        End Set
    End Property

    ''' <summary>
    ''' Defaults to 0 with no row or a null column. The setter stores the value, including Nothing,
    ''' without flags.
    ''' </summary>
    Public Property ImageSource As Integer?
        Get
            If ContactTable.ContactInformations.Count = 0 Then
                Return 0
            Else
                Return nz(ContactTable.ContactInformations(0).ImageSource, 0)
            End If
        End Get
        Set(value As Integer?)
            ContactTable.ContactInformations(0).ImageSource = value
        End Set
    End Property

    ''' <summary>
    ''' The setter writes when the stored date is null, or when both dates are present and differ.
    ''' Because "&lt;&gt;" with a null operand gives Nothing, assigning Nothing over an existing
    ''' date changes nothing.
    ''' </summary>
    Public Property LacerteAttemptedSyncDate As Date?
        Get
            If ContactTable.ContactInformations.Count = 0 Then
                Return Nothing
            Else
                Return ContactTable.ContactInformations(0).LacerteAttemptedSyncDate
            End If
        End Get
        Set(value As Date?)
            If LacerteAttemptedSyncDate IsNot Nothing AndAlso LacerteAttemptedSyncDate <> value Then
                HasChanged = True
                ContactTable.ContactInformations(0).LacerteAttemptedSyncDate = value
                Return
            End If

            If LacerteAttemptedSyncDate Is Nothing Then HasChanged = True : ContactTable.ContactInformations(0).LacerteAttemptedSyncDate = value
        End Set
    End Property

    ''' <summary>
    ''' Same write rules as the previous date property. With no ContactInformations row the getter
    ''' returns Nothing, and the null branch then indexes row 0.
    ''' </summary>
    Public Property LacerteSyncDate As Date?
        Get
            If ContactTable.ContactInformations.Count = 0 Then
                Return Nothing
            Else
                Return ContactTable.ContactInformations(0).LacerteSyncDate
            End If
        End Get
        Set(value As Date?)
            If LacerteSyncDate IsNot Nothing AndAlso LacerteSyncDate <> value Then
                HasChanged = True
                ContactTable.ContactInformations(0).LacerteSyncDate = value
                Return
            End If

            If LacerteSyncDate Is Nothing Then HasChanged = True : ContactTable.ContactInformations(0).LacerteSyncDate = value
        End Set
    End Property

    ''' <summary>
    ''' Defaults to 0 like ImageSource, and the setter writes row 0 unconditionally.
    ''' </summary>
    Public Property MapSource As Integer?
        Get
            If ContactTable.ContactInformations.Count = 0 Then
                Return 0
            Else
                Return nz(ContactTable.ContactInformations(0).MapSource, 0)
            End If
        End Get
        Set(value As Integer?)
            ContactTable.ContactInformations(0).MapSource = value
        End Set
    End Property
#End Region


#Region "Properties (Mapped to Contact Image)"
    ''' <summary>
    ''' Turns the stored bytes into an Image. The built-in Contact_ProfilePic resource is returned
    ''' when there are no bytes, when the array is empty, or when decoding throws.
    ''' </summary>
    Public Property ContactPortrait As Image
        Get
            Try
                If ContactImage Is Nothing Then
                    Return My.Resources.Contact_ProfilePic
                End If

                Dim imageArray = ContactImage.ToArray
                If imageArray.Count = 0 Then
                    Return My.Resources.Contact_ProfilePic
                Else
                    Return Image.FromStream(New IO.MemoryStream(imageArray))
                End If
            Catch ex As Exception
                Return My.Resources.Contact_ProfilePic
            End Try

        End Get
        Set(ByVal value As Image)
            Try
                ' Assigning Nothing clears the stored bytes through ContactImage and returns
                ' before HasChanged is set.
                If value Is Nothing Then
                    ContactImage = Nothing
                    Return
                End If

                Dim tmpstream As New IO.MemoryStream()

                ' The image is saved as "tmpimg.png" in the user's ApplicationData folder and read
                ' back. The stored bytes are therefore always PNG, whatever the source format, and
                ' the file is overwritten on each call.
                Dim temppath = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
                temppath = My.Computer.FileSystem.CombinePath(temppath, "tmpimg.png")
                value.Save(temppath, Drawing.Imaging.ImageFormat.Png)
                Dim fi = New IO.FileInfo(temppath)
                Dim fs As System.IO.FileStream = fi.OpenRead
                ' In VB the upper bound is fs.Length - 1, so the array holds exactly fs.Length
                ' bytes, filled by one Read call.
                Dim buffer(fs.Length - 1) As Byte
                fs.Read(buffer, 0, fs.Length)
                fs.Close()

                ' Any failure above is passed on to the caller, and ContactImage and HasChanged are
                ' left as they were.
                ContactImage = New Binary(buffer)
                HasChanged = True
            Catch ex As Exception
                Throw
            End Try
        End Set
    End Property
#End Region

End Class
