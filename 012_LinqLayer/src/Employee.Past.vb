Imports Newtonsoft.Json

#Region " Past Records "
Partial Public Class Employee
    Inherits ManagedDTO
    Implements IQbRefItem

    ''' <summary>
    ''' Raised by the EmployeeBurden setter after a changed burden has been written to the row.
    ''' Handlers receive this instance as the sender and can read the new value from it.
    ''' </summary>
    Public Event RateChanged(ByVal sender As Employee)
    ''' <summary>
    ''' Raised by the LastName, Initials, FullName, LastFirstName and FirstInitialLastName setters
    ''' when their stored text changes. FirstName, LastName and MiddleInitial all run
    ''' UpdateNameProperties, so one edit to a name part can fire this event several times: once for
    ''' each derived name that changed, and once more from LastName itself.
    ''' </summary>
    Public Event NameChanged(ByVal sender As Employee)
    ''' <summary>
    ''' Raised by the GlobalRate setter only when the stored rate changes and the new value is above
    ''' zero. Clearing the rate or setting it to zero records the change but does not notify
    ''' handlers.
    ''' </summary>
    Public Event GlobalRateChanged(ByVal sender As Employee)

#Region " Private Variables "
    ''' <summary>
    ''' Backing row for almost every property in this class. Getters and setters dereference it
    ''' directly, so a constructor or DataSource must assign it before any property is used.
    ''' Dispose(True) sets it to Nothing.
    ''' </summary>
    Private _EmployeeTable As tblEmployee
    ''' <summary>
    ''' Raised together with HasChanged by setters of identifying, contact, address and employment
    ''' fields, such as the names, most phones, address lines, hire date, Current, Owner, Officer
    ''' and Statutory. Rights and display preferences mark HasChanged without it.
    ''' </summary>
    Private _NeedsSync As Boolean = False
    ''' <summary>
    ''' True for instances built by the parameterless constructor and False for instances wrapped
    ''' around an existing row. Code in the same assembly can change it through the Friend setter on
    ''' IsNew.
    ''' </summary>
    Private _isNew As Boolean = False
    ''' <summary>
    ''' Set by the Initials setter on every stored change. That includes the recomputation
    ''' UpdateNameProperties runs after a first, middle or last name edit.
    ''' </summary>
    Private _InitialsChanged As Boolean
    ''' <summary>
    ''' Cached parse of the ExchangeContactSettings XML. Nothing means it has not been loaded since
    ''' construction or since the last SaveExchangeContactSettings, and that is what
    ''' ContactSettingsAccessed reports.
    ''' </summary>
    Private _contactSettings As XElement
    ''' <summary>
    ''' Task settings deserialized from JSON on the first read of ExchangeTaskSettings.
    ''' SaveExchangeTaskSettings serializes this object back and then resets the field to Nothing so
    ''' the next read reloads.
    ''' </summary>
    Private _taskSettings As OMXTaskSettings = Nothing
    ''' <summary>
    ''' Set by the ExchangeTask* setters. SaveExchangeTaskSettings writes the JSON column only while
    ''' this is True, so edits made directly to the cached object, or to a list it returned, are not
    ''' saved unless some setter also ran.
    ''' </summary>
    Private hasTaskSettingsChanged As Boolean = False
    ''' <summary>
    ''' Calendar settings deserialized on the first read of ExchangeCalendarSettings, or replaced
    ''' wholesale by its setter. SaveExchangeCalendarSettings clears it.
    ''' </summary>
    Private _calendarSettings As OMXCalendarSettings = Nothing
    ''' <summary>
    ''' Set by the calendar setters. It decides whether SaveExchangeCalendarSettings writes the JSON
    ''' column at all.
    ''' </summary>
    Private hasCalendarSettingsChanged As Boolean = False
    ''' <summary>
    ''' Mail settings loaded on the first read of ExchangeMailSettings, or replaced by its setter.
    ''' SaveExchangeMailSettings clears it.
    ''' </summary>
    Private _mailSettings As OMXMailSettings = Nothing
    ''' <summary>
    ''' Set by the mail setters. It decides whether SaveExchangeMailSettings writes the JSON column.
    ''' </summary>
    Private hasMailSettingsChanged As Boolean = False
#End Region

#Region " Public Properties "
    ''' <summary>
    ''' Anyone can read it, but only the assembly can set it. The parameterless constructor writes
    ''' the field directly rather than going through this setter.
    ''' </summary>
    Property IsNew As Boolean
        Get
            Return _isNew
        End Get
        Friend Set(value As Boolean)
            _isNew = value
        End Set
    End Property
    ''' <summary>
    ''' Lets the ManagedDTO base handle the row as Object. The setter casts with CType, so assigning
    ''' anything other than a tblEmployee or Nothing throws InvalidCastException. It routes through
    ''' EmployeeTable and does not mark HasChanged.
    ''' </summary>
    Public Overrides Property DataSource() As Object
        Get
            Return Me.EmployeeTable
        End Get
        Set(ByVal Value As Object)
            Me.EmployeeTable = CType(Value, tblEmployee)
        End Set
    End Property
    ''' <summary>
    ''' Replacing the row here does not mark HasChanged. It also does not reset the Exchange
    ''' settings caches, which are loaded from the database by EmployeeID rather than from this row.
    ''' </summary>
    Public Property EmployeeTable() As tblEmployee
        Get
            Return _EmployeeTable
        End Get
        Set(ByVal value As tblEmployee)
            _EmployeeTable = value
        End Set
    End Property

    Property InitialsChanged() As Boolean
        Get
            Return _InitialsChanged
        End Get
        Set(ByVal value As Boolean)
            _InitialsChanged = value
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Identity used by the ManagedDTO base. It is simply EmployeeID, so an unsaved row whose ID
    ''' column is null reports 0.
    ''' </summary>
    Public Overrides ReadOnly Property Identity As Integer
        Get
            Return EmployeeID
        End Get
    End Property


    Public Property EmployeeID As Integer
        Get
            ' The key is read with a fallback of 0. The setter compares against this value, so
            ' assigning 0 to a row whose ID column is still null counts as no change and leaves
            ' the column null.
            EmployeeID = nz(_EmployeeTable.fldEmployeeID, 0)
            Return EmployeeID
        End Get
        Set(ByVal Value As Integer)
            If (Value <> EmployeeID) Then
                ' A changed key marks HasChanged and NeedsSync but leaves ChangeSeverity
                ' untouched.
                _EmployeeTable.fldEmployeeID = Value
                HasChanged = True
                NeedsSync = True
            End If
            Exit Property
        End Set
    End Property

    Public Property NeedsSync() As Boolean
        Get
            Return _NeedsSync
        End Get
        Set(ByVal value As Boolean)
            _NeedsSync = value
        End Set
    End Property

    ''' <summary>
    ''' Master rights switch. Turning it on grants a chain of other rights through their own
    ''' setters. Turning it off clears only this column; UncheckAdmin is what clears the rights it
    ''' granted.
    ''' </summary>
    Public Property Admin() As Boolean
        Get
            Admin = nz(_EmployeeTable.fldAdmin, False)
            Return Admin
        End Get
        Set(ByVal Value As Boolean)

            ' Only a real change records Major severity, writes the column and marks HasChanged.
            ' Assigning the current value skips all of that but still reaches the cascade below.
            If Value <> Admin Then
                ChangeSeverity = SeverityLevel.Major
                ChangeSeverity = SeverityLevel.Major
                _EmployeeTable.fldAdmin = Value
                HasChanged = True
            End If
            ' The cascade tests the stored value after the write, so it runs on every assignment
            ' while Admin is True, even a repeated True. SystemSetup and SystemManager cascade
            ' further, so Admin ends up granting every Setup* right, all seven manager flags with
            ' their module rights, TimeKeeper, and the calls, notes, to-do and project-note
            ' rights.
            If Admin Then
                Me.HRManager = True
                Me.SystemSetup = True
                Me.SystemManager = True
                Me.StaffBudget = True
                Me.StaffInformation = True
            End If
            Exit Property
        End Set
    End Property
    ''' <summary>
    ''' First name is limited to 20 characters.
    ''' </summary>
    Public Property FirstName() As String
        Get
            FirstName = nz(_EmployeeTable.fldFirstName, "")
            Return FirstName
        End Get
        Set(ByVal Value As String)
            ' Truncation happens before the comparison. A 25-character input stores its first 20
            ' characters, and assigning the same 25 characters again is a no-op. A Nothing value
            ' throws at the Length check.
            If Value.Length > 20 Then Value = Value.Substring(0, 20)
            If Value <> FirstName Then
                ChangeSeverity = SeverityLevel.Major
                ' The column is written before UpdateNameProperties runs, so FullName,
                ' LastFirstName, FirstInitialLastName and Initials are rebuilt from the new first
                ' name rather than the old one.
                _EmployeeTable.fldFirstName = Value
                UpdateNameProperties()
                ChangeSeverity = SeverityLevel.Major
                HasChanged = True
                ' Marks NeedsSync as well as HasChanged. The derived-name setters called just
                ' above may already have raised NameChanged, but this setter does not raise it
                ' itself.
                NeedsSync = True
            End If
            Exit Property
        End Set
    End Property
    ''' <summary>
    ''' Last name follows the same 20-character truncation and no-op rules as FirstName.
    ''' </summary>
    Public Property LastName() As String
        Get
            LastName = nz(_EmployeeTable.fldLastName, "")
            Return LastName
        End Get
        Set(ByVal Value As String)
            If Value.Length > 20 Then Value = Value.Substring(0, 20)
            If Value <> LastName Then
                ChangeSeverity = SeverityLevel.Major
                ' Written before UpdateNameProperties for the same reason as in FirstName: the
                ' derived names must see the new value.
                _EmployeeTable.fldLastName = Value
                UpdateNameProperties()
                ' Raised after UpdateNameProperties, so handlers already see the recomputed
                ' derived names. Those setters may have raised the same event a moment earlier.
                RaiseEvent NameChanged(Me)
                ChangeSeverity = SeverityLevel.Major
                HasChanged = True
                NeedsSync = True
            End If
            Exit Property
        End Set
    End Property
    ''' <summary>
    ''' Title is capped at 20 characters and records at least Moderate severity. Unlike the name
    ''' fields, it does not set NeedsSync.
    ''' </summary>
    Public Property Title() As String
        Get
            Title = nz(_EmployeeTable.fldTitle, "")
            Return Title
        End Get
        Set(ByVal Value As String)
            If Value.Length > 20 Then Value = Value.Substring(0, 20)
            If Value <> Title Then
                ' The empty branch keeps any severity already at Moderate or above, so a title
                ' edit never lowers a level recorded by an earlier change. Only a lower level is
                ' raised to Moderate. The same pattern recurs in the contact, address and
                ' birthdate setters below.
                If ChangeSeverity >= SeverityLevel.Moderate Then
                Else
                    ChangeSeverity = SeverityLevel.Moderate
                End If

                _EmployeeTable.fldTitle = Value
                HasChanged = True
            End If
            Exit Property
        End Set
    End Property
    ''' <summary>
    ''' Capped at 50 characters. A change records at least Moderate severity and sets NeedsSync.
    ''' </summary>
    Public Property EmailAddress() As String
        Get
            EmailAddress = nz(_EmployeeTable.fldEmailAddress, "")
            Return EmailAddress
        End Get
        Set(ByVal Value As String)
            If Value.Length > 50 Then Value = Value.Substring(0, 50)
            If Value <> EmailAddress Then
                If ChangeSeverity >= SeverityLevel.Moderate Then
                Else
                    ChangeSeverity = SeverityLevel.Moderate
                End If

                _EmployeeTable.fldEmailAddress = Value
                HasChanged = True
                NeedsSync = True
            End If
            Exit Property
        End Set
    End Property

    ''' <summary>
    ''' Home phone, formatted and capped like the other phone fields.
    ''' </summary>
    Public Property HomePhone() As String
        Get
            HomePhone = nz(_EmployeeTable.fldHomePhone, "")
            Return HomePhone
        End Get
        Set(ByVal Value As String)
            ' Phone setters normalize first, then truncate to 30 characters, then compare. Two
            ' inputs that FormatPhoneNumber turns into the same text therefore count as no change.
            Value = Utility.FormatPhoneNumber(Value)
            If Value.Length > 30 Then Value = Value.Substring(0, 30)
            If Value <> HomePhone Then
                If ChangeSeverity >= SeverityLevel.Moderate Then
                Else
                    ChangeSeverity = SeverityLevel.Moderate
                End If

                _EmployeeTable.fldHomePhone = Value
                HasChanged = True
                NeedsSync = True
            End If
            Exit Property
        End Set
    End Property
    ''' <summary>
    ''' Same normalize, truncate and compare sequence as HomePhone. CreateEmployeeSignature prints
    ''' this value, with PhoneExt appended when there is one.
    ''' </summary>
    Public Property WorkPhone() As String
        Get
            WorkPhone = nz(_EmployeeTable.fldWorkPhone, "")
            Return WorkPhone
        End Get
        Set(ByVal Value As String)
            Value = Utility.FormatPhoneNumber(Value)
            If Value.Length > 30 Then Value = Value.Substring(0, 30)
            If Value <> WorkPhone Then
                If ChangeSeverity >= SeverityLevel.Moderate Then
                Else
                    ChangeSeverity = SeverityLevel.Moderate
                End If

                _EmployeeTable.fldWorkPhone = Value
                HasChanged = True
                NeedsSync = True
            End If
            Exit Property
        End Set
    End Property
    ''' <summary>
    ''' Same normalize, truncate and compare sequence as HomePhone. A change sets NeedsSync.
    ''' </summary>
    Public Property MobilePhone() As String

        Get
            MobilePhone = nz(_EmployeeTable.fldMobilePhone, "")
            Return MobilePhone
        End Get
        Set(ByVal Value As String)
            Value = Utility.FormatPhoneNumber(Value)
            If Value.Length > 30 Then Value = Value.Substring(0, 30)
            If Value <> MobilePhone Then
                If ChangeSeverity >= SeverityLevel.Moderate Then
                Else
                    ChangeSeverity = SeverityLevel.Moderate
                End If

                _EmployeeTable.fldMobilePhone = Value
                HasChanged = True
                NeedsSync = True
            End If
            Exit Property
        End Set
    End Property
    ''' <summary>
    ''' Exposes Utility.NullDate, the value every date getter here returns for a null column.
    ''' Callers can compare against it instead of testing for Nothing.
    ''' </summary>
    ReadOnly Property DefaultNullDate() As DateTime
        Get
            Return Utility.NullDate
        End Get
    End Property
    ''' <summary>
    ''' A null column reads as Utility.NullDate. A change marks HasChanged only, with no severity
    ''' and no NeedsSync.
    ''' </summary>
    Property ModifiedDate() As DateTime
        Get
            Return nz(_EmployeeTable.fldModifiedDate, Utility.NullDate)
        End Get
        Set(ByVal Value As DateTime)
            If ModifiedDate <> Value Then
                _EmployeeTable.fldModifiedDate = Value
                HasChanged = True
            End If
        End Set
    End Property

    ''' <summary>
    ''' Formatted and truncated to 30 characters like the other phones. A change sets NeedsSync.
    ''' </summary>
    Public Property Fax() As String

        Get
            Fax = nz(_EmployeeTable.fldFax, "")
            Return Fax
        End Get
        Set(ByVal Value As String)
            Value = Utility.FormatPhoneNumber(Value)
            If Value.Length > 30 Then Value = Value.Substring(0, 30)
            If Value <> Fax Then
                If ChangeSeverity >= SeverityLevel.Moderate Then
                Else
                    ChangeSeverity = SeverityLevel.Moderate
                End If

                _EmployeeTable.fldFax = Value
                HasChanged = True
                NeedsSync = True
            End If
            Exit Property
        End Set
    End Property
    ''' <summary>
    ''' Formatted and truncated like the other phones, but a change here marks HasChanged without
    ''' setting NeedsSync.
    ''' </summary>
    Public Property Pager() As String

        Get
            Pager = nz(_EmployeeTable.fldPager, "")
            Return Pager
        End Get
        Set(ByVal Value As String)
            Value = Utility.FormatPhoneNumber(Value)
            If Value.Length > 30 Then Value = Value.Substring(0, 30)
            If Value <> Pager Then
                If ChangeSeverity >= SeverityLevel.Moderate Then
                Else
                    ChangeSeverity = SeverityLevel.Moderate
                End If

                _EmployeeTable.fldPager = Value
                HasChanged = True
            End If
            Exit Property
        End Set
    End Property
    ''' <summary>
    ''' Capped at 30 characters. A change records at least Moderate severity and sets NeedsSync.
    ''' </summary>
    Public Property AddressLine1() As String

        Get
            AddressLine1 = nz(_EmployeeTable.fldAddressLine1, "")
            Return AddressLine1
        End Get
        Set(ByVal Value As String)
            If Value.Length > 30 Then Value = Value.Substring(0, 30)
            If Value <> AddressLine1 Then
                If ChangeSeverity >= SeverityLevel.Moderate Then
                Else
                    ChangeSeverity = SeverityLevel.Moderate
                End If

                _EmployeeTable.fldAddressLine1 = Value
                HasChanged = True
                NeedsSync = True
            End If
            Exit Property
        End Set
    End Property
    Public Property AddressLine2() As String

        Get
            AddressLine2 = nz(_EmployeeTable.fldAddressLine2, "")
            Return AddressLine2
        End Get
        Set(ByVal Value As String)
            If Value.Length > 10 Then Value = Value.Substring(0, 10)
            If Value <> AddressLine2 Then
                If ChangeSeverity >= SeverityLevel.Moderate Then
                Else
                    ChangeSeverity = SeverityLevel.Moderate
                End If

                _EmployeeTable.fldAddressLine2 = Value
                HasChanged = True
                NeedsSync = True
            End If
            Exit Property
        End Set
    End Property
    Public Property City() As String

        Get
            City = nz(_EmployeeTable.fldCity, "")
            Return City
        End Get
        Set(ByVal Value As String)
            ' City is capped at 20 characters. A change records at least Moderate severity and
            ' sets NeedsSync.
            If Value.Length > 20 Then Value = Value.Substring(0, 20)
            If Value <> City Then
                If ChangeSeverity >= SeverityLevel.Moderate Then
                Else
                    ChangeSeverity = SeverityLevel.Moderate
                End If

                _EmployeeTable.fldCity = Value
                HasChanged = True
                NeedsSync = True
            End If
            Exit Property
        End Set
    End Property
    Public Property State() As String

        Get
            State = nz(_EmployeeTable.fldState, "")
            Return State
        End Get
        Set(ByVal Value As String)
            ' Two-character cap: "Texas" would be stored as "Te".
            If Value.Length > 2 Then Value = Value.Substring(0, 2)
            If Value <> State Then
                If ChangeSeverity >= SeverityLevel.Moderate Then
                Else
                    ChangeSeverity = SeverityLevel.Moderate
                End If

                _EmployeeTable.fldState = Value
                HasChanged = True
                NeedsSync = True
            End If
            Exit Property
        End Set
    End Property
    Public Property Zip() As String

        Get
            Zip = nz(_EmployeeTable.fldZip, "")
            Return Zip
        End Get
        Set(ByVal Value As String)
            ' Zip is capped at 30 characters. A change records at least Moderate severity and sets
            ' NeedsSync.
            If Value.Length > 30 Then Value = Value.Substring(0, 30)
            If Value <> Zip Then
                If ChangeSeverity >= SeverityLevel.Moderate Then
                Else
                    ChangeSeverity = SeverityLevel.Moderate
                End If

                _EmployeeTable.fldZip = Value
                HasChanged = True
                NeedsSync = True
            End If
            Exit Property
        End Set
    End Property
    ''' <summary>
    ''' Login name is capped at 20 characters and always records Major severity on change. It does
    ''' not set NeedsSync.
    ''' </summary>
    Public Property LoginName() As String

        Get
            LoginName = nz(_EmployeeTable.fldLoginName, "")
            Return LoginName
        End Get
        Set(ByVal Value As String)
            If Value.Length > 20 Then Value = Value.Substring(0, 20)
            If Value <> LoginName Then
                ChangeSeverity = SeverityLevel.Major
                _EmployeeTable.fldLoginName = Value
                HasChanged = True
            End If
            Exit Property
        End Set
    End Property
    ''' <summary>
    ''' The column stores the value without dashes. The getter re-inserts them for display only when
    ''' exactly nine characters are stored.
    ''' </summary>
    Public Property SocialSecurityNum() As String
        Get
            SocialSecurityNum = nz(_EmployeeTable.fldSocialSecurityNum, "")
            If SocialSecurityNum.Length = 9 Then
                ' The second insert at index 6 counts the first dash. "abcdefghi" becomes
                ' "abc-defghi", then "abc-de-fghi". Any other stored length is returned
                ' unformatted.
                SocialSecurityNum = SocialSecurityNum.Insert(3, "-")
                SocialSecurityNum = SocialSecurityNum.Insert(6, "-")
            End If

            Return SocialSecurityNum
        End Get
        Set(ByVal Value As String)
            ' Every dash is removed before storing, so "abc-de-fghi" and "abcdefghi" store the
            ' same text.
            Do While Value.Contains("-")
                Value = Value.Remove(Value.IndexOf("-"), 1)
            Loop

            ' The cut to nine characters happens after dash removal, so dashes do not count toward
            ' the limit.
            If Value.Length > 9 Then Value = Value.Substring(0, 9)

            ' Compares with the raw column rather than the getter. The getter adds dashes, which
            ' would make every nine-character assignment look like a change.
            If Value <> nz(_EmployeeTable.fldSocialSecurityNum, "") Then
                _EmployeeTable.fldSocialSecurityNum = Value
                HasChanged = True
                NeedsSync = True
            End If

        End Set
    End Property
    ''' <summary>
    ''' A null column reads as Utility.NullDate. A change records at least Moderate severity.
    ''' </summary>
    Public Property Birthdate() As DateTime

        Get
            Birthdate = nz(_EmployeeTable.fldBirthdate, Utility.NullDate)
            Return Birthdate
        End Get
        Set(ByVal Value As DateTime)
            If Value <> Birthdate Then
                If ChangeSeverity >= SeverityLevel.Moderate Then
                Else
                    ChangeSeverity = SeverityLevel.Moderate
                End If

                _EmployeeTable.fldBirthdate = Value
                HasChanged = True
            End If
            Exit Property
        End Set
    End Property
    ''' <summary>
    ''' Notes have no length cap and record no severity.
    ''' </summary>
    Public Property EmployeeNotes() As String

        Get
            EmployeeNotes = nz(_EmployeeTable.fldEmployeeNotes, "")
            Return EmployeeNotes
        End Get
        Set(ByVal Value As String)
            If Value <> EmployeeNotes Then
                _EmployeeTable.fldEmployeeNotes = Value
                HasChanged = True
            End If
            Exit Property
        End Set
    End Property
    ''' <summary>
    ''' A changed hire date sets NeedsSync as well as HasChanged.
    ''' </summary>
    Public Property EmployeeHireDate() As DateTime
        Get
            EmployeeHireDate = nz(_EmployeeTable.fldEmployeeHireDate, Utility.NullDate)
            Return EmployeeHireDate
        End Get
        Set(ByVal Value As DateTime)
            If Value <> EmployeeHireDate Then
                _EmployeeTable.fldEmployeeHireDate = Value
                HasChanged = True
                NeedsSync = True
            End If
            Exit Property
        End Set
    End Property


    ''' <summary>
    ''' Capped at 50 characters and stored as given. A change records no severity.
    ''' </summary>
    Public Property Password() As String

        Get
            Password = nz(_EmployeeTable.fldPassword, "")
            Return Password
        End Get
        Set(ByVal Value As String)
            If Value.Length > 50 Then Value = Value.Substring(0, 50)
            If Value <> Password Then

                _EmployeeTable.fldPassword = Value
                HasChanged = True
            End If
            Exit Property
        End Set
    End Property

    Public Property TokenKey As Guid
        Get
            ' The fallback is an empty Guid, so a null column reads as Guid.Empty.
            Dim Key = nz(_EmployeeTable.fldTokenKey, New Guid)
            If Key Is Nothing Then
                Return New Guid
            Else
                Return CType(Key, Guid)
            End If
        End Get
        Set(ByVal Value As Guid)
            ' Writes and marks HasChanged on every assignment, even when the value is unchanged.
            _EmployeeTable.fldTokenKey = Value
            HasChanged = True
        End Set
    End Property

    ''' <summary>
    ''' Granted by the SystemManager cascade and cleared by UncheckManager. A change records Major
    ''' severity.
    ''' </summary>
    Public Property TimeKeeper() As Boolean

        Get
            TimeKeeper = nz(_EmployeeTable.fldTimeKeeper, False)
            Return TimeKeeper
        End Get
        Set(ByVal Value As Boolean)
            If Value <> TimeKeeper Then
                ChangeSeverity = SeverityLevel.Major
                _EmployeeTable.fldTimeKeeper = Value
                HasChanged = True
            End If
            Exit Property
        End Set
    End Property
    ''' <summary>
    ''' Manager flag for billing rights. Turning it off leaves the billing rights in place;
    ''' UncheckBillingManager clears them.
    ''' </summary>
    Public Property BillingManager() As Boolean
        Get
            BillingManager = nz(_EmployeeTable.fldBillingManager, False)
            Return BillingManager
        End Get
        Set(ByVal Value As Boolean)
            If Value <> BillingManager Then
                ChangeSeverity = SeverityLevel.Major
                _EmployeeTable.fldBillingManager = Value
                HasChanged = True
            End If
            ' Runs whenever the flag reads True after the write. It grants invoicing, receivables,
            ' reports and WIP, then sets BillingInvoicingReadOnly to False.
            If BillingManager Then
                BillingInvoicing = True
                BillingReceivables = True
                BillingReports = True
                BillingWIP = True

                ' Placed after BillingInvoicing is turned on. BillingInvoicing's own setter clears
                ' this flag only when invoicing is turned off.
                BillingInvoicingReadOnly = False
            End If
            Exit Property
        End Set
    End Property
    ''' <summary>
    ''' A null column reads as Utility.NullDate. A change records no severity.
    ''' </summary>
    Public Property EmployeeLastReview() As DateTime
        Get
            EmployeeLastReview = nz(_EmployeeTable.fldEmployeeLastReview, Utility.NullDate)
            Return EmployeeLastReview
        End Get
        Set(ByVal Value As DateTime)
            If Value <> EmployeeLastReview Then
                _EmployeeTable.fldEmployeeLastReview = Value
                HasChanged = True
            End If
            Exit Property
        End Set
    End Property
    ''' <summary>
    ''' Capped at 50 characters. A change records no severity and no NeedsSync.
    ''' </summary>
    Public Property EmployeeSpouseName() As String
        Get
            EmployeeSpouseName = nz(_EmployeeTable.fldEmployeeSpouseName, "")
            Return EmployeeSpouseName
        End Get
        Set(ByVal Value As String)
            If Value.Length > 50 Then Value = Value.Substring(0, 50)
            If Value <> EmployeeSpouseName Then
                _EmployeeTable.fldEmployeeSpouseName = Value
                HasChanged = True
            End If
            Exit Property
        End Set
    End Property
    ''' <summary>
    ''' Formatted and truncated like the employee's own phones, but a change marks HasChanged only.
    ''' </summary>
    Public Property EmployeeSpouseWorkPhone() As String
        Get
            EmployeeSpouseWorkPhone = nz(_EmployeeTable.fldEmployeeSpouseWorkPhone, "")
            Return EmployeeSpouseWorkPhone
        End Get
        Set(ByVal Value As String)
            Value = Utility.FormatPhoneNumber(Value)
            If Value.Length > 30 Then Value = Value.Substring(0, 30)
            If Value <> EmployeeSpouseWorkPhone Then
                _EmployeeTable.fldEmployeeSpouseWorkPhone = Value
                HasChanged = True
            End If
            Exit Property
        End Set
    End Property
    ''' <summary>
    ''' Manager flag for schedule rights. Turning it off does not clear them.
    ''' </summary>
    Public Property AppointmentManager() As Boolean
        Get
            AppointmentManager = nz(_EmployeeTable.fldAppointmentManager, False)
            Return AppointmentManager
        End Get
        Set(ByVal Value As Boolean)
            If Value <> AppointmentManager Then
                ChangeSeverity = SeverityLevel.Major
                _EmployeeTable.fldAppointmentManager = Value
                HasChanged = True
            End If
            ' Grants nine schedule rights, including ScheduleManage, whenever the flag reads True
            ' after the write.
            If AppointmentManager Then
                ScheduleAdd = True
                ScheduleDel = True
                ScheduleEdit = True
                ScheduleHistory = True
                ScheduleMultiple = True
                ScheduleReports = True
                ScheduleTimeCard = True
                ScheduleTransfer = True
                ScheduleManage = True
            End If
            Exit Property
        End Set
    End Property
    ''' <summary>
    ''' A change records no severity.
    ''' </summary>
    Public Property AllowPrivateContacts() As Boolean
        Get
            AllowPrivateContacts = nz(_EmployeeTable.fldAllowPrivateContacts, False)
            Return AllowPrivateContacts
        End Get
        Set(ByVal Value As Boolean)
            If Value <> AllowPrivateContacts Then
                _EmployeeTable.fldAllowPrivateContacts = Value
                HasChanged = True
            End If
            Exit Property
        End Set
    End Property
    ''' <summary>
    ''' Computed on every read, not backed by a column, and may run two database lookups.
    ''' </summary>
    Public ReadOnly Property IsLoggedIn() As Boolean
        Get
            ' Returns False without querying when the row says the employee is not logged in and
            ' no IP address is stored.
            If Not CurrentlyLoggedIn AndAlso IPAddress.IsNullOrEmpty Then
                Return False
            Else
                ' Otherwise the answer comes from PortConfig rather than this row. Both the
                ' Windows user name and the computer name recorded for this EmployeeID must be
                ' non-empty, so a row flagged as logged in with no PortConfig entry still reports
                ' False.
                Dim username As String = nz(DLookup("WindowsUserName", "PortConfig", "EmployeeID = @p0", New SqlClient.SqlParameter("@p0", EmployeeID)), "")
                Dim computer As String = nz(DLookup("ComputerName", "PortConfig", "EmployeeID = @p0", New SqlClient.SqlParameter("@p0", EmployeeID)), "")
                Return Not username.IsNullOrEmpty AndAlso Not computer.IsNullOrEmpty
            End If


        End Get
    End Property
    ''' <summary>
    ''' The getter has no Return statement. Assigning to the property name inside Get sets the value
    ''' VB returns.
    ''' </summary>
    Public Property CurrentlyLoggedIn() As Boolean
        Get
            CurrentlyLoggedIn = nz(_EmployeeTable.fldCurrentlyLoggedIn, False)
        End Get
        Set(ByVal Value As Boolean)
            If Value <> CurrentlyLoggedIn Then
                _EmployeeTable.fldCurrentlyLoggedIn = Value
                HasChanged = True
            End If
            Exit Property
        End Set
    End Property
    ''' <summary>
    ''' A null column reads as Utility.NullDate. A change records no severity.
    ''' </summary>
    Public Property DateLastEmployed() As DateTime

        Get
            DateLastEmployed = nz(_EmployeeTable.fldDateLastEmployed, Utility.NullDate)
            Return DateLastEmployed
        End Get
        Set(ByVal Value As DateTime)
            If Value <> DateLastEmployed Then
                _EmployeeTable.fldDateLastEmployed = Value
                HasChanged = True
            End If
            Exit Property
        End Set
    End Property

    ''' <summary>
    ''' The EmpPopup* flags record Major severity on change, except EmpPopupEstimate further down.
    ''' </summary>
    Public Property EmpPopupTodo() As Boolean

        Get
            EmpPopupTodo = nz(_EmployeeTable.fldEmpPopupTodo, False)
            Return EmpPopupTodo
        End Get
        Set(ByVal Value As Boolean)
            If Value <> EmpPopupTodo Then
                ChangeSeverity = SeverityLevel.Major
                _EmployeeTable.fldEmpPopupTodo = Value
                HasChanged = True
            End If
            Exit Property
        End Set
    End Property
    ''' <summary>
    ''' Goes through the EmployeeTable property instead of the field; both refer to the same row.
    ''' Granted by the ProjectManager cascade and cleared by UncheckProjectManager.
    ''' </summary>
    Public Property ShowProjectCost() As Boolean
        Get
            ShowProjectCost = nz(EmployeeTable.fldShowProjectCost, False)
            Return ShowProjectCost
        End Get
        Set(ByVal Value As Boolean)
            If Value <> ShowProjectCost Then
                ChangeSeverity = SeverityLevel.Major
                EmployeeTable.fldShowProjectCost = Value
                HasChanged = True
            End If
            Exit Property
        End Set
    End Property
    ''' <summary>
    ''' Popup preference that records Major severity on change.
    ''' </summary>
    Public Property EmpPopupCall() As Boolean

        Get
            EmpPopupCall = nz(_EmployeeTable.fldEmpPopupCall, False)
            Return EmpPopupCall
        End Get
        Set(ByVal Value As Boolean)
            If Value <> EmpPopupCall Then
                ChangeSeverity = SeverityLevel.Major
                _EmployeeTable.fldEmpPopupCall = Value
                HasChanged = True
            End If
            Exit Property
        End Set
    End Property
    Public Property EmpPopupSched() As Boolean
        Get
            EmpPopupSched = nz(_EmployeeTable.fldEmpPopupSched, False)
            Return EmpPopupSched
        End Get
        Set(ByVal Value As Boolean)
            If Value <> EmpPopupSched Then
                ChangeSeverity = SeverityLevel.Major
                _EmployeeTable.fldEmpPopupSched = Value
                HasChanged = True
            End If
            Exit Property
        End Set
    End Property
    Public Property EmpPopupProject() As Boolean
        Get
            EmpPopupProject = nz(_EmployeeTable.fldEmpPopupProject, False)
            Return EmpPopupProject
        End Get
        Set(ByVal Value As Boolean)
            If Value <> EmpPopupProject Then
                ChangeSeverity = SeverityLevel.Major
                _EmployeeTable.fldEmpPopupProject = Value
                HasChanged = True
            End If
            Exit Property
        End Set
    End Property
    Public Property EmpPopupStatus() As Boolean

        Get
            EmpPopupStatus = nz(_EmployeeTable.fldEmpPopupStatus, False)
            Return EmpPopupStatus
        End Get
        Set(ByVal Value As Boolean)
            If Value <> EmpPopupStatus Then
                ChangeSeverity = SeverityLevel.Major
                _EmployeeTable.fldEmpPopupStatus = Value
                HasChanged = True
            End If
            Exit Property
        End Set
    End Property
    Public Property EmpPopupEmail() As Boolean

        Get
            EmpPopupEmail = nz(_EmployeeTable.fldEmpPopupEmail, False)
            Return EmpPopupEmail
        End Get
        Set(ByVal Value As Boolean)
            If Value <> EmpPopupEmail Then
                ChangeSeverity = SeverityLevel.Major
                _EmployeeTable.fldEmpPopupEmail = Value
                HasChanged = True
            End If
            Exit Property
        End Set
    End Property
    ''' <summary>
    ''' A change records Major severity and sets NeedsSync.
    ''' </summary>
    Public Property Current() As Boolean

        Get
            Current = nz(_EmployeeTable.fldCurrent, False)
            Return Current
        End Get
        Set(ByVal Value As Boolean)
            If Value <> Current Then
                ChangeSeverity = SeverityLevel.Major
                _EmployeeTable.fldCurrent = Value
                ChangeSeverity = SeverityLevel.Major
                HasChanged = True
                NeedsSync = True
            End If
            Exit Property
        End Set
    End Property
    ''' <summary>
    ''' Extension number, with 0 as the fallback. CreateEmployeeSignature appends " x" and the
    ''' extension only when it is nonzero and a work phone exists.
    ''' </summary>
    Public Property PhoneExt() As Integer

        Get
            PhoneExt = nz(_EmployeeTable.fldPhoneExt, 0)
            Return PhoneExt
        End Get
        Set(ByVal Value As Integer)
            If Value <> PhoneExt Then
                _EmployeeTable.fldPhoneExt = Value
                HasChanged = True
                NeedsSync = True
            End If
            Exit Property
        End Set
    End Property

    ''' <summary>
    ''' Manager flag for project rights. Clearing it leaves the granted rights in place until
    ''' UncheckProjectManager runs.
    ''' </summary>
    Public Property ProjectManager() As Boolean
        Get
            ProjectManager = nz(_EmployeeTable.fldProjectManager, False)
            Return ProjectManager
        End Get
        Set(ByVal Value As Boolean)
            If Value <> Me.ProjectManager Then
                ChangeSeverity = SeverityLevel.Major
                _EmployeeTable.fldProjectManager = Value
                HasChanged = True
            End If
            ' Grants 16 rights whenever the flag reads True. ProjectEditWorkList is set before
            ' ProjectStatusHistory, and its own setter already turns history on, so the later
            ' assignment is a no-op. The pair cannot recurse because ProjectStatusHistory cascades
            ' only when it reads False.
            If Me.ProjectManager Then
                ProjectAdd = True
                ProjectDel = True
                ProjectDelivery = True
                ProjectEdit = True
                ProjectEditWorkList = True
                ProjectList = True
                ProjectManage = True
                ProjectPostStatus = True
                ProjectTimeCard = True
                ProjectStatusHistory = True
                ProjectReports = True
                ShowProjectCost = True
                ProjectCompletion = True
                ProjectDateEdit = True
                BudgetSystem = True
                BudgetUpdate = True

            End If
            Exit Property
        End Set
    End Property
    ''' <summary>
    ''' Manager flag for records rights. A change records Major severity.
    ''' </summary>
    Public Property RecordsManager() As Boolean

        Get
            RecordsManager = nz(_EmployeeTable.fldRecordsManager, False)
            Return RecordsManager
        End Get
        Set(ByVal Value As Boolean)
            If Value <> RecordsManager Then
                ChangeSeverity = SeverityLevel.Major
                _EmployeeTable.fldRecordsManager = Value
                HasChanged = True
            End If
            ' Grants the six records rights. UncheckRecordsManager clears the same six.
            If RecordsManager Then
                RecordsAdd = True
                RecordsEdit = True
                RecordsBox = True
                RecordsDel = True
                RecordsReports = True
                RecordsManage = True
            End If
            Exit Property
        End Set
    End Property

    ''' <summary>
    ''' The TimeCardSummaryList* flags are per-user display preferences. A change marks HasChanged
    ''' without severity or NeedsSync.
    ''' </summary>
    Public Property TimeCardSummaryListShowProject() As Boolean
        Get
            TimeCardSummaryListShowProject = nz(_EmployeeTable.fldTimeCardSummaryListShowProject, False)
            Return TimeCardSummaryListShowProject
        End Get
        Set(ByVal Value As Boolean)
            If Value <> TimeCardSummaryListShowProject Then
                _EmployeeTable.fldTimeCardSummaryListShowProject = Value
                HasChanged = True
            End If
            Exit Property
        End Set
    End Property
    Public Property TimeCardSummaryListShowWorkCode() As Boolean

        Get
            TimeCardSummaryListShowWorkCode = nz(_EmployeeTable.fldTimeCardSummaryListShowWorkCode, False)
            Return TimeCardSummaryListShowWorkCode
        End Get
        Set(ByVal Value As Boolean)
            If Value <> TimeCardSummaryListShowWorkCode Then
                _EmployeeTable.fldTimeCardSummaryListShowWorkCode = Value
                HasChanged = True
            End If
            Exit Property
        End Set
    End Property
    Public Property TimeCardSummaryListShowWorkCodeDescription() As Boolean
        Get
            TimeCardSummaryListShowWorkCodeDescription = nz(_EmployeeTable.fldTimeCardSummaryListShowWorkCodeDescription, False)
            Return TimeCardSummaryListShowWorkCodeDescription
        End Get
        Set(ByVal Value As Boolean)
            If Value <> TimeCardSummaryListShowWorkCodeDescription Then
                _EmployeeTable.fldTimeCardSummaryListShowWorkCodeDescription = Value
                HasChanged = True
            End If
            Exit Property
        End Set
    End Property
    Public Property TimeCardSummaryListShowStartEndTimes() As Boolean
        Get
            TimeCardSummaryListShowStartEndTimes = nz(_EmployeeTable.fldTimeCardSummaryListShowStartEndTimes, False)
            Return TimeCardSummaryListShowStartEndTimes
        End Get
        Set(ByVal Value As Boolean)
            If Value <> TimeCardSummaryListShowStartEndTimes Then
                _EmployeeTable.fldTimeCardSummaryListShowStartEndTimes = Value
                HasChanged = True
            End If
            Exit Property
        End Set
    End Property
    Public Property TimeCardSummaryListShowBillableTime() As Boolean
        Get
            TimeCardSummaryListShowBillableTime = nz(_EmployeeTable.fldTimeCardSummaryListShowBillableTime, False)
            Return TimeCardSummaryListShowBillableTime
        End Get
        Set(ByVal Value As Boolean)
            If Value <> TimeCardSummaryListShowBillableTime Then
                _EmployeeTable.fldTimeCardSummaryListShowBillableTime = Value
                HasChanged = True
            End If
            Exit Property
        End Set
    End Property
    Public Property TimeCardSummaryListShowNotes() As Boolean
        Get
            TimeCardSummaryListShowNotes = nz(_EmployeeTable.fldTimeCardSummaryListShowNotes, False)
            Return TimeCardSummaryListShowNotes
        End Get
        Set(ByVal Value As Boolean)
            If Value <> TimeCardSummaryListShowNotes Then
                _EmployeeTable.fldTimeCardSummaryListShowNotes = Value
                HasChanged = True
            End If
            Exit Property
        End Set
    End Property
    ''' <summary>
    ''' A change marks HasChanged only.
    ''' </summary>
    Public Property Attorney() As Boolean
        Get
            Attorney = nz(_EmployeeTable.fldAttorney, False)
            Return Attorney
        End Get
        Set(ByVal Value As Boolean)
            If Value <> Attorney Then
                _EmployeeTable.fldAttorney = Value
                HasChanged = True
            End If
            Exit Property
        End Set
    End Property
    ''' <summary>
    ''' UpdateNameProperties writes here, so manually entered initials are replaced on the next
    ''' first, middle or last name edit.
    ''' </summary>
    Public Property Initials() As String
        Get
            Initials = nz(_EmployeeTable.fldInitials, "")
            Return Initials
        End Get
        Set(ByVal Value As String)
            ' Capped at three characters: "ABCD" is stored as "ABC".
            If Value.Length > 3 Then Value = Value.Substring(0, 3)
            If Value <> Initials Then
                _EmployeeTable.fldInitials = Value
                HasChanged = True
                ' Flags the change through InitialsChanged, then notifies NameChanged handlers.
                InitialsChanged = True
                RaiseEvent NameChanged(Me)
            End If
            Exit Property
        End Set
    End Property
    ''' <summary>
    ''' Nullable sort key read straight from the row, with no fallback.
    ''' </summary>
    Public Property SortOrder() As Nullable(Of Double)
        Get
            Return EmployeeTable.fldSortOrder
        End Get
        Set(ByVal Value As Nullable(Of Double))

            ' Lifted <> yields Nothing when either side is null, and If treats Nothing as False,
            ' so the Xor term is needed to catch a switch between null and a number. Example:
            ' stored 2.0, new Nothing: <> gives Nothing, the Xor gives True, and the column is
            ' cleared. If both are null, Nothing OrElse False is not True, so nothing is written.
            If Value <> SortOrder OrElse (Not Value.HasValue Xor Not SortOrder.HasValue) Then
                _EmployeeTable.fldSortOrder = Value
                HasChanged = True
            End If
        End Set
    End Property

    ''' <summary>
    ''' Uses the same null-aware comparison as SortOrder, on a column without the fld prefix.
    ''' </summary>
    Public Property NumberSortOrder() As Nullable(Of Double)
        Get
            Return _EmployeeTable.NumberSortOrder
        End Get
        Set(ByVal value As Nullable(Of Double))

            If value <> NumberSortOrder OrElse (Not value.HasValue Xor Not NumberSortOrder.HasValue) Then
                _EmployeeTable.NumberSortOrder = value
                HasChanged = True
            End If
        End Set
    End Property

    Public Property TimeCardSummaryListShowAcctNumber() As Boolean
        Get
            TimeCardSummaryListShowAcctNumber = nz(_EmployeeTable.fldTimeCardSummaryListShowAcctNumber, False)
            Return TimeCardSummaryListShowAcctNumber
        End Get
        Set(ByVal Value As Boolean)
            If Value <> TimeCardSummaryListShowAcctNumber Then
                _EmployeeTable.fldTimeCardSummaryListShowAcctNumber = Value
                HasChanged = True
            End If
            Exit Property
        End Set
    End Property
    ''' <summary>
    ''' The AllowToDoToTC, AllowCallToTC, AllowScheduleToTC, AllowNoteToTC and AllowReviewToTC
    ''' rights record Major severity. AllowProjectToTC, AllowProjNoteToTC and AllowStatusToTC
    ''' further down do not.
    ''' </summary>
    Public Property AllowToDoToTC() As Boolean
        Get
            AllowToDoToTC = nz(_EmployeeTable.fldAllowToDoToTC, False)
            Return AllowToDoToTC
        End Get
        Set(ByVal Value As Boolean)
            If Value <> AllowToDoToTC Then
                ChangeSeverity = SeverityLevel.Major
                _EmployeeTable.fldAllowToDoToTC = Value
                HasChanged = True
            End If
            Exit Property
        End Set
    End Property
    Public Property AllowCallToTC() As Boolean
        Get
            AllowCallToTC = nz(_EmployeeTable.fldAllowCallToTC, False)
            Return AllowCallToTC
        End Get
        Set(ByVal Value As Boolean)
            If Value <> AllowCallToTC Then
                ChangeSeverity = SeverityLevel.Major
                _EmployeeTable.fldAllowCallToTC = Value
                HasChanged = True
            End If
            Exit Property
        End Set
    End Property
    Public Property AllowScheduleToTC() As Boolean
        Get
            AllowScheduleToTC = nz(_EmployeeTable.fldAllowScheduleToTC, False)
            Return AllowScheduleToTC
        End Get
        Set(ByVal Value As Boolean)
            If Value <> AllowScheduleToTC Then
                ChangeSeverity = SeverityLevel.Major
                _EmployeeTable.fldAllowScheduleToTC = Value
                HasChanged = True
            End If
            Exit Property
        End Set
    End Property
    ''' <summary>
    ''' Reads a row column without the fld prefix.
    ''' </summary>
    Public Property AllowNoteToTC() As Boolean
        Get
            AllowNoteToTC = nz(_EmployeeTable.AllowNoteToTC, False)
            Return AllowNoteToTC
        End Get
        Set(ByVal Value As Boolean)
            If Value <> AllowNoteToTC Then
                ChangeSeverity = SeverityLevel.Major
                _EmployeeTable.AllowNoteToTC = Value
                HasChanged = True
            End If
            Exit Property
        End Set
    End Property
    ''' <summary>
    ''' Image bytes are kept as a LINQ Binary. The getter returns a fresh array from ToArray on
    ''' every read.
    ''' </summary>
    Public Property SignatureGraphic() As Byte()

        Get
            If _EmployeeTable.fldSignatureGraphic Is Nothing Then
                Return Nothing
            Else
                Return _EmployeeTable.fldSignatureGraphic.ToArray
            End If
        End Get
        Set(ByVal Value As Byte())
            ' Compares references, and the getter builds a new array each time. Any non-Nothing
            ' assignment therefore counts as a change even if the bytes match. Nothing over a
            ' stored image clears it, and Nothing over no image is a no-op.
            If Value IsNot SignatureGraphic Then
                If Value Is Nothing Then
                    _EmployeeTable.fldSignatureGraphic = Nothing
                Else
                    ' Wraps the array in a Binary, the type the row column holds.
                    _EmployeeTable.fldSignatureGraphic = New System.Data.Linq.Binary(Value)
                End If

                HasChanged = True
            End If
        End Set
    End Property
    ''' <summary>
    ''' Image view over SignatureGraphic. The getter decodes the stored bytes on every read, so each
    ''' call hands the caller a new Image.
    ''' </summary>
    Public Property SignatureGraphicAsImage() As System.Drawing.Image
        Get

            If SignatureGraphic Is Nothing Then
                Return Nothing
            Else
                ' The stream is not disposed here, because an Image created by FromStream needs
                ' its source stream to stay open while the image is in use.
                Dim ImageMemoryStream As System.IO.MemoryStream = New System.IO.MemoryStream(SignatureGraphic)
                Return Image.FromStream(ImageMemoryStream)
            End If
        End Get
        Set(ByVal value As System.Drawing.Image)
            If value Is Nothing Then
                SignatureGraphic = Nothing
            Else
                Dim ImageMemoryStream As System.IO.MemoryStream = New System.IO.MemoryStream
                'Can't use original, have to hard-code the format
                value.Save(ImageMemoryStream, Imaging.ImageFormat.Png)
                ' The bytes are taken with ToArray before the stream is disposed. The assignment
                ' goes through SignatureGraphic, so it always counts as a change.
                SignatureGraphic = ImageMemoryStream.ToArray
                ImageMemoryStream.Dispose()
            End If


        End Set
    End Property
    ''' <summary>
    ''' Signature text with no length cap. A change records no severity.
    ''' </summary>
    Public Property Signature() As String
        Get
            Signature = nz(_EmployeeTable.Signature, "")
            Return Signature
        End Get
        Set(ByVal Value As String)
            If Value <> Signature Then
                _EmployeeTable.Signature = Value
                HasChanged = True
            End If
            Exit Property
        End Set
    End Property
    ''' <summary>
    ''' Capped at 50 characters.
    ''' </summary>
    Public Property SignatureText() As String
        Get
            SignatureText = nz(_EmployeeTable.fldSignatureText, "")
            Return SignatureText
        End Get
        Set(ByVal Value As String)
            If Value.Length > 50 Then Value = Value.Substring(0, 50)
            If Value <> SignatureText Then
                _EmployeeTable.fldSignatureText = Value
                HasChanged = True
            End If
            Exit Property
        End Set
    End Property
    ''' <summary>
    ''' Integer preference with a fallback of 0. A change marks HasChanged only.
    ''' </summary>
    Public Property DefaultTab() As Integer

        Get
            DefaultTab = nz(_EmployeeTable.fldDefaultTab, 0)
            Return DefaultTab
        End Get
        Set(ByVal Value As Integer)
            If Value <> DefaultTab Then
                _EmployeeTable.fldDefaultTab = Value
                HasChanged = True
            End If
            Exit Property
        End Set
    End Property
    Public Property StorageInitialLocation() As Integer
        Get
            StorageInitialLocation = nz(_EmployeeTable.fldStorageInitialLocation, 0)
            Return StorageInitialLocation
        End Get
        Set(ByVal Value As Integer)
            If Value <> StorageInitialLocation Then
                _EmployeeTable.fldStorageInitialLocation = Value
                HasChanged = True
            End If
            Exit Property
        End Set
    End Property
    Public Property TimeCardSummaryListExpandNotes() As Boolean
        Get
            TimeCardSummaryListExpandNotes = nz(_EmployeeTable.fldTimeCardSummaryListExpandNotes, False)
            Return TimeCardSummaryListExpandNotes
        End Get
        Set(ByVal Value As Boolean)
            If Value <> TimeCardSummaryListExpandNotes Then
                _EmployeeTable.fldTimeCardSummaryListExpandNotes = Value
                HasChanged = True
            End If
            Exit Property
        End Set
    End Property
    Public Property TimeCardSummaryListExpandCombos() As Boolean
        Get
            TimeCardSummaryListExpandCombos = nz(_EmployeeTable.fldTimeCardSummaryListExpandCombos, False)
            Return TimeCardSummaryListExpandCombos
        End Get
        Set(ByVal Value As Boolean)
            If Value <> TimeCardSummaryListExpandCombos Then
                _EmployeeTable.fldTimeCardSummaryListExpandCombos = Value
                HasChanged = True
            End If
            Exit Property
        End Set
    End Property
    ''' <summary>
    ''' Default work code ID, with 0 as the fallback.
    ''' </summary>
    Public Property EmployeeWCDefaultID() As Integer
        Get
            EmployeeWCDefaultID = nz(_EmployeeTable.fldEmployeeWCDefaultID, 0)
            Return EmployeeWCDefaultID
        End Get
        Set(ByVal Value As Integer)
            If Value <> EmployeeWCDefaultID Then
                _EmployeeTable.fldEmployeeWCDefaultID = Value
                HasChanged = True
            End If
            Exit Property
        End Set
    End Property

    Public Property TimeCardSummaryListPopulateTime() As Boolean
        Get
            TimeCardSummaryListPopulateTime = nz(_EmployeeTable.fldTimeCardSummaryListPopulateTime, False)
            Return TimeCardSummaryListPopulateTime
        End Get
        Set(ByVal Value As Boolean)
            If Value <> TimeCardSummaryListPopulateTime Then
                _EmployeeTable.fldTimeCardSummaryListPopulateTime = Value
                HasChanged = True
            End If
            Exit Property
        End Set
    End Property

    Public Property TimeCardSummaryListShowDate() As Boolean
        Get
            TimeCardSummaryListShowDate = nz(_EmployeeTable.fldTimeCardSummaryListShowDate, False)
            Return TimeCardSummaryListShowDate
        End Get
        Set(ByVal Value As Boolean)
            If Value <> TimeCardSummaryListShowDate Then
                _EmployeeTable.fldTimeCardSummaryListShowDate = Value
                HasChanged = True
            End If
            Exit Property
        End Set
    End Property

    Public Property TimeCardSummaryListShowRate() As Boolean
        Get
            TimeCardSummaryListShowRate = nz(_EmployeeTable.fldTimeCardSummaryListShowRate, False)
            Return TimeCardSummaryListShowRate
        End Get
        Set(ByVal Value As Boolean)
            If Value <> TimeCardSummaryListShowRate Then
                _EmployeeTable.fldTimeCardSummaryListShowRate = Value
                HasChanged = True
            End If
            Exit Property
        End Set
    End Property
    Public Property PalmPilotAccountManagerFlag() As Boolean
        Get
            PalmPilotAccountManagerFlag = nz(_EmployeeTable.fldPalmPilotAccountManagerFlag, False)
            Return PalmPilotAccountManagerFlag
        End Get
        Set(ByVal Value As Boolean)
            If Value <> PalmPilotAccountManagerFlag Then
                _EmployeeTable.fldPalmPilotAccountManagerFlag = Value
                HasChanged = True
            End If
            Exit Property
        End Set
    End Property
    Public Property LoginAutomatically() As Boolean
        Get
            LoginAutomatically = nz(_EmployeeTable.fldLoginAutomatically, False)
            Return LoginAutomatically
        End Get
        Set(ByVal Value As Boolean)
            If Value <> LoginAutomatically Then
                _EmployeeTable.fldLoginAutomatically = Value
                HasChanged = True
            End If
            Exit Property
        End Set
    End Property
    ''' <summary>
    ''' Capped at one character. Like the other name parts, it rebuilds the derived names and sets
    ''' NeedsSync, but it records no severity and raises no event of its own.
    ''' </summary>
    Public Property MiddleInitial() As String
        Get
            MiddleInitial = nz(_EmployeeTable.fldMiddleInitial, "")
            Return MiddleInitial
        End Get
        Set(ByVal Value As String)
            ' "Bea" is stored as "B". UpdateNameProperties upper-cases it when building FullName
            ' and Initials.
            If Value.Length > 1 Then Value = Value.Substring(0, 1)
            If Value <> MiddleInitial Then
                _EmployeeTable.fldMiddleInitial = Value
                UpdateNameProperties()
                HasChanged = True
                NeedsSync = True
            End If
            Exit Property
        End Set
    End Property
    ''' <summary>
    ''' Granted by the ContactManager cascade and cleared by UncheckContactManager. A change records
    ''' Major severity.
    ''' </summary>
    Public Property ContactAdd() As Boolean
        Get
            ContactAdd = nz(_EmployeeTable.fldContactAdd, False)
            Return ContactAdd
        End Get
        Set(ByVal Value As Boolean)
            If Value <> ContactAdd Then
                ChangeSeverity = SeverityLevel.Major
                _EmployeeTable.fldContactAdd = Value
                HasChanged = True
            End If
            Exit Property
        End Set
    End Property
    ''' <summary>
    ''' Part of the ContactManager grant. A change records Major severity.
    ''' </summary>
    Public Property ContactEdit() As Boolean

        Get
            ContactEdit = nz(_EmployeeTable.fldContactEdit, False)
            Return ContactEdit
        End Get
        Set(ByVal Value As Boolean)
            If Value <> ContactEdit Then
                ChangeSeverity = SeverityLevel.Major
                _EmployeeTable.fldContactEdit = Value
                HasChanged = True
            End If
            Exit Property
        End Set
    End Property
    ''' <summary>
    ''' Part of the ContactManager grant. A change records Major severity.
    ''' </summary>
    Public Property ContactDel() As Boolean

        Get
            ContactDel = nz(_EmployeeTable.fldContactDel, False)
            Return ContactDel
        End Get
        Set(ByVal Value As Boolean)
            If Value <> ContactDel Then
                ChangeSeverity = SeverityLevel.Major
                _EmployeeTable.fldContactDel = Value
                HasChanged = True
            End If
            Exit Property
        End Set
    End Property
    ''' <summary>
    ''' AltAdd, AltEdit and AltDel are granted together by ContactManager and cleared by
    ''' UncheckContactManager.
    ''' </summary>
    Public Property AltAdd() As Boolean
        Get
            AltAdd = nz(_EmployeeTable.fldAltAdd, False)
            Return AltAdd
        End Get
        Set(ByVal Value As Boolean)
            If Value <> AltAdd Then
                ChangeSeverity = SeverityLevel.Major
                _EmployeeTable.fldAltAdd = Value
                HasChanged = True
            End If
            Exit Property
        End Set
    End Property
    Public Property AltEdit() As Boolean
        Get
            AltEdit = nz(_EmployeeTable.fldAltEdit, False)
            Return AltEdit
        End Get
        Set(ByVal Value As Boolean)
            If Value <> AltEdit Then
                ChangeSeverity = SeverityLevel.Major
                _EmployeeTable.fldAltEdit = Value
                HasChanged = True
            End If
            Exit Property
        End Set
    End Property
    Public Property AltDel() As Boolean

        Get
            AltDel = nz(_EmployeeTable.fldAltDel, False)
            Return AltDel
        End Get
        Set(ByVal Value As Boolean)
            If Value <> AltDel Then
                ChangeSeverity = SeverityLevel.Major
                _EmployeeTable.fldAltDel = Value
                HasChanged = True
            End If
            Exit Property
        End Set
    End Property
    ''' <summary>
    ''' PersonalAdd, PersonalEdit and PersonalDel are granted together by ContactManager.
    ''' </summary>
    Public Property PersonalAdd() As Boolean

        Get
            PersonalAdd = nz(_EmployeeTable.fldPersonalAdd, False)
            Return PersonalAdd
        End Get
        Set(ByVal Value As Boolean)
            If Value <> PersonalAdd Then
                ChangeSeverity = SeverityLevel.Major
                _EmployeeTable.fldPersonalAdd = Value
                HasChanged = True
            End If
            Exit Property
        End Set
    End Property
    Public Property PersonalEdit() As Boolean
        Get
            PersonalEdit = nz(_EmployeeTable.fldPersonalEdit, False)
            Return PersonalEdit
        End Get
        Set(ByVal Value As Boolean)
            If Value <> PersonalEdit Then
                ChangeSeverity = SeverityLevel.Major
                _EmployeeTable.fldPersonalEdit = Value
                HasChanged = True
            End If
            Exit Property
        End Set

    End Property
    Public Property PersonalDel() As Boolean

        Get
            PersonalDel = nz(_EmployeeTable.fldPersonalDel, False)
            Return PersonalDel
        End Get
        Set(ByVal Value As Boolean)
            If Value <> PersonalDel Then
                ChangeSeverity = SeverityLevel.Major
                _EmployeeTable.fldPersonalDel = Value
                HasChanged = True
            End If
            Exit Property
        End Set
    End Property
    ''' <summary>
    ''' LinkAdd and LinkDel are granted by ContactManager and cleared by UncheckContactManager.
    ''' </summary>
    Public Property LinkAdd() As Boolean

        Get
            LinkAdd = nz(_EmployeeTable.fldLinkAdd, False)
            Return LinkAdd
        End Get
        Set(ByVal Value As Boolean)
            If Value <> LinkAdd Then
                ChangeSeverity = SeverityLevel.Major
                _EmployeeTable.fldLinkAdd = Value
                HasChanged = True
            End If
            Exit Property
        End Set
    End Property
    Public Property LinkDel() As Boolean

        Get
            LinkDel = nz(_EmployeeTable.fldLinkDel, False)
            Return LinkDel
        End Get
        Set(ByVal Value As Boolean)
            If Value <> LinkDel Then
                ChangeSeverity = SeverityLevel.Major
                _EmployeeTable.fldLinkDel = Value
                HasChanged = True
            End If
            Exit Property
        End Set
    End Property
    ''' <summary>
    ''' The Notes* rights are granted by the SystemManager cascade. NotesAdd, NotesEdit and NotesDel
    ''' record Major severity on change.
    ''' </summary>
    Public Property NotesAdd() As Boolean

        Get
            NotesAdd = nz(_EmployeeTable.fldNotesAdd, False)
            Return NotesAdd
        End Get
        Set(ByVal Value As Boolean)
            If Value <> NotesAdd Then
                ChangeSeverity = SeverityLevel.Major
                _EmployeeTable.fldNotesAdd = Value
                HasChanged = True
            End If
            Exit Property
        End Set
    End Property
    Public Property NotesEdit() As Boolean
        Get
            NotesEdit = nz(_EmployeeTable.fldNotesEdit, False)
            Return NotesEdit
        End Get
        Set(ByVal Value As Boolean)
            If Value <> NotesEdit Then
                ChangeSeverity = SeverityLevel.Major
                _EmployeeTable.fldNotesEdit = Value
                HasChanged = True
            End If
            Exit Property
        End Set
    End Property
    Public Property NotesDel() As Boolean
        Get
            NotesDel = nz(_EmployeeTable.fldNotesDel, False)
            Return NotesDel
        End Get
        Set(ByVal Value As Boolean)
            If Value <> NotesDel Then
                ChangeSeverity = SeverityLevel.Major
                _EmployeeTable.fldNotesDel = Value
                HasChanged = True
            End If
            Exit Property
        End Set
    End Property
    Public Property ToDosAdd() As Boolean
        Get
            ToDosAdd = nz(_EmployeeTable.fldToDosAdd, False)
            Return ToDosAdd
        End Get
        Set(ByVal Value As Boolean)
            If Value <> ToDosAdd Then
                ChangeSeverity = SeverityLevel.Major
                _EmployeeTable.fldToDosAdd = Value
                HasChanged = True
            End If
            Exit Property
        End Set
    End Property
    Public Property ToDosEdit() As Boolean
        Get
            ToDosEdit = nz(_EmployeeTable.fldToDosEdit, False)
            Return ToDosEdit
        End Get
        Set(ByVal Value As Boolean)
            If Value <> ToDosEdit Then
                ChangeSeverity = SeverityLevel.Major
                _EmployeeTable.fldToDosEdit = Value
                HasChanged = True
            End If
            Exit Property
        End Set
    End Property
    Public Property ToDosDel() As Boolean
        Get
            ToDosDel = nz(_EmployeeTable.fldToDosDel, False)
            Return ToDosDel
        End Get
        Set(ByVal Value As Boolean)
            If Value <> ToDosDel Then
                ChangeSeverity = SeverityLevel.Major
                _EmployeeTable.fldToDosDel = Value
                HasChanged = True
            End If
            Exit Property
        End Set
    End Property
    ''' <summary>
    ''' The Calls* add, edit and delete rights are granted by SystemManager and record Major
    ''' severity.
    ''' </summary>
    Public Property CallsAdd() As Boolean
        Get
            CallsAdd = nz(_EmployeeTable.fldCallsAdd, False)
            Return CallsAdd
        End Get
        Set(ByVal Value As Boolean)
            If Value <> CallsAdd Then
                ChangeSeverity = SeverityLevel.Major
                _EmployeeTable.fldCallsAdd = Value
                HasChanged = True
            End If
            Exit Property
        End Set
    End Property
    Public Property CallsEdit() As Boolean
        Get
            CallsEdit = nz(_EmployeeTable.fldCallsEdit, False)
            Return CallsEdit
        End Get
        Set(ByVal Value As Boolean)
            If Value <> CallsEdit Then
                ChangeSeverity = SeverityLevel.Major
                _EmployeeTable.fldCallsEdit = Value
                HasChanged = True
            End If
            Exit Property
        End Set
    End Property
    Public Property CallsDel() As Boolean
        Get
            CallsDel = nz(_EmployeeTable.fldCallsDel, False)
            Return CallsDel
        End Get
        Set(ByVal Value As Boolean)
            If Value <> CallsDel Then
                ChangeSeverity = SeverityLevel.Major
                _EmployeeTable.fldCallsDel = Value
                HasChanged = True
            End If
            Exit Property
        End Set
    End Property
    ''' <summary>
    ''' Granted by AppointmentManager and cleared by UncheckAppointmentManager. A change records
    ''' Major severity.
    ''' </summary>
    Public Property ScheduleAdd() As Boolean

        Get
            ScheduleAdd = nz(_EmployeeTable.fldScheduleAdd, False)
            Return ScheduleAdd
        End Get
        Set(ByVal Value As Boolean)
            If Value <> ScheduleAdd Then
                ChangeSeverity = SeverityLevel.Major
                _EmployeeTable.fldScheduleAdd = Value
                HasChanged = True
            End If
            Exit Property
        End Set
    End Property
    Public Property ScheduleEdit() As Boolean

        Get
            ScheduleEdit = nz(_EmployeeTable.fldScheduleEdit, False)
            Return ScheduleEdit
        End Get
        Set(ByVal Value As Boolean)
            If Value <> ScheduleEdit Then
                ChangeSeverity = SeverityLevel.Major
                _EmployeeTable.fldScheduleEdit = Value
                HasChanged = True
            End If
            Exit Property
        End Set
    End Property
    Public Property ScheduleDel() As Boolean

        Get
            ScheduleDel = nz(_EmployeeTable.fldScheduleDel, False)
            Return ScheduleDel
        End Get
        Set(ByVal Value As Boolean)
            If Value <> ScheduleDel Then
                ChangeSeverity = SeverityLevel.Major
                _EmployeeTable.fldScheduleDel = Value
                HasChanged = True
            End If
            Exit Property
        End Set
    End Property

    ''' <summary>
    ''' One of the 16 rights granted by ProjectManager and cleared by UncheckProjectManager.
    ''' </summary>
    Public Property ProjectAdd() As Boolean
        Get
            ProjectAdd = nz(_EmployeeTable.fldProjectAdd, False)
            Return ProjectAdd
        End Get
        Set(ByVal Value As Boolean)
            If Value <> ProjectAdd Then
                ChangeSeverity = SeverityLevel.Major
                _EmployeeTable.fldProjectAdd = Value
                HasChanged = True
            End If
            Exit Property
        End Set
    End Property

    Public Property ProjectEdit() As Boolean
        Get
            ProjectEdit = nz(_EmployeeTable.fldProjectEdit, False)
            Return ProjectEdit
        End Get
        Set(ByVal Value As Boolean)
            If Value <> ProjectEdit Then
                ChangeSeverity = SeverityLevel.Major
                _EmployeeTable.fldProjectEdit = Value
                HasChanged = True
            End If
            Exit Property
        End Set
    End Property

    Public Property ProjectDel() As Boolean
        Get
            ProjectDel = nz(_EmployeeTable.fldProjectDel, False)
            Return ProjectDel
        End Get
        Set(ByVal Value As Boolean)
            If Value <> ProjectDel Then
                ChangeSeverity = SeverityLevel.Major
                _EmployeeTable.fldProjectDel = Value
                HasChanged = True
            End If
            Exit Property
        End Set
    End Property

    ''' <summary>
    ''' One of the six rights granted by RecordsManager.
    ''' </summary>
    Public Property RecordsAdd() As Boolean
        Get
            RecordsAdd = nz(_EmployeeTable.fldRecordsAdd, False)
            Return RecordsAdd
        End Get
        Set(ByVal Value As Boolean)
            If Value <> RecordsAdd Then
                ChangeSeverity = SeverityLevel.Major
                _EmployeeTable.fldRecordsAdd = Value
                HasChanged = True
            End If
            Exit Property
        End Set
    End Property

    Public Property RecordsEdit() As Boolean
        Get
            RecordsEdit = nz(_EmployeeTable.fldRecordsEdit, False)
            Return RecordsEdit
        End Get
        Set(ByVal Value As Boolean)
            If Value <> RecordsEdit Then
                ChangeSeverity = SeverityLevel.Major
                _EmployeeTable.fldRecordsEdit = Value
                HasChanged = True
            End If
            Exit Property
        End Set
    End Property

    Public Property RecordsDel() As Boolean
        Get
            RecordsDel = nz(_EmployeeTable.fldRecordsDel, False)
            Return RecordsDel
        End Get
        Set(ByVal Value As Boolean)
            If Value <> RecordsDel Then
                ChangeSeverity = SeverityLevel.Major
                _EmployeeTable.fldRecordsDel = Value
                HasChanged = True
            End If
            Exit Property
        End Set
    End Property
    <Obsolete("This field is never used as right, only as a way to turn other rights on and off.")>
    Public Property AllowAdd() As Boolean
        Get
            ' The setter writes without comparing and marks neither HasChanged nor severity.
            ' SystemManager is the only code here that sets these three flags.
            AllowAdd = nz(_EmployeeTable.fldAllowAdd, False)
            Return AllowAdd
        End Get
        Set(ByVal Value As Boolean)
            _EmployeeTable.fldAllowAdd = Value
            Exit Property
        End Set
    End Property
    <Obsolete("This field is never used as right, only as a way to turn other rights on and off.")>
    Public Property AllowEdit() As Boolean
        Get
            AllowEdit = nz(_EmployeeTable.fldAllowEdit, False)
            Return AllowEdit
        End Get
        Set(ByVal Value As Boolean)
            _EmployeeTable.fldAllowEdit = Value
            Exit Property
        End Set
    End Property
    <Obsolete("This field is never used as right, only as a way to turn other rights on and off.")>
    Public Property AllowDel() As Boolean
        Get
            AllowDel = nz(_EmployeeTable.fldAllowDel, False)
            Return AllowDel
        End Get
        Set(ByVal Value As Boolean)
            _EmployeeTable.fldAllowDel = Value
            Exit Property
        End Set
    End Property


    ''' <summary>
    ''' Granted by ContactManager but, unlike its neighbours, records no severity on change.
    ''' </summary>
    Public Property ContactClientServices() As Boolean
        Get
            ContactClientServices = nz(_EmployeeTable.fldContactClientServices, False)
            Return ContactClientServices
        End Get
        Set(ByVal Value As Boolean)
            If Value <> ContactClientServices Then
                _EmployeeTable.fldContactClientServices = Value
                HasChanged = True
            End If
            Exit Property
        End Set
    End Property
    ''' <summary>
    ''' Granted by SystemManager. A change records no severity.
    ''' </summary>
    Public Property NotesHistory() As Boolean

        Get
            NotesHistory = nz(_EmployeeTable.fldNotesHistory, False)
            Return NotesHistory
        End Get
        Set(ByVal Value As Boolean)
            If Value <> NotesHistory Then
                _EmployeeTable.fldNotesHistory = Value
                HasChanged = True
            End If
            Exit Property
        End Set
    End Property
    Public Property ToDosTransfer() As Boolean
        Get
            ToDosTransfer = nz(_EmployeeTable.fldToDosTransfer, False)
            Return ToDosTransfer
        End Get
        Set(ByVal Value As Boolean)
            If Value <> ToDosTransfer Then
                _EmployeeTable.fldToDosTransfer = Value
                HasChanged = True
            End If
            Exit Property
        End Set
    End Property
    ''' <summary>
    ''' Granted by SystemManager. A change records Major severity.
    ''' </summary>
    Public Property ToDosTimeCard() As Boolean
        Get
            ToDosTimeCard = nz(_EmployeeTable.fldToDosTimeCard, False)
            Return ToDosTimeCard
        End Get
        Set(ByVal Value As Boolean)
            If Value <> ToDosTimeCard Then
                ChangeSeverity = SeverityLevel.Major
                _EmployeeTable.fldToDosTimeCard = Value
                HasChanged = True
            End If
            Exit Property
        End Set
    End Property
    Public Property ToDosHistory() As Boolean
        Get
            ToDosHistory = nz(_EmployeeTable.fldToDosHistory, False)
            Return ToDosHistory
        End Get
        Set(ByVal Value As Boolean)
            If Value <> ToDosHistory Then
                _EmployeeTable.fldToDosHistory = Value
                HasChanged = True
            End If
            Exit Property
        End Set
    End Property
    ''' <summary>
    ''' Granted by SystemManager. A change records no severity.
    ''' </summary>
    Public Property CallsTransfer() As Boolean
        Get
            CallsTransfer = nz(_EmployeeTable.fldCallsTransfer, False)
            Return CallsTransfer
        End Get
        Set(ByVal Value As Boolean)
            If Value <> CallsTransfer Then
                _EmployeeTable.fldCallsTransfer = Value
                HasChanged = True
            End If
            Exit Property
        End Set
    End Property
    ''' <summary>
    ''' Granted by SystemManager. A change records Major severity.
    ''' </summary>
    Public Property CallsTimeCard() As Boolean
        Get
            CallsTimeCard = nz(_EmployeeTable.fldCallsTimeCard, False)
            Return CallsTimeCard
        End Get
        Set(ByVal Value As Boolean)
            If Value <> CallsTimeCard Then
                ChangeSeverity = SeverityLevel.Major
                _EmployeeTable.fldCallsTimeCard = Value
                HasChanged = True
            End If
            Exit Property
        End Set
    End Property
    Public Property CallsHistory() As Boolean
        Get
            CallsHistory = nz(_EmployeeTable.fldCallsHistory, False)
            Return CallsHistory
        End Get
        Set(ByVal Value As Boolean)
            If Value <> CallsHistory Then
                _EmployeeTable.fldCallsHistory = Value
                HasChanged = True
            End If
            Exit Property
        End Set
    End Property
    ''' <summary>
    ''' Granted by AppointmentManager. A change records no severity.
    ''' </summary>
    Public Property ScheduleTransfer() As Boolean
        Get
            ScheduleTransfer = nz(_EmployeeTable.fldScheduleTransfer, False)
            Return ScheduleTransfer
        End Get
        Set(ByVal Value As Boolean)
            If Value <> ScheduleTransfer Then
                _EmployeeTable.fldScheduleTransfer = Value
                HasChanged = True
            End If
            Exit Property
        End Set
    End Property
    ''' <summary>
    ''' Granted by AppointmentManager. A change records Major severity.
    ''' </summary>
    Public Property ScheduleTimeCard() As Boolean

        Get
            ScheduleTimeCard = nz(_EmployeeTable.fldScheduleTimeCard, False)
            Return ScheduleTimeCard
        End Get
        Set(ByVal Value As Boolean)
            If Value <> ScheduleTimeCard Then
                ChangeSeverity = SeverityLevel.Major
                _EmployeeTable.fldScheduleTimeCard = Value
                HasChanged = True
            End If
            Exit Property
        End Set
    End Property
    Public Property ScheduleHistory() As Boolean
        Get
            ScheduleHistory = nz(_EmployeeTable.fldScheduleHistory, False)
            Return ScheduleHistory
        End Get
        Set(ByVal Value As Boolean)
            If Value <> ScheduleHistory Then
                _EmployeeTable.fldScheduleHistory = Value
                HasChanged = True
            End If
            Exit Property
        End Set
    End Property
    Public Property ProjectPostStatus() As Boolean
        Get
            ProjectPostStatus = nz(_EmployeeTable.fldProjectPostStatus, False)
            Return ProjectPostStatus
        End Get
        Set(ByVal Value As Boolean)
            If Value <> ProjectPostStatus Then
                _EmployeeTable.fldProjectPostStatus = Value
                HasChanged = True
            End If
            Exit Property
        End Set
    End Property
    Public Property ProjectTimeCard() As Boolean
        Get
            ProjectTimeCard = nz(_EmployeeTable.fldProjectTimeCard, False)
            Return ProjectTimeCard
        End Get
        Set(ByVal Value As Boolean)
            If Value <> ProjectTimeCard Then
                ChangeSeverity = SeverityLevel.Major
                _EmployeeTable.fldProjectTimeCard = Value
                HasChanged = True
            End If
            Exit Property
        End Set
    End Property
    ''' <summary>
    ''' Paired with ProjectEditWorkList. A change records no severity.
    ''' </summary>
    Public Property ProjectStatusHistory() As Boolean

        Get
            ProjectStatusHistory = nz(_EmployeeTable.fldProjectStatusHistory, False)
            Return ProjectStatusHistory
        End Get
        Set(ByVal Value As Boolean)
            If Value <> ProjectStatusHistory Then
                _EmployeeTable.fldProjectStatusHistory = Value
                HasChanged = True
            End If
            ' Turning history off also turns ProjectEditWorkList off, so between them the two
            ' setters never leave the work-list right on without history. ProjectEditWorkList
            ' cascades only when it reads True, so this call cannot loop back.
            If Not ProjectStatusHistory Then ProjectEditWorkList = False

            Exit Property
        End Set
    End Property
    Public Property ProjectManage() As Boolean

        Get
            ProjectManage = nz(_EmployeeTable.fldProjectManage, False)
            Return ProjectManage
        End Get
        Set(ByVal Value As Boolean)
            If Value <> ProjectManage Then
                ChangeSeverity = SeverityLevel.Major
                _EmployeeTable.fldProjectManage = Value
                HasChanged = True
            End If
            Exit Property
        End Set
    End Property
    Public Property ProjectReports() As Boolean
        Get
            ProjectReports = nz(_EmployeeTable.fldProjectReports, False)
            Return ProjectReports
        End Get
        Set(ByVal Value As Boolean)
            If Value <> ProjectReports Then
                ChangeSeverity = SeverityLevel.Major
                _EmployeeTable.fldProjectReports = Value
                HasChanged = True
            End If
            Exit Property
        End Set
    End Property


    Public Property ProjectDelivery() As Boolean
        Get
            ProjectDelivery = nz(_EmployeeTable.fldProjectDelivery, False)
            Return ProjectDelivery
        End Get
        Set(ByVal Value As Boolean)
            If Value <> ProjectDelivery Then
                _EmployeeTable.fldProjectDelivery = Value
                HasChanged = True
            End If
            Exit Property
        End Set
    End Property


    Public Property ProjectList() As Boolean
        Get
            ProjectList = nz(_EmployeeTable.fldProjectList, False)
            Return ProjectList
        End Get
        Set(ByVal Value As Boolean)
            If Value <> ProjectList Then
                ChangeSeverity = SeverityLevel.Major
                _EmployeeTable.fldProjectList = Value
                HasChanged = True
            End If
            Exit Property
        End Set
    End Property
    ''' <summary>
    ''' Granted by ProjectManager and cleared by UncheckProjectManager.
    ''' </summary>
    Public Property BudgetSystem() As Boolean
        Get
            BudgetSystem = nz(_EmployeeTable.BudgetSystem, False)
            Return BudgetSystem
        End Get
        Set(ByVal Value As Boolean)
            If Value <> BudgetSystem Then
                ChangeSeverity = SeverityLevel.Major
                _EmployeeTable.BudgetSystem = Value
                HasChanged = True
            End If
            Exit Property
        End Set
    End Property
    Public Property BudgetUpdate() As Boolean
        Get
            BudgetUpdate = nz(_EmployeeTable.BudgetUpdate, False)
            Return BudgetUpdate
        End Get
        Set(ByVal Value As Boolean)
            If Value <> BudgetUpdate Then
                ChangeSeverity = SeverityLevel.Major
                _EmployeeTable.BudgetUpdate = Value
                HasChanged = True
            End If
            Exit Property
        End Set
    End Property
    Public Property ProjectEstimateProcessing() As Boolean
        Get
            ProjectEstimateProcessing = nz(_EmployeeTable.fldProjectEstimateProcessing, False)
            Return ProjectEstimateProcessing
        End Get
        Set(ByVal Value As Boolean)
            If Value <> ProjectEstimateProcessing Then
                ChangeSeverity = SeverityLevel.Major
                _EmployeeTable.fldProjectEstimateProcessing = Value
                HasChanged = True
            End If
            Exit Property
        End Set
    End Property
    Public Property BillingWIP() As Boolean
        Get
            BillingWIP = nz(_EmployeeTable.fldBillingWIP, False)
            Return BillingWIP
        End Get
        Set(ByVal Value As Boolean)
            If Value <> BillingWIP Then
                ChangeSeverity = SeverityLevel.Major
                _EmployeeTable.fldBillingWIP = Value
                HasChanged = True
            End If
            Exit Property
        End Set
    End Property
    ''' <summary>
    ''' Granted by BillingManager.
    ''' </summary>
    Public Property BillingInvoicing() As Boolean
        Get
            BillingInvoicing = nz(_EmployeeTable.fldBillingInvoicing, False)
            Return BillingInvoicing
        End Get
        Set(ByVal Value As Boolean)
            If Value <> BillingInvoicing Then
                ChangeSeverity = SeverityLevel.Major
                _EmployeeTable.fldBillingInvoicing = Value
                ' Turning invoicing off also clears the read-only column directly on the row,
                ' bypassing the BillingInvoicingReadOnly setter. The Major severity and HasChanged
                ' set here cover both columns.
                If Value = False Then
                    _EmployeeTable.fldBillingInvoicingReadOnly = False
                End If
                HasChanged = True
            End If
            Exit Property
        End Set
    End Property
    ''' <summary>
    ''' BillingManager sets this to False after granting invoicing, and UncheckBillingManager clears
    ''' it.
    ''' </summary>
    Public Property BillingInvoicingReadOnly() As Boolean
        Get
            BillingInvoicingReadOnly = nz(_EmployeeTable.fldBillingInvoicingReadOnly, False)
            Return BillingInvoicingReadOnly
        End Get
        Set(ByVal Value As Boolean)
            If Value <> BillingInvoicingReadOnly Then
                ChangeSeverity = SeverityLevel.Major
                _EmployeeTable.fldBillingInvoicingReadOnly = Value
                HasChanged = True
            End If
            Exit Property
        End Set
    End Property
    Public Property BillingReceivables() As Boolean
        Get
            BillingReceivables = nz(_EmployeeTable.fldBillingReceivables, False)
            Return BillingReceivables
        End Get
        Set(ByVal Value As Boolean)
            If Value <> BillingReceivables Then
                ChangeSeverity = SeverityLevel.Major
                _EmployeeTable.fldBillingReceivables = Value
                HasChanged = True
            End If
            Exit Property
        End Set
    End Property
    ''' <summary>
    ''' One of the six records rights.
    ''' </summary>
    Public Property RecordsBox() As Boolean
        Get
            RecordsBox = nz(_EmployeeTable.fldRecordsBox, False)
            Return RecordsBox
        End Get
        Set(ByVal Value As Boolean)
            If Value <> RecordsBox Then
                ChangeSeverity = SeverityLevel.Major
                _EmployeeTable.fldRecordsBox = Value
                HasChanged = True
            End If
            Exit Property
        End Set
    End Property
    Public Property RecordsManage() As Boolean
        Get
            RecordsManage = nz(_EmployeeTable.fldRecordsManage, False)
            Return RecordsManage
        End Get
        Set(ByVal Value As Boolean)
            If Value <> RecordsManage Then
                ChangeSeverity = SeverityLevel.Major
                _EmployeeTable.fldRecordsManage = Value
                HasChanged = True
            End If
            Exit Property
        End Set
    End Property
    Public Property RecordsReports() As Boolean
        Get
            RecordsReports = nz(_EmployeeTable.fldRecordsReports, False)
            Return RecordsReports
        End Get
        Set(ByVal Value As Boolean)
            If Value <> RecordsReports Then
                ChangeSeverity = SeverityLevel.Major
                _EmployeeTable.fldRecordsReports = Value
                HasChanged = True
            End If
            Exit Property
        End Set
    End Property
    ''' <summary>
    ''' Owning company ID, with 0 as the fallback. OfficeID is derived from it.
    ''' </summary>
    Public Property CompanyID() As Integer
        Get
            CompanyID = nz(_EmployeeTable.fldCompanyID, 0)
            Return CompanyID
        End Get
        Set(ByVal Value As Integer)
            ' The HasValue test makes an assignment equal to the fallback still write when the
            ' column is null. Setting 0 on a null column stores 0 and records Major severity.
            If Value <> CompanyID OrElse (_EmployeeTable.fldCompanyID.HasValue = False) Then
                ChangeSeverity = SeverityLevel.Major
                _EmployeeTable.fldCompanyID = Value
                HasChanged = True
            End If
            Exit Property
        End Set
    End Property
    ''' <summary>
    ''' No cascade or Uncheck method in this class touches this flag or SuperUser.
    ''' </summary>
    Public Property SuperAdmin() As Boolean
        Get
            SuperAdmin = nz(_EmployeeTable.fldSuperAdmin, False)
            Return SuperAdmin
        End Get
        Set(ByVal Value As Boolean)
            If Value <> SuperAdmin Then
                ChangeSeverity = SeverityLevel.Major
                _EmployeeTable.fldSuperAdmin = Value
                HasChanged = True
            End If
            Exit Property
        End Set
    End Property
    Public Property SuperUser() As Boolean
        Get
            SuperUser = nz(_EmployeeTable.fldSuperUser, False)
            Return SuperUser
        End Get
        Set(ByVal Value As Boolean)
            If Value <> SuperUser Then
                ChangeSeverity = SeverityLevel.Major
                _EmployeeTable.fldSuperUser = Value
                HasChanged = True
            End If
            Exit Property
        End Set
    End Property
    ''' <summary>
    ''' One of the 11 rights granted by DocumentManager.
    ''' </summary>
    Public Property DocumentCreate() As Boolean
        Get
            DocumentCreate = nz(_EmployeeTable.fldDocumentCreate, False)
            Return DocumentCreate
        End Get
        Set(ByVal Value As Boolean)
            If Value <> DocumentCreate Then
                ChangeSeverity = SeverityLevel.Major
                _EmployeeTable.fldDocumentCreate = Value
                HasChanged = True
            End If
            Exit Property
        End Set
    End Property
    Public Property DocumentDelete() As Boolean
        Get
            DocumentDelete = nz(_EmployeeTable.fldDocumentDelete, False)
            Return DocumentDelete
        End Get
        Set(ByVal Value As Boolean)
            If Value <> DocumentDelete Then
                ChangeSeverity = SeverityLevel.Major
                _EmployeeTable.fldDocumentDelete = Value
                HasChanged = True
            End If
            ' Whenever DocumentDelete reads True after the write, DocumentRemove is turned on too.
            ' Turning DocumentDelete off leaves DocumentRemove as it is.
            If DocumentDelete Then DocumentRemove = True
            Exit Property
        End Set
    End Property
    ''' <summary>
    ''' Reached through DocumentDelete's cascade rather than directly from DocumentManager.
    ''' UncheckDocumentManager clears it.
    ''' </summary>
    Public Property DocumentRemove() As Boolean
        Get
            DocumentRemove = nz(EmployeeTable.DocumentRemove, False)
            Return DocumentRemove
        End Get
        Set(ByVal Value As Boolean)
            If Value <> DocumentRemove Then
                ChangeSeverity = SeverityLevel.Major
                EmployeeTable.DocumentRemove = Value
                HasChanged = True
            End If
        End Set
    End Property
    Public Property DocumentDetails() As Boolean
        Get
            DocumentDetails = nz(_EmployeeTable.fldDocumentDetails, False)
            Return DocumentDetails
        End Get
        Set(ByVal Value As Boolean)
            If Value <> DocumentDetails Then
                ChangeSeverity = SeverityLevel.Major
                _EmployeeTable.fldDocumentDetails = Value
                HasChanged = True
            End If
            Exit Property
        End Set
    End Property
    Public Property DocumentAdd() As Boolean
        Get
            DocumentAdd = nz(_EmployeeTable.fldDocumentAdd, False)
            Return DocumentAdd
        End Get
        Set(ByVal Value As Boolean)
            If Value <> DocumentAdd Then
                ChangeSeverity = SeverityLevel.Major
                _EmployeeTable.fldDocumentAdd = Value
                HasChanged = True
            End If
            Exit Property
        End Set
    End Property
    Public Property DocumentCopyFile() As Boolean
        Get
            DocumentCopyFile = nz(_EmployeeTable.fldDocumentCopyFile, False)
            Return DocumentCopyFile
        End Get
        Set(ByVal Value As Boolean)
            If Value <> DocumentCopyFile Then
                _EmployeeTable.fldDocumentCopyFile = Value
                HasChanged = True
            End If
            Exit Property
        End Set
    End Property
    Public Property DocumentReports() As Boolean

        Get
            DocumentReports = nz(_EmployeeTable.fldDocumentReports, False)
            Return DocumentReports
        End Get
        Set(ByVal Value As Boolean)
            If Value <> DocumentReports Then
                ChangeSeverity = SeverityLevel.Major
                _EmployeeTable.fldDocumentReports = Value
                HasChanged = True
            End If
            Exit Property
        End Set
    End Property
    ''' <summary>
    ''' UpdateNameProperties writes here, so a hand-set full name is replaced by the next first,
    ''' middle or last name edit.
    ''' </summary>
    Public Property FullName() As String
        Get
            FullName = nz(_EmployeeTable.FullName, "")
            Return FullName
        End Get
        Set(ByVal Value As String)
            ' Capped at 50 characters. A change records Major severity, sets NeedsSync and raises
            ' NameChanged.
            If Value.Length > 50 Then Value = Value.Substring(0, 50)
            If Value <> FullName Then
                ChangeSeverity = SeverityLevel.Major
                _EmployeeTable.FullName = Value
                HasChanged = True
                NeedsSync = True
                ChangeSeverity = SeverityLevel.Major
                RaiseEvent NameChanged(Me)
            End If

            Exit Property
        End Set
    End Property
    ''' <summary>
    ''' Derived name in "Last, First" form, capped at 50 characters. A change raises NameChanged but
    ''' records no severity or NeedsSync.
    ''' </summary>
    Public Property LastFirstName() As String
        Get
            LastFirstName = nz(_EmployeeTable.LastFirstName, "")
            Return LastFirstName
        End Get
        Set(ByVal Value As String)
            If Value.Length > 50 Then Value = Value.Substring(0, 50)
            If Value <> LastFirstName Then

                _EmployeeTable.LastFirstName = Value
                HasChanged = True
                RaiseEvent NameChanged(Me)
            End If
            Exit Property
        End Set
    End Property
    ''' <summary>
    ''' Derived name in "F. Last" form. It follows the same cap and event rules as LastFirstName.
    ''' </summary>
    Public Property FirstInitialLastName() As String
        Get
            FirstInitialLastName = nz(_EmployeeTable.FirstInitialLastName, "")
            Return FirstInitialLastName
        End Get
        Set(ByVal Value As String)
            If Value.Length > 50 Then Value = Value.Substring(0, 50)
            If Value <> FirstInitialLastName Then

                _EmployeeTable.FirstInitialLastName = Value
                HasChanged = True
                RaiseEvent NameChanged(Me)
            End If
            Exit Property
        End Set
    End Property
    ''' <summary>
    ''' Time-sheet print preferences. A change marks HasChanged only.
    ''' </summary>
    Public Property TimeSheetPrintInterval() As Integer
        Get
            TimeSheetPrintInterval = nz(_EmployeeTable.fldTimeSheetPrintInterval, 0)
            Return TimeSheetPrintInterval
        End Get
        Set(ByVal Value As Integer)
            If Value <> TimeSheetPrintInterval Then
                _EmployeeTable.fldTimeSheetPrintInterval = Value
                HasChanged = True
            End If
            Exit Property
        End Set
    End Property
    Public Property TimeSheetPrintGroupByProjects() As Boolean
        Get
            TimeSheetPrintGroupByProjects = nz(_EmployeeTable.fldTimeSheetPrintGroupByProjects, False)
            Return TimeSheetPrintGroupByProjects
        End Get
        Set(ByVal Value As Boolean)
            If Value <> TimeSheetPrintGroupByProjects Then
                _EmployeeTable.fldTimeSheetPrintGroupByProjects = Value
                HasChanged = True
            End If
            Exit Property
        End Set
    End Property

    Public Property TimeSheetPrintSubTotalsByDate() As Boolean
        Get
            TimeSheetPrintSubTotalsByDate = nz(_EmployeeTable.fldTimeSheetPrintSubTotalsByDate, False)
            Return TimeSheetPrintSubTotalsByDate
        End Get
        Set(ByVal Value As Boolean)
            If Value <> TimeSheetPrintSubTotalsByDate Then
                _EmployeeTable.fldTimeSheetPrintSubTotalsByDate = Value
                HasChanged = True
            End If
            Exit Property
        End Set
    End Property

    ''' <summary>
    ''' Granted by DocumentManager. A change records no severity.
    ''' </summary>
    Public Property DocumentEmail() As Boolean
        Get
            DocumentEmail = nz(_EmployeeTable.fldDocumentEmail, False)
            Return DocumentEmail
        End Get
        Set(ByVal Value As Boolean)
            If Value <> DocumentEmail Then
                _EmployeeTable.fldDocumentEmail = Value
                HasChanged = True
            End If
            Exit Property
        End Set
    End Property

    ''' <summary>
    ''' Granted by DocumentManager. A change records no severity.
    ''' </summary>
    Public Property DocumentTimeCard() As Boolean
        Get
            DocumentTimeCard = nz(_EmployeeTable.fldDocumentTimeCard, False)
            Return DocumentTimeCard
        End Get
        Set(ByVal Value As Boolean)
            If Value <> DocumentTimeCard Then
                _EmployeeTable.fldDocumentTimeCard = Value
                HasChanged = True
            End If
            Exit Property
        End Set
    End Property
    Public Property DocumentPostStatus() As Boolean
        Get
            DocumentPostStatus = nz(_EmployeeTable.fldDocumentPostStatus, False)
            Return DocumentPostStatus
        End Get
        Set(ByVal Value As Boolean)
            If Value <> DocumentPostStatus Then
                _EmployeeTable.fldDocumentPostStatus = Value
                HasChanged = True
            End If
            Exit Property
        End Set
    End Property

    ''' <summary>
    ''' Manager flag for document rights. Turning it off does not clear them; UncheckDocumentManager
    ''' does.
    ''' </summary>
    Public Property DocumentManager() As Boolean
        Get
            DocumentManager = nz(_EmployeeTable.fldDocumentManager, False)
            Return DocumentManager
        End Get
        Set(ByVal Value As Boolean)
            If Value <> Me.DocumentManager Then

                ChangeSeverity = SeverityLevel.Major
                _EmployeeTable.fldDocumentManager = Value
                HasChanged = True
            End If
            ' Grants 11 rights. DocumentDelete's own cascade adds DocumentRemove, so 12 flags end
            ' up on.
            If Me.DocumentManager Then
                DocumentCreate = True
                DocumentDelete = True
                DocumentDetails = True
                DocumentEmail = True
                DocumentAdd = True
                DocumentCopyFile = True
                DocumentReports = True
                DocumentTimeCard = True
                DocumentReviewManager = True
                ESignatureRequests = True
                ESignatureFormLetterRequests = True
            End If
            Exit Property
        End Set
    End Property

    ''' <summary>
    ''' Decimal burden, with 0 as the fallback.
    ''' </summary>
    Public Property EmployeeBurden() As Decimal
        Get
            Return nz(_EmployeeTable.fldEmployeeBurden, 0)
        End Get
        Set(ByVal Value As Decimal)
            If Value <> EmployeeBurden Then
                _EmployeeTable.fldEmployeeBurden = Value
                HasChanged = True
                ' Raised after the write, so handlers reading EmployeeBurden get the new value.
                RaiseEvent RateChanged(Me)
            End If
            Exit Property
        End Set
    End Property
    Public Property ShowTips() As Boolean
        Get
            ShowTips = nz(_EmployeeTable.fldShowTips, False)
            Return ShowTips
        End Get
        Set(ByVal Value As Boolean)
            If Value <> ShowTips Then
                _EmployeeTable.fldShowTips = Value
                HasChanged = True
            End If
            Exit Property
        End Set
    End Property
    Public Property ScheduleTypeID() As Integer
        Get
            ScheduleTypeID = nz(_EmployeeTable.fldScheduleTypeID, 0)
            Return ScheduleTypeID
        End Get
        Set(ByVal Value As Integer)
            If Value <> ScheduleTypeID Then
                _EmployeeTable.fldScheduleTypeID = Value
                HasChanged = True
            End If
            Exit Property
        End Set
    End Property
    ''' <summary>
    ''' Integer viewer preferences with a fallback of 0. A change records no severity.
    ''' </summary>
    Public Property ImagerWidth() As Integer
        Get
            ImagerWidth = nz(_EmployeeTable.fldImagerWidth, 0)

            Return ImagerWidth
        End Get
        Set(ByVal Value As Integer)
            If Value <> ImagerWidth Then
                _EmployeeTable.fldImagerWidth = Value
                HasChanged = True
            End If
            Exit Property
        End Set
    End Property
    Public Property ImagerHeight() As Integer
        Get
            ImagerHeight = nz(_EmployeeTable.fldImagerHeight, 0)

            Return ImagerHeight
        End Get
        Set(ByVal Value As Integer)
            If Value <> ImagerHeight Then
                _EmployeeTable.fldImagerHeight = Value
                HasChanged = True
            End If
            Exit Property
        End Set
    End Property
    Public Property ImagerShowToolbar() As Boolean

        Get
            ImagerShowToolbar = nz(_EmployeeTable.fldImagerShowToolbar, False)
            Return ImagerShowToolbar
        End Get
        Set(ByVal Value As Boolean)
            If Value <> ImagerShowToolbar Then
                _EmployeeTable.fldImagerShowToolbar = Value
                HasChanged = True
            End If
            Exit Property
        End Set
    End Property
    Public Property ImagerAutoSize() As Integer
        Get
            ImagerAutoSize = nz(_EmployeeTable.fldImagerAutoSize, 0)

            Return ImagerAutoSize
        End Get
        Set(ByVal Value As Integer)
            If Value <> ImagerAutoSize Then
                _EmployeeTable.fldImagerAutoSize = Value
                HasChanged = True
            End If
            Exit Property
        End Set
    End Property
    Public Property ScheduleDurationHr() As Integer
        Get
            ScheduleDurationHr = nz(_EmployeeTable.fldScheduleDurationHr, 0)
            Return ScheduleDurationHr
        End Get
        Set(ByVal Value As Integer)
            If Value <> ScheduleDurationHr Then
                _EmployeeTable.fldScheduleDurationHr = Value
                HasChanged = True
            End If
            Exit Property
        End Set
    End Property
    Public Property ScheduleDurationMin() As Integer
        Get
            ScheduleDurationMin = nz(_EmployeeTable.fldScheduleDurationMin, 0)

            Return ScheduleDurationMin
        End Get
        Set(ByVal Value As Integer)
            If Value <> ScheduleDurationMin Then
                _EmployeeTable.fldScheduleDurationMin = Value
                HasChanged = True
            End If
            Exit Property
        End Set
    End Property
    ''' <summary>
    ''' Stored IP address. IsLoggedIn treats an empty value plus CurrentlyLoggedIn False as logged
    ''' out without querying.
    ''' </summary>
    Public Property IPAddress() As String
        Get
            Return nz(_EmployeeTable.fldIPAddress, "")
        End Get
        Set(ByVal Value As String)
            If Value <> IPAddress Then
                _EmployeeTable.fldIPAddress = Value
                HasChanged = True
            End If
            Exit Property
        End Set
    End Property
    ''' <summary>
    ''' Unlike the other EmpPopup* flags, a change records no severity.
    ''' </summary>
    Public Property EmpPopupEstimate() As Boolean

        Get
            EmpPopupEstimate = nz(_EmployeeTable.fldEmpPopupEstimate, False)
            Return EmpPopupEstimate
        End Get
        Set(ByVal Value As Boolean)
            If Value <> EmpPopupEstimate Then
                _EmployeeTable.fldEmpPopupEstimate = Value
                HasChanged = True
            End If
            Exit Property
        End Set
    End Property
    ''' <summary>
    ''' Granted by AppointmentManager. A change records Major severity.
    ''' </summary>
    Public Property ScheduleMultiple() As Boolean

        Get
            ScheduleMultiple = nz(_EmployeeTable.fldScheduleMultiple, False)
            Return ScheduleMultiple
        End Get
        Set(ByVal Value As Boolean)
            If Value <> ScheduleMultiple Then
                ChangeSeverity = SeverityLevel.Major
                _EmployeeTable.fldScheduleMultiple = Value
                HasChanged = True
            End If
            Exit Property
        End Set
    End Property
    Public Property NotesTimeCard() As Boolean
        Get
            NotesTimeCard = nz(_EmployeeTable.fldNotesTimeCard, False)
            Return NotesTimeCard
        End Get
        Set(ByVal Value As Boolean)
            If Value <> NotesTimeCard Then
                _EmployeeTable.fldNotesTimeCard = Value
                HasChanged = True
            End If
            Exit Property
        End Set
    End Property
    Public Property BillingReports() As Boolean
        Get
            BillingReports = nz(_EmployeeTable.fldBillingReports, False)
            Return BillingReports
        End Get
        Set(ByVal Value As Boolean)
            If Value <> BillingReports Then
                ChangeSeverity = SeverityLevel.Major
                _EmployeeTable.fldBillingReports = Value
                HasChanged = True
            End If
            Exit Property
        End Set
    End Property
    ''' <summary>
    ''' Capped at 12 characters. A change records no severity.
    ''' </summary>
    Public Property StaffNumber() As String
        Get
            StaffNumber = nz(_EmployeeTable.fldStaffNumber, "")
            Return StaffNumber
        End Get
        Set(ByVal Value As String)
            If Value.Length > 12 Then Value = Value.Substring(0, 12)
            If Value <> StaffNumber Then
                _EmployeeTable.fldStaffNumber = Value
                HasChanged = True
            End If

            Exit Property
        End Set
    End Property
    Public Property TimeCardInsertLongWorkCodeDescription() As Boolean
        Get
            TimeCardInsertLongWorkCodeDescription = nz(_EmployeeTable.fldTimeCardInsertLongWorkCodeDescription, False)
            Return TimeCardInsertLongWorkCodeDescription
        End Get
        Set(ByVal Value As Boolean)
            If Value <> TimeCardInsertLongWorkCodeDescription Then
                _EmployeeTable.fldTimeCardInsertLongWorkCodeDescription = Value
                HasChanged = True
            End If
            Exit Property
        End Set
    End Property
    Public Property ContactReports() As Boolean

        Get
            ContactReports = nz(_EmployeeTable.fldContactReports, False)
            Return ContactReports
        End Get
        Set(ByVal Value As Boolean)
            If Value <> ContactReports Then
                ChangeSeverity = SeverityLevel.Major
                _EmployeeTable.fldContactReports = Value
                HasChanged = True
            End If
            Exit Property
        End Set
    End Property
    ''' <summary>
    ''' The parameterless constructor sets this to the current time through this setter, so a new
    ''' employee starts with HasChanged set.
    ''' </summary>
    Property CreatedDate() As DateTime
        Get
            Return nz(_EmployeeTable.fldCreatedDate, Utility.NullDate)
        End Get
        Set(ByVal Value As DateTime)
            If CreatedDate <> Value Then
                _EmployeeTable.fldCreatedDate = Value
                HasChanged = True
            End If
        End Set
    End Property


    ''' <summary>
    ''' Granted by ContactManager and cleared by UncheckContactManager.
    ''' </summary>
    Public Property ActivityListManager() As Boolean
        Get
            ActivityListManager = nz(_EmployeeTable.fldActivityListManager, False)
            Return ActivityListManager
        End Get
        Set(ByVal Value As Boolean)
            If Value <> ActivityListManager Then
                ChangeSeverity = SeverityLevel.Major
                _EmployeeTable.fldActivityListManager = Value
                HasChanged = True
            End If
            Exit Property
        End Set
    End Property
    ''' <summary>
    ''' Stored in fldQBListID. RefString appends it after a tilde.
    ''' </summary>
    Public Property ListID() As String
        Get
            Return nz(_EmployeeTable.fldQBListID, "")
        End Get
        Set(ByVal Value As String)
            If Value <> ListID Then
                _EmployeeTable.fldQBListID = Value
                HasChanged = True
            End If
        End Set
    End Property
    Public Property QBEditSequence() As String
        Get
            Return nz(_EmployeeTable.fldQBEditSequence, "")

        End Get
        Set(ByVal Value As String)
            If Value <> QBEditSequence Then
                _EmployeeTable.fldQBEditSequence = Value
                HasChanged = True
            End If
        End Set
    End Property
    ''' <summary>
    ''' Boolean kept on the row. A change marks HasChanged only.
    ''' </summary>
    Public Property QBDirty() As Boolean
        Get
            Return nz(_EmployeeTable.fldQBDirty, False)
        End Get
        Set(ByVal Value As Boolean)
            If Value <> QBDirty Then
                _EmployeeTable.fldQBDirty = Value
                HasChanged = True
            End If
        End Set
    End Property
    Public Property QBOId() As String
        Get
            Return nz(_EmployeeTable.QBOId, String.Empty)
        End Get
        Set(value As String)
            If value <> QBOId Then
                _EmployeeTable.QBOId = value
                HasChanged = True
            End If
        End Set
    End Property

    Public Property QBOSyncToken() As String
        Get
            Return nz(_EmployeeTable.QBOSyncToken, String.Empty)
        End Get
        Set(value As String)
            If value <> QBOSyncToken Then
                _EmployeeTable.QBOSyncToken = value
                HasChanged = True
            End If
        End Set
    End Property

    Public Property SubContractor() As Boolean

        Get
            SubContractor = nz(_EmployeeTable.fldSubContractor, False)
            Return SubContractor
        End Get
        Set(ByVal Value As Boolean)
            If Value <> SubContractor Then
                _EmployeeTable.fldSubContractor = Value
                HasChanged = True
            End If
        End Set
    End Property

    Public Property QBErrorDescription() As String

        Get
            QBErrorDescription = nz(_EmployeeTable.fldQBErrorDescription, "")
            Return QBErrorDescription

        End Get
        Set(ByVal Value As String)
            If Value <> QBErrorDescription Then
                _EmployeeTable.fldQBErrorDescription = Value
                HasChanged = True
            End If
        End Set
    End Property

    Public Property PreferredLocation() As Integer
        Get
            PreferredLocation = nz(_EmployeeTable.fldPreferredLocation, 0)
            Return PreferredLocation
        End Get
        Set(ByVal Value As Integer)
            If Value <> PreferredLocation Then
                _EmployeeTable.fldPreferredLocation = Value
                HasChanged = True
            End If
        End Set
    End Property
    ''' <summary>
    ''' Decimal with a fallback of 0.
    ''' </summary>
    Property BeginningBalance() As Decimal
        Get
            Return nz(_EmployeeTable.fldBeginningBalance, 0)
        End Get
        Set(ByVal Value As Decimal)
            If Value <> BeginningBalance Then
                _EmployeeTable.fldBeginningBalance = Value
                HasChanged = True
            End If
        End Set
    End Property

    Public Property ScheduleReports() As Boolean
        Get
            ScheduleReports = nz(_EmployeeTable.fldScheduleReports, False)
            Return ScheduleReports
        End Get
        Set(ByVal Value As Boolean)
            If Value <> ScheduleReports Then
                _EmployeeTable.fldScheduleReports = Value
                HasChanged = True
            End If
        End Set
    End Property

    Property AllowProjectToTC() As Boolean
        Get
            Return nz(_EmployeeTable.fldAllowProjectToTC, False)
        End Get
        Set(ByVal Value As Boolean)
            If Value <> AllowProjectToTC Then
                _EmployeeTable.fldAllowProjectToTC = Value
                HasChanged = True
            End If
        End Set
    End Property

    Public Property AllowProjNoteToTC() As Boolean
        Get
            Return nz(_EmployeeTable.fldAllowProjNoteToTC, False)
        End Get
        Set(ByVal Value As Boolean)
            If Value <> AllowProjNoteToTC Then
                _EmployeeTable.fldAllowProjNoteToTC = Value
                HasChanged = True
            End If
        End Set
    End Property

    Public Property AllowStatusToTC() As Boolean
        Get
            Return nz(_EmployeeTable.fldAllowStatusToTC, False)
        End Get
        Set(ByVal Value As Boolean)
            If Value <> AllowStatusToTC Then
                _EmployeeTable.fldAllowStatusToTC = Value
                HasChanged = True
            End If
        End Set
    End Property

    Public Property Audit() As String
        Get
            Audit = nz(_EmployeeTable.fldAudit, "")
            Return Audit
        End Get
        Set(ByVal Value As String)

            If Value <> Audit Then
                _EmployeeTable.fldAudit = Value
                HasChanged = True
            End If
        End Set
    End Property

    Public Property CellCarrier() As Integer
        Get
            CellCarrier = nz(_EmployeeTable.fldPortalUserID, -1)
            Return CellCarrier
        End Get
        Set(ByVal Value As Integer)
            If Value <> CellCarrier Then
                _EmployeeTable.fldPortalUserID = Value
                HasChanged = True
            End If
        End Set
    End Property

    ''' <summary>
    ''' Integer work-code IDs with a fallback of 0. A change marks HasChanged only.
    ''' </summary>
    Public Property DefaultToDoWorkCodeID() As Integer
        Get
            DefaultToDoWorkCodeID = nz(_EmployeeTable.fldDefaultToDoWorkCodeID, 0)

            Return DefaultToDoWorkCodeID
        End Get
        Set(ByVal Value As Integer)
            If Value <> DefaultToDoWorkCodeID Then
                _EmployeeTable.fldDefaultToDoWorkCodeID = Value
                HasChanged = True
            End If
            Exit Property
        End Set
    End Property
    Public Property DefaultCallWorkCodeID() As Integer
        Get
            DefaultCallWorkCodeID = nz(_EmployeeTable.fldDefaultCallWorkCodeID, 0)

            Return DefaultCallWorkCodeID
        End Get
        Set(ByVal Value As Integer)
            If Value <> DefaultCallWorkCodeID Then
                _EmployeeTable.fldDefaultCallWorkCodeID = Value
                HasChanged = True
            End If
            Exit Property
        End Set
    End Property
    Public Property DefaultApptWorkCodeID() As Integer
        Get
            DefaultApptWorkCodeID = nz(_EmployeeTable.fldDefaultApptWorkCodeID, 0)

            Return DefaultApptWorkCodeID
        End Get
        Set(ByVal Value As Integer)
            If Value <> DefaultApptWorkCodeID Then
                _EmployeeTable.fldDefaultApptWorkCodeID = Value
                HasChanged = True
            End If
            Exit Property
        End Set
    End Property
    Public Property TimeCardSummaryListShowStatus() As Boolean
        Get
            TimeCardSummaryListShowStatus = nz(_EmployeeTable.fldTimeCardSummaryListShowStatus, False)
            Return TimeCardSummaryListShowStatus
        End Get
        Set(ByVal Value As Boolean)
            If Value <> TimeCardSummaryListShowStatus Then
                _EmployeeTable.fldTimeCardSummaryListShowStatus = Value
                HasChanged = True
            End If
            Exit Property
        End Set
    End Property

    ''' <summary>
    ''' Granted by ContactManager. A change records Major severity.
    ''' </summary>
    Property ContactFinancialInfo() As Boolean
        Get
            Return nz(_EmployeeTable.fldContactFinancialInfo, False)

        End Get
        Set(ByVal Value As Boolean)
            If Value <> ContactFinancialInfo Then

                ChangeSeverity = SeverityLevel.Major
                _EmployeeTable.fldContactFinancialInfo = Value
                HasChanged = True
            End If
        End Set
    End Property
    ''' <summary>
    ''' Granted by DocumentManager and cleared by UncheckDocumentManager.
    ''' </summary>
    Public Property DocumentReviewManager() As Boolean
        Get
            DocumentReviewManager = nz(_EmployeeTable.fldDocumentReviewManager, False)
            Return DocumentReviewManager
        End Get
        Set(ByVal Value As Boolean)
            If Value <> Me.DocumentReviewManager Then
                ChangeSeverity = SeverityLevel.Major
                _EmployeeTable.fldDocumentReviewManager = Value
                HasChanged = True
            End If
            Exit Property
        End Set
    End Property
    Public Property AllowReviewToTC() As Boolean
        Get
            AllowReviewToTC = nz(_EmployeeTable.fldAllowReviewToTC, False)
            Return AllowReviewToTC
        End Get
        Set(ByVal Value As Boolean)
            If Value <> AllowReviewToTC Then
                ChangeSeverity = SeverityLevel.Major
                _EmployeeTable.fldAllowReviewToTC = Value
                HasChanged = True
            End If
            Exit Property
        End Set
    End Property
    Public Property EmpPopupReview() As Boolean

        Get
            EmpPopupReview = nz(_EmployeeTable.fldEmpPopupReview, False)
            Return EmpPopupReview
        End Get
        Set(ByVal Value As Boolean)
            If Value <> EmpPopupReview Then
                ChangeSeverity = SeverityLevel.Major
                _EmployeeTable.fldEmpPopupReview = Value
                HasChanged = True
            End If
            Exit Property
        End Set
    End Property

    Public Property DisplayBalloonsForNewEvents() As Boolean
        Get
            DisplayBalloonsForNewEvents = nz(_EmployeeTable.fldDisplayBalloonsForNewEvents, False)
            Return DisplayBalloonsForNewEvents
        End Get
        Set(ByVal Value As Boolean)
            If Value <> DisplayBalloonsForNewEvents Then
                _EmployeeTable.fldDisplayBalloonsForNewEvents = Value
                HasChanged = True
            End If
            Exit Property
        End Set
    End Property
    ''' <summary>
    ''' Granted by ContactManager and cleared by UncheckContactManager. Like the other OutlookSync*
    ''' flags, a change records no severity.
    ''' </summary>
    Property OutlookSyncContacts() As Boolean
        Get
            Return nz(_EmployeeTable.fldOutlookSyncContacts, False)
        End Get
        Set(ByVal value As Boolean)
            If value <> OutlookSyncContacts Then

                _EmployeeTable.fldOutlookSyncContacts = value

                HasChanged = True

            End If

        End Set
    End Property
    Property OutlookSyncCalls() As Boolean
        Get
            Return nz(_EmployeeTable.fldOutlookSyncCalls, False)
        End Get
        Set(ByVal value As Boolean)
            If value <> OutlookSyncCalls Then

                _EmployeeTable.fldOutlookSyncCalls = value

                HasChanged = True

            End If

        End Set
    End Property
    Property OutlookSyncToDos() As Boolean
        Get
            Return nz(_EmployeeTable.fldOutlookSyncToDos, False)
        End Get
        Set(ByVal value As Boolean)
            If value <> OutlookSyncToDos Then

                _EmployeeTable.fldOutlookSyncToDos = value

                HasChanged = True

            End If

        End Set
    End Property
    Property OutlookSyncSchedule() As Boolean
        Get
            Return nz(_EmployeeTable.fldOutlookSyncSchedule, False)
        End Get
        Set(ByVal value As Boolean)
            If value <> OutlookSyncSchedule Then

                _EmployeeTable.fldOutlookSyncSchedule = value

                HasChanged = True
            End If

        End Set
    End Property
    Property OutlookSyncContactsAccountManager() As Boolean
        Get
            Return nz(_EmployeeTable.fldOutlookSyncContactsAccountManager, False)
        End Get
        Set(ByVal value As Boolean)
            If value <> OutlookSyncContactsAccountManager Then

                _EmployeeTable.fldOutlookSyncContactsAccountManager = value

                HasChanged = True

            End If

        End Set
    End Property
    Property OutlookSyncScheduleCompleted() As Boolean
        Get
            Return nz(_EmployeeTable.fldOutlookSyncScheduleCompleted, False)
        End Get
        Set(ByVal value As Boolean)
            If value <> OutlookSyncScheduleCompleted Then

                _EmployeeTable.fldOutlookSyncScheduleCompleted = value

                HasChanged = True

            End If

        End Set
    End Property
    Property OutlookSyncCallsCompleted() As Boolean
        Get
            Return nz(_EmployeeTable.fldOutlookSyncCallsCompleted, False)
        End Get
        Set(ByVal value As Boolean)
            If value <> OutlookSyncCallsCompleted Then

                _EmployeeTable.fldOutlookSyncCallsCompleted = value

                HasChanged = True

            End If

        End Set
    End Property
    Property OutlookSyncToDosCompleted() As Boolean
        Get
            Return nz(_EmployeeTable.fldOutlookSyncToDosCompleted, False)
        End Get
        Set(ByVal value As Boolean)
            If value <> OutlookSyncToDosCompleted Then

                _EmployeeTable.fldOutlookSyncToDosCompleted = value

                HasChanged = True

            End If

        End Set
    End Property
    Property OutlookSyncEmail() As Boolean
        Get
            Return nz(_EmployeeTable.fldOutlookSyncEmail, False)
        End Get
        Set(ByVal value As Boolean)
            If value <> OutlookSyncEmail Then

                _EmployeeTable.fldOutlookSyncEmail = value

                HasChanged = True

            End If

        End Set
    End Property

    Property OutlookSyncAutoEnabled() As Boolean
        Get
            Return nz(_EmployeeTable.fldOutlookSyncAutoEnabled, False)
        End Get
        Set(ByVal value As Boolean)
            If value <> OutlookSyncAutoEnabled Then
                _EmployeeTable.fldOutlookSyncAutoEnabled = value
                HasChanged = True
            End If
        End Set
    End Property
    ''' <summary>
    ''' Integer interval with a fallback of 0.
    ''' </summary>
    Property OutlookSyncInterval() As Integer
        Get
            Return nz(_EmployeeTable.fldOutlookSyncInterval, 0)
        End Get
        Set(ByVal value As Integer)
            If value <> OutlookSyncInterval Then
                _EmployeeTable.fldOutlookSyncInterval = value
                HasChanged = True
            End If
        End Set
    End Property

    Property OutlookSyncTo() As Boolean
        Get
            Return nz(_EmployeeTable.fldOutlookSyncTo, False)
        End Get
        Set(ByVal value As Boolean)
            If value <> OutlookSyncTo Then
                _EmployeeTable.fldOutlookSyncTo = value
                HasChanged = True
            End If
        End Set
    End Property

    Property OutlookSyncFrom() As Boolean
        Get
            Return nz(_EmployeeTable.fldOutlookSyncFrom, False)
        End Get
        Set(ByVal value As Boolean)
            If value <> OutlookSyncFrom Then
                _EmployeeTable.fldOutlookSyncFrom = value
                HasChanged = True
            End If
        End Set
    End Property

    Property OutlookSyncCategories() As Boolean
        Get
            Return nz(_EmployeeTable.fldOutlookSyncCategories, False)
        End Get
        Set(ByVal value As Boolean)
            If value <> OutlookSyncCategories Then
                _EmployeeTable.fldOutlookSyncCategories = value
                HasChanged = True
            End If
        End Set
    End Property

    ''' <summary>
    ''' Column on the row, separate from the PortConfig computer name that IsLoggedIn consults.
    ''' </summary>
    Public Property ComputerName() As String
        Get
            Return nz(_EmployeeTable.fldComputerName, "")
        End Get
        Set(ByVal value As String)
            If value <> ComputerName Then
                _EmployeeTable.fldComputerName = value
                HasChanged = True
            End If
        End Set
    End Property

    Public Property IsSalary() As Boolean
        Get
            Return nz(_EmployeeTable.fldIsSalary, False)
        End Get
        Set(ByVal value As Boolean)
            If value <> IsSalary Then
                _EmployeeTable.fldIsSalary = value
                HasChanged = True
            End If
        End Set
    End Property

    Public Property AlwaysConnectToQuickBooks() As Boolean
        Get
            Return nz(_EmployeeTable.fldAlwaysConnectToQuickBooks, False)
        End Get
        Set(value As Boolean)
            If value <> AlwaysConnectToQuickBooks Then
                _EmployeeTable.fldAlwaysConnectToQuickBooks = value
                HasChanged = True
            End If
        End Set
    End Property
    ''' <summary>
    ''' A change sets NeedsSync as well as HasChanged, like Officer and Statutory below.
    ''' </summary>
    Property Owner() As Boolean
        Get
            Return nz(_EmployeeTable.fldOwner, False)
        End Get
        Set(value As Boolean)
            If value <> Owner Then
                _EmployeeTable.fldOwner = value
                HasChanged = True
                NeedsSync = True
            End If
        End Set
    End Property
    Property Officer() As Boolean
        Get
            Return nz(_EmployeeTable.fldOfficer, False)
        End Get
        Set(value As Boolean)
            If value <> Officer Then
                _EmployeeTable.fldOfficer = value
                HasChanged = True
                NeedsSync = True
            End If
        End Set
    End Property
    Property Statutory() As Boolean
        Get
            Return nz(_EmployeeTable.fldStatutory, False)
        End Get
        Set(value As Boolean)
            If value <> Statutory Then
                _EmployeeTable.fldStatutory = value
                HasChanged = True
                NeedsSync = True
            End If
        End Set
    End Property

    ''' <summary>
    ''' Membership in RegistrySettings.CalendarEmployees, not a column. Reads and writes do not
    ''' touch the row.
    ''' </summary>
    Public Property IsSelected As Boolean
        Get
            Return RegistrySettings.CalendarEmployees.Contains(EmployeeID)
        End Get
        Set(value As Boolean)
            If value <> IsSelected Then
                ' The list is edited, then assigned back so the change goes through the
                ' CalendarEmployees setter. The Contains checks keep the ID from being added
                ' twice, and the row is not marked changed.
                Dim employees As List(Of Integer) = RegistrySettings.CalendarEmployees
                If value Then
                    If Not employees.Contains(EmployeeID) Then employees.Add(EmployeeID)
                Else
                    If employees.Contains(EmployeeID) Then employees.Remove(EmployeeID)
                End If
                RegistrySettings.CalendarEmployees = employees
            End If
        End Set
    End Property

    ''' <summary>
    ''' Reads the first EmployeeInformations row. The row constructor adds one when none exists,
    ''' unless it was called with isOTX or Nothing; an empty collection makes index 0 throw.
    ''' </summary>
    Public Property IsAltWorkSchedule() As Boolean
        Get
            Return nz(EmployeeTable.EmployeeInformations(0).IsAltWorkSchedule, False)
        End Get
        Set(ByVal value As Boolean)

            If value <> IsAltWorkSchedule Then
                EmployeeTable.EmployeeInformations(0).IsAltWorkSchedule = value
                HasChanged = True
            End If

        End Set
    End Property
    ''' <summary>
    ''' A null column falls back to True, matching the default the constructor writes for a new
    ''' information row.
    ''' </summary>
    Public Property ScheduleAppointmentConflictChecking() As Boolean
        Get
            Return nz(EmployeeTable.EmployeeInformations(0).ScheduleAppointmentConflictChecking, True)
        End Get
        Set(ByVal value As Boolean)

            If value <> ScheduleAppointmentConflictChecking Then
                EmployeeTable.EmployeeInformations(0).ScheduleAppointmentConflictChecking = value
                HasChanged = True
            End If

        End Set
    End Property
    ''' <summary>
    ''' Members take implicit values 0 to 3, so Five_Eight is 0, the value used both as the getter
    ''' fallback and by the constructor.
    ''' </summary>
    Public Enum AltWorkSchedulTypes
        Five_Eight
        Four_Ten
        Three_Twelve
        Six_Sixty
    End Enum
    Public Property AltWorkScheduleType() As AltWorkSchedulTypes
        Get
            ' The stored integer is cast back to the enum, with Five_Eight as the fallback.
            Return CType(nz(EmployeeTable.EmployeeInformations(0).AltWorkScheduleType, AltWorkSchedulTypes.Five_Eight), AltWorkSchedulTypes)
        End Get
        Set(ByVal value As AltWorkSchedulTypes)
            If value <> AltWorkScheduleType Then
                EmployeeTable.EmployeeInformations(0).AltWorkScheduleType = value
                HasChanged = True
            End If
        End Set
    End Property

    ''' <summary>
    ''' Manager flag for contact rights. Turning it off leaves those rights in place until
    ''' UncheckContactManager runs.
    ''' </summary>
    Public Property ContactManager() As Boolean
        Get
            ContactManager = nz(_EmployeeTable.fldContactManager, False)
            Return ContactManager
        End Get
        Set(ByVal Value As Boolean)
            If Value <> Me.ContactManager Then
                ChangeSeverity = SeverityLevel.Major
                _EmployeeTable.fldContactManager = Value
                HasChanged = True
            End If
            ' Grants 16 contact-related rights, including ActivityListManager and
            ' OutlookSyncContacts.
            If Me.ContactManager Then
                ContactAdd = True
                ContactClientServices = True
                ContactDel = True
                ContactEdit = True
                ContactFinancialInfo = True
                ContactReports = True
                ActivityListManager = True
                AltAdd = True
                AltDel = True
                AltEdit = True
                PersonalAdd = True
                PersonalDel = True
                PersonalEdit = True
                LinkAdd = True
                LinkDel = True
                OutlookSyncContacts = True
            End If
            Exit Property
        End Set
    End Property

    ''' <summary>
    ''' Manager flag for the four PortalUpdate* rights.
    ''' </summary>
    Public Property PortalManager() As Boolean
        Get
            PortalManager = nz(_EmployeeTable.fldPortalManager, False)
            Return PortalManager
        End Get
        Set(ByVal Value As Boolean)
            If Value <> PortalManager Then
                ChangeSeverity = SeverityLevel.Major
                _EmployeeTable.fldPortalManager = Value
                HasChanged = True
            End If
            ' Grants the four PortalUpdate* rights. UncheckPortalManager clears them along with
            ' this flag.
            If PortalManager Then
                PortalUpdateContacts = True
                PortalUpdateDocuments = True
                PortalUpdateInvoices = True
                PortalUpdateProjects = True
            End If
            Exit Property
        End Set
    End Property

    Public Property PortalUpdateContacts() As Boolean
        Get
            PortalUpdateContacts = nz(_EmployeeTable.fldPortalUpdateContacts, False)
            Return PortalUpdateContacts
        End Get
        Set(ByVal Value As Boolean)
            If Value <> PortalUpdateContacts Then
                ChangeSeverity = SeverityLevel.Major
                _EmployeeTable.fldPortalUpdateContacts = Value
                HasChanged = True
            End If
            Exit Property
        End Set
    End Property
    Public Property PortalUpdateProjects() As Boolean
        Get
            PortalUpdateProjects = nz(_EmployeeTable.fldPortalUpdateProjects, False)
            Return PortalUpdateProjects
        End Get
        Set(ByVal Value As Boolean)
            If Value <> PortalUpdateProjects Then
                ChangeSeverity = SeverityLevel.Major
                _EmployeeTable.fldPortalUpdateProjects = Value
                HasChanged = True
            End If
            Exit Property
        End Set
    End Property

    Public Property PortalUpdateInvoices() As Boolean
        Get
            PortalUpdateInvoices = nz(_EmployeeTable.fldPortalUpdateInvoices, False)
            Return PortalUpdateInvoices
        End Get
        Set(ByVal Value As Boolean)
            If Value <> PortalUpdateInvoices Then
                ChangeSeverity = SeverityLevel.Major
                _EmployeeTable.fldPortalUpdateInvoices = Value
                HasChanged = True
            End If
            Exit Property
        End Set
    End Property
    Public Property PortalUpdateDocuments() As Boolean

        Get
            PortalUpdateDocuments = nz(_EmployeeTable.fldPortalUpdateDocuments, False)
            Return PortalUpdateDocuments
        End Get
        Set(ByVal Value As Boolean)
            If Value <> PortalUpdateDocuments Then
                ChangeSeverity = SeverityLevel.Major
                _EmployeeTable.fldPortalUpdateDocuments = Value
                HasChanged = True
            End If
            Exit Property
        End Set
    End Property
    ''' <summary>
    ''' Granted by ProjectManager, but a change records no severity, and the same goes for
    ''' ProjectDateEdit.
    ''' </summary>
    Public Property ProjectCompletion() As Boolean
        Get
            ProjectCompletion = nz(_EmployeeTable.ProjectCompletion, False)
            Return ProjectCompletion
        End Get
        Set(ByVal Value As Boolean)
            If Value <> ProjectCompletion Then
                _EmployeeTable.ProjectCompletion = Value
                HasChanged = True
            End If
        End Set
    End Property

    Public Property ProjectDateEdit() As Boolean
        Get
            ProjectDateEdit = nz(_EmployeeTable.ProjectDateEdit, False)
            Return ProjectDateEdit
        End Get
        Set(ByVal Value As Boolean)
            If Value <> ProjectDateEdit Then
                _EmployeeTable.ProjectDateEdit = Value
                HasChanged = True
            End If
        End Set
    End Property


    Public ReadOnly Property InitialsAndName() As String
        Get
            ' The separator is always present, so empty initials and name give " - ". "ABC" and
            ' "Anna B. Cole" give "ABC - Anna B. Cole".
            Return nz(Initials & " - " & FullName, "")
        End Get
    End Property
    Public ReadOnly Property DocNameString() As String
        Get
            ' Uses two spaces on each side of the dash, unlike InitialsAndName.
            Return Initials & "  -  " & FullName
        End Get
    End Property
    Public ReadOnly Property OfficeID() As String
        Get

            ' Looked up from CompanyID on every read; nothing is cached.
            Return DataStoreRepository.GetOfficeID(Me.CompanyID)
        End Get
    End Property
    ''' <summary>
    ''' Integer with a fallback of 0.
    ''' </summary>
    Public Property PreparerID() As Integer
        Get
            Return nz(EmployeeTable.PreparerID, 0)
        End Get
        Set(ByVal Value As Integer)
            If Value <> PreparerID Then

                EmployeeTable.PreparerID = Value
                HasChanged = True
            End If
        End Set
    End Property


    Property PortalEmailAddress() As String
        Get
            ' Stored text passes through FromBase64String on read, with an empty string used when
            ' the column is null.
            Return DirectCast(nz(EmployeeTable.PortalEmail, ""), String).FromBase64String
        End Get
        Set(value As String)
            ' Nothing becomes an empty string before ToBase64String, so the stored column is never
            ' set from a Nothing reference.
            value = If(value, "").ToBase64String
            If Not PortalEmailAddress = value Then
                ChangeSeverity = SeverityLevel.Major
                HasChanged = True
                EmployeeTable.PortalEmail = value
            End If
        End Set
    End Property

    Property PortalPassword() As String
        Get
            ' Read and written through the same Base64 extension methods as PortalEmailAddress.
            Return DirectCast(nz(EmployeeTable.PortalPassword, ""), String).FromBase64String
        End Get
        Set(value As String)
            value = If(value, "").ToBase64String
            If Not PortalPassword = value Then
                ChangeSeverity = SeverityLevel.Major
                HasChanged = True
                EmployeeTable.PortalPassword = value
            End If
        End Set
    End Property

    Property PortalID() As Integer
        Get
            ' Reads fldPortalUserID with a fallback of 0. A change records Major severity.
            Return nz(EmployeeTable.fldPortalUserID, 0)
        End Get
        Set(value As Integer)
            If Not PortalID = value Then
                ChangeSeverity = SeverityLevel.Major
                HasChanged = True
                EmployeeTable.fldPortalUserID = value
            End If
        End Set
    End Property

    Public Property OTisPTO() As Boolean
        Get
            Return nz(_EmployeeTable.OTisPTO, False)
        End Get
        Set(ByVal Value As Boolean)
            If Value <> OTisPTO Then
                _EmployeeTable.OTisPTO = Value
                HasChanged = True
            End If
        End Set
    End Property

    ''' <summary>
    ''' Bit flags: days combine with Or, and None (0) means no day is set.
    ''' </summary>
    <Flags()> _
    Public Enum WorkDays
        None = 0
        Sunday = 1
        Monday = 2
        Tuesday = 4
        Wednesday = 8
        Thursday = 16
        Friday = 32
        Saturday = 64
    End Enum


    Public Property WorkWeek As WorkDays
        Get
            ' The fallback combines Monday through Friday: 2+4+8+16+32 = 62.
            Return nz(_EmployeeTable.WorkWeek, WorkDays.Monday Or WorkDays.Tuesday Or WorkDays.Wednesday Or WorkDays.Thursday Or WorkDays.Friday)
        End Get
        Set(ByVal Value As WorkDays)
            If Value <> WorkWeek Then
                _EmployeeTable.WorkWeek = Value
                HasChanged = True
            End If

        End Set
    End Property

    Public Property SendEmailReminders() As Boolean
        Get
            Return nz(_EmployeeTable.SendEmailReminders, False)
        End Get
        Set(ByVal Value As Boolean)
            If Value <> SendEmailReminders Then
                _EmployeeTable.SendEmailReminders = Value
                HasChanged = True
            End If

        End Set
    End Property

    ''' <summary>
    ''' Free text stored as given.
    ''' </summary>
    Public Property EmailReminderScheduleTypes() As String
        Get
            Return nz(_EmployeeTable.EmailReminderScheduleTypes, "")
        End Get
        Set(ByVal Value As String)
            If Value <> EmailReminderScheduleTypes Then
                _EmployeeTable.EmailReminderScheduleTypes = Value
                HasChanged = True
            End If
        End Set
    End Property

    ''' <summary>
    ''' Broad grant that turns on the seven manager flags, TimeKeeper and many module rights.
    ''' Turning it off clears only this column.
    ''' </summary>
    Public Property SystemManager() As Boolean
        Get
            SystemManager = nz(EmployeeTable.SystemManager, False)

            Return SystemManager
        End Get
        Set(ByVal Value As Boolean)
            If Value <> SystemManager Then
                ChangeSeverity = SeverityLevel.Major
                Me.EmployeeTable.SystemManager = Value
                HasChanged = True
            End If
            ' Each manager assignment runs that manager's own cascade, so this fans out to
            ' schedule, billing, contact, document, portal, project and records rights. It then
            ' sets AllowAdd, AllowEdit, AllowDel and the calls, notes, to-do, project-note and
            ' ProFileUse rights directly.
            If SystemManager Then
                AppointmentManager = True
                BillingManager = True
                ContactManager = True
                DocumentManager = True
                PortalManager = True
                ProjectManager = True
                RecordsManager = True
                TimeKeeper = True

                AllowAdd = True
                AllowEdit = True
                AllowDel = True
                CallsAdd = True
                CallsDel = True
                CallsEdit = True
                CallsTransfer = True
                CallsTimeCard = True
                CallsHistory = True
                NotesAdd = True
                NotesDel = True
                NotesEdit = True
                NotesHistory = True
                NotesTimeCard = True
                ToDosAdd = True
                ToDosDel = True
                ToDosEdit = True
                ToDosHistory = True
                ToDosTimeCard = True
                ToDosTransfer = True
                ProjectNoteAdd = True
                ProjectNoteEdit = True
                ProjectNoteDelete = True
                ProFileUse = True
            End If
        End Set
    End Property

    ''' <summary>
    ''' No cascade. Admin grants it and UncheckAdmin clears it.
    ''' </summary>
    Public Property HRManager() As Boolean
        Get
            HRManager = nz(EmployeeTable.HRManager, False)

            Return HRManager
        End Get
        Set(ByVal Value As Boolean)
            If Value <> HRManager Then
                ChangeSeverity = SeverityLevel.Major
                Me.EmployeeTable.HRManager = Value
                HasChanged = True
            End If
        End Set
    End Property

    ''' <summary>
    ''' Granted by Admin and cleared by UncheckAdmin.
    ''' </summary>
    Public Property StaffBudget() As Boolean
        Get
            StaffBudget = nz(EmployeeTable.StaffBudget, False)
            Return StaffBudget
        End Get
        Set(ByVal Value As Boolean)
            If Value <> StaffBudget Then
                ChangeSeverity = SeverityLevel.Major
                Me.EmployeeTable.StaffBudget = Value
                HasChanged = True
            End If
        End Set
    End Property

    ''' <summary>
    ''' Umbrella flag for the eight Setup* rights.
    ''' </summary>
    Public Property SystemSetup() As Boolean
        Get
            SystemSetup = nz(EmployeeTable.SystemSetup, False)

            Return SystemSetup
        End Get
        Set(ByVal Value As Boolean)
            If Value <> SystemSetup Then
                ChangeSeverity = SeverityLevel.Major
                Me.EmployeeTable.SystemSetup = Value
                HasChanged = True
            End If
            ' Grants the eight Setup* rights. UncheckSetup clears the same eight.
            If SystemSetup Then
                SetupBilling = True
                SetupContacts = True
                SetupDocuments = True
                SetupMyCompanyInfo = True
                SetupOutlookSync = True
                SetupProjects = True
                SetupSchedule = True
                SetupStaff = True
            End If
        End Set
    End Property

    ''' <summary>
    ''' Granted by SystemSetup. A change records Major severity.
    ''' </summary>
    Public Property SetupBilling() As Boolean
        Get
            SetupBilling = nz(EmployeeTable.SetupBilling, False)

            Return SetupBilling
        End Get
        Set(ByVal Value As Boolean)
            If Value <> SetupBilling Then
                ChangeSeverity = SeverityLevel.Major
                Me.EmployeeTable.SetupBilling = Value
                HasChanged = True
            End If
        End Set
    End Property

    Public Property SetupContacts() As Boolean
        Get
            SetupContacts = nz(EmployeeTable.SetupContacts, False)

            Return SetupContacts
        End Get
        Set(ByVal Value As Boolean)
            If Value <> SetupContacts Then
                ChangeSeverity = SeverityLevel.Major
                Me.EmployeeTable.SetupContacts = Value
                HasChanged = True
            End If
        End Set
    End Property

    Public Property SetupDocuments() As Boolean
        Get
            SetupDocuments = nz(EmployeeTable.SetupDocuments, False)

            Return SetupDocuments
        End Get
        Set(ByVal Value As Boolean)
            If Value <> SetupDocuments Then
                ChangeSeverity = SeverityLevel.Major
                Me.EmployeeTable.SetupDocuments = Value
                HasChanged = True
            End If
        End Set
    End Property

    Public Property SetupMyCompanyInfo() As Boolean
        Get
            SetupMyCompanyInfo = nz(EmployeeTable.SetupMyCompanyInfo, False)

            Return SetupMyCompanyInfo
        End Get
        Set(ByVal Value As Boolean)
            If Value <> SetupMyCompanyInfo Then
                ChangeSeverity = SeverityLevel.Major
                Me.EmployeeTable.SetupMyCompanyInfo = Value
                HasChanged = True
            End If
        End Set
    End Property

    Public Property SetupProjects() As Boolean
        Get
            SetupProjects = nz(EmployeeTable.SetupProjects, False)

            Return SetupProjects
        End Get
        Set(ByVal Value As Boolean)
            If Value <> SetupProjects Then
                ChangeSeverity = SeverityLevel.Major
                Me.EmployeeTable.SetupProjects = Value
                HasChanged = True
            End If
        End Set
    End Property

    Public Property SetupSchedule() As Boolean
        Get
            SetupSchedule = nz(EmployeeTable.SetupSchedule, False)

            Return SetupSchedule
        End Get
        Set(ByVal Value As Boolean)
            If Value <> SetupSchedule Then
                ChangeSeverity = SeverityLevel.Major
                Me.EmployeeTable.SetupSchedule = Value
                HasChanged = True
            End If
        End Set
    End Property

    Public Property SetupStaff() As Boolean
        Get
            SetupStaff = nz(EmployeeTable.SetupStaff, False)

            Return SetupStaff
        End Get
        Set(ByVal Value As Boolean)
            If Value <> SetupStaff Then
                ChangeSeverity = SeverityLevel.Major
                Me.EmployeeTable.SetupStaff = Value
                HasChanged = True
            End If
        End Set
    End Property

    ''' <summary>
    ''' Granted by SystemSetup but, unlike the other Setup* rights, records no severity.
    ''' </summary>
    Public Property SetupOutlookSync() As Boolean
        Get
            SetupOutlookSync = nz(EmployeeTable.SetupOutlookSync, False)

            Return SetupOutlookSync
        End Get
        Set(ByVal Value As Boolean)
            If Value <> SetupOutlookSync Then
                Me.EmployeeTable.SetupOutlookSync = Value
                HasChanged = True
            End If
        End Set
    End Property

    Public Property DepartmentID() As Integer
        Get
            ' Read from tblWorkCodeDeptRelationships, keyed by this employee's ID in
            ' fldWorkCodeID. Returns 0 when there is no relation.
            Return nz(DLookup("fldWorkCodeDeptID", "tblWorkCodeDeptRelationships", "fldWorkCodeID = @p0", New SqlClient.SqlParameter("@p0", Me.EmployeeID)), 0)
        End Get
        Set(ByVal value As Integer)
            ' Writes go straight to the database through RunSQL, not through the row. They take
            ' effect immediately and do not mark HasChanged. When a relation exists, a positive
            ' value updates it and zero or less deletes it.
            If Me.DepartmentID > 0 Then
                If value > 0 Then
                    RunSQL("UPDATE tblWorkCodeDeptRelationships SET fldWorkCodeDeptID = @p0 WHERE fldWorkCodeID = @p1", New SqlClient.SqlParameter("@p0", value), New SqlClient.SqlParameter("@p1", Me.EmployeeID))
                Else
                    RunSQL("DELETE FROM tblWorkCodeDeptRelationships WHERE fldWorkCodeID = @p0", New SqlClient.SqlParameter("@p0", Me.EmployeeID))

                End If
            Else
                ' With no existing relation, an INSERT runs for any value, including 0. The VALUES
                ' list relies on the table's column order: employee ID first, then department.
                RunSQL("INSERT INTO tblWorkCodeDeptRelationships VALUES ( @p0, @p1 )", New SqlClient.SqlParameter("@p0", Me.EmployeeID), New SqlClient.SqlParameter("@p1", value))

            End If
        End Set
    End Property

    ''' <summary>
    ''' Paired with ProjectStatusHistory. A change records no severity.
    ''' </summary>
    Public Property ProjectEditWorkList() As Boolean
        Get
            Return nz(EmployeeTable.ProjectEditWorkList, False)
        End Get
        Set(ByVal value As Boolean)
            If value <> ProjectEditWorkList Then
                EmployeeTable.ProjectEditWorkList = value
                HasChanged = True
            End If
            ' Turning the work list on forces history on, which is the other half of the rule
            ' enforced in ProjectStatusHistory.
            If ProjectEditWorkList Then
                ProjectStatusHistory = True
            End If
        End Set
    End Property


    ''' <summary>
    ''' Nullable rate read straight from the row, with no fallback.
    ''' </summary>
    Public Property GlobalRate() As Nullable(Of Double)
        Get
            Return _EmployeeTable.GlobalRate
        End Get
        Set(ByVal value As Nullable(Of Double))
            ' Any value below 0.01, including negatives, is stored as 0: 0.004 becomes 0 and -5
            ' becomes 0. Nothing passes through unchanged.
            If value IsNot Nothing AndAlso value < 0.01 Then value = 0
            ' Uses the same null-aware comparison as SortOrder, so switching between Nothing and a
            ' number counts as a change.
            If value <> GlobalRate OrElse (Not value.HasValue Xor Not GlobalRate.HasValue) Then
                _EmployeeTable.GlobalRate = value
                HasChanged = True
                ' A lifted comparison with Nothing is not True, so clearing the rate raises no
                ' event, and neither does a value clamped to 0.
                If value > 0 Then RaiseEvent GlobalRateChanged(Me)
            End If
        End Set
    End Property

    Public Property ProjectNoteAdd() As Boolean
        Get
            ' A null column reads as True for this flag and the other two ProjectNote* rights.
            Return nz(_EmployeeTable.ProjectNoteAdd, True)
        End Get
        Set(ByVal Value As Boolean)
            ' The HasValue test persists the default. Assigning True to a null column still writes
            ' True and records Major severity.
            If Value <> ProjectNoteAdd OrElse _EmployeeTable.ProjectNoteAdd.HasValue = False Then

                ChangeSeverity = SeverityLevel.Major
                _EmployeeTable.ProjectNoteAdd = Value
                HasChanged = True
            End If

        End Set
    End Property

    Public Property ProjectNoteEdit() As Boolean
        Get
            Return nz(_EmployeeTable.ProjectNoteEdit, True)
        End Get
        Set(ByVal Value As Boolean)
            If Value <> ProjectNoteEdit OrElse _EmployeeTable.ProjectNoteEdit.HasValue = False Then

                ChangeSeverity = SeverityLevel.Major
                _EmployeeTable.ProjectNoteEdit = Value
                HasChanged = True
            End If

        End Set
    End Property

    Public Property ProjectNoteDelete() As Boolean
        Get
            Return nz(_EmployeeTable.ProjectNoteDelete, True)
        End Get
        Set(ByVal Value As Boolean)
            If Value <> ProjectNoteDelete OrElse _EmployeeTable.ProjectNoteDelete.HasValue = False Then

                ChangeSeverity = SeverityLevel.Major
                _EmployeeTable.ProjectNoteDelete = Value
                HasChanged = True
            End If

        End Set
    End Property

    Public ReadOnly Property LoggedInWindowsUser As String
        Get
            ' Looked up from PortConfig on every read. It is the same value IsLoggedIn checks.
            Return nz(DLookup("WindowsUsername", "PortConfig", "EmployeeID = @p0", New SqlClient.SqlParameter("@p0", EmployeeID)), "")
        End Get
    End Property

    Public Property ProFileUse() As Boolean
        Get
            ' Defaults to True. Like the ProjectNote* rights, it persists an assignment over a
            ' null column, but it records no severity.
            Return nz(_EmployeeTable.ProFileUse, True)
        End Get
        Set(ByVal value As Boolean)
            If value <> ProFileUse OrElse _EmployeeTable.ProFileUse.HasValue = False Then

                _EmployeeTable.ProFileUse = value
                HasChanged = True

            End If
        End Set
    End Property

    ''' <summary>
    ''' Granted by AppointmentManager. A change records Major severity.
    ''' </summary>
    Public Property ScheduleManage() As Boolean
        Get
            ScheduleManage = nz(_EmployeeTable.ScheduleManage, False)

            Return ScheduleManage
        End Get
        Set(ByVal Value As Boolean)
            If Value <> ScheduleManage Then
                Me.ChangeSeverity = SeverityLevel.Major
                _EmployeeTable.ScheduleManage = Value
                HasChanged = True
            End If
        End Set
    End Property

    ''' <summary>
    ''' Granted by DocumentManager and cleared by UncheckDocumentManager.
    ''' </summary>
    Public Property ESignatureRequests() As Boolean
        Get
            ESignatureRequests = nz(_EmployeeTable.fldESignatureRequests, False)
            Return ESignatureRequests
        End Get
        Set(ByVal Value As Boolean)
            If Value <> ESignatureRequests Then
                Me.ChangeSeverity = SeverityLevel.Major
                _EmployeeTable.fldESignatureRequests = Value
                HasChanged = True
            End If
        End Set
    End Property

    Public Property ESignatureFormLetterRequests() As Boolean
        Get
            ESignatureFormLetterRequests = nz(_EmployeeTable.fldESignatureFormLetterRequests, False)
            Return ESignatureFormLetterRequests
        End Get
        Set(ByVal Value As Boolean)
            If Value <> ESignatureFormLetterRequests Then
                Me.ChangeSeverity = SeverityLevel.Major
                _EmployeeTable.fldESignatureFormLetterRequests = Value
                HasChanged = True
            End If
        End Set
    End Property


    Public Property StaffInformation() As Boolean
        Get

            ' Admin overrides the column. While Admin is True this reads True whatever is stored.
            If Admin Then
                Return True
            Else
                Return nz(EmployeeTable.StaffInformation, False)
            End If
        End Get
        Set(ByVal value As Boolean)
            ' Compares against the overridden getter. While Admin is True, assigning True is a
            ' no-op, and assigning False writes False to the column even though the getter keeps
            ' returning True.
            If value <> StaffInformation Then
                ChangeSeverity = SeverityLevel.Major
                EmployeeTable.StaffInformation = value
                HasChanged = True
            End If
        End Set
    End Property

    Public Property MobileAccess() As Boolean
        Get
            ' Defaults to True when the column is null.
            Return nz(EmployeeTable.fldMobileAccess, True)
        End Get
        Set(ByVal Value As Boolean)
            If Value <> MobileAccess Then
                ChangeSeverity = SeverityLevel.Major
                EmployeeTable.fldMobileAccess = Value
                HasChanged = True
            End If
        End Set
    End Property

    Public Property ExchangeUserLogin() As String
        Get
            Return nz(EmployeeTable.fldExchangeUserLogin, "")
        End Get
        Set(ByVal Value As String)
            If ExchangeUserLogin <> Value Then
                ' Exchange* setters raise severity to Moderate only when it is currently lower.
                If ChangeSeverity < SeverityLevel.Moderate Then ChangeSeverity = SeverityLevel.Moderate
                EmployeeTable.fldExchangeUserLogin = Value
                HasChanged = True
            End If
        End Set
    End Property

    Public Property ExchangeUserPassword() As String
        Get
            ' Stored through Encrypt and read back through Decrypt. The setter compares the
            ' decrypted current value with the new plain text.
            Return EmployeeTable.fldExchangeUserPassword.Decrypt
        End Get
        Set(ByVal Value As String)
            If ExchangeUserPassword <> Value Then
                If ChangeSeverity < SeverityLevel.Moderate Then ChangeSeverity = SeverityLevel.Moderate
                ' Only the encrypted form reaches the row.
                EmployeeTable.fldExchangeUserPassword = Value.Encrypt
                HasChanged = True
            End If
        End Set
    End Property
    Public Property ExchangeUserOAuthToken() As String
        Get
            Return EmployeeTable.fldExchangeUserOAuthToken.Decrypt
        End Get
        Set(ByVal Value As String)
            If ExchangeUserOAuthToken <> Value Then
                If ChangeSeverity < SeverityLevel.Moderate Then ChangeSeverity = SeverityLevel.Moderate
                ' An empty or Nothing token stores Nothing rather than an encrypted empty string.
                If String.IsNullOrEmpty(Value) Then
                    EmployeeTable.fldExchangeUserOAuthToken = Nothing
                Else
                    EmployeeTable.fldExchangeUserOAuthToken = Value.Encrypt
                End If

                HasChanged = True
            End If
        End Set
    End Property

    Public Property ExchangeUserOAuthExpirationDate() As DateTime
        Get
            ' A null column reads as Utility.NullDate.
            Return nz(EmployeeTable.fldExchangeUserOAuthExpirationDate, Utility.NullDate)
        End Get
        Set(ByVal Value As DateTime)
            If ExchangeUserOAuthExpirationDate <> Value Then
                If ChangeSeverity < SeverityLevel.Moderate Then ChangeSeverity = SeverityLevel.Moderate
                EmployeeTable.fldExchangeUserOAuthExpirationDate = Value
                HasChanged = True
            End If
        End Set
    End Property

    Public Property ExchangeUserUniqueID() As String
        Get
            Return EmployeeTable.fldExchangeUserUniqueID.Decrypt
        End Get
        Set(ByVal Value As String)
            If ExchangeUserUniqueID <> Value Then
                If ChangeSeverity < SeverityLevel.Moderate Then ChangeSeverity = SeverityLevel.Moderate
                ' An empty or Nothing ID is stored as Nothing. Otherwise it is encrypted.
                If String.IsNullOrEmpty(Value) Then
                    EmployeeTable.fldExchangeUserUniqueID = Nothing
                Else
                    EmployeeTable.fldExchangeUserUniqueID = Value.Encrypt
                End If
                HasChanged = True
            End If
        End Set
    End Property

    Public Property ExchangeServerURL() As String
        Get
            ' Returned without any fallback, so a null column yields Nothing.
            Return EmployeeTable.fldExchangeServerURL
        End Get
        Set(ByVal value As String)
            If ExchangeServerURL <> value Then
                If ChangeSeverity < SeverityLevel.Moderate Then ChangeSeverity = SeverityLevel.Moderate
                EmployeeTable.fldExchangeServerURL = value

                HasChanged = True
            End If
        End Set
    End Property

    Public Property ExchangeAuthenticationStatus() As Integer
        Get
            ' A null column reads as 3.
            Return nz(EmployeeTable.fldExchangeAuthStatus, 3)
        End Get
        Set(ByVal value As Integer)
            If ExchangeAuthenticationStatus <> value Then
                If ChangeSeverity < SeverityLevel.Moderate Then ChangeSeverity = SeverityLevel.Moderate
                EmployeeTable.fldExchangeAuthStatus = value
                HasChanged = True


            End If
        End Set
    End Property

    Public Property ExchangeContactSettings() As XElement
        Get
            ' Loaded once and cached in _contactSettings. Later reads and the sub-setting
            ' properties below all work on that same XElement.
            If _contactSettings Is Nothing Then
                ' Reads the stored database column through DLookup, not the in-memory row, so an
                ' unsaved edit to the row column is not what gets loaded here.
                Dim s As String = nz(DLookup("fldExchangeContactSettings", "tblEmployees", "fldEmployeeID = @p1", New System.Data.SqlClient.SqlParameter("@p1", Me.EmployeeID)), "")

                Dim _xml As New XElement(XName.Get("ExchangeContactSettings"))

                ' With nothing stored, starts an empty ExchangeContactSettings root and also puts
                ' it on the row. Otherwise it parses the stored text, which must be well-formed
                ' XML or Parse throws.
                If s = "" Then
                    EmployeeTable.fldExchangeContactSettings = _xml
                Else
                    _xml = XElement.Parse(s)
                End If
                _contactSettings = _xml
            End If

            Return _contactSettings
        End Get
        Set(ByVal value As XElement)
            ' A change records at least Moderate severity. The value is written to the row but not
            ' cached; SaveExchangeContactSettings relies on this when it resets the cache.
            If ChangeSeverity < SeverityLevel.Moderate Then ChangeSeverity = SeverityLevel.Moderate
            EmployeeTable.fldExchangeContactSettings = value
            HasChanged = True
        End Set
    End Property


    Public Property ExchangeContactSyncWatermark() As String
        Get
            ' Encrypted like the other Exchange credentials. An empty or Nothing value is stored
            ' as Nothing.
            Return EmployeeTable.fldExchangeContactSyncWatermark.Decrypt
        End Get
        Set(ByVal Value As String)
            If ExchangeContactSyncWatermark <> Value Then
                If ChangeSeverity < SeverityLevel.Moderate Then ChangeSeverity = SeverityLevel.Moderate
                If String.IsNullOrEmpty(Value) Then
                    EmployeeTable.fldExchangeContactSyncWatermark = Nothing
                Else
                    EmployeeTable.fldExchangeContactSyncWatermark = Value.Encrypt
                End If
                HasChanged = True

            End If
        End Set
    End Property

    Public Property ExchangeContactSyncEnabled() As Boolean
        Get
            ' A missing ContactSyncEnabled element is added with the text "False", so even a read
            ' modifies the cached XML, though it does not mark HasChanged.
            If ExchangeContactSettings.Element(XName.Get("ContactSyncEnabled")) Is Nothing Then
                ExchangeContactSettings.Add(New XElement(XName.Get("ContactSyncEnabled"), False.ToString))
            End If
            Return Convert.ToBoolean(ExchangeContactSettings.Element(XName.Get("ContactSyncEnabled")).Value)
        End Get
        Set(ByVal Value As Boolean)
            ' Writes "True" or "False" into the cached XML and marks HasChanged. The row column is
            ' updated only by SaveExchangeContactSettings.
            If ExchangeContactSettings.Element(XName.Get("ContactSyncEnabled")) Is Nothing Then
                ExchangeContactSettings.Add(New XElement(XName.Get("ContactSyncEnabled"), Value.ToString))
            Else
                ExchangeContactSettings.Element(XName.Get("ContactSyncEnabled")).Value = Value.ToString
            End If
            HasChanged = True
        End Set
    End Property

    'called by dialog to prevent saving settings unless the user accesses them.
    Friend ReadOnly Property ContactSettingsAccessed As Boolean
        Get
            Return _contactSettings IsNot Nothing
        End Get
    End Property
    Friend Sub SaveExchangeContactSettings()
        ' Order matters: the cache is pushed to the row through the setter first, then dropped, so
        ' the next read reloads from the database. Call this after the last settings edit and
        ' before the row is saved.
        ExchangeContactSettings = _contactSettings
        _contactSettings = Nothing
    End Sub

    Public Property ExchangeContactLastSyncDate() As DateTime
        Get
            ' A null column reads as Utility.NullDate.
            Return nz(EmployeeTable.fldExchangeContactLastSyncDate, Utility.NullDate)
        End Get
        Set(ByVal Value As DateTime)
            If ExchangeContactLastSyncDate <> Value Then
                If ChangeSeverity < SeverityLevel.Moderate Then ChangeSeverity = SeverityLevel.Moderate
                EmployeeTable.fldExchangeContactLastSyncDate = Value
                HasChanged = True
            End If
        End Set
    End Property

    Public Property ExchangeContactFolderToSync() As String
        Get
            Dim ret As String
            ' A missing ContactFolder element reads as an empty string.
            If ExchangeContactSettings.Element(XName.Get("ContactFolder")) Is Nothing Then
                ret = String.Empty
            Else
                ret = ExchangeContactSettings.Element(XName.Get("ContactFolder")).Value
            End If
            Return ret
        End Get
        Set(ByVal Value As String)
            ' Skips the write when the folder text is unchanged. Otherwise it adds or updates the
            ' element in the cached XML.
            If Value <> ExchangeContactFolderToSync Then
                If ExchangeContactSettings.Element(XName.Get("ContactFolder")) Is Nothing Then
                    ExchangeContactSettings.Add(New XElement(XName.Get("ContactFolder"), Value))
                Else
                    ExchangeContactSettings.Element(XName.Get("ContactFolder")).Value = Value
                End If
                HasChanged = True
            End If
        End Set
    End Property

    Public Property ExchangeContactGroupsToSync() As List(Of Integer)
        Get
            Dim ret As List(Of Integer)
            ' A missing element yields a new empty list.
            If ExchangeContactSettings.Element(XName.Get("ContactGroups")) Is Nothing Then
                ret = New List(Of Integer)
            Else
                ' The element's text holds a serialized List(Of Integer). Each read deserializes a
                ' fresh list, so changes to the returned list are lost unless it is assigned back
                ' through the setter.
                Dim xmlSerializer As New Xml.Serialization.XmlSerializer(GetType(List(Of Integer)))
                ret = CType(xmlSerializer.Deserialize(New IO.StringReader(ExchangeContactSettings.Element(XName.Get("ContactGroups")).Value)), List(Of Integer))
            End If
            Return ret
        End Get
        Set(ByVal Value As List(Of Integer))
            If ExchangeContactSettings.Element(XName.Get("ContactGroups")) Is Nothing Then
                ' Stores the list serialized by OtpXMLSerializer as the element's text. It always
                ' marks HasChanged, even for an identical list.
                ExchangeContactSettings.Add(New XElement(XName.Get("ContactGroups"), OtpXMLSerializer.ToXMLString(Value)))
            Else
                ExchangeContactSettings.Element(XName.Get("ContactGroups")).Value = OtpXMLSerializer.ToXMLString(Value)
            End If
            HasChanged = True
        End Set
    End Property
    ''' <summary>
    ''' Account-manager IDs, stored and read the same way as ExchangeContactGroupsToSync.
    ''' </summary>
    Public Property ExchangeAccountManagersToSync() As List(Of Integer)
        Get
            Dim ret As List(Of Integer)
            If ExchangeContactSettings.Element(XName.Get("AccountManagers")) Is Nothing Then
                ret = New List(Of Integer)
            Else
                Dim xmlSerializer As New Xml.Serialization.XmlSerializer(GetType(List(Of Integer)))
                ret = CType(xmlSerializer.Deserialize(New IO.StringReader(ExchangeContactSettings.Element(XName.Get("AccountManagers")).Value)), List(Of Integer))
            End If
            Return ret
        End Get
        Set(ByVal Value As List(Of Integer))
            If ExchangeContactSettings.Element(XName.Get("AccountManagers")) Is Nothing Then
                ExchangeContactSettings.Add(New XElement(XName.Get("AccountManagers"), OtpXMLSerializer.ToXMLString(Value)))
            Else
                ExchangeContactSettings.Element(XName.Get("AccountManagers")).Value = OtpXMLSerializer.ToXMLString(Value)
            End If
            HasChanged = True
        End Set
    End Property

    ''' <summary>
    ''' Contact-type IDs in their own element, stored and read the same way. Mutate and reassign the
    ''' list for a change to stick.
    ''' </summary>
    Public Property ExchangeContactTypesToSync() As List(Of Integer)
        Get
            Dim ret As List(Of Integer)
            If ExchangeContactSettings.Element(XName.Get("ContactTypes")) Is Nothing Then
                ret = New List(Of Integer)
            Else
                Dim xmlSerializer As New Xml.Serialization.XmlSerializer(GetType(List(Of Integer)))
                ret = CType(xmlSerializer.Deserialize(New IO.StringReader(ExchangeContactSettings.Element(XName.Get("ContactTypes")).Value)), List(Of Integer))
            End If
            Return ret
        End Get
        Set(ByVal Value As List(Of Integer))
            If ExchangeContactSettings.Element(XName.Get("ContactTypes")) Is Nothing Then
                ExchangeContactSettings.Add(New XElement(XName.Get("ContactTypes"), OtpXMLSerializer.ToXMLString(Value)))
            Else
                ExchangeContactSettings.Element(XName.Get("ContactTypes")).Value = OtpXMLSerializer.ToXMLString(Value)
            End If
            HasChanged = True
        End Set
    End Property

    ''' <summary>
    ''' Entity-type IDs in the EntityTypes element, using the same fresh-list-per-read pattern.
    ''' </summary>
    Public Property ExchangeEntityTypesToSync() As List(Of Integer)
        Get
            Dim ret As List(Of Integer)
            If ExchangeContactSettings.Element(XName.Get("EntityTypes")) Is Nothing Then
                ret = New List(Of Integer)
            Else
                Dim xmlSerializer As New Xml.Serialization.XmlSerializer(GetType(List(Of Integer)))
                ret = CType(xmlSerializer.Deserialize(New IO.StringReader(ExchangeContactSettings.Element(XName.Get("EntityTypes")).Value)), List(Of Integer))
            End If
            Return ret
        End Get
        Set(ByVal Value As List(Of Integer))
            If ExchangeContactSettings.Element(XName.Get("EntityTypes")) Is Nothing Then
                ExchangeContactSettings.Add(New XElement(XName.Get("EntityTypes"), OtpXMLSerializer.ToXMLString(Value)))
            Else
                ExchangeContactSettings.Element(XName.Get("EntityTypes")).Value = OtpXMLSerializer.ToXMLString(Value)
            End If
            HasChanged = True
        End Set
    End Property

    ''' <summary>
    ''' Profession IDs in the Professions element, using the same pattern.
    ''' </summary>
    Public Property ExchangeProfessionsToSync() As List(Of Integer)
        Get
            Dim ret As List(Of Integer)
            If ExchangeContactSettings.Element(XName.Get("Professions")) Is Nothing Then
                ret = New List(Of Integer)
            Else
                Dim xmlSerializer As New Xml.Serialization.XmlSerializer(GetType(List(Of Integer)))
                ret = CType(xmlSerializer.Deserialize(New IO.StringReader(ExchangeContactSettings.Element(XName.Get("Professions")).Value)), List(Of Integer))
            End If
            Return ret
        End Get
        Set(ByVal Value As List(Of Integer))
            If ExchangeContactSettings.Element(XName.Get("Professions")) Is Nothing Then
                ExchangeContactSettings.Add(New XElement(XName.Get("Professions"), OtpXMLSerializer.ToXMLString(Value)))
            Else
                ExchangeContactSettings.Element(XName.Get("Professions")).Value = OtpXMLSerializer.ToXMLString(Value)
            End If
            HasChanged = True
        End Set
    End Property

    ''' <summary>
    ''' Office IDs in the Offices element, using the same pattern.
    ''' </summary>
    Public Property ExchangeOfficesToSync() As List(Of Integer)
        Get
            Dim ret As List(Of Integer)
            If ExchangeContactSettings.Element(XName.Get("Offices")) Is Nothing Then
                ret = New List(Of Integer)
            Else
                Dim xmlSerializer As New Xml.Serialization.XmlSerializer(GetType(List(Of Integer)))
                ret = CType(xmlSerializer.Deserialize(New IO.StringReader(ExchangeContactSettings.Element(XName.Get("Offices")).Value)), List(Of Integer))
            End If
            Return ret
        End Get
        Set(ByVal Value As List(Of Integer))
            If ExchangeContactSettings.Element(XName.Get("Offices")) Is Nothing Then
                ExchangeContactSettings.Add(New XElement(XName.Get("Offices"), OtpXMLSerializer.ToXMLString(Value)))
            Else
                ExchangeContactSettings.Element(XName.Get("Offices")).Value = OtpXMLSerializer.ToXMLString(Value)
            End If
            HasChanged = True
        End Set
    End Property

    Public Property ExchangeSyncAlts() As Nullable(Of Boolean)
        Get
            Dim ret As Nullable(Of Boolean)
            ' A missing element reads as Nothing, meaning never set, which callers can tell apart
            ' from False.
            If ExchangeContactSettings.Element(XName.Get("SyncAlts")) Is Nothing Then
                ret = Nothing
            Else
                ret = Convert.ToBoolean(ExchangeContactSettings.Element(XName.Get("SyncAlts")).Value)
            End If
            Return ret
        End Get
        Set(ByVal Value As Nullable(Of Boolean))
            If ExchangeContactSettings.Element(XName.Get("SyncAlts")) Is Nothing Then
                ' Stores the text of Value.ToString, which is "True" or "False" for a set value.
                ExchangeContactSettings.Add(New XElement(XName.Get("SyncAlts"), Value.ToString))
            Else
                ExchangeContactSettings.Element(XName.Get("SyncAlts")).Value = Value.ToString
            End If
            HasChanged = True
        End Set
    End Property
    ''' <summary>
    ''' Same tri-state pattern as ExchangeSyncAlts, in the SyncDependents element.
    ''' </summary>
    Public Property ExchangeSyncDependents() As Nullable(Of Boolean)
        Get
            Dim ret As Nullable(Of Boolean)
            If ExchangeContactSettings.Element(XName.Get("SyncDependents")) Is Nothing Then
                ret = Nothing
            Else
                ret = Convert.ToBoolean(ExchangeContactSettings.Element(XName.Get("SyncDependents")).Value)
            End If
            Return ret
        End Get
        Set(ByVal Value As Nullable(Of Boolean))
            If ExchangeContactSettings.Element(XName.Get("SyncDependents")) Is Nothing Then
                ExchangeContactSettings.Add(New XElement(XName.Get("SyncDependents"), Value.ToString))
            Else
                ExchangeContactSettings.Element(XName.Get("SyncDependents")).Value = Value.ToString
            End If
            HasChanged = True
        End Set
    End Property
    ''' <summary>
    ''' Same tri-state pattern, in the AddContacts element.
    ''' </summary>
    Public Property ExchangeAddContacts() As Nullable(Of Boolean)
        Get
            Dim ret As Nullable(Of Boolean)
            If ExchangeContactSettings.Element(XName.Get("AddContacts")) Is Nothing Then
                ret = Nothing
            Else
                ret = Convert.ToBoolean(ExchangeContactSettings.Element(XName.Get("AddContacts")).Value)
            End If
            Return ret
        End Get
        Set(ByVal Value As Nullable(Of Boolean))
            If ExchangeContactSettings.Element(XName.Get("AddContacts")) Is Nothing Then
                ExchangeContactSettings.Add(New XElement(XName.Get("AddContacts"), Value.ToString))
            Else
                ExchangeContactSettings.Element(XName.Get("AddContacts")).Value = Value.ToString
            End If
            HasChanged = True
        End Set
    End Property
    ''' <summary>
    ''' Same tri-state pattern, in the UpdateContacts element.
    ''' </summary>
    Public Property ExchangeUpdateContacts() As Nullable(Of Boolean)
        Get
            Dim ret As Nullable(Of Boolean)
            If ExchangeContactSettings.Element(XName.Get("UpdateContacts")) Is Nothing Then
                ret = Nothing
            Else
                ret = Convert.ToBoolean(ExchangeContactSettings.Element(XName.Get("UpdateContacts")).Value)
            End If
            Return ret
        End Get
        Set(ByVal Value As Nullable(Of Boolean))
            If ExchangeContactSettings.Element(XName.Get("UpdateContacts")) Is Nothing Then
                ExchangeContactSettings.Add(New XElement(XName.Get("UpdateContacts"), Value.ToString))
            Else
                ExchangeContactSettings.Element(XName.Get("UpdateContacts")).Value = Value.ToString
            End If
            HasChanged = True
        End Set
    End Property
    ''' <summary>
    ''' Same tri-state pattern, in the DeleteContacts element.
    ''' </summary>
    Public Property ExchangeDeleteContacts() As Nullable(Of Boolean)
        Get
            Dim ret As Nullable(Of Boolean)
            If ExchangeContactSettings.Element(XName.Get("DeleteContacts")) Is Nothing Then
                ret = Nothing
            Else
                ret = Convert.ToBoolean(ExchangeContactSettings.Element(XName.Get("DeleteContacts")).Value)
            End If
            Return ret
        End Get
        Set(ByVal Value As Nullable(Of Boolean))
            If ExchangeContactSettings.Element(XName.Get("DeleteContacts")) Is Nothing Then
                ExchangeContactSettings.Add(New XElement(XName.Get("DeleteContacts"), Value.ToString))
            Else
                ExchangeContactSettings.Element(XName.Get("DeleteContacts")).Value = Value.ToString
            End If
            HasChanged = True
        End Set
    End Property

    Public Property ExchangeTaskSettings() As OMXTaskSettings
        Get
            ' Lazy load: the first read pulls the JSON from the stored database column by
            ' EmployeeID, and later reads reuse the cached object until SaveExchangeTaskSettings
            ' drops it.
            If _taskSettings Is Nothing Then
                Dim jsonSettings = CStr(nz(DLookup("fldExchangeTaskSettings", "tblEmployees", "fldEmployeeID = @p0", New SqlClient.SqlParameter("@p0", Me.EmployeeID)), String.Empty))
                ' When the column is empty or the JSON yields no object, a new default
                ' OMXTaskSettings is used so callers never get Nothing.
                _taskSettings = JsonConvert.DeserializeObject(Of OMXTaskSettings)(jsonSettings)
                If _taskSettings Is Nothing Then _taskSettings = New OMXTaskSettings
            End If
            Return _taskSettings
        End Get
        Set(ByVal value As OMXTaskSettings)
        End Set
    End Property

    Public Property ExchangeTaskSyncEnabled() As Boolean
        Get
            ' Task sub-settings are properties of the cached object. Each setter also marks
            ' HasChanged and flags the task JSON for saving.
            Return nz(ExchangeTaskSettings.TaskSyncEnabled, False)
        End Get
        Set(ByVal Value As Boolean)
            ExchangeTaskSettings.TaskSyncEnabled = Value
            HasChanged = True
            hasTaskSettingsChanged = HasChanged
        End Set
    End Property

    Public Property ExchangeTaskSyncWatermark() As String
        Get
            ' A missing watermark reads as an empty string.
            Return nz(ExchangeTaskSettings.TaskSyncWatermark, String.Empty)
        End Get
        Set(ByVal Value As String)
            ExchangeTaskSettings.TaskSyncWatermark = Value
            HasChanged = True
            hasTaskSettingsChanged = True
        End Set
    End Property

    Public Property DashboardNote() As String
        Get
            Return nz(_EmployeeTable.DashboardNote, String.Empty)
        End Get

        Set(ByVal Value As String)
            If Value <> DashboardNote Then
                ' Written to the database at once through RunSQL, not through the row, so it does
                ' not mark HasChanged. The getter reads the row's loaded value, which this update
                ' does not refresh.
                RunSQL("UPDATE tblEmployees SET DashboardNote = @p0 WHERE fldEmployeeID = @p1", New SqlClient.SqlParameter("@p0", Value), New SqlClient.SqlParameter("@p1", Me.EmployeeID))

            End If
        End Set
    End Property

    Public Property ExchangeTaskFolderToSync() As String
        Get
            ' A missing folder reads as an empty string.
            Return nz(ExchangeTaskSettings.TaskFolder, String.Empty)
        End Get
        Set(ByVal Value As String)
            ExchangeTaskSettings.TaskFolder = Value
            HasChanged = True
            hasTaskSettingsChanged = HasChanged
        End Set
    End Property

    Public Property ExchangeTaskProjectAssignmentsToSync() As List(Of Integer)
        Get
            ' Returns the stored list itself when one exists. Edits to it change the cached
            ' settings but are saved only if some task setter has flagged the JSON.
            Return nz(ExchangeTaskSettings.ProjectAssignmentsToSync, New List(Of Integer))
        End Get
        Set(ByVal value As List(Of Integer))
            ExchangeTaskSettings.ProjectAssignmentsToSync = value
            HasChanged = True
            hasTaskSettingsChanged = HasChanged
        End Set
    End Property

    Public Property ExchangeSyncTasksFromDate() As Date
        Get
            ' A missing date reads as NullDate.
            Return nz(ExchangeTaskSettings.SyncTasksFromDate, NullDate)
        End Get
        Set(ByVal Value As Date)
            ExchangeTaskSettings.SyncTasksFromDate = Value
            HasChanged = True
            hasTaskSettingsChanged = HasChanged
        End Set
    End Property
    Public Property ExchangeTaskLastSyncDate() As Date
        Get
            Return nz(ExchangeTaskSettings.TaskLastSyncDate, NullDate)
        End Get
        Set(ByVal Value As Date)
            ExchangeTaskSettings.TaskLastSyncDate = Value
            HasChanged = True
            hasTaskSettingsChanged = HasChanged
        End Set
    End Property

    Public Property ExchangeSyncCompletedTasks() As Nullable(Of Boolean)
        Get
            ' Tri-state value passed through unchanged, so Nothing means not set.
            Return ExchangeTaskSettings.SyncCompletedTasks
        End Get
        Set(ByVal Value As Nullable(Of Boolean))
            ExchangeTaskSettings.SyncCompletedTasks = Value
            HasChanged = True
            hasTaskSettingsChanged = HasChanged
        End Set
    End Property

    Public Property ExchangeTaskSyncCalls() As Nullable(Of Boolean)
        Get
            Return ExchangeTaskSettings.SyncCallsForTasks
        End Get
        Set(ByVal Value As Nullable(Of Boolean))
            ExchangeTaskSettings.SyncCallsForTasks = Value
            HasChanged = True
            hasTaskSettingsChanged = HasChanged
        End Set
    End Property
    Public Property ExchangeTaskSyncToDos() As Nullable(Of Boolean)
        Get
            Return ExchangeTaskSettings.SyncToDosForTasks
        End Get
        Set(ByVal Value As Nullable(Of Boolean))
            ExchangeTaskSettings.SyncToDosForTasks = Value
            HasChanged = True
            hasTaskSettingsChanged = HasChanged
        End Set
    End Property
    Public Property ExchangeTaskSyncAssignments() As Nullable(Of Boolean)
        Get
            Return ExchangeTaskSettings.SyncAssignmentsForTasks
        End Get
        Set(ByVal Value As Nullable(Of Boolean))
            ExchangeTaskSettings.SyncAssignmentsForTasks = Value
            HasChanged = True
            hasTaskSettingsChanged = HasChanged
        End Set
    End Property

    Public Property ExchangeTaskUseUnicodeCheckboxes() As Nullable(Of Boolean)
        Get
            ' Tri-state value passed through from the task settings.
            Return ExchangeTaskSettings.UseUnicodeCheckboxes
        End Get
        Set(ByVal Value As Nullable(Of Boolean))
            ExchangeTaskSettings.UseUnicodeCheckboxes = Value
            HasChanged = True
            hasTaskSettingsChanged = HasChanged
        End Set
    End Property

    Public Property ExchangeAddTasks() As Nullable(Of Boolean)
        Get
            Return ExchangeTaskSettings.AddTasks
        End Get
        Set(ByVal Value As Nullable(Of Boolean))
            ExchangeTaskSettings.AddTasks = Value
            HasChanged = True
            hasTaskSettingsChanged = HasChanged
        End Set
    End Property

    Public Property ExchangeUpdateTasks() As Nullable(Of Boolean)
        Get
            Return ExchangeTaskSettings.UpdateTasks
        End Get
        Set(ByVal Value As Nullable(Of Boolean))
            ExchangeTaskSettings.UpdateTasks = Value
            HasChanged = True
            hasTaskSettingsChanged = HasChanged
        End Set
    End Property

    Public Property ExchangeDeleteTasks() As Nullable(Of Boolean)
        Get
            Return ExchangeTaskSettings.DeleteTasks
        End Get
        Set(ByVal Value As Nullable(Of Boolean))
            ExchangeTaskSettings.DeleteTasks = Value
            HasChanged = True
            hasTaskSettingsChanged = HasChanged
        End Set
    End Property

    Friend Sub SaveExchangeTaskSettings()
        If hasTaskSettingsChanged Then
            ' Only when a task setter has run is the cached object serialized into the row column.
            ' The cache is then dropped and the flag reset, so the next read reloads from the
            ' database.
            EmployeeTable.fldExchangeTaskSettings = JsonConvert.SerializeObject(_taskSettings)
            _taskSettings = Nothing
            hasTaskSettingsChanged = False
        End If
    End Sub

    Public Property ExchangeCalendarSettings() As OMXCalendarSettings
        Get
            ' Same lazy JSON load as ExchangeTaskSettings, from the stored calendar settings
            ' column.
            If _calendarSettings Is Nothing Then
                Dim jsonSettings = CStr(nz(DLookup("fldExchangeCalendarSettings", "tblEmployees", "fldEmployeeID = @p0", New SqlClient.SqlParameter("@p0", Me.EmployeeID)), String.Empty))
                _calendarSettings = JsonConvert.DeserializeObject(Of OMXCalendarSettings)(jsonSettings)
                If _calendarSettings Is Nothing Then _calendarSettings = New OMXCalendarSettings
            End If
            Return _calendarSettings
        End Get
        Set(ByVal value As OMXCalendarSettings)
            ' Replaces the whole cached object and flags it for SaveExchangeCalendarSettings.
            ' Unlike ExchangeTaskSettings, this setter takes effect.
            _calendarSettings = value
            HasChanged = True
            hasCalendarSettingsChanged = HasChanged
        End Set
    End Property

    Public Property ExchangeCalendarSyncEnabled() As Boolean
        Get
            ' A missing flag reads as False. Calendar setters mark HasChanged and flag the
            ' calendar JSON.
            Return nz(ExchangeCalendarSettings.CalendarSyncEnabled, False)

        End Get
        Set(ByVal Value As Boolean)
            ExchangeCalendarSettings.CalendarSyncEnabled = Value
            HasChanged = True
            hasCalendarSettingsChanged = HasChanged
        End Set
    End Property

    Public Property ExchangeCalendarSyncWaterMark() As String
        Get
            ' Returned without a fallback, so an unset watermark stays Nothing.
            Return ExchangeCalendarSettings.CalendarSyncWatermark
        End Get
        Set(ByVal Value As String)
            ExchangeCalendarSettings.CalendarSyncWatermark = Value
            HasChanged = True
            hasCalendarSettingsChanged = HasChanged
        End Set
    End Property

    Public Property ExchangeSyncAppointmentsFromDate() As Date
        Get
            ' A missing date reads as NullDate.
            Return nz(ExchangeCalendarSettings.ExchangeSyncAppointmentsFromDate, NullDate)
        End Get
        Set(ByVal Value As Date)
            ExchangeCalendarSettings.ExchangeSyncAppointmentsFromDate = Value
            HasChanged = True
            hasCalendarSettingsChanged = HasChanged
        End Set
    End Property

    Public Property ExchangeAppointmentLastSyncDate() As Date
        Get
            Return nz(ExchangeCalendarSettings.ExchangeAppointmentLastSyncDate, NullDate)
        End Get
        Set(ByVal Value As Date)
            ExchangeCalendarSettings.ExchangeAppointmentLastSyncDate = Value
            HasChanged = True
            hasCalendarSettingsChanged = HasChanged
        End Set
    End Property

    Public Property ExchangeCalendarFolderToSync As String
        Get
            ' A missing folder reads as an empty string.
            Return nz(ExchangeCalendarSettings.CalendarFolder, String.Empty)
        End Get
        Set(ByVal Value As String)
            ExchangeCalendarSettings.CalendarFolder = Value
            HasChanged = True
            hasCalendarSettingsChanged = HasChanged
        End Set
    End Property

    Public Property ExchangeAddAppointments() As Nullable(Of Boolean)
        Get
            ' Tri-state values passed straight through from the calendar settings.
            Return ExchangeCalendarSettings.AddAppointments
        End Get
        Set(ByVal Value As Nullable(Of Boolean))
            ExchangeCalendarSettings.AddAppointments = Value
            HasChanged = True
            hasCalendarSettingsChanged = HasChanged
        End Set
    End Property

    Public Property ExchangeUpdateAppointments() As Nullable(Of Boolean)
        Get
            Return ExchangeCalendarSettings.UpdateAppointments
        End Get
        Set(ByVal Value As Nullable(Of Boolean))
            ExchangeCalendarSettings.UpdateAppointments = Value
            HasChanged = True
            hasCalendarSettingsChanged = HasChanged
        End Set
    End Property

    Public Property ExchangeDeleteAppointments() As Nullable(Of Boolean)
        Get
            Return ExchangeCalendarSettings.DeleteAppointments
        End Get
        Set(ByVal Value As Nullable(Of Boolean))
            ExchangeCalendarSettings.DeleteAppointments = Value
            HasChanged = True
            hasCalendarSettingsChanged = True
        End Set
    End Property

    Friend Sub SaveExchangeCalendarSettings()
        If hasCalendarSettingsChanged Then
            ' Same write-then-drop sequence as SaveExchangeTaskSettings, for the calendar JSON
            ' column.
            EmployeeTable.fldExchangeCalendarSettings = JsonConvert.SerializeObject(_calendarSettings)
            _calendarSettings = Nothing
            hasCalendarSettingsChanged = False
        End If
    End Sub

    Public Property ExchangeMailSettings() As OMXMailSettings
        Get
            ' Same lazy JSON load as the task and calendar settings, from the mail settings
            ' column.
            If _mailSettings Is Nothing Then
                Dim jsonSettings = CStr(nz(DLookup("fldExchangeMailSettings", "tblEmployees", "fldEmployeeID = @p0", New SqlClient.SqlParameter("@p0", Me.EmployeeID)), String.Empty))
                _mailSettings = JsonConvert.DeserializeObject(Of OMXMailSettings)(jsonSettings)
                If _mailSettings Is Nothing Then _mailSettings = New OMXMailSettings
            End If
            Return _mailSettings
        End Get
        Set(ByVal value As OMXMailSettings)
            ' Replaces the cached mail settings wholesale and flags them for saving.
            _mailSettings = value
            HasChanged = True
            hasMailSettingsChanged = HasChanged
        End Set
    End Property

    Public Property ExchangeMailSyncEnabled() As Boolean
        Get
            Return nz(ExchangeMailSettings.MailSyncEnabled, False)
        End Get
        Set(ByVal Value As Boolean)
            ' The only mail setter that compares first. Assigning the current value leaves
            ' HasChanged and the save flag untouched.
            If Not ExchangeMailSyncEnabled = Value Then
                ExchangeMailSettings.MailSyncEnabled = Value
                HasChanged = True
                hasMailSettingsChanged = True
            End If
        End Set
    End Property

    Public Property ExchangeSyncMailFromDate() As Date
        Get
            ' A missing date reads as NullDate.
            Return nz(ExchangeMailSettings.SyncMailFromDate, NullDate)
        End Get
        Set(ByVal Value As Date)
            ExchangeMailSettings.SyncMailFromDate = Value
            HasChanged = True
            hasMailSettingsChanged = HasChanged
        End Set
    End Property

    Public Property ExchangeMailLastSyncDate() As Date
        Get
            Return nz(ExchangeMailSettings.LastSyncDate, NullDate)
        End Get
        Set(ByVal Value As Date)
            ExchangeMailSettings.LastSyncDate = Value
            HasChanged = True
            hasMailSettingsChanged = HasChanged
        End Set
    End Property

    Public Property ExchangeInboxFoldersToSync As List(Of String)
        Get
            ' Returns the stored list, or a new empty one when none is set. A new list is not
            ' attached to the settings, so assign it back through the setter.
            Return nz(ExchangeMailSettings.InboxFolders, New List(Of String))
        End Get
        Set(ByVal Value As List(Of String))
            ExchangeMailSettings.InboxFolders = Value
            HasChanged = True
            hasMailSettingsChanged = HasChanged
        End Set
    End Property

    Public Property ExchangeSentFoldersToSync() As List(Of String)
        Get
            Return nz(ExchangeMailSettings.SentFolders, New List(Of String))
        End Get
        Set(ByVal Value As List(Of String))
            ExchangeMailSettings.SentFolders = Value
            HasChanged = True
            hasMailSettingsChanged = HasChanged
        End Set
    End Property

    Public Property ExchangeMailWhiteListContacts() As List(Of OMXSelectedContact)
        Get
            ' Same pattern for the white-list contacts. Edits reach storage only after a mail
            ' setter flags the JSON.
            Return (nz(ExchangeMailSettings.WhiteListContacts, New List(Of OMXSelectedContact)))
        End Get
        Set(ByVal Value As List(Of OMXSelectedContact))
            ExchangeMailSettings.WhiteListContacts = Value
            HasChanged = True
            hasMailSettingsChanged = HasChanged
        End Set
    End Property

    Public Property ExchangeMailBlackListContacts() As List(Of OMXSelectedContact)
        Get
            Return (nz(ExchangeMailSettings.BlackListContacts, New List(Of OMXSelectedContact)))
        End Get
        Set(ByVal Value As List(Of OMXSelectedContact))
            ExchangeMailSettings.BlackListContacts = Value
            HasChanged = True
            hasMailSettingsChanged = HasChanged
        End Set
    End Property
    Public Property ExchangeMailContactGroupsToSync() As List(Of Integer)
        Get
            Return (nz(ExchangeMailSettings.ContactGroups, New List(Of Integer)))
        End Get
        Set(ByVal Value As List(Of Integer))
            ExchangeMailSettings.ContactGroups = Value
            HasChanged = True
            hasMailSettingsChanged = HasChanged
        End Set
    End Property
    Public Property ExchangeInboxDocumentCategory() As Integer
        Get
            ' A missing category reads as 0.
            Return nz(ExchangeMailSettings.InboxDocumentCategory, 0)

        End Get
        Set(ByVal Value As Integer)
            ExchangeMailSettings.InboxDocumentCategory = Value
            HasChanged = True
            hasMailSettingsChanged = HasChanged

        End Set
    End Property
    Public Property ExchangeSentDocumentCategory() As Integer
        Get
            Return nz(ExchangeMailSettings.SentDocumentCategory, 0)

        End Get
        Set(ByVal Value As Integer)
            ExchangeMailSettings.SentDocumentCategory = Value
            HasChanged = True
            hasMailSettingsChanged = HasChanged

        End Set
    End Property

    Public Property ExchangeImportUnreadEmails As Nullable(Of Boolean)
        Get
            ' Tri-state mail options passed through unchanged.
            Return ExchangeMailSettings.ImportUnreadEmails
        End Get
        Set(ByVal value As Nullable(Of Boolean))
            ExchangeMailSettings.ImportUnreadEmails = value
            HasChanged = True
            hasMailSettingsChanged = HasChanged
        End Set
    End Property

    Public Property ExchangeImportUnknownToUnspecified As Nullable(Of Boolean)
        Get
            Return ExchangeMailSettings.ImportUnknownToUnspecified
        End Get
        Set(ByVal value As Nullable(Of Boolean))
            ExchangeMailSettings.ImportUnknownToUnspecified = value
            HasChanged = True
            hasMailSettingsChanged = HasChanged
        End Set
    End Property

    Public Property ExchangeDeleteAfterMailImport As Nullable(Of Boolean)
        Get
            Return ExchangeMailSettings.DeleteAfterImport
        End Get
        Set(ByVal value As Nullable(Of Boolean))
            ExchangeMailSettings.DeleteAfterImport = value
            HasChanged = True
            hasMailSettingsChanged = HasChanged
        End Set
    End Property

    Friend Sub SaveExchangeMailSettings()
        If hasMailSettingsChanged Then
            ' Same write-then-drop sequence as the other Save*Settings methods, for the mail JSON
            ' column.
            EmployeeTable.fldExchangeMailSettings = JsonConvert.SerializeObject(_mailSettings)
            _mailSettings = Nothing
            hasMailSettingsChanged = False
        End If
    End Sub

    Public Property EnableLacerteSync() As Nullable(Of Boolean)
        Get
            ' Read without a fallback. The setter always records Major severity and HasChanged,
            ' even for an unchanged value.
            Return EmployeeTable.EnableLacerteSync
        End Get
        Set(value As Nullable(Of Boolean))
            ChangeSeverity = SeverityLevel.Major
            EmployeeTable.EnableLacerteSync = value
            HasChanged = True
        End Set
    End Property

    Public Overrides Function GetHashCode() As Integer

        ' Once a row exists the hash is EmployeeID. Every unsaved employee with a null ID
        ' therefore hashes to 0, and an instance's hash changes when its ID is assigned, so
        ' instances should not sit in hashed collections across a save.
        If (EmployeeTable Is Nothing) Then
            Return MyBase.GetHashCode

        Else
            Return EmployeeID

        End If

    End Function

    Public Sub New()
        ' New employees start with IsNew True and an empty row. CreatedDate is set through its
        ' setter, so HasChanged is already True.
        _isNew = True
        EmployeeTable = New tblEmployee
        Me.CreatedDate = Date.Now
    End Sub
    Public Sub New(ByVal Employee_Table As tblEmployee, Optional isOTX As Boolean = False)
        ' The row is assigned before anything else because every property below reads through it.
        EmployeeTable = Employee_Table

        ' Skipped for isOTX callers and for a Nothing row. Otherwise it makes sure
        ' EmployeeInformations(0) exists for IsAltWorkSchedule and the related properties.
        If (Not isOTX AndAlso EmployeeTable IsNot Nothing) Then
            If (EmployeeTable.EmployeeInformations Is Nothing OrElse EmployeeTable.EmployeeInformations.Count = 0) Then
                ' The defaults match the getter fallbacks: Five_Eight (0), no alternate schedule,
                ' and conflict checking on.
                Dim empInfo As New EmployeeInformation With {
                      .EmployeeID = Me.EmployeeID,
                      .AltWorkScheduleType = CInt(Employee.AltWorkSchedulTypes.Five_Eight),
                      .IsAltWorkSchedule = False,
                      .ScheduleAppointmentConflictChecking = True
                  }

                ' Added to the employee's own rows, so the context that loaded the employee inserts it
                ' with the employee's next save.
                EmployeeTable.EmployeeInformations.Add(empInfo)
            End If
        End If
    End Sub
    Public Function GetCurrentEmployeeID() As Integer
        ' Reads the "EmployeeID" registry value, with 0 when it is absent. It does not depend on
        ' this instance.
        Return RegistrySettings.GetRegistryValue(Of Integer)("EmployeeID", 0)
    End Function

    Public Function CreateEmployeeSignature() As Image
        ' Builds a 284 by 85 pixel white bitmap with the full name, a title line and a phone line.
        ' The caller receives the new Bitmap.
        Dim fullName As String
        Dim title As String
        Dim workPhone As String

        ' Company data is read inside the Using block, so the MyCompany object is disposed once
        ' the three strings are settled.
        Using mc As New MyCompany(0)
            fullName = Me.FullName
            title = Me.Title
            workPhone = Me.WorkPhone
            If title = "" Then
                title = mc.MyCompany1.AddressLine1
                If mc.MyCompany1.AddressLine2 <> "" Then
                    title = title & ", " & mc.MyCompany1.AddressLine2
                End If
            End If
            ' The extension is appended only to an existing work phone, giving for example
            ' "555-0100 x12". With no work phone, the company's VoicePhone1 is used and the
            ' extension is ignored.
            If workPhone <> "" Then
                If Me.PhoneExt <> 0 Then
                    workPhone = workPhone & " x" & CStr(Me.PhoneExt)
                End If
            Else
                workPhone = mc.MyCompany1.VoicePhone1
            End If
        End Using
        ' The name uses 14-point bold italic Arial; the other two lines use 11-point regular.
        Dim fontName As Font = New System.Drawing.Font("Arial", 14, FontStyle.Bold Or FontStyle.Italic)
        Dim fontMaterial As Font = New System.Drawing.Font("Arial", 11)
        Dim canvasSize As New Size(284, 85)
        Dim personalInfoBitmap As New Bitmap(canvasSize.Width, canvasSize.Height)
        Dim signatureGraphics As Graphics = Graphics.FromImage(personalInfoBitmap)
        Dim fullNameTextSize = signatureGraphics.MeasureString(fullName, fontName)
        Dim titleTextSize = signatureGraphics.MeasureString(title, fontMaterial)
        Dim workPhoneTextSize = signatureGraphics.MeasureString(workPhone, fontMaterial)

        Dim fullNameLocation As New Point(5, 5)
        ' Lines are stacked by measured height. With a name 22 pixels high and a title 18 high,
        ' the title starts at y = 32 and the phone at y = 32 + 18 + 3 = 53. CInt rounds the float
        ' heights.
        Dim titleLocation As New Point(5, CInt(fullNameTextSize.Height + 10))
        Dim workPhoneLocation As New Point(5, CInt(fullNameTextSize.Height + 10 + titleTextSize.Height + 3))

        ' The canvas is painted white first, because a new Bitmap starts transparent.
        signatureGraphics.FillRectangle(Brushes.White, 0, 0, canvasSize.Width, canvasSize.Height)
        signatureGraphics.DrawString(fullName, fontName, Brushes.Black, fullNameLocation.X, fullNameLocation.Y)
        signatureGraphics.DrawString(title, fontMaterial, Brushes.Black, titleLocation.X, titleLocation.Y)
        signatureGraphics.DrawString(workPhone, fontMaterial, Brushes.Black, workPhoneLocation.X, workPhoneLocation.Y)

        Return personalInfoBitmap
    End Function

    Private Function CalculateCenterOffset(ByVal CanvasWidth As Integer, ByVal ObjectWidth As Integer) As Integer
        ' Centers an object on a canvas. Width 284 and object 101 give 142 - 50.5 = 91.5, which
        ' CInt rounds to the even 92.
        Return CInt((CanvasWidth / 2) - (ObjectWidth / 2))
    End Function

    Private Function GetRandomColor() As Color
        Dim rndColor As Color
        ' Uses the current millisecond, 0 to 999, as the source.
        Dim rndColorCode As Integer = Date.Now.Millisecond

        ' Repeated subtraction brings any value from 1 to 999 into 1 to 16. For example, 500 ends
        ' at 4 and 32 ends at 16. A millisecond of 0 stays 0.
        Do While rndColorCode > 16
            rndColorCode -= 16
        Loop

        ' Maps 1 to 16 onto fixed colors, so 4 gives Coral and 16 gives Aqua. A code of 0 matches
        ' no case and returns the default Color value.
        Select Case rndColorCode
            Case 1
                rndColor = Color.SkyBlue
            Case 2
                rndColor = Color.LightGray
            Case 3
                rndColor = Color.LightGreen
            Case 4
                rndColor = Color.Coral
            Case 5
                rndColor = Color.LightGoldenrodYellow
            Case 6
                rndColor = Color.Cornsilk
            Case 7
                rndColor = Color.Violet
            Case 8
                rndColor = Color.Blue
            Case 9
                rndColor = Color.Pink
            Case 10
                rndColor = Color.Orange
            Case 11
                rndColor = Color.Green
            Case 12
                rndColor = Color.Yellow
            Case 13
                rndColor = Color.Lime
            Case 14
                rndColor = Color.Silver
            Case 15
                rndColor = Color.White
            Case 16
                rndColor = Color.Aqua
        End Select
        Return rndColor
    End Function


    Private Sub UpdateNameProperties()
        ' FullName is first name, then an upper-cased middle initial with a period, then last
        ' name. "Anna", "b", "Cole" gives "Anna B. Cole". The setter caps the result at 50
        ' characters.
        Me.FullName = FirstName & If(MiddleInitial = "", "", " " & Char.ToUpper(MiddleInitial(0)) & ".") & If(LastName = "", "", " " & LastName)
        ' Falls back to whichever part exists, so it gives "Cole, Anna" with both parts, "Cole"
        ' with only a last name, and "Anna" with only a first name.
        Me.LastFirstName = If(LastName = "", FirstName, If(FirstName = "", LastName, LastName & ", " & FirstName))
        ' "Anna" and "Cole" give "A. Cole". An empty first name leaves a leading space before the
        ' last name.
        Me.FirstInitialLastName = If(FirstName = "", "", Char.ToUpper(FirstName(0)) & ".") & If(LastName = "", "", " " & LastName)
        ' The first initial is used as typed while the middle and last initials are upper-cased,
        ' so "anna b cole" gives "aBC". The Initials setter then caps the result at three
        ' characters.
        Me.Initials = If(FirstName = "", "", CStr(FirstName(0))) & If(MiddleInitial = "", "", Char.ToUpper(MiddleInitial(0))) & If(LastName = "", "", Char.ToUpper(LastName(0)))
    End Sub

    Public Sub UncheckBillingManager()
        ' Clears the five billing rights without touching BillingManager itself.
        BillingInvoicing = False
        BillingReceivables = False
        BillingReports = False
        BillingWIP = False
        BillingInvoicingReadOnly = False
    End Sub

    Public Sub UncheckAppointmentManager()
        ' Clears the schedule rights that AppointmentManager grants, leaving AppointmentManager
        ' itself as it is.
        ScheduleAdd = False
        ScheduleDel = False
        ScheduleEdit = False
        ScheduleHistory = False
        ScheduleMultiple = False
        ScheduleReports = False
        ScheduleTimeCard = False
        ScheduleTransfer = False
    End Sub

    Public Sub UncheckProjectManager()
        ' Clears the same 16 rights ProjectManager grants. Clearing ProjectStatusHistory after
        ' ProjectEditWorkList re-clears the work list, which is then a no-op. ProjectManager
        ' itself is left as it is.
        ProjectAdd = False
        ProjectDel = False
        ProjectDelivery = False
        ProjectEdit = False
        ProjectEditWorkList = False
        ProjectList = False
        ProjectManage = False
        ProjectPostStatus = False
        ProjectTimeCard = False
        ProjectStatusHistory = False
        ProjectReports = False
        ShowProjectCost = False
        ProjectCompletion = False
        ProjectDateEdit = False
        BudgetSystem = False
        BudgetUpdate = False

    End Sub

    Public Sub UncheckRecordsManager()
        ' Clears the six records rights, leaving RecordsManager as it is.
        RecordsAdd = False
        RecordsEdit = False
        RecordsBox = False
        RecordsDel = False
        RecordsReports = False
        RecordsManage = False
    End Sub

    Public Sub UncheckDocumentManager()
        ' Clears the 11 rights DocumentManager grants plus DocumentRemove, which DocumentDelete's
        ' cascade adds.
        DocumentCreate = False
        DocumentDelete = False
        DocumentDetails = False
        DocumentEmail = False
        DocumentAdd = False
        DocumentCopyFile = False
        DocumentReports = False
        DocumentTimeCard = False
        DocumentReviewManager = False
        DocumentRemove = False
        ESignatureRequests = False
        ESignatureFormLetterRequests = False
    End Sub

    Public Sub UncheckContactManager()
        ' Unlike the other Uncheck* methods, this one also clears ContactManager, alongside the 16
        ' rights it grants.
        ActivityListManager = False
        AltAdd = False
        AltDel = False
        AltEdit = False
        ContactAdd = False
        ContactClientServices = False
        ContactDel = False
        ContactEdit = False
        ContactFinancialInfo = False
        ContactManager = False
        ContactReports = False
        PersonalAdd = False
        PersonalDel = False
        PersonalEdit = False
        LinkAdd = False
        LinkDel = False
        OutlookSyncContacts = False
    End Sub

    Public Sub UncheckPortalManager()
        ' Clears PortalManager together with its four PortalUpdate* rights.
        PortalManager = False
        PortalUpdateContacts = False
        PortalUpdateDocuments = False
        PortalUpdateInvoices = False
        PortalUpdateProjects = False
    End Sub

    Public Sub UncheckAdmin()
        ' Clears the five rights Admin grants but not Admin. While Admin stays True,
        ' StaffInformation keeps reading True.
        HRManager = False
        StaffBudget = False
        StaffInformation = False
        SystemSetup = False
        SystemManager = False
    End Sub

    Public Sub UncheckManager()
        ' Clears the seven manager flags and TimeKeeper only. Turning a manager off does not
        ' cascade, so the module rights each one granted stay on.
        BillingManager = False
        ContactManager = False
        DocumentManager = False
        PortalManager = False
        ProjectManager = False
        RecordsManager = False
        AppointmentManager = False
        TimeKeeper = False
    End Sub

    Public Sub UncheckSetup()
        ' Clears the eight Setup* rights, leaving SystemSetup as it is.
        SetupBilling = False
        SetupContacts = False
        SetupDocuments = False
        SetupMyCompanyInfo = False
        SetupOutlookSync = False
        SetupProjects = False
        SetupSchedule = False
        SetupStaff = False
    End Sub


    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Releases the row only on the first Dispose(True). Any property read afterwards
        ' dereferences a Nothing row.
        If Not Me.disposedValue Then
            If disposing Then
                EmployeeTable = Nothing
            End If
        End If
        Me.disposedValue = True

    End Sub
    Public ReadOnly Property RefString As String Implements IQbRefItem.RefString
        Get
            ' FullName and ListID joined by a tilde. With no list ID it gives "Anna B. Cole~".
            Return FullName & "~" & ListID
        End Get

    End Property
    Public Overrides Function ToString() As String Implements IQbRefItem.ToString
        ' Gives for example "ID:7 : Anna B. Cole". An unsaved employee shows ID 0.
        Return String.Format("ID:{0} : {1}", EmployeeID, FullName)
    End Function
End Class
#End Region
