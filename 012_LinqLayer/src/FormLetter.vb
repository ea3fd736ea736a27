''' <summary>
''' One form letter (a tblFormLetters row): its type, title, body and signature.
''' </summary>
Public Class FormLetter
    Implements IDisposable

    ''' <summary>
    ''' Which merge fields a letter can use: client letters, client-services e-mails or other
    ''' (project) letters.
    ''' </summary>
    Public Enum Form_Letter_Type
        Client = 1
        Client_Services = 2
        Other = 3
    End Enum

    Public Property FormLetterTable As tblFormLetter
    Public Property HasChanged As Boolean

    Public Sub New(ByVal tbl As tblFormLetter)
        FormLetterTable = tbl
    End Sub

    Public ReadOnly Property FormLetterID As Integer
        Get
            Return FormLetterTable.fldFormLetterID
        End Get
    End Property
    Public Property Body As String
        Get
            Return nz(FormLetterTable.fldFormLetterBody, "")
        End Get
        Set(ByVal value As String)
            If value <> Body Then
                FormLetterTable.fldFormLetterBody = value
                HasChanged = True
            End If
        End Set
    End Property
    Public Property Signature As String
        Get
            Return nz(FormLetterTable.fldFormLetterSignature, "")
        End Get
        Set(ByVal value As String)
            If value <> Signature OrElse FormLetterTable.fldFormLetterSignature Is Nothing Then
                FormLetterTable.fldFormLetterSignature = value
                HasChanged = True
            End If
        End Set
    End Property

    Public Sub Dispose() Implements IDisposable.Dispose
        FormLetterTable = Nothing
    End Sub
End Class

''' <summary>
''' A merge field a letter may hold: its key as written in the text (e.g. "&lt;&lt;City&gt;&gt;")
''' and the id the merge code selects on.
''' </summary>
Public Class MergeField
    Public Property FieldID As Integer
    Public Property Key As String
End Class

''' <summary>
''' The form letters, all of them or those of one type.
''' </summary>
Public Class FormLetterManager
    Inherits List(Of FormLetter)
    Implements IDisposable

    Private db As New PelriNorDataContext(Utility.GetSQLConnectionString(120))

    Public Sub New()
        For Each row In db.tblFormLetters
            Add(New FormLetter(row))
        Next
    End Sub

    Public Sub New(ByVal letterType As FormLetter.Form_Letter_Type)
        For Each row In From x In db.tblFormLetters Where x.fldFormLetterType = CInt(letterType)
            Add(New FormLetter(row))
        Next
    End Sub

    Public Sub Save(ByVal letter As FormLetter)
        If letter.HasChanged Then
            Utility.SubmitChanges(db)
            letter.HasChanged = False
        End If
    End Sub

    ''' <summary>
    ''' The merge fields (tblFormLetterFields) for one letter type, or every field when no type is
    ''' given, in field id order.
    ''' </summary>
    Public Shared Function GetFormLetterFields(Optional ByVal letterType As FormLetter.Form_Letter_Type = 0) As List(Of MergeField)
        Dim fields As New List(Of MergeField)
        Dim sql As String = "SELECT fldFieldID, fldFieldKey FROM tblFormLetterFields"
        If letterType <> 0 Then sql &= " WHERE fldFormLetterType = @p0"
        Using dt = ScalarConnection.DTable(sql & " ORDER BY fldFieldID", New SqlClient.SqlParameter("@p0", CInt(letterType)))
            For Each row As DataRow In dt.Rows
                fields.Add(New MergeField With {.FieldID = nz(row("fldFieldID"), 0), .Key = nz(row("fldFieldKey"), "")})
            Next
        End Using
        Return fields
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each letter In Me
            letter.Dispose()
        Next
        Clear()
        db.Dispose()
    End Sub
End Class

''' <summary>
''' Field ids (tblFormLetterFields.fldFieldID) of the contact merge fields. Ids 1-5 are the
''' appointment fields and 57-118 the project fields, which the merge code names by number.
''' </summary>
Public Enum enumMergeField
    ContactAccountNumber = 200
    ContactAddress1 = 201
    ContactAddress2 = 202
    ContactCID = 203
    ContactCity = 204
    ContactCompanyName = 205
    ContactCountry = 206
    ContactCurrentBal = 207
    ContactCustom1 = 208
    ContactCustom2 = 209
    ContactCustom3 = 210
    ContactCustom4 = 211
    ContactCustom5 = 212
    ContactDOB = 213
    ContactDOI = 214
    ContactEDDNumber = 215
    ContactEmail = 216
    ContactEmployee = 217
    ContactExtension = 218
    ContactExtraPhone1 = 219
    ContactExtraPhone1Desc = 220
    ContactExtraPhone2 = 221
    ContactExtraPhone2Desc = 222
    ContactFaxPhone = 223
    ContactFirst = 224
    ContactHomePhone = 225
    ContactIndustry = 226
    ContactLast = 227
    ContactMailingListCheck = 228
    ContactMainPhone = 229
    ContactMobilePhone = 230
    ContactPagerPhone = 231
    ContactPhoneCS = 232
    ContactPhoneInt = 233
    ContactPhoneTech = 234
    ContactPrintAs = 235
    ContactProfession = 236
    ContactReferredBy = 237
    ContactRelationship = 238
    ContactSSN = 239
    ContactSalutation = 240
    ContactSince = 241
    ContactState = 242
    ContactStateBoardNumber = 243
    ContactStateID = 244
    ContactTaxID = 245
    ContactTitle = 246
    ContactType = 247
    ContactWebAddress = 248
    ContactWorkPhone = 249
    ContactYearEnd = 250
    ContactZip = 251
    FirmBalance = 252
    FirmCurrentBalance = 253
    FirmDaysOverdue = 254
    FirmInvoiceDates = 255
    FirmInvoiceNumbers = 256
End Enum

''' <summary>
''' Field ids of the letter date and office fields.
''' </summary>
Public Enum MergeFieldEnum
    Address1 = 300
    Address2 = 301
    City = 302
    CurrentMo = 303
    CurrentMoYr = 304
    CurrentYr = 305
    LettCurrentMonth = 306
    LettCurrentMonthAndYear = 307
    LettCurrentYear = 308
    LettDateOfNextMonth = 309
    LettDateOfPreviousMonth = 310
    LettDateOfPreviousMonthAndYear = 311
    LettLastMondayDate = 312
    LettNextMonthAndYear = 313
    LettOfficeHours = 314
    LettPrevYear = 315
    LettThisMondayDate = 316
    NextMoYr = 317
    OfficeName = 318
    Phone = 319
    PreviousMoYr = 320
    State = 321
    ZipCode = 322
End Enum
