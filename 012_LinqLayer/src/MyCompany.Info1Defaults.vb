' Exposes one company's invoice, schedule, task-list and caption settings as typed properties over
' the row object held in _MyCompanyInfoTable. Nearly every getter hands its field to nz together
' with a fallback, so a column with no value reads as that default, and the setter assigns
' straight back into the row. Two setters, CompanyTypeID and Subtitle, raise HasChanged, and
' Subtitle also raises NeedsNewLetterhead. The image properties work differently:
' LetterHeadGraphic reads and writes tblMyCompanyInfo directly through DLookup and RunSQL, keyed
' by CompanyID. The two Image-typed wrappers turn stored bytes into a Bitmap, or store an Image by
' saving it to a temporary PNG and passing that path to SetImageInDatabase.
Imports System.IO
Imports System.Drawing.Imaging
Imports System.Drawing
Imports otCryptoProvider
Imports System.Data.SqlClient
Imports System.Windows.Forms

Partial Public Class MyCompany
    Implements IDisposable

    Partial Public Class MyCompanyInfo1
        Implements IDisposable


        ''' <summary>
        ''' Each boolean here follows the same shape: the getter passes the field and False to nz,
        ''' so an empty column reads as False, and the setter assigns to the row object without
        ''' touching HasChanged.
        ''' </summary>
        Public Property InvoiceDefaultIncludeExpense As Boolean
            Get
                Return nz(_MyCompanyInfoTable.fldInvoiceDefaultIncludeExpense, False)
            End Get
            Set(value As Boolean)
                _MyCompanyInfoTable.fldInvoiceDefaultIncludeExpense = value
            End Set
        End Property

        ''' <summary>
        ''' String settings fall back to "" rather than Nothing, so callers can concatenate or
        ''' compare the result without a null check.
        ''' </summary>
        Public Property InvoiceDefaultDiscountDesc As String
            Get
                Return nz(_MyCompanyInfoTable.fldInvoiceDefaultDiscountDesc, "")
            End Get
            Set(value As String)
                _MyCompanyInfoTable.fldInvoiceDefaultDiscountDesc = value
            End Set
        End Property

        Public Property InvoiceDefaultPrevBalanceDesc As String
            Get
                Return nz(_MyCompanyInfoTable.fldInvoiceDefaultPrevBalanceDesc, "")
            End Get
            Set(value As String)
                _MyCompanyInfoTable.fldInvoiceDefaultPrevBalanceDesc = value
            End Set
        End Property

        Public Property InvoiceDefaultPaymentDesc As String
            Get
                Return nz(_MyCompanyInfoTable.fldInvoiceDefaultPaymentDesc, "")
            End Get
            Set(value As String)
                _MyCompanyInfoTable.fldInvoiceDefaultPaymentDesc = value
            End Set
        End Property

        ''' <summary>
        ''' The lower-case leading letter matches the field fldinvoiceDefaultBalanceDueDesc on the
        ''' row object; VB names are case-insensitive, so this only affects how the name is
        ''' displayed.
        ''' </summary>
        Public Property invoiceDefaultBalanceDueDesc As String
            Get
                Return nz(_MyCompanyInfoTable.fldinvoiceDefaultBalanceDueDesc, "")
            End Get
            Set(value As String)
                _MyCompanyInfoTable.fldinvoiceDefaultBalanceDueDesc = value
            End Set
        End Property

        ''' <summary>
        ''' An empty install date reads as NullDate, so callers test for "not set" by comparing
        ''' against NullDate rather than against Nothing.
        ''' </summary>
        Public Property InstallDate As Date
            Get
                Return nz(_MyCompanyInfoTable.fldInstallDate, NullDate)
            End Get
            Set(value As Date)
                _MyCompanyInfoTable.fldInstallDate = value
            End Set
        End Property

        ''' <summary>
        ''' The value passes through unchanged in both directions; this property does no encoding of
        ''' its own.
        ''' </summary>
        Public Property Password As String
            Get
                Return nz(_MyCompanyInfoTable.fldPassword, "")
            End Get
            Set(value As String)
                _MyCompanyInfoTable.fldPassword = value
            End Set
        End Property


        ''' <summary>
        ''' The two period starts are plain integers that read as 0 when the column is empty;
        ''' nothing here checks their range or their order relative to each other.
        ''' </summary>
        Public Property Period1stBegin As Integer
            Get
                Return nz(_MyCompanyInfoTable.fldPeriod1stBegin, 0)
            End Get
            Set(value As Integer)
                _MyCompanyInfoTable.fldPeriod1stBegin = value
            End Set
        End Property

        Public Property Period2ndBegin As Integer
            Get
                Return nz(_MyCompanyInfoTable.fldPeriod2ndBegin, 0)
            End Get
            Set(value As Integer)
                _MyCompanyInfoTable.fldPeriod2ndBegin = value
            End Set
        End Property


        Public Property InvoiceDblUnderline As Boolean
            Get
                Return nz(_MyCompanyInfoTable.fldInvoiceDblUnderline, False)
            End Get
            Set(value As Boolean)
                _MyCompanyInfoTable.fldInvoiceDblUnderline = value
            End Set
        End Property


        ''' <summary>
        ''' Unlike the other string settings, the fallback is a real font family name, so an empty
        ''' column still gives a usable font name instead of "".
        ''' </summary>
        Public Property InvoiceFontType As String
            Get
                Return nz(_MyCompanyInfoTable.fldInvoiceFontType, "Times New Roman")
            End Get
            Set(value As String)
                _MyCompanyInfoTable.fldInvoiceFontType = value
            End Set
        End Property


        ''' <summary>
        ''' A missing size reads as 12; the setter accepts any integer, including 0 or negative
        ''' values, without checking.
        ''' </summary>
        Public Property InvoiceFontSize As Integer
            Get
                Return nz(_MyCompanyInfoTable.fldInvoiceFontSize, 12)
            End Get
            Set(value As Integer)
                _MyCompanyInfoTable.fldInvoiceFontSize = value
            End Set
        End Property


        Public Property InvoiceIncludeLine As Boolean
            Get
                Return nz(_MyCompanyInfoTable.fldInvoiceIncludeLine, False)
            End Get
            Set(value As Boolean)
                _MyCompanyInfoTable.fldInvoiceIncludeLine = value
            End Set
        End Property

        ''' <summary>
        ''' The four UD captions are independent columns with identical handling; an empty column
        ''' gives "".
        ''' </summary>
        Public Property UD1Caption As String
            Get
                Return nz(_MyCompanyInfoTable.fldUD1Caption, "")
            End Get
            Set(value As String)
                _MyCompanyInfoTable.fldUD1Caption = value
            End Set
        End Property

        Public Property UD2Caption As String
            Get
                Return nz(_MyCompanyInfoTable.fldUD2Caption, "")
            End Get
            Set(value As String)
                _MyCompanyInfoTable.fldUD2Caption = value
            End Set
        End Property

        Public Property UD3Caption As String
            Get
                Return nz(_MyCompanyInfoTable.fldUD3Caption, "")
            End Get
            Set(value As String)
                _MyCompanyInfoTable.fldUD3Caption = value
            End Set
        End Property

        Public Property UD4Caption As String
            Get
                Return nz(_MyCompanyInfoTable.fldUD4Caption, "")
            End Get
            Set(value As String)
                _MyCompanyInfoTable.fldUD4Caption = value
            End Set
        End Property


        Public Property IncludeCredits As Boolean
            Get
                Return nz(_MyCompanyInfoTable.fldIncludeCredits, False)
            End Get
            Set(value As Boolean)
                _MyCompanyInfoTable.fldIncludeCredits = value
            End Set
        End Property


        ''' <summary>
        ''' Label format and font are stored as integer codes and read as 0 when empty; this code
        ''' does not interpret them.
        ''' </summary>
        Public Property MailingLabelFormat As Integer
            Get
                Return nz(_MyCompanyInfoTable.fldMailingLabelFormat, 0)
            End Get
            Set(value As Integer)
                _MyCompanyInfoTable.fldMailingLabelFormat = value
            End Set
        End Property

        Public Property MailingLabelFont As Integer
            Get
                Return nz(_MyCompanyInfoTable.fldMailingLabelFont, 0)
            End Get
            Set(value As Integer)
                _MyCompanyInfoTable.fldMailingLabelFont = value
            End Set
        End Property


        ''' <summary>
        ''' BillingOptions is kept as one raw integer; any meaning its bits or values carry is
        ''' handled outside this property.
        ''' </summary>
        Public Property BillingOptions As Integer
            Get
                Return nz(_MyCompanyInfoTable.fldBillingOptions, 0)
            End Get
            Set(value As Integer)
                _MyCompanyInfoTable.fldBillingOptions = value
            End Set
        End Property


        Public Property SupressPennies As Boolean
            Get
                Return nz(_MyCompanyInfoTable.fldSupressPennies, False)
            End Get
            Set(value As Boolean)
                _MyCompanyInfoTable.fldSupressPennies = value
            End Set
        End Property


        ''' <summary>
        ''' Unlike the row-backed properties, each read runs a fresh DLookup on tblMyCompanyInfo
        ''' filtered by the current CompanyID, and each write runs SQL at once. The value therefore
        ''' reflects what is stored in the database, not the in-memory row. A NULL column gives an
        ''' empty array.
        ''' </summary>
        Public Property LetterHeadGraphic As Byte()
            Get
                Return nz(DLookup("fldLetterheadGraphic", "tblMyCompanyInfo", "fldCompanyID = " & CompanyID), New Byte() {})
            End Get
            Set(value As Byte())
                ' Nothing clears the column with a literal NULL in the SQL text. SqlClient does
                ' not send a parameter whose Value is Nothing, so @ImageData would not be supplied
                ' in that case.
                If value Is Nothing Then
                    RunSQL("UPDATE tblMyCompanyInfo SET fldLetterheadGraphic = NULL WHERE fldCompanyID = " & CompanyID)
                Else
                    ' The bytes go through @ImageData as a binary parameter instead of being
                    ' spliced into the SQL text, while CompanyID is interpolated; with CompanyID 7
                    ' the filter reads "WHERE fldCompanyID = 7".
                    RunSQL($"UPDATE tblMyCompanyInfo SET fldLetterheadGraphic = @ImageData WHERE fldCompanyID = {CompanyID}", New SqlParameter("@ImageData", value))
                End If
            End Set
        End Property

        ''' <summary>
        ''' The getter starts from a 1×1 bitmap, so it never returns Nothing. Empty bytes leave that
        ''' placeholder in place, and so does any decode exception, because the empty Catch swallows
        ''' it. For example, a zero-length array from LetterHeadGraphic returns the 1×1 bitmap.
        ''' </summary>
        Public Property LetterheadGraphicAsImage As Image
            Get
                Dim r As New Bitmap(1, 1)
                Try
                    Dim data() As Byte = LetterHeadGraphic
                    If data IsNot Nothing AndAlso (data.Length > 0) Then
                        ' The MemoryStream is deliberately not disposed. A GDI+ image loaded from
                        ' a stream needs that stream to stay open for the image's lifetime, so
                        ' wrapping it in Using would break later drawing.
                        Dim ms As New MemoryStream(data)
                        r = Bitmap.FromStream(ms)
                    End If
                Catch
                End Try
                Return r
            End Get
            Set(value As Image)
                ' SetImageInDatabase takes a file path, so the image is first written to a
                ' fixed-name file, tmpLetterhead.png, inside the directory that
                ' GetTemporaryDirectory returns.
                Dim d As DirectoryInfo = GetTemporaryDirectory()
                Dim path As String = My.Computer.FileSystem.CombinePath(d.FullName, "tmpLetterhead.png")
                ' Image.Save with only a path writes in the image's own RawFormat when an encoder
                ' exists for it, so the bytes stored follow the source image's format, not the
                ' .png extension.
                value.Save(path)
                ' The table, column and WHERE filter are passed as text, so the write goes to
                ' fldLetterheadGraphic of this CompanyID's row, independent of
                ' _MyCompanyInfoTable.
                SetImageInDatabase(path, "tblMyCompanyInfo", "fldLetterheadGraphic", "fldCompanyID = " & CompanyID)
                ' The temporary file is deleted only after SetImageInDatabase returns; if that
                ' call throws, this line is not reached and the file stays on disk.
                My.Computer.FileSystem.DeleteFile(path)
            End Set
        End Property

        ''' <summary>
        ''' This default and InvoiceUseLetterheadGraphic further down are separate columns, so
        ''' setting one does not change the other.
        ''' </summary>
        Public Property InvoiceDefaultUseLetterheadGraphic As Boolean
            Get
                Return nz(_MyCompanyInfoTable.fldInvoiceDefaultUseLetterheadGraphic, False)
            End Get
            Set(value As Boolean)
                _MyCompanyInfoTable.fldInvoiceDefaultUseLetterheadGraphic = value
            End Set
        End Property

        Public Property DefaultProjectDueDateTaskListOn As Boolean
            Get
                Return nz(_MyCompanyInfoTable.fldDefaultProjectDueDateTaskListOn, False)
            End Get
            Set(value As Boolean)
                _MyCompanyInfoTable.fldDefaultProjectDueDateTaskListOn = value
            End Set
        End Property

        ''' <summary>
        ''' The getter widens the stored value to Integer. The setter narrows it with CShort, so
        ''' values outside −32768..32767 throw OverflowException: 40000 fails, 300 is stored as 300.
        ''' </summary>
        Public Property DefaultProjectDueDateTaskListValue As Integer
            Get
                Return nz(_MyCompanyInfoTable.fldDefaultProjectDueDateTaskListValue, 0)
            End Get
            Set(value As Integer)
                _MyCompanyInfoTable.fldDefaultProjectDueDateTaskListValue = CShort(value)
            End Set
        End Property

        ''' <summary>
        ''' "ProjecStatust" is spelled the same way in the field name, so the property and the field
        ''' must be renamed together.
        ''' </summary>
        Public Property DefaultProjecStatustNotUnprocessedTaskListOn As Boolean
            Get
                Return nz(_MyCompanyInfoTable.fldDefaultProjecStatustNotUnprocessedTaskListOn, False)
            End Get
            Set(value As Boolean)
                _MyCompanyInfoTable.fldDefaultProjecStatustNotUnprocessedTaskListOn = value
            End Set
        End Property

        Public Property DefaultProjecStatustUnprocessedTaskListOn As Boolean
            Get
                Return nz(_MyCompanyInfoTable.fldDefaultProjecStatustUnprocessedTaskListOn, False)
            End Get
            Set(value As Boolean)
                _MyCompanyInfoTable.fldDefaultProjecStatustUnprocessedTaskListOn = value
            End Set
        End Property

        ''' <summary>
        ''' As with the due-date value, CShort limits this to the 16-bit range, and an out-of-range
        ''' value throws instead of being clipped.
        ''' </summary>
        Public Property DefaultProjecStatustUnprocessedTaskListValue As Integer
            Get
                Return nz(_MyCompanyInfoTable.fldDefaultProjecStatustUnprocessedTaskListValue, 0)
            End Get
            Set(value As Integer)
                _MyCompanyInfoTable.fldDefaultProjecStatustUnprocessedTaskListValue = CShort(value)
            End Set
        End Property

        Public Property DefaultProjectEstimateTaskListOn As Boolean
            Get
                Return nz(_MyCompanyInfoTable.fldDefaultProjectEstimateTaskListOn, False)
            End Get
            Set(value As Boolean)
                _MyCompanyInfoTable.fldDefaultProjectEstimateTaskListOn = value
            End Set
        End Property

        ''' <summary>
        ''' Unlike the two value fields around it, the unit is written without CShort, so it is not
        ''' narrowed here.
        ''' </summary>
        Public Property DefaultProjectEstimateTaskListUnit As Integer
            Get
                Return nz(_MyCompanyInfoTable.fldDefaultProjectEstimateTaskListUnit, 0)
            End Get
            Set(value As Integer)
                _MyCompanyInfoTable.fldDefaultProjectEstimateTaskListUnit = value
            End Set
        End Property

        ''' <summary>
        ''' Same CShort narrowing as the other task-list values: for example, 70000 raises
        ''' OverflowException.
        ''' </summary>
        Public Property DefaultProjectEstimateTaskListValue As Integer
            Get
                Return nz(_MyCompanyInfoTable.fldDefaultProjectEstimateTaskListValue, 0)
            End Get
            Set(value As Integer)
                _MyCompanyInfoTable.fldDefaultProjectEstimateTaskListValue = CShort(value)
            End Set
        End Property

        ''' <summary>
        ''' The five storage captions are identical pass-through columns that read as "" when empty.
        ''' </summary>
        Public Property StorageCaption1 As String
            Get
                Return nz(_MyCompanyInfoTable.fldStorageCaption1, "")
            End Get
            Set(value As String)
                _MyCompanyInfoTable.fldStorageCaption1 = value
            End Set
        End Property

        Public Property StorageCaption2 As String
            Get
                Return nz(_MyCompanyInfoTable.fldStorageCaption2, "")
            End Get
            Set(value As String)
                _MyCompanyInfoTable.fldStorageCaption2 = value
            End Set
        End Property

        Public Property StorageCaption3 As String
            Get
                Return nz(_MyCompanyInfoTable.fldStorageCaption3, "")
            End Get
            Set(value As String)
                _MyCompanyInfoTable.fldStorageCaption3 = value
            End Set
        End Property

        Public Property StorageCaption4 As String
            Get
                Return nz(_MyCompanyInfoTable.fldStorageCaption4, "")
            End Get
            Set(value As String)
                _MyCompanyInfoTable.fldStorageCaption4 = value
            End Set
        End Property

        Public Property StorageCaption5 As String
            Get
                Return nz(_MyCompanyInfoTable.fldStorageCaption5, "")
            End Get
            Set(value As String)
                _MyCompanyInfoTable.fldStorageCaption5 = value
            End Set
        End Property

        ''' <summary>
        ''' The setter compares against the getter, so a NULL column counts as 0.0. Assigning 0 to
        ''' an empty column therefore writes nothing and leaves HasChanged unchanged, while any
        ''' different value writes and sets HasChanged.
        ''' </summary>
        Public Property CompanyTypeID As Single
            Get
                Return nz(_MyCompanyInfoTable.fldCompanyTypeID, 0.0F)
            End Get
            Set(value As Single)
                ' The comparison is exact Single equality, so values that differ only in low-order
                ' bits still count as a change.
                If value <> CompanyTypeID Then
                    _MyCompanyInfoTable.fldCompanyTypeID = value
                    HasChanged = True
                End If
            End Set
        End Property


        Public Property StartingCaseNumber As Integer
            Get
                Return nz(_MyCompanyInfoTable.fldStartingCaseNumber, 0)
            End Get
            Set(value As Integer)
                _MyCompanyInfoTable.fldStartingCaseNumber = value
            End Set
        End Property


        Public Property InvoiceUseLetterheadGraphic As Boolean
            Get
                Return nz(_MyCompanyInfoTable.fldInvoiceUseLetterheadGraphic, False)
            End Get
            Set(value As Boolean)
                _MyCompanyInfoTable.fldInvoiceUseLetterheadGraphic = value
            End Set
        End Property


        ''' <summary>
        ''' Unlike CompanyTypeID, there is no equality test here: every assignment, even of the
        ''' current text, sets both HasChanged and NeedsNewLetterhead.
        ''' </summary>
        Public Property Subtitle As String
            Get
                Return nz(_MyCompanyInfoTable.fldSubtitle, "")
            End Get
            Set(value As String)
                _MyCompanyInfoTable.fldSubtitle = value
                Me.HasChanged = True
                ' Raising NeedsNewLetterhead together with HasChanged marks the letterhead for
                ' rebuilding whenever the subtitle is assigned.
                NeedsNewLetterhead = True
            End Set
        End Property

        ''' <summary>
        ''' Stored and returned exactly as given, with "" when the column is empty.
        ''' </summary>
        Public Property PurchasePassword As String
            Get
                Return nz(_MyCompanyInfoTable.fldPurchasePassword, "")
            End Get
            Set(value As String)
                _MyCompanyInfoTable.fldPurchasePassword = value
            End Set
        End Property


        Public Property Yearly As String
            Get
                Return nz(_MyCompanyInfoTable.fldYearly, "")
            End Get
            Set(value As String)
                _MyCompanyInfoTable.fldYearly = value
            End Set
        End Property

        Public Property invoiceDefaultZeroAmountDesc As String
            Get
                Return nz(_MyCompanyInfoTable.fldinvoiceDefaultZeroAmountDesc, "")
            End Get
            Set(value As String)
                _MyCompanyInfoTable.fldinvoiceDefaultZeroAmountDesc = value
            End Set
        End Property

        Public Property InvoiceFirstPageFooter As String
            Get
                Return nz(_MyCompanyInfoTable.fldInvoiceFirstPageFooter, "")
            End Get
            Set(value As String)
                _MyCompanyInfoTable.fldInvoiceFirstPageFooter = value
            End Set
        End Property

        Public Property InvoiceBodyPageHeader As String
            Get
                Return nz(_MyCompanyInfoTable.fldInvoiceBodyPageHeader, "")
            End Get
            Set(value As String)
                _MyCompanyInfoTable.fldInvoiceBodyPageHeader = value
            End Set
        End Property

        Public Property InvoiceBodyPageFooter As String
            Get
                Return nz(_MyCompanyInfoTable.fldInvoiceBodyPageFooter, "")
            End Get
            Set(value As String)
                _MyCompanyInfoTable.fldInvoiceBodyPageFooter = value
            End Set
        End Property

        ''' <summary>
        ''' This is the only boolean here whose fallback is True, so an empty column means the
        ''' footer is treated as text.
        ''' </summary>
        Public Property UseTextForFooter As Boolean
            Get
                Return nz(_MyCompanyInfoTable.fldUseTextForFooter, True)
            End Get
            Set(value As Boolean)
                _MyCompanyInfoTable.fldUseTextForFooter = value
            End Set
        End Property

        ''' <summary>
        ''' Unlike LetterHeadGraphic, the footer bytes come from and go to the in-memory row object,
        ''' not a direct database query.
        ''' </summary>
        Public Property FooterImage() As Byte()
            Get
                Return nz(_MyCompanyInfoTable.fldFooterImage, New Byte() {})
            End Get
            Set(value As Byte())
                _MyCompanyInfoTable.fldFooterImage = value
            End Set
        End Property

        ''' <summary>
        ''' Decoding mirrors LetterheadGraphicAsImage: a 1×1 placeholder for empty or undecodable
        ''' data, and a stream left open for the bitmap's lifetime.
        ''' </summary>
        Public Property FooterImageAsImage() As Image
            Get
                Dim r As New Bitmap(1, 1)
                Try
                    Dim data() As Byte = FooterImage
                    If data IsNot Nothing AndAlso (data.Length > 0) Then
                        Dim ms As New MemoryStream(data)
                        r = Bitmap.FromStream(ms)
                    End If
                Catch
                End Try
                Return r
            End Get
            Set(value As Image)
                ' The write goes through a temporary tmpFooterImage.png and SetImageInDatabase
                ' straight to fldFooterImage. This setter does not assign
                ' _MyCompanyInfoTable.fldFooterImage.
                Dim d As DirectoryInfo = GetTemporaryDirectory()
                Dim path As String = My.Computer.FileSystem.CombinePath(d.FullName, "tmpFooterImage.png")
                value.Save(path)
                SetImageInDatabase(path, "tblMyCompanyInfo", "fldFooterImage", "fldCompanyID = " & CompanyID)
                ' The file is removed only once the database call has returned.
                My.Computer.FileSystem.DeleteFile(path)
            End Set
        End Property

        Public Property PurchasePackage As String
            Get
                Return nz(_MyCompanyInfoTable.fldPurchasePackage, "")
            End Get
            Set(value As String)
                _MyCompanyInfoTable.fldPurchasePackage = value
            End Set
        End Property

        ''' <summary>
        ''' The checksum is stored and returned as a plain integer, 0 when empty; nothing here
        ''' computes or verifies it.
        ''' </summary>
        Public Property CheckSum As Integer
            Get
                Return nz(_MyCompanyInfoTable.fldCheckSum, 0)
            End Get
            Set(value As Integer)
                _MyCompanyInfoTable.fldCheckSum = value
            End Set
        End Property

        Public Property TimeCardNote As String
            Get
                Return nz(_MyCompanyInfoTable.fldTimeCardNote, "")
            End Get
            Set(value As String)
                _MyCompanyInfoTable.fldTimeCardNote = value
            End Set
        End Property

        Public Property InvoiceTotal As Boolean
            Get
                Return nz(_MyCompanyInfoTable.fldInvoiceTotal, False)
            End Get
            Set(value As Boolean)
                _MyCompanyInfoTable.fldInvoiceTotal = value
            End Set
        End Property


        Public Property ScheduleRecur As Boolean
            Get
                Return nz(_MyCompanyInfoTable.fldScheduleRecur, False)
            End Get
            Set(value As Boolean)
                _MyCompanyInfoTable.fldScheduleRecur = value
            End Set
        End Property

        ''' <summary>
        ''' Read as 0 when empty, regardless of whether ScheduleRecur is on.
        ''' </summary>
        Public Property ScheduleRecurValue As Integer
            Get
                Return nz(_MyCompanyInfoTable.fldScheduleRecurValue, 0)
            End Get
            Set(value As Integer)
                _MyCompanyInfoTable.fldScheduleRecurValue = value
            End Set
        End Property

        Public Property ReoccurConfirmationLetter As Boolean
            Get
                Return nz(_MyCompanyInfoTable.fldReoccurConfirmationLetter, False)
            End Get
            Set(value As Boolean)
                _MyCompanyInfoTable.fldReoccurConfirmationLetter = value
            End Set
        End Property


        Public Property ScheduleReminderOn As Boolean
            Get
                Return nz(_MyCompanyInfoTable.fldScheduleReminderOn, False)
            End Get
            Set(value As Boolean)
                _MyCompanyInfoTable.fldScheduleReminderOn = value
            End Set
        End Property


        Public Property SchedulePopup As Boolean
            Get
                Return nz(_MyCompanyInfoTable.fldSchedulePopup, False)
            End Get
            Set(value As Boolean)
                _MyCompanyInfoTable.fldSchedulePopup = value
            End Set
        End Property

        ''' <summary>
        ''' The reminder value and ScheduleReminderUnit below form a pair, and each is stored
        ''' independently. Both read as 0 when empty, and no check ties them together.
        ''' </summary>
        Public Property ScheduleReminderValue As Integer
            Get
                Return nz(_MyCompanyInfoTable.fldScheduleReminderValue, 0)
            End Get
            Set(value As Integer)
                _MyCompanyInfoTable.fldScheduleReminderValue = value
            End Set
        End Property

        Public Property ScheduleReminderUnit As Integer
            Get
                Return nz(_MyCompanyInfoTable.fldScheduleReminderUnit, 0)
            End Get
            Set(value As Integer)
                _MyCompanyInfoTable.fldScheduleReminderUnit = value
            End Set
        End Property

        Public Property SchedulePersonal As Boolean
            Get
                Return nz(_MyCompanyInfoTable.fldSchedulePersonal, False)
            End Get
            Set(value As Boolean)
                _MyCompanyInfoTable.fldSchedulePersonal = value
            End Set
        End Property


        ''' <summary>
        ''' An empty column reads as 0, which callers see as "no contact" only if they treat 0 that
        ''' way.
        ''' </summary>
        Public Property SchedulePersonalContactID As Integer
            Get
                Return nz(_MyCompanyInfoTable.fldSchedulePersonalContactID, 0)
            End Get
            Set(value As Integer)
                _MyCompanyInfoTable.fldSchedulePersonalContactID = value
            End Set
        End Property

        ''' <summary>
        ''' Like CompanyTypeID, an equal value is not written, but this setter never sets
        ''' HasChanged.
        ''' </summary>
        Public Property ProjectDefaultStatusID As Integer
            Get
                Return nz(_MyCompanyInfoTable.fldProjectDefaultStatusID, 0)
            End Get
            Set(value As Integer)
                If value <> ProjectDefaultStatusID Then
                    _MyCompanyInfoTable.fldProjectDefaultStatusID = value
                End If

            End Set
        End Property

        Public Property InvoiceSplitProjects As Boolean
            Get
                Return nz(_MyCompanyInfoTable.fldInvoiceSplitProjects, False)
            End Get
            Set(value As Boolean)
                _MyCompanyInfoTable.fldInvoiceSplitProjects = value
            End Set
        End Property

        ''' <summary>
        ''' The number of decimals for time cards is not range-checked; 0 is returned when the
        ''' column is empty.
        ''' </summary>
        Public Property TimeCardDecimals As Integer
            Get
                Return nz(_MyCompanyInfoTable.fldTimeCardDecimals, 0)
            End Get
            Set(value As Integer)
                _MyCompanyInfoTable.fldTimeCardDecimals = value
            End Set
        End Property

        Public Property ProjectRequire As Boolean
            Get
                Return nz(_MyCompanyInfoTable.fldProjectRequire, False)
            End Get
            Set(value As Boolean)
                _MyCompanyInfoTable.fldProjectRequire = value
            End Set
        End Property


        ''' <summary>
        ''' The total-line text for expenses falls back to "" like the other invoice descriptions.
        ''' </summary>
        Public Property InvoiceDefaultTotalLineDescExp As String
            Get
                Return nz(_MyCompanyInfoTable.fldInvoiceDefaultTotalLineDescExp, "")
            End Get
            Set(value As String)
                _MyCompanyInfoTable.fldInvoiceDefaultTotalLineDescExp = value
            End Set
        End Property


        Public Property InvoiceUnderlineTotal As Boolean
            Get
                Return nz(_MyCompanyInfoTable.fldInvoiceUnderlineTotal, False)
            End Get
            Set(value As Boolean)
                _MyCompanyInfoTable.fldInvoiceUnderlineTotal = value
            End Set
        End Property

        Public Property InvoiceDefaultLongWorkCodes As Boolean
            Get
                Return nz(_MyCompanyInfoTable.fldInvoiceDefaultLongWorkCodes, False)
            End Get
            Set(value As Boolean)
                _MyCompanyInfoTable.fldInvoiceDefaultLongWorkCodes = value
            End Set
        End Property

        Public Property AllowToDoToTC As Boolean
            Get
                Return nz(_MyCompanyInfoTable.fldAllowToDoToTC, False)
            End Get
            Set(value As Boolean)
                _MyCompanyInfoTable.fldAllowToDoToTC = value
            End Set
        End Property

        Public Property AllowCallToTC As Boolean
            Get
                Return nz(_MyCompanyInfoTable.fldAllowCallToTC, False)
            End Get
            Set(value As Boolean)
                _MyCompanyInfoTable.fldAllowCallToTC = value
            End Set
        End Property


        Public Property AllowScheduleToTC As Boolean
            Get
                Return nz(_MyCompanyInfoTable.fldAllowScheduleToTC, False)
            End Get
            Set(value As Boolean)
                _MyCompanyInfoTable.fldAllowScheduleToTC = value
            End Set
        End Property

        ''' <summary>
        ''' Together with InvoiceFontSize, this is one of only two integer settings here whose
        ''' fallback is not 0: an empty column reads as 1.
        ''' </summary>
        Public Property InvoiceDefaultTypeNew As Integer
            Get
                Return nz(_MyCompanyInfoTable.fldInvoiceDefaultTypeNew, 1)
            End Get
            Set(value As Integer)
                _MyCompanyInfoTable.fldInvoiceDefaultTypeNew = value
            End Set
        End Property

        ''' <summary>
        ''' Detail level is a raw integer code, 0 when empty; its meaning is not interpreted here.
        ''' </summary>
        Public Property InvoiceDefaultLevelofDetail As Integer
            Get
                Return nz(_MyCompanyInfoTable.fldInvoiceDefaultLevelofDetail, 0)
            End Get
            Set(value As Integer)
                _MyCompanyInfoTable.fldInvoiceDefaultLevelofDetail = value
            End Set
        End Property

        Public Property InvoiceDefaultPrintHours As Boolean
            Get
                Return nz(_MyCompanyInfoTable.fldInvoiceDefaultPrintHours, False)
            End Get
            Set(value As Boolean)
                _MyCompanyInfoTable.fldInvoiceDefaultPrintHours = value
            End Set
        End Property

        Public Property InvoiceDefaultPrintRates As Boolean
            Get
                Return nz(_MyCompanyInfoTable.fldInvoiceDefaultPrintRates, False)
            End Get
            Set(value As Boolean)
                _MyCompanyInfoTable.fldInvoiceDefaultPrintRates = value
            End Set
        End Property

        Public Property InvoiceDefaultPrintColumns As Boolean
            Get
                Return nz(_MyCompanyInfoTable.fldInvoiceDefaultPrintColumns, False)
            End Get
            Set(value As Boolean)
                _MyCompanyInfoTable.fldInvoiceDefaultPrintColumns = value
            End Set
        End Property

        ''' <summary>
        ''' Plain text for mileage lines, "" when empty.
        ''' </summary>
        Public Property MileageDescription As String
            Get
                Return nz(_MyCompanyInfoTable.fldMileageDescription, "")
            End Get
            Set(value As String)
                _MyCompanyInfoTable.fldMileageDescription = value
            End Set
        End Property

        ''' <summary>
        ''' The interval is stored as an integer and read as 0 when empty; nothing here bounds it.
        ''' </summary>
        Public Property InvoicePreviousBalanceInterval As Integer
            Get
                Return nz(_MyCompanyInfoTable.fldInvoicePreviousBalanceInterval, 0)
            End Get
            Set(value As Integer)
                _MyCompanyInfoTable.fldInvoicePreviousBalanceInterval = value
            End Set
        End Property

    End Class

End Class
