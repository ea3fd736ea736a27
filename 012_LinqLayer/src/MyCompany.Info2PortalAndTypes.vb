' Exposes the columns of a single tblMyCompanyInfo2 row as typed properties, using nz to turn a
' null column into a default and setting HasChanged when a setter writes a new value. Most setters
' compare against the current value first, so assigning an unchanged value leaves HasChanged
' alone. The QBO, QuickBooks-selection and Portal2 setters flag a change on every assignment, and
' the APX and ExchangeTokenCache setters never flag one. The city, state and zip defaults share
' one integer column: the three Boolean properties read and flip bits of UseCityStateZipFlag using
' the CityStateZipFlag values. MyCompanyType and MyCompanyTypeManager build a fixed list of three
' company categories.
Imports System.Drawing
Imports System.IO

Partial Public Class MyCompany
    Implements IDisposable

    Partial Public Class MyCompanyInfo2
        Implements IDisposable

        ''' <summary>
        ''' Backing row that the properties read from and write into; it must be assigned before any
        ''' property is used, because every getter dereferences it, and Dispose clears it through
        ''' the MyCompanyInfo2Table property.
        ''' </summary>
        Private _MyCompanyInfo2Table As tblMyCompanyInfo2

        ''' <summary>
        ''' A null column reads as True, so HTML is the effective default until a value is stored.
        ''' </summary>
        Public Property UseHTMLForEmailTemplates As Boolean
            Get
                Return nz(_MyCompanyInfo2Table.fldUseHTMLEmails, True)
            End Get
            Set(value As Boolean)
                ' The null test must come first: comparing a null Boolean? with value yields
                ' Nothing, which If treats as False. With the test in place, assigning True to a
                ' null column still stores True explicitly and flags the change.
                If _MyCompanyInfo2Table.fldUseHTMLEmails Is Nothing OrElse _MyCompanyInfo2Table.fldUseHTMLEmails <> value Then
                    _MyCompanyInfo2Table.fldUseHTMLEmails = value
                    If Not HasChanged Then HasChanged = True
                End If
            End Set
        End Property

        ''' <summary>
        ''' True when the City bit (1) of UseCityStateZipFlag is set; the value is not stored in a
        ''' column of its own.
        ''' </summary>
        Public Property UseMyCompanyCityAsDefault As Boolean
            Get
                Return (UseCityStateZipFlag And CityStateZipFlag.City) = CityStateZipFlag.City
            End Get
            Set(value As Boolean)
                ' This guard is required because Xor toggles the bit instead of clearing it. With
                ' flag 5 (City and Zip), setting False gives 5 Xor 1 = 4. Without the guard, flag
                ' 4 set to False would become 5, turning City on.
                If UseMyCompanyCityAsDefault <> value Then
                    If Not value Then
                        UseCityStateZipFlag = UseCityStateZipFlag Xor CityStateZipFlag.City
                    Else
                        UseCityStateZipFlag = UseCityStateZipFlag Or CityStateZipFlag.City
                    End If
                End If
            End Set
        End Property

        ''' <summary>
        ''' Same scheme as the city property, using the State bit (2); the guard keeps the Xor from
        ''' setting a bit that is already clear.
        ''' </summary>
        Public Property UseMyCompanyStateAsDefault As Boolean
            Get
                Return (UseCityStateZipFlag And CityStateZipFlag.State) = CityStateZipFlag.State
            End Get
            Set(value As Boolean)
                If UseMyCompanyStateAsDefault <> value Then
                    If Not value Then
                        UseCityStateZipFlag = UseCityStateZipFlag Xor CityStateZipFlag.State
                    Else
                        UseCityStateZipFlag = UseCityStateZipFlag Or CityStateZipFlag.State
                    End If
                End If
            End Set
        End Property

        ''' <summary>
        ''' Same scheme using the Zip bit (4). For example, flag 3 set to True becomes 3 Or 4 = 7,
        ''' which means all three defaults are on.
        ''' </summary>
        Public Property UseMyCompanyZipAsDefault As Boolean
            Get
                Return (UseCityStateZipFlag And CityStateZipFlag.Zip) = CityStateZipFlag.Zip
            End Get
            Set(value As Boolean)
                If UseMyCompanyZipAsDefault <> value Then
                    If Not value Then
                        UseCityStateZipFlag = UseCityStateZipFlag Xor CityStateZipFlag.Zip
                    Else
                        UseCityStateZipFlag = UseCityStateZipFlag Or CityStateZipFlag.Zip
                    End If
                End If
            End Set
        End Property

        ''' <summary>
        ''' Combined CityStateZipFlag bitmask. A null column reads as None (0), and every write from
        ''' the three Boolean properties goes through this setter, so they share its change
        ''' tracking.
        ''' </summary>
        Public Property UseCityStateZipFlag As Integer
            Get
                Return nz(_MyCompanyInfo2Table.fldCityStateZipFlag, CityStateZipFlag.None)
            End Get
            Set(value As Integer)
                If _MyCompanyInfo2Table.fldCityStateZipFlag Is Nothing OrElse _MyCompanyInfo2Table.fldCityStateZipFlag <> value Then
                    _MyCompanyInfo2Table.fldCityStateZipFlag = value
                    HasChanged = True
                End If
            End Set
        End Property

        Public Property SyncTitleCaseToLacerte As Boolean
            Get
                Return nz(_MyCompanyInfo2Table.SyncTitleCaseToLacerte, False)
            End Get
            Set(value As Boolean)
                ' The comparison goes through the getter, so a null column counts as False. The
                ' explicit null test still makes assigning False store False instead of leaving
                ' the column null.
                If _MyCompanyInfo2Table.SyncTitleCaseToLacerte Is Nothing OrElse SyncTitleCaseToLacerte <> value Then
                    _MyCompanyInfo2Table.SyncTitleCaseToLacerte = value
                    HasChanged = True
                End If
            End Set
        End Property

        Public Property ProfileIncludeInvoices As Boolean
            Get
                Return nz(_MyCompanyInfo2Table.ProfileIncludeInvoices, False)
            End Get
            Set(value As Boolean)
                If _MyCompanyInfo2Table.ProfileIncludeInvoices Is Nothing OrElse ProfileIncludeInvoices <> value Then
                    _MyCompanyInfo2Table.ProfileIncludeInvoices = value
                    HasChanged = True
                End If
            End Set
        End Property

        ''' <summary>
        ''' A null column reads as an empty string, and VB string comparison treats Nothing as
        ''' empty. So assigning Nothing or an empty string to a null column is not treated as a
        ''' change and writes nothing.
        ''' </summary>
        Public Property fldCYTELORServerName As String
            Get
                Return nz(_MyCompanyInfo2Table.fldCYTELORServerName, "")
            End Get
            Set(value As String)
                If fldCYTELORServerName <> value Then
                    HasChanged = True
                    _MyCompanyInfo2Table.fldCYTELORServerName = value
                End If
            End Set
        End Property

        Public Property fldCYTELORServerIP As String
            Get
                Return nz(_MyCompanyInfo2Table.fldCYTELORServerIP, "")
            End Get
            Set(value As String)
                If fldCYTELORServerIP <> value Then
                    HasChanged = True
                    _MyCompanyInfo2Table.fldCYTELORServerIP = value
                End If
            End Set
        End Property

        Public Property DisablePrintAsOnLacerteSync As Boolean
            Get
                Return nz(_MyCompanyInfo2Table.DisablePrintAsOnLacerteSync, False)
            End Get
            Set(value As Boolean)
                ' There is no null test here, unlike the properties above: assigning False to a
                ' null column matches the default and leaves the column null, which still reads
                ' back as False.
                If DisablePrintAsOnLacerteSync <> value Then
                    _MyCompanyInfo2Table.DisablePrintAsOnLacerteSync = value
                    HasChanged = True
                End If
            End Set
        End Property

        Public Property PrintProgressBillTitle As Boolean
            Get
                Return nz(_MyCompanyInfo2Table.PrintProgressBillTitle, False)
            End Get
            Set(value As Boolean)
                If PrintProgressBillTitle <> value Then
                    _MyCompanyInfo2Table.PrintProgressBillTitle = value
                    HasChanged = True
                End If
            End Set
        End Property
        ''' <summary>
        ''' A null column reads as 0, so assigning 0 to a null column writes nothing.
        ''' </summary>
        Public Property CompanyGroupID As Integer
            Get
                Return nz(_MyCompanyInfo2Table.CompanyGroupID, 0)
            End Get
            Set(value As Integer)
                If CompanyGroupID <> value Then
                    _MyCompanyInfo2Table.CompanyGroupID = value
                    HasChanged = True
                End If
            End Set
        End Property
        Public Property eSignDocumentPath As String
            Get
                Return nz(_MyCompanyInfo2Table.eSignDocumentPath, "")
            End Get
            Set(value As String)
                If eSignDocumentPath <> value Then
                    _MyCompanyInfo2Table.eSignDocumentPath = value
                    HasChanged = True
                End If
            End Set
        End Property
        ''' <summary>
        ''' A null column reads as 3, so assigning 3 to a null column leaves it null.
        ''' </summary>
        Public Property StatusOptionsSource As Integer
            Get
                Return nz(_MyCompanyInfo2Table.StatusOptionsSource, 3)
            End Get
            Set(value As Integer)
                If StatusOptionsSource <> value Then
                    _MyCompanyInfo2Table.StatusOptionsSource = value
                    HasChanged = True
                End If
            End Set
        End Property
        Public Property ChargeInterestMonthly As Boolean
            Get
                Return nz(_MyCompanyInfo2Table.ChargeInterestMonthly, False)
            End Get
            Set(value As Boolean)
                If value <> ChargeInterestMonthly Then
                    _MyCompanyInfo2Table.ChargeInterestMonthly = value
                    HasChanged = True
                End If
            End Set
        End Property
        ''' <summary>
        ''' Stored as a fraction per month, with null read as zero; MonthlyInterestRateDisplay
        ''' presents it as a percentage.
        ''' </summary>
        Public Property MonthlyInterestRate As Double
            Get
                Return nz(_MyCompanyInfo2Table.MonthlyInterestRate, 0.0D)
            End Get
            Set(value As Double)
                If value <> MonthlyInterestRate Then
                    _MyCompanyInfo2Table.MonthlyInterestRate = value
                    HasChanged = True
                End If
            End Set
        End Property

        Public Property IncludeStatementOnInvoice As Boolean
            Get
                Return nz(_MyCompanyInfo2Table.IncludeStatementOnInvoice, False)
            End Get
            Set(value As Boolean)
                If IncludeStatementOnInvoice <> value Then
                    _MyCompanyInfo2Table.IncludeStatementOnInvoice = value
                    HasChanged = True
                End If
            End Set
        End Property

        Public Property IncludeWipReportOnInvoice As Boolean
            Get
                Return nz(_MyCompanyInfo2Table.IncludeWipReportOnInvoice, False)
            End Get
            Set(value As Boolean)
                If IncludeWipReportOnInvoice <> value Then
                    _MyCompanyInfo2Table.IncludeWipReportOnInvoice = value
                    HasChanged = True
                End If
            End Set
        End Property

        ''' <summary>
        ''' Backed by the GracePeriod column. This and the following period and unit properties
        ''' treat null as 0 and compare through the getter before writing.
        ''' </summary>
        Public Property LateFeeGracePeriod As Integer
            Get
                Return nz(_MyCompanyInfo2Table.GracePeriod, 0)
            End Get
            Set(value As Integer)
                If value <> LateFeeGracePeriod Then
                    HasChanged = True
                    _MyCompanyInfo2Table.GracePeriod = value
                End If
            End Set
        End Property
        Public Property LateFeeGracePeriodUnit As Integer
            Get
                Return nz(_MyCompanyInfo2Table.GracePeriodUnit, 0)
            End Get
            Set(value As Integer)
                If value <> LateFeeGracePeriodUnit Then
                    HasChanged = True
                    _MyCompanyInfo2Table.GracePeriodUnit = value
                End If
            End Set
        End Property
        Public Property LateFeeInterestPeriod As Integer
            Get
                Return nz(_MyCompanyInfo2Table.LateFeeInterestPeriod, 0)
            End Get
            Set(value As Integer)
                If value <> LateFeeInterestPeriod Then
                    HasChanged = True
                    _MyCompanyInfo2Table.LateFeeInterestPeriod = value
                End If
            End Set
        End Property
        Public Property LateFeeInterestPeriodUnit As Integer
            Get
                Return nz(_MyCompanyInfo2Table.LateFeeInterestPeriodUnit, 0)
            End Get
            Set(value As Integer)
                If value <> LateFeeInterestPeriodUnit Then
                    HasChanged = True
                    _MyCompanyInfo2Table.LateFeeInterestPeriodUnit = value
                End If
            End Set
        End Property
        ''' <summary>
        ''' Percentage view of MonthlyInterestRate. A stored 0.015 displays as 1.5, and setting 1.5
        ''' stores 1.5 / 100 = 0.015 through MonthlyInterestRate, so its change tracking applies.
        ''' </summary>
        Public Property MonthlyInterestRateDisplay As Double
            Get
                Return MonthlyInterestRate * 100.0R
            End Get
            Set(value As Double)
                MonthlyInterestRate = value / 100.0R
            End Set
        End Property

        ''' <summary>
        ''' Returns the raw nullable column with no default, so callers must handle Nothing.
        ''' </summary>
        Public Property VoicemailDocumentCategoryID As Integer?
            Get
                Return _MyCompanyInfo2Table.VoicemailDocumentCategoryID
            End Get
            Set(value As Integer?)
                ' Comparing two Integer? values returns Nothing when either side is Nothing, so
                ' the Xor catches changes to or from Nothing. Nothing to 5 flags through the Xor,
                ' 5 to 7 flags through the comparison, and Nothing to Nothing flags neither.
                If (value Is Nothing Xor Me.VoicemailDocumentCategoryID Is Nothing) OrElse value <> Me.VoicemailDocumentCategoryID Then
                    Me.HasChanged = True
                    _MyCompanyInfo2Table.VoicemailDocumentCategoryID = value
                End If
            End Set
        End Property
        ''' <summary>
        ''' A null column reads as True.
        ''' </summary>
        Public Property AddNotePaymentSent As Boolean
            Get
                Return nz(_MyCompanyInfo2Table.AddNotePaymentSent, True)
            End Get
            Set(value As Boolean)
                If AddNotePaymentSent <> value Then
                    _MyCompanyInfo2Table.AddNotePaymentSent = value
                    HasChanged = True
                End If
            End Set
        End Property
        ''' <summary>
        ''' No comparison is made, so every assignment marks the object changed, even when the same
        ''' token is written again.
        ''' </summary>
        Public Property QBOAccessToken As String
            Get
                Return nz(_MyCompanyInfo2Table.QBOAccessToken, String.Empty)
            End Get
            Set(value As String)
                HasChanged = True
                _MyCompanyInfo2Table.QBOAccessToken = value
            End Set
        End Property

        Public Property QBOAccessTokenCreationDateTime As Date
            Get
                ' A null column reads as NullDate.
                Return nz(_MyCompanyInfo2Table.QBOAccessTokenCreationDateTime, NullDate)
            End Get
            Set(value As Date)
                HasChanged = True
                _MyCompanyInfo2Table.QBOAccessTokenCreationDateTime = value
            End Set
        End Property
        Public Property QBOCompanyId As String
            Get
                Return nz(_MyCompanyInfo2Table.QBOCompanyId, String.Empty)
            End Get
            Set(value As String)
                HasChanged = True
                _MyCompanyInfo2Table.QBOCompanyId = value
            End Set
        End Property

        Public Property QBOAccountSettings As String
            Get
                Return nz(_MyCompanyInfo2Table.QBOAccountSettings, String.Empty)
            End Get
            Set(value As String)
                HasChanged = True
                _MyCompanyInfo2Table.QBOAccountSettings = value
            End Set
        End Property

        Public Property QBORefreshToken As String
            Get
                Return nz(_MyCompanyInfo2Table.QBORefreshToken, String.Empty)
            End Get
            Set(value As String)
                HasChanged = True
                _MyCompanyInfo2Table.QBORefreshToken = value
            End Set
        End Property
        Public Property QBOCanadaEdition As Boolean
            Get
                Return nz(_MyCompanyInfo2Table.QBOCanadaEdition, False)
            End Get
            Set(value As Boolean)
                _MyCompanyInfo2Table.QBOCanadaEdition = value
                HasChanged = True
            End Set
        End Property
        Public Property QuickBooksDesktopSelected As Boolean
            Get
                Return nz(_MyCompanyInfo2Table.QuickBooksDesktopSelected, True)
            End Get
            Set(value As Boolean)
                HasChanged = True
                _MyCompanyInfo2Table.QuickBooksDesktopSelected = value
            End Set
        End Property
        Public Property QuickBooksOnlineSilentUpdate As Boolean
            Get
                Return nz(_MyCompanyInfo2Table.QuickBooksOnlineSilentUpdate, False)
            End Get
            Set(value As Boolean)
                HasChanged = True
                _MyCompanyInfo2Table.QuickBooksOnlineSilentUpdate = value
            End Set
        End Property
        ''' <summary>
        ''' Stored as one delimited string and converted to and from a list through Utility. A null
        ''' column gives the list parsed from an empty string.
        ''' </summary>
        Public Property QuickBooksOnlineSilentUpdateContactTypes As List(Of Integer)
            Get
                Return Utility.GetIntListFromDelimitedString(CStr(nz(Me.MyCompanyInfo2Table.QuickBooksOnlineSilentUpdateContactTypes, String.Empty)))
            End Get
            Set(value As List(Of Integer))
                Dim item = Utility.GetDelimitedStringFromIntList(value)
                ' The comparison uses the serialized text, with null treated as empty, so
                ' re-assigning a list that serializes to the same string does not flag a change.
                If nz(Me.MyCompanyInfo2Table.QuickBooksOnlineSilentUpdateContactTypes, String.Empty) <> item Then
                    Me.MyCompanyInfo2Table.QuickBooksOnlineSilentUpdateContactTypes = item
                    Me.HasChanged = True
                End If
            End Set
        End Property
        Public Property Portal2Enabled As Boolean
            Get
                Return nz(Me.MyCompanyInfo2Table.Portal2Enabled, False)
            End Get
            Set(value As Boolean)
                ' The flag is set on every assignment, whether or not the value differs.
                HasChanged = True
                Me.MyCompanyInfo2Table.Portal2Enabled = value
            End Set
        End Property

        Public Property Portal2AutoDownloadEnabled As Boolean
            Get
                Return nz(Me.MyCompanyInfo2Table.Portal2AutoDownloadEnabled, False)
            End Get
            Set(value As Boolean)
                HasChanged = True
                Me.MyCompanyInfo2Table.Portal2AutoDownloadEnabled = value
            End Set
        End Property

        ''' <summary>
        ''' This setter writes the column without touching HasChanged, so assigning it alone does
        ''' not mark the object changed.
        ''' </summary>
        Public Property APXSurchargeClient As Boolean
            Get
                Return nz(Me.MyCompanyInfo2Table.APXSurchargeClient, False)
            End Get
            Set(value As Boolean)
                Me.MyCompanyInfo2Table.APXSurchargeClient = value
            End Set
        End Property

        ''' <summary>
        ''' A null column reads as True. Like the previous property, the setter does not set
        ''' HasChanged.
        ''' </summary>
        Public Property APXSurchargeAlwaysAsk As Boolean
            Get
                Return nz(Me.MyCompanyInfo2Table.APXSurchargeAlwaysAsk, True)
            End Get
            Set(value As Boolean)
                Me.MyCompanyInfo2Table.APXSurchargeAlwaysAsk = value
            End Set
        End Property

        ''' <summary>
        ''' A null column reads as an empty byte array rather than Nothing; the setter does not set
        ''' HasChanged.
        ''' </summary>
        Public Property ExchangeTokenCache As Byte()
            Get
                Return CType(nz(Me.MyCompanyInfo2Table.ExchangeTokenCache, New Byte() {}), Byte())
            End Get
            Set(value() As Byte)
                Me.MyCompanyInfo2Table.ExchangeTokenCache = value
            End Set
        End Property
        ''' <summary>
        ''' Returns the letterhead graphic's size as height in element 0 and width in element 1.
        ''' Both stay 0 when there is no graphic or when the bytes cannot be read as an image.
        ''' </summary>
        Private Function GetLetterheadDimensions() As Integer()
            Dim values(2) As Integer
            values(0) = 0
            values(1) = 0

            ' Reads from tblMyCompanyInfo by CompanyID, not from the tblMyCompanyInfo2 row held by
            ' this object.
            Dim buffer As Byte() = nz(DLookup("fldLetterheadGraphic", "tblMyCompanyInfo", "fldCompanyID = " & CompanyID), Nothing)
            If buffer IsNot Nothing Then

                ' Any decoding failure is swallowed, so an unreadable image gives the same zeros
                ' as a missing one.
                Try
                    Dim letterheadImage As Image

                    Using imgStream As New MemoryStream(buffer)
                        letterheadImage = Image.FromStream(imgStream)
                        values(0) = letterheadImage.Height
                        values(1) = letterheadImage.Width

                        ' The Image is disposed explicitly because the Using block covers only the
                        ' stream.
                        letterheadImage.Dispose()
                    End Using

                Catch ex As Exception

                End Try

            End If
            Return values

        End Function

        ''' <summary>
        ''' The row reference is released only on the first call; later calls just set disposedValue
        ''' again.
        ''' </summary>
        Protected Overridable Sub Dispose(disposing As Boolean)
            If Not Me.disposedValue Then
                Me.MyCompanyInfo2Table = Nothing
            End If
            Me.disposedValue = True
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            ' Do not change this code. Put cleanup code in Dispose(ByVal disposing As Boolean) above.
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
    End Class

    ''' <summary>
    ''' Each member is a distinct bit, so any combination from 0 to 7 fits in the integer column;
    ''' for example, City Or Zip = 5.
    ''' </summary>
    <Flags()> _
    Public Enum CityStateZipFlag As Integer
        None = 0
        City = 1
        State = 2
        Zip = 4
    End Enum

    Public Delegate Sub MyCompanyEventHandler(sender As MyCompany, severity As SeverityLevel)

End Class

''' <summary>
''' Maps a numeric id to a fixed category description.
''' </summary>
Public Class MyCompanyType
    Implements IDisposable

    Private _Description As String
    Private _Value As Single
    Private disposedValue As Boolean = False      ' To detect redundant calls

    Public Sub New(id As Single)
        _Value = id

        ' Only ids 1, 2 and 3 have a description; any other id leaves Description as Nothing while
        ' Value still holds the id.
        Select Case id
            Case 1
                _Description = "Accounting/Tax Office"
            Case 2
                _Description = "Law Office"
            Case 3
                _Description = "Other"
        End Select

    End Sub

    Public ReadOnly Property Description As String
        Get
            Return _Description
        End Get
    End Property

    Public ReadOnly Property Value As Single
        Get
            Return _Value
        End Get
    End Property


    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' There are no resources to release, so disposing only records that Dispose has run.
        If Not Me.disposedValue Then
        End If
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "
    ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region

End Class

''' <summary>
''' A list preloaded with the three company categories, in id order 1, 2, 3.
''' </summary>
Public Class MyCompanyTypeManager : Inherits List(Of MyCompanyType)
    Implements IDisposable

    Private disposedValue As Boolean = False        ' To detect redundant calls

    Public Sub New()
        'load companytypes
        For i = 1 To 3
            ' The Integer loop counter is widened to Single for the MyCompanyType constructor.
            Dim ct As New MyCompanyType(i)
            Me.Add(ct)
        Next
    End Sub

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' Disposes each item and then empties the list; a second call does nothing, because
        ' disposedValue is already set.
        If Not Me.disposedValue Then
            For Each ct As MyCompanyType In Me
                ct.Dispose()
            Next

            Me.Clear()
        End If
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "
    ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region

End Class
