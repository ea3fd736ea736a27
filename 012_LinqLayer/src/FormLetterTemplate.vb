' Holds the parts of a form letter (title, body, signature, header, footer, and sender and
' recipient address fields) and fills the merge fields in the title, body and signature for a
' contact, an appointment or a project. The letterhead image is read from and written to the
' company info table, keyed by the company of ContactID, so ContactID must be set before the
' letterhead is used. LetterheadAsBytes turns the stored image into PNG bytes, or builds a
' letterhead from text when none is stored. Two flags control how the address strings are built.
Imports System.IO

Partial Public Class FormLetterTemplate
    Public Sub New()
    End Sub

    Private _title As String
    Public Property Title As String
        Get
            Return _title
        End Get
        Set(ByVal value As String)
            _title = value
        End Set
    End Property

    ''' <summary>
    ''' Starts at 0, so a template reads and writes the letterhead for whatever company lookup 0
    ''' resolves to until ContactID is assigned.
    ''' </summary>
    Private _ContactID As Integer = 0

    Private _body As String
    Public Property Body As String
        Get
            Return _body
        End Get
        Set(ByVal value As String)
            _body = value
        End Set
    End Property

    Private _signature As String
    Public Property Signature As String
        Get
            Return _signature
        End Get
        Set(ByVal value As String)
            _signature = value
        End Set
    End Property

    Private _header As String
    Public Property Header As String
        Get
            Return _header
        End Get
        Set(ByVal value As String)
            _header = value
        End Set
    End Property

    Private _footer As String
    Public Property Footer As String
        Get
            Return _footer
        End Get
        Set(ByVal value As String)
            _footer = value
        End Set
    End Property

    Private _formlettertype As FormLetter.Form_Letter_Type
    Public Property FormLetterType As FormLetter.Form_Letter_Type
        Get
            Return _formlettertype
        End Get
        Set(ByVal value As FormLetter.Form_Letter_Type)
            _formlettertype = value
            Dim flmanager As New FormLetterManager(value)
            ' Each assignment replaces FieldList with the fields the shared lookup returns for the
            ' new type. The list therefore follows the most recently set type.
            FieldList = FormLetterManager.GetFormLetterFields(value)
        End Set
    End Property

    ''' <summary>
    ''' Holds the stream behind the last letterhead image built or saved, so a later write or
    ''' LetterheadAsBytes can close it.
    ''' </summary>
    Private LetterheadStream As Stream
    Property LetterheadGraphic As System.Drawing.Image
        Get
            Try
                ' Every read queries the database again, through the company of the current
                ' ContactID. No image is cached between reads.
                Dim lebin As Byte() = Utility.DLookup("fldLetterheadGraphic", "tblMyCompanyInfo", "fldCompanyID = " & Utility.GetContactCompanyID(ContactID))
                ' A missing or zero-length value gives Nothing. Any exception thrown by the lookup
                ' or by decoding the image also gives Nothing, through the Catch below.
                If lebin Is Nothing OrElse lebin.Length <= 0 Then Return Nothing
                ' The stream is kept open in a field rather than disposed, because an Image built
                ' with FromStream needs its stream for as long as the image is used.
                LetterheadStream = New MemoryStream(lebin)
                Return Drawing.Image.FromStream(LetterheadStream)
            Catch
                Return Nothing
            End Try
        End Get
        Set(ByVal value As System.Drawing.Image)
            ' Closes the stream left by an earlier read or write before a new one replaces it.
            If LetterheadStream IsNot Nothing Then
                LetterheadStream.Close()
            End If
            LetterheadStream = New MemoryStream
            ' Value must not be Nothing. The image is re-encoded as PNG whatever format it came
            ' in.
            value.Save(LetterheadStream, System.Drawing.Imaging.ImageFormat.Png)
            ' The PNG is stored where the getter reads it: the letterhead of ContactID's company.
            Utility.RunSQL("UPDATE tblMyCompanyInfo SET fldLetterheadGraphic = @p0 WHERE fldCompanyID = @p1", New System.Data.SqlClient.SqlParameter("@p0", DirectCast(LetterheadStream, MemoryStream).ToArray()), New System.Data.SqlClient.SqlParameter("@p1", Utility.GetContactCompanyID(ContactID)))
        End Set
    End Property

    ReadOnly Property LetterheadAsBytes As Byte()
        Get
            ' Each read of LetterheadGraphic repeats the database lookup, so it is read once
            ' here and the result is reused in the Else branch.
            Dim leGraphic As Drawing.Image = LetterheadGraphic
            ' Both a company without a stored graphic and a failed read end up here, and the
            ' letterhead is drawn from text instead.
            If leGraphic Is Nothing Then
                Dim leImage As Drawing.Image = CreateLetterheadFromText()
                Dim ms As New MemoryStream
                leImage.Save(ms, System.Drawing.Imaging.ImageFormat.Png)
                ' The generated image is disposed once its PNG bytes are in the memory stream, so
                ' the caller gets only the byte array.
                leImage.Dispose()
                Return ms.ToArray()
            Else
                Dim ms As New MemoryStream
                leGraphic.Save(ms, System.Drawing.Imaging.ImageFormat.Png)
                leGraphic.Dispose()
                ' The backing stream is closed only after the image built on it has been disposed,
                ' which keeps the image usable until it is saved.
                LetterheadStream.Close()
                Return ms.ToArray()
            End If
        End Get
    End Property

    Private _signaturegraphic As Drawing.Image
    Private _letterhead As Drawing.Image
    Property SignatureGraphic As System.Drawing.Image
        Get
            Return _signaturegraphic
        End Get
        Set(value As System.Drawing.Image)
            _signaturegraphic = value
        End Set
    End Property

    ReadOnly Property SignatureGraphicAsBytes As Byte()
        Get
            ' Returns Nothing rather than an empty array when no signature image is set.
            If SignatureGraphic Is Nothing Then Return Nothing
            Dim ms As New MemoryStream
            ' Each read re-encodes the image as PNG into a new stream, so repeated reads do
            ' repeated work.
            SignatureGraphic.Save(ms, System.Drawing.Imaging.ImageFormat.Png)
            Return ms.ToArray()
        End Get
    End Property

    Private _printonletterhead As Boolean = False
    Public Property PrintOnLetterhead As Boolean
        Get
            Return _printonletterhead
        End Get
        Set(ByVal value As Boolean)
            _printonletterhead = value
        End Set
    End Property

    Public Property ContactID As Integer
        Get
            Return _ContactID
        End Get
        Set(ByVal value As Integer)
            _ContactID = value
        End Set
    End Property

    Private _PrintAddr2OnSecondLine As Boolean = False
    Public Property PrintAddrLine2OnSecondLine As Boolean
        Get
            Return _PrintAddr2OnSecondLine
        End Get
        Set(ByVal value As Boolean)
            _PrintAddr2OnSecondLine = value
        End Set
    End Property


    Private _MyCompanyName As String
    Public Property MyCompanyName As String
        Get
            Return _MyCompanyName
        End Get
        Set(ByVal value As String)
            _MyCompanyName = value
        End Set
    End Property

    Private _MyAddress1 As String
    Public Property MyAddress1 As String
        Get
            Return _MyAddress1
        End Get
        Set(ByVal value As String)
            _MyAddress1 = value
        End Set
    End Property

    Private _MyAddress2 As String
    Public Property MyAddress2 As String
        Get
            Return _MyAddress2
        End Get
        Set(ByVal value As String)
            _MyAddress2 = value
        End Set
    End Property

    Private _MyCity As String
    Public Property MyCity As String
        Get
            Return _MyCity
        End Get
        Set(ByVal value As String)
            _MyCity = value
        End Set
    End Property

    Private _MyState As String
    Public Property MyState As String
        Get
            Return _MyState
        End Get
        Set(ByVal value As String)
            _MyState = value
        End Set
    End Property

    Private _MyZip As String
    Public Property MyZip As String
        Get
            Return _MyZip
        End Get
        Set(ByVal value As String)
            _MyZip = value
        End Set
    End Property

    ''' <summary>
    ''' Builds the sender address. In two-line mode it gives "12 Main St" + newline + "Suite 4",
    ''' followed by newline + "Springfield, IL 62701" when PrintCityStZipInAddress is set.
    ''' Otherwise it gives "12 Main St, Suite 4", with no
    ''' city line.
    ''' </summary>
    ReadOnly Property MyAddressString As String
        Get
            Dim returnval As String = MyAddress1
            If PrintAddrLine2OnSecondLine Then
                If MyAddress2 <> "" Then returnval &= vbNewLine & MyAddress2
                If PrintCityStZipInAddress Then returnval &= vbNewLine & MyCityStZipString
            Else
                If MyAddress2 <> "" Then returnval &= ", " & MyAddress2
            End If

            Return returnval
        End Get
    End Property

    ReadOnly Property MyCityStZipString As String
        Get
            ' City "Dayton", State "OH", Zip "45402" give "Dayton, OH 45402". With all three
            ' empty, the separators remain: a comma followed by two spaces.
            Return String.Format("{0}, {1} {2}", MyCity, MyState, MyZip)
        End Get
    End Property

    Private _CompanyName As String
    Public Property CompanyName As String
        Get
            Return _CompanyName
        End Get
        Set(ByVal value As String)
            _CompanyName = value
        End Set
    End Property

    Private _Address1 As String
    Public Property Address1 As String
        Get
            Return _Address1
        End Get
        Set(ByVal value As String)
            _Address1 = value
        End Set
    End Property

    Private _Address2 As String
    Public Property Address2 As String
        Get
            Return _Address2
        End Get
        Set(ByVal value As String)
            _Address2 = value
        End Set
    End Property

    Private _City As String
    Public Property City As String
        Get
            Return _City
        End Get
        Set(ByVal value As String)
            _City = value
        End Set
    End Property

    Private _State As String
    Public Property State As String
        Get
            Return _State
        End Get
        Set(ByVal value As String)
            _State = value
        End Set
    End Property

    Private _Zip As String
    Public Property Zip As String
        Get
            Return _Zip
        End Get
        Set(ByVal value As String)
            _Zip = value
        End Set
    End Property

    ReadOnly Property AddressString As String
        Get
            ' Builds the recipient address the same way MyAddressString builds the sender address.
            ' Address1 "5 Oak Ave" with an empty Address2 gives just "5 Oak Ave" in either mode.
            Dim returnval As String = Address1
            If PrintAddrLine2OnSecondLine Then
                ' In VB a Nothing string compares equal to "", so an unset Address2 is skipped
                ' just like an empty one.
                If Address2 <> "" Then returnval &= vbNewLine & Address2
                ' The city, state and zip line is added only in two-line mode and only when its
                ' flag is also set. One-line mode never includes it.
                If PrintCityStZipInAddress Then returnval &= vbNewLine & CityStZipString
            Else
                If Address2 <> "" Then returnval &= ", " & Address2
            End If

            Return returnval
        End Get
    End Property

    ReadOnly Property CityStZipString As String
        Get
            ' Me.State is used for the State property of this instance. The format matches
            ' MyCityStZipString.
            Return String.Format("{0}, {1} {2}", City, Me.State, Zip)
        End Get
    End Property

    Private _EmployeeName As String
    Public Property EmployeeName As String
        Get
            Return _EmployeeName
        End Get
        Set(ByVal value As String)
            _EmployeeName = value
        End Set
    End Property

    Private _DateTimeString As String
    Public Property DateTimeString As String
        Get
            Return _DateTimeString
        End Get
        Set(ByVal value As String)
            _DateTimeString = value
        End Set
    End Property

    Private _LabelApptString As String
    Public Property LabelApptString As String
        Get
            Return _LabelApptString
        End Get
        Set(ByVal value As String)
            _LabelApptString = value
        End Set
    End Property

    ReadOnly Property LabelApptDateTimeString As String
        Get
            ' LabelApptString "Appt" and DateTimeString "10:00 AM" give "Appt 10:00 AM". When both
            ' are empty the result is a single space.
            Return LabelApptString & " " & DateTimeString
        End Get
    End Property

    Private _PrintCityStZipInAddress As Boolean = False
    Public Property PrintCityStZipInAddress As Boolean
        Get
            Return _PrintCityStZipInAddress
        End Get
        Set(ByVal value As Boolean)
            _PrintCityStZipInAddress = value
        End Set
    End Property

    Private FieldList As List(Of MergeField)

    Sub ReplaceMergeFieldData(ByVal Contact As Contact)
        ' Title, body and signature are overwritten with their merged text. A second call
        ' therefore works on text that has already been merged, not on the original template.
        Body = InsertFieldData(Contact, Body)
        Signature = InsertFieldData(Contact, Signature)
        Title = InsertFieldData(Contact, Title)
    End Sub

    ''' <summary>
    ''' The result depends on InsertFieldData finding the contact. If the contact manager yields no
    ''' contact, all three texts become empty strings.
    ''' </summary>
    Sub ReplaceMergeFieldData(ByVal ContactID As Integer, ByVal Appt As Schedule)
        Body = InsertFieldData(ContactID, Appt, Body)
        Signature = InsertFieldData(ContactID, Appt, Signature)
        Title = InsertFieldData(ContactID, Appt, Title)
    End Sub

    Sub ReplaceMergeFieldData(ByVal ContactID As Integer, ByVal Project As Project)
        Body = InsertFieldData(ContactID, Project, Body)
        Signature = InsertFieldData(ContactID, Project, Signature)
        Title = InsertFieldData(ContactID, Project, Title)
    End Sub

    Private Function InsertFieldData(ByVal ContactID As Integer, ByVal Appt As Schedule, ByVal currentField As String) As String
        Dim retval As String = ""
        ' The manager is opened for this single ContactID. The merge for the last contact it
        ' yields is the one kept, and an empty manager yields "".
        Using cm As New ContactManager(ContactID, ContactManager.ID_Type.ContactID, -1)
            For Each currentContact In cm
                ' The appointment's AppointmentID is passed along with the contact so the
                ' appointment's fields can be merged.
                retval = ReplaceMergeField(currentField, currentContact.ContactID, Appt.AppointmentID, 0, 0)
            Next
        End Using
        Return retval
    End Function

    Private Function InsertFieldData(ByVal Contact As Contact, ByVal currentField As String) As String
        ' Merges directly with the given contact's ID, without going through ContactManager, so
        ' the text is never blanked as it can be in the other two overloads.
        Return ReplaceMergeField(currentField, Contact.ContactID, 0, True, 0, 0)
    End Function

    Private Function InsertFieldData(ByVal ContactID As Integer, ByVal Project As Project, ByVal currentField As String) As String
        Dim retval As String = ""
        Using cm As New ContactManager(ContactID, ContactManager.ID_Type.ContactID, -1)
            For Each currentContact In cm
                ' Works like the appointment overload, but passes the project's ProjectID where
                ' that overload passes the AppointmentID.
                retval = ReplaceMergeField(currentField, currentContact.ContactID, Project.ProjectID, 0, 0)
            Next
        End Using
        Return retval
    End Function

End Class
