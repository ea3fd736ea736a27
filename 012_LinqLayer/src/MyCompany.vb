' Represents one company's settings, read from two database tables through a LINQ-to-SQL data
' context and exposed through a wrapper class for each table row, with instances kept in a shared
' per-company cache. Cache creates an instance on first request and, once an entry is over a
' minute old, calls RefreshCache, which reloads both rows only when the database's modified date
' is newer than the one held in memory. Setting CompanyID queries both rows and rebuilds the
' wrappers, so the data context must exist before it is set. Save stamps the modified date,
' submits the context, raises RefreshRequired with the higher change severity of the two wrappers,
' then clears their change flags. A separate XML settings element is loaded lazily and written
' back to the database on every change, independently of Save.
Partial Public Class MyCompany
    Implements IDisposable

    ''' <summary>
    ''' Pairs a cached instance with the time it was loaded or last checked, which Cache compares
    ''' against a one-minute cutoff.
    ''' </summary>
    Private Class CachePair
        Public CacheDate As DateTime
        Public MyCompany As MyCompany
    End Class

#Region "Class Properties"
    ''' <summary>
    ''' Keyed by company ID; ClearCache, Cache and RefreshCache only touch it while holding
    ''' lockObject.
    ''' </summary>
    Private Shared _staticObject As New Dictionary(Of Integer, CachePair)
    Public Shared Event RefreshRequired As MyCompanyEventHandler
    ''' <summary>
    ''' Set to True whenever a MyCompanyInfo1 change flag is raised; RefreshCache resets it, but
    ''' only when the company is actually cached.
    ''' </summary>
    Public Shared Property NeedsRefresh As Boolean = False
    ''' <summary>
    ''' Disposes every cached instance before emptying the dictionary, so a caller still holding an
    ''' instance obtained from Cache is left with one whose data context has been disposed and set
    ''' to Nothing.
    ''' </summary>
    Public Shared Sub ClearCache()
        SyncLock lockObject
            For Each entry In _staticObject.Values
                entry.MyCompany.Dispose()
            Next
            _staticObject.Clear()
        End SyncLock
    End Sub
    ''' <summary>
    ''' Raised by the address, city, state, zip, first phone and fax setters of MyCompanyInfo1;
    ''' nothing in this class clears it.
    ''' </summary>
    Public Shared Property NeedsNewLetterhead As Boolean = False
#End Region
    ''' <summary>
    ''' The single lock shared by all cache reads, refreshes and clears.
    ''' </summary>
    Private Shared lockObject As String = "lockObject"

    ''' <summary>
    ''' Per instance and not shared, so values set here live only as long as this cached object.
    ''' </summary>
    Private ReadOnly _cachedValues As New Dictionary(Of String, String)
    ''' <summary>
    ''' Values kept on the cached company object rather than in a table row (the QuickBooks accounts
    ''' and descriptions of MyCompanyInfo1/2), by name; Nothing until one is set.
    ''' </summary>
    Default Public Property Item(ByVal key As String) As String
        Get
            Dim value As String = Nothing
            ' A missing key leaves value as Nothing, so the getter returns Nothing instead of
            ' throwing.
            _cachedValues.TryGetValue(key, value)
            Return value
        End Get
        Set(value As String)
            ' Adds the key or overwrites an existing value.
            _cachedValues(key) = value
        End Set
    End Property

#Region "Cache Functions"
    ''' <summary>
    ''' Passing -1, or omitting the argument, means the current company from OTMy.CompanyID. The
    ''' lock is held while a new instance is built, so its database queries block other cache
    ''' callers. Example: an entry cached at 10:00:00 and requested at 10:00:45 is returned
    ''' unchanged; at 10:01:30 the cutoff is 10:00:30, so RefreshCache runs and CacheDate becomes
    ''' 10:01:30.
    ''' </summary>
    Public Shared ReadOnly Property Cache(Optional CompanyID As Integer = -1) As MyCompany
        Get
            SyncLock lockObject
                If CompanyID = -1 Then CompanyID = OTMy.CompanyID
                If Not _staticObject.ContainsKey(CompanyID) Then
                    _staticObject.Add(CompanyID, New CachePair With {.CacheDate = Date.Now, .MyCompany = New MyCompany(CompanyID)})
                Else
                    If _staticObject(CompanyID).CacheDate < Date.Now.AddMinutes(-1) Then
                        RefreshCache(CompanyID)
                        ' The timestamp resets even when RefreshCache finds nothing newer, so each
                        ' company's modified date is checked at most about once a minute through
                        ' this path.
                        _staticObject(CompanyID).CacheDate = Date.Now
                    End If
                End If
                Return _staticObject(CompanyID).MyCompany
            End SyncLock
        End Get
    End Property
    ''' <summary>
    ''' Returns silently for a company that is not cached. When the database's modified date is
    ''' newer, both rows are refreshed with OverwriteCurrentValues, which discards any unsaved edits
    ''' held in that cached instance.
    ''' </summary>
    Public Shared Sub RefreshCache(Optional CompanyID As Integer = -1)
        If CompanyID = -1 Then CompanyID = OTMy.CompanyID
        SyncLock lockObject
            If _staticObject Is Nothing Then Return
            If Not _staticObject.ContainsKey(CompanyID) Then Return
            If _staticObject(CompanyID).MyCompany.MyCompany2.ModifiedDate < CheckMyCompanyModifiedDate(CompanyID) Then
                _staticObject(CompanyID).MyCompany.db.Refresh(Data.Linq.RefreshMode.OverwriteCurrentValues, _staticObject(CompanyID).MyCompany.MyCompany1.MyCompanyInfoTable)
                _staticObject(CompanyID).MyCompany.db.Refresh(Data.Linq.RefreshMode.OverwriteCurrentValues, _staticObject(CompanyID).MyCompany.MyCompany2.MyCompanyInfo2Table)
            End If
            ' Cleared even when no reload took place.
            NeedsRefresh = False
        End SyncLock

    End Sub
    Private Shared Function CheckMyCompanyModifiedDate(fldCompanyID As Integer) As DateTime
        ' A missing row or a null column yields NullDate instead of an error.
        Return CDate(nz(DLookup("ModifiedDate", "tblMyCompanyInfo2", "fldCompanyID = " & fldCompanyID), NullDate))
    End Function

#End Region
    ''' <summary>
    ''' Each loop takes only the first matching row. If no row matches, the corresponding wrapper
    ''' keeps its previous value, which is Nothing on a fresh instance. Both constructors assign db
    ''' first because these queries would fail on a Nothing context.
    ''' </summary>
    Public Property CompanyID As Integer
        Get
            Return _CompanyID
        End Get
        Set(value As Integer)
            _CompanyID = value
            For Each ci In From x In db.tblMyCompanyInfos
                           Where x.fldCompanyID = CompanyID
                MyCompany1 = New MyCompanyInfo1(ci)
                Exit For
            Next
            For Each ci In From x In db.tblMyCompanyInfo2s
                           Where x.fldCompanyID = CompanyID
                MyCompany2 = New MyCompanyInfo2(ci)
                Exit For
            Next


        End Set
    End Property

    ''' <summary>
    ''' Built once per instance. It is parsed from the QuickBooksSettings column when that column
    ''' holds a value. Otherwise it is assembled from older per-field columns in both tables, and
    ''' that default is not written back until its first change.
    ''' </summary>
    Private ReadOnly Property QuickBooksSettings As XElement
        Get
            If (_qbSettings Is Nothing) Then
                Dim val = RunScalar(String.Format("SELECT QuickBooksSettings FROM tblMyCompanyInfo2 WHERE fldCompanyID = {0}", CompanyID))
                If (val IsNot Nothing AndAlso Not IsDBNull(val)) Then
                    _qbSettings = XElement.Parse(CStr(val))
                Else
                    ' Looks up one column for this company; a missing row or null value becomes an
                    ' empty string.
                    Dim getString = Function(field As String, table As String) CStr(nz(DLookup(field, table, "fldCompanyID = " & CompanyID), String.Empty))
                    _qbSettings = <Settings>
                                      <QBARAccount><%= getString("fldQBARAccountListID", "tblMyCompanyInfo2") %></QBARAccount>
                                      <QBPayrollAccount><%= getString("fldQBPayrollAccount", "tblMyCompanyInfo2") %></QBPayrollAccount>
                                      <QBAPAccount><%= getString("fldAPAccountRefListID", "tblMyCompanyInfo") %></QBAPAccount>
                                      <QBBankAccount><%= getString("fldDepositToAccountListID", "tblMyCompanyInfo") %></QBBankAccount>
                                      <QBDiscountDescription><%= getString("fldQBDiscountDescription", "tblMyCompanyInfo") %></QBDiscountDescription>
                                      <QBExpenseDescription><%= getString("fldQBExpenseDescription", "tblMyCompanyInfo") %></QBExpenseDescription>
                                      <QBLateFeeDescription><%= getString("fldQBLateFeeDescription", "tblMyCompanyInfo") %></QBLateFeeDescription>
                                      <QBMileageDescription><%= getString("fldQBMileageDescription", "tblMyCompanyInfo") %></QBMileageDescription>
                                      <QBServiceDescription><%= getString("fldQBSummaryInvDescription", "tblMyCompanyInfo") %></QBServiceDescription>
                                  </Settings>

                End If
                ' The handler is attached only after the element is complete, so building it does
                ' not trigger a save. Afterwards, any change to it or its children writes the
                ' whole XML straight to the database.
                AddHandler _qbSettings.Changed, Sub(sender, e) SaveQB(_qbSettings)
            End If
            Return _qbSettings
        End Get
    End Property

    ''' <summary>
    ''' Writes the serialized _qbSettings field through SQL parameters. It does not go through the
    ''' data context, so Save and SubmitChanges play no part.
    ''' </summary>
    Private Sub SaveQB(value As XElement)
        RunSQL("UPDATE tblMyCompanyInfo2 SET QuickBooksSettings = @p1 WHERE fldCompanyID = @p2",
               New SqlClient.SqlParameter("@p1", _qbSettings.ToString()),
               New SqlClient.SqlParameter("@p2", CompanyID))
    End Sub

    ''' <summary>
    ''' Reading a missing element returns an empty string without creating it. Setting a missing
    ''' element appends it, and either kind of set fires Changed, which saves the settings
    ''' immediately.
    ''' </summary>
    Private Property QBSetting(name As String) As String
        Get
            Dim el = QuickBooksSettings.Element(name)
            Return If(el Is Nothing, String.Empty, el.Value)
        End Get
        Set(value As String)
            Dim el = QuickBooksSettings.Element(name)
            If el Is Nothing Then
                el = New XElement(name, value)
                QuickBooksSettings.Add(el)
            Else
                el.Value = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Loads the company of the current employee; db must be created before CompanyID is assigned.
    ''' </summary>
    Public Sub New()
        db = New PelriNorDataContext(GetSQLConnectionString(120))
        CompanyID = GetEmployeeCompanyID(GetEmployeeID)
    End Sub
    ''' <summary>
    ''' Builds an instance with its own data context for the given company, as Cache does for each
    ''' entry.
    ''' </summary>
    Public Sub New(CompID As Integer)
        db = New PelriNorDataContext(GetSQLConnectionString(120))
        CompanyID = CompID
    End Sub
    ''' <summary>
    ''' ModifiedDate is stamped before SubmitChanges so that other cached copies find a newer
    ''' database date in RefreshCache and reload. The two time card calls use OTMy.CompanyID, not
    ''' this instance's CompanyID.
    ''' </summary>
    Public Sub Save()
        MyCompany2.ModifiedDate = Date.Now
        SubmitChanges(db)
        SetTimeCardDecimalPlaces(GetContactID(OTMy.CompanyID))
        SetTimeCardDecimalPlacesActual(GetContactID(OTMy.CompanyID))
        If MyCompany2.PriorityChanged Then
            If MyCompany2.DefaultProjectPriority <> MyCompany2.OriginalPriority Then
                ' Project descriptions whose priority equals the original value, with NULL counted
                ' as 3, receive the new default. Example: an original of 3 and a new value of 1
                ' moves rows holding 3 or NULL to 1.
                RunSQL(String.Format("UPDATE valTblProjectDescriptions SET DefaultProjectPriority = {0} WHERE ISNULL(DefaultProjectPriority, 3) = {1}", MyCompany2.DefaultProjectPriority, MyCompany2.OriginalPriority))
            End If
        End If
        If MyCompany1.HasChanged OrElse MyCompany2.HasChanged Then
            ' Sends the higher severity of the two wrappers. Example: Major on MyCompany1 and
            ' Minor on MyCompany2 sends Major; on a tie, MyCompany2's equal value is sent.
            RaiseEvent RefreshRequired(Me, If(MyCompany1.ChangeSeverity > MyCompany2.ChangeSeverity, MyCompany1.ChangeSeverity, MyCompany2.ChangeSeverity))
        End If
        ' Clearing the flag also resets MyCompanyInfo1.ChangeSeverity to None through its setter,
        ' so the next Save starts from a clean state.
        MyCompany1.HasChanged = False
        MyCompany2.HasChanged = False
        DataStoreRepository.ClearOfficeIDCache()
    End Sub
    Public Sub AddNew()
        ' The new company ID and office number are each one more than the current maximum.
        ' Example: a maximum ID of 4 and a maximum office of 7 give company 5 in office 8. Offices
        ' that cannot be cast to int count as 0, and an empty table starts both at 1.
        Dim maxID As Integer = nz(DLookup("MAX(fldCompanyID)", "tblMyCompanyInfo", ""), 0)
        Dim maxOffice As Integer = nz(DLookup("MAX(ISNULL(TRY_CAST(fldOffice as int), 0))", "tblMyCompanyInfo", ""), 0)
        Dim c As New tblMyCompanyInfo
        Dim c2 As New tblMyCompanyInfo2
        c.fldCompanyID = maxID + 1
        c.fldOffice = maxOffice + 1

        c2.fldCompanyID = maxID + 1
        c.fldCompanyName = "(Enter new company information)"
        MyCompany1 = New MyCompanyInfo1(c)
        MyCompany2 = New MyCompanyInfo2(c2)
        db.tblMyCompanyInfos.InsertOnSubmit(c)
        db.tblMyCompanyInfo2s.InsertOnSubmit(c2)
        ' The two default contacts are saved through ContactManager before Save submits the
        ' company rows.
        Using cm As New ContactManager
            Dim c1a = cm.AddNew
            c1a.CompanyID = c.fldCompanyID
            c1a.FullName = "(Unspecified)"
            c1a.ContactTypeID = 8
            c1a.Current = True
            cm.Save(c1a)
            Dim c1 = cm.AddNew
            c1.CompanyID = c.fldCompanyID
            c1.FullName = "Personal Appointment"
            c1.ContactTypeID = 8
            c1.Current = True
            cm.Save(c1)
        End Using
        Save()
        ' Reassigning the ID reloads both wrappers from the data context now that the new rows
        ' exist.
        CompanyID = maxID + 1
        SetupDefaultMyCompanySettings()
    End Sub
    Private Sub SetupDefaultMyCompanySettings()
        Dim sql As String = GetSQLScript("SetupDefaultMyCompanySettings.sql")
        ' Every brace in the script is doubled so that String.Format substitutes only {0}.
        ' Example: {x} becomes {{x}} and is emitted literally, while {0} becomes {{0}}, is
        ' restored to {0}, and receives CompanyID.
        RunSQL(String.Format(sql.Replace("{", "{{").Replace("}", "}}").Replace("{{0}}", "{0}"), CompanyID))
        FixMyCompanyInfoData()
    End Sub

    ''' <summary>
    ''' Uses the parameter, which shadows the property. The second table's row is deleted before the
    ''' first. Neither this instance nor the shared cache is updated.
    ''' </summary>
    Public Sub Delete(CompanyID As Integer)
        RunSQL("DELETE FROM tblMyCompanyInfo2 WHERE fldCompanyID = " & CompanyID)
        RunSQL("DELETE FROM tblMyCompanyInfo WHERE fldCompanyID = " & CompanyID)
    End Sub

    Public Property MyCompany1 As MyCompanyInfo1
    Public Property MyCompany2 As MyCompanyInfo2

#Region "IDisposable Support"
    Private disposedValue As Boolean = False
    ''' <summary>
    ''' Disposes both wrappers and the data context; disposedValue turns repeated calls into no-ops.
    ''' </summary>
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If MyCompany1 IsNot Nothing Then MyCompany1.Dispose()
            If MyCompany2 IsNot Nothing Then MyCompany2.Dispose()
            If db IsNot Nothing Then db.Dispose()
            db = Nothing
        End If
        Me.disposedValue = True
    End Sub
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

    Partial Public Class MyCompanyInfo1
        Implements IDisposable

        ''' <summary>
        ''' The row every property of this wrapper reads from and writes to; Save's SubmitChanges
        ''' persists those writes.
        ''' </summary>
        Private _MyCompanyInfoTable As tblMyCompanyInfo
        Private _HasChanged = False
        Private _NeedsNewLetterhead As Boolean

        Public Sub New(CompanyTable As tblMyCompanyInfo)
            MyCompanyInfoTable = CompanyTable
        End Sub

        Private disposedValue As Boolean

        ''' <summary>
        ''' Rises through the HasChanged setter or the CompanyName setter; Save compares it against
        ''' MyCompany2's severity.
        ''' </summary>
        Public Property ChangeSeverity As SeverityLevel
        Public Property MyCompanyInfoTable As tblMyCompanyInfo
            Get
                Return _MyCompanyInfoTable
            End Get
            Set(value As tblMyCompanyInfo)
                _MyCompanyInfoTable = value

            End Set
        End Property

        ''' <summary>
        ''' Setting True raises the shared NeedsRefresh flag and lifts the severity from None to
        ''' Minor while keeping any higher level; setting False resets it to None. Example: a
        ''' CompanyName change passes through Minor, ends at Major, and a later address change
        ''' leaves it at Major.
        ''' </summary>
        Public Property HasChanged As Boolean
            Get
                Return _HasChanged
            End Get
            Set(value As Boolean)
                _HasChanged = value
                If value Then MyCompany.NeedsRefresh = True
                If value AndAlso Me.ChangeSeverity = SeverityLevel.None Then
                    Me.ChangeSeverity = SeverityLevel.Minor
                ElseIf Not value Then
                    Me.ChangeSeverity = SeverityLevel.None
                End If

            End Set
        End Property

        Public Property CompanyID As Integer
            Get
                Return nz(_MyCompanyInfoTable.fldCompanyID, 0)
            End Get
            Set(value As Integer)
                _MyCompanyInfoTable.fldCompanyID = value

            End Set
        End Property

        Public Property CompanyName As String
            Get
                Return nz(_MyCompanyInfoTable.fldCompanyName, "")
            End Get
            Set(value As String)
                ' The comparison runs against the getter, which turns null into an empty string,
                ' and VB treats Nothing as equal to an empty string. Assigning Nothing to an empty
                ' name is therefore not counted as a change.
                If Not value = Me.CompanyName Then
                    _MyCompanyInfoTable.fldCompanyName = value
                    Me.HasChanged = True
                    Me.ChangeSeverity = SeverityLevel.Major
                End If
            End Set
        End Property

        Public Property AddressLine1 As String
            Get
                Return nz(_MyCompanyInfoTable.fldAddressLine1, "")
            End Get
            Set(value As String)
                ' Like the other address setters, it acts only on a real change and then flags the
                ' letterhead as out of date.
                If Not Me.AddressLine1 = value Then
                    _MyCompanyInfoTable.fldAddressLine1 = value
                    MyCompany.NeedsNewLetterhead = True
                    Me.HasChanged = True
                End If

            End Set
        End Property

        Public Property AddressLine2 As String
            Get
                Return nz(_MyCompanyInfoTable.fldAddressLine2, "")
            End Get
            Set(value As String)
                If Not Me.AddressLine2 = value Then
                    _MyCompanyInfoTable.fldAddressLine2 = value
                    MyCompany.NeedsNewLetterhead = True
                    Me.HasChanged = True
                End If
            End Set
        End Property

        Public Property City As String
            Get
                Return nz(_MyCompanyInfoTable.fldCity, "")
            End Get
            Set(value As String)
                If Not Me.City = value Then
                    _MyCompanyInfoTable.fldCity = value
                    MyCompany.NeedsNewLetterhead = True
                    Me.HasChanged = True
                End If
            End Set
        End Property

        Public Property State As String
            Get
                Return nz(_MyCompanyInfoTable.fldState, "")
            End Get
            Set(value As String)
                If Not Me.State = value Then
                    _MyCompanyInfoTable.fldState = value
                    MyCompany.NeedsNewLetterhead = True
                    Me.HasChanged = True
                End If
            End Set
        End Property

        Public Property Zip As String
            Get
                Return nz(_MyCompanyInfoTable.fldZip, "")
            End Get
            Set(value As String)
                If Not Me.Zip = value Then
                    _MyCompanyInfoTable.fldZip = value
                    MyCompany.NeedsNewLetterhead = True
                    Me.HasChanged = True
                End If
            End Set
        End Property

        Public Property VoicePhone1 As String
            Get
                Return nz(_MyCompanyInfoTable.fldVoicePhone1, "")
            End Get
            Set(value As String)
                ' There is no equality check, so assigning even the same number marks the row
                ' changed and flags the letterhead.
                _MyCompanyInfoTable.fldVoicePhone1 = value
                MyCompany.NeedsNewLetterhead = True
                Me.HasChanged = True
            End Set
        End Property

        Public Property VoicePhone2 As String
            Get
                Return nz(_MyCompanyInfoTable.fldVoicePhone2, "")
            End Get
            Set(value As String)
                ' Marks the row changed but, unlike the first phone, does not flag the letterhead.
                _MyCompanyInfoTable.fldVoicePhone2 = value
                Me.HasChanged = True
            End Set
        End Property

        Public Property FaxPhone As String
            Get
                Return nz(_MyCompanyInfoTable.fldFaxPhone, "")
            End Get
            Set(value As String)
                _MyCompanyInfoTable.fldFaxPhone = value
                MyCompany.NeedsNewLetterhead = True
                Me.HasChanged = True
            End Set
        End Property

        ''' <summary>
        ''' This setter and all the others below it only write the row. They do not set HasChanged,
        ''' so a Save holding only these edits still submits them but raises no RefreshRequired.
        ''' </summary>
        Public Property PeriodEndingWeekDay As Integer
            Get
                Return nz(_MyCompanyInfoTable.fldPeriodEndingWeekDay, 0)
            End Get
            Set(value As Integer)
                _MyCompanyInfoTable.fldPeriodEndingWeekDay = value

            End Set
        End Property

        Public Property PayPeriodID As Integer
            Get
                Return nz(_MyCompanyInfoTable.fldPayPeriodID, 0)
            End Get
            Set(value As Integer)
                _MyCompanyInfoTable.fldPayPeriodID = value
            End Set
        End Property

        Public Property PayRollEndDate As Date
            Get
                ' A null column is returned as NullDate.
                Return nz(_MyCompanyInfoTable.fldPayRollEndDate, NullDate)
            End Get
            Set(value As Date)
                _MyCompanyInfoTable.fldPayRollEndDate = value
            End Set
        End Property

        Public Property MileageRate As Decimal
            Get
                Return nz(_MyCompanyInfoTable.fldMileageRate, 0D)
            End Get
            Set(value As Decimal)
                _MyCompanyInfoTable.fldMileageRate = value
            End Set
        End Property

        Public Property PrintInvoiceNumber As Boolean
            Get
                ' A null column reads as False.
                Return CBool(nz(_MyCompanyInfoTable.fldPrintInvoiceNumber, False))
            End Get
            Set(value As Boolean)
                _MyCompanyInfoTable.fldPrintInvoiceNumber = value
            End Set
        End Property

        Public Property InvoiceDefaultType As Integer
            Get
                Return nz(_MyCompanyInfoTable.fldInvoiceDefaultType, 0)
            End Get
            Set(value As Integer)
                _MyCompanyInfoTable.fldInvoiceDefaultType = value
            End Set
        End Property

        Public Property InvoiceDefaultHeaderParagraph As String
            Get
                Return nz(_MyCompanyInfoTable.fldInvoiceDefaultHeaderParagraph, "")
            End Get
            Set(value As String)
                _MyCompanyInfoTable.fldInvoiceDefaultHeaderParagraph = value
            End Set
        End Property

        Public Property InvoiceDefaultDescParagraph As String
            Get
                Return nz(_MyCompanyInfoTable.fldInvoiceDefaultDescParagraph, "")
            End Get
            Set(value As String)
                _MyCompanyInfoTable.fldInvoiceDefaultDescParagraph = value
            End Set
        End Property

        Public Property InvoiceDefaultClosingParagraph As String
            Get
                Return nz(_MyCompanyInfoTable.fldInvoiceDefaultClosingParagraph, "")
            End Get
            Set(value As String)
                _MyCompanyInfoTable.fldInvoiceDefaultClosingParagraph = value
            End Set
        End Property

        Public Property InvoiceDefaultUseHeader As Boolean
            Get
                Return CBool(nz(_MyCompanyInfoTable.fldInvoiceDefaultUseHeader, False))
            End Get
            Set(value As Boolean)
                _MyCompanyInfoTable.fldInvoiceDefaultUseHeader = value
            End Set
        End Property

        Public Property InvoiceDefaultUseClosing As Boolean
            Get
                Return CBool(nz(_MyCompanyInfoTable.fldInvoiceDefaultUseClosing, False))
            End Get
            Set(value As Boolean)
                _MyCompanyInfoTable.fldInvoiceDefaultUseClosing = value
            End Set
        End Property

        Public Property InvoiceDefaultUseLetterHead As Boolean
            Get
                Return CBool(nz(_MyCompanyInfoTable.fldInvoiceDefaultUseLetterHead, False))
            End Get
            Set(value As Boolean)
                _MyCompanyInfoTable.fldInvoiceDefaultUseLetterHead = value
            End Set
        End Property

        Public Property InvoiceDefaultTotalLineDesc As String
            Get
                Return nz(_MyCompanyInfoTable.fldInvoiceDefaultTotalLineDesc, "")
            End Get
            Set(value As String)
                _MyCompanyInfoTable.fldInvoiceDefaultTotalLineDesc = value
            End Set
        End Property

        Public Property InvoiceDefaultToBePrinted As Boolean
            Get
                Return CBool(nz(_MyCompanyInfoTable.fldInvoiceDefaultToBePrinted, False))
            End Get
            Set(value As Boolean)
                _MyCompanyInfoTable.fldInvoiceDefaultToBePrinted = value
            End Set
        End Property

        Public Property InvoiceStartNumber As Integer
            Get
                Return nz(_MyCompanyInfoTable.fldInvoiceStartNumber, 0)
            End Get
            Set(value As Integer)
                _MyCompanyInfoTable.fldInvoiceStartNumber = value
            End Set
        End Property

        Public Property InvoiceDefaultShowSubtotal As Boolean
            Get
                Return CBool(nz(_MyCompanyInfoTable.fldInvoiceDefaultShowSubtotal, False))
            End Get
            Set(value As Boolean)
                _MyCompanyInfoTable.fldInvoiceDefaultShowSubtotal = value
            End Set
        End Property

        Public Property InvoiceDefaultPrintAging As Boolean
            Get
                Return CBool(nz(_MyCompanyInfoTable.fldInvoiceDefaultPrintAging, False))
            End Get
            Set(value As Boolean)
                _MyCompanyInfoTable.fldInvoiceDefaultPrintAging = value
            End Set
        End Property

        Public Property InvoiceDefaultPrintPrevBalancePayment As Boolean
            Get
                Return CBool(nz(_MyCompanyInfoTable.fldInvoiceDefaultPrintPrevBalancePayment, False))
            End Get
            Set(value As Boolean)
                _MyCompanyInfoTable.fldInvoiceDefaultPrintPrevBalancePayment = value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' Created by either constructor, owned by this instance, and set to Nothing on Dispose.
    ''' </summary>
    Private db As PelriNorDataContext
    Private _CompanyID As Integer

    ''' <summary>
    ''' Filled on first access to QuickBooksSettings and kept for the life of the instance.
    ''' </summary>
    Private _qbSettings As XElement

End Class
