' Wraps one auto-reminder interval row so callers can read and edit its three email reminder slots
' and its one text reminder slot, and turns those settings into text for the user.
' AutoReminderInterval passes each property straight through to the wrapped row and sets the
' inherited HasChanged flag only when a value really differs. GetToolTipText works out send times
' from an appointment date, and GetTextMessage fills a message template, looking up company
' details on first use. AutoReminderIntervalTypes holds the interval strings that the send-time
' calculation matches on, and AutoReminderContact loads a name, email and phone from one of three
' contact tables chosen by a type code.
Imports LinqLayer.ExtensionMethods

''' <summary>
''' Each instance owns one row object, and its properties read through to that row, so any edit
''' shows at once in DataSource.
''' </summary>
Public Class AutoReminderInterval
    Inherits ManagedDTO
    ''' <summary>
    ''' The wrapped row; every property getter and setter reads or writes it directly, and Dispose
    ''' sets it to Nothing, after which property access raises a NullReferenceException.
    ''' </summary>
    Public tblInterval As tblAutoReminderIntervals
    ''' <summary>
    ''' Caches for the company name and phone; Nothing means not yet looked up, so each is fetched
    ''' on first read and is not refreshed if CompanyID changes later.
    ''' </summary>
    Private _myCompanyName As String
    Private _myCompanyPhone As String

    ''' <summary>
    ''' A new row starts with CompanyID -1; the assignment goes through the property setter, so it
    ''' also sets HasChanged whenever the row's default differs from -1.
    ''' </summary>
    Public Sub New()
        tblInterval = New tblAutoReminderIntervals
        CompanyID = -1
    End Sub

    ''' <summary>
    ''' Wraps an existing row without touching HasChanged, so a freshly loaded interval reads as
    ''' unchanged.
    ''' </summary>
    Public Sub New(tbl As tblAutoReminderIntervals)
        tblInterval = tbl
    End Sub

    Public Property ID As Integer
        Get
            Return tblInterval.fldAutoReminderID
        End Get
        Set(value As Integer)
            ' Every settable property here uses the same compare-then-write pattern: assigning the
            ' current value leaves both the row and HasChanged untouched.
            If Not ID = value Then
                tblInterval.fldAutoReminderID = value
                HasChanged = True
            End If
        End Set
    End Property

    Public Property CompanyID As Integer
        Get
            Return tblInterval.fldCompanyID
        End Get
        Set(value As Integer)
            If Not CompanyID = value Then
                tblInterval.fldCompanyID = value
                HasChanged = True
            End If
        End Set
    End Property

    Public Property FirstEnabled As Boolean
        Get
            Return tblInterval.fldFirstEnabled
        End Get
        Set(value As Boolean)
            If Not FirstEnabled = value Then
                tblInterval.fldFirstEnabled = value
                HasChanged = True
            End If
        End Set
    End Property

    Public Property FirstAmount As Integer
        Get
            Return tblInterval.fldFirstAmount
        End Get
        Set(value As Integer)
            If Not FirstAmount = value Then
                tblInterval.fldFirstAmount = value
                HasChanged = True
            End If
        End Set
    End Property

    Public Property FirstIntervalType As String
        Get
            Return tblInterval.fldFirstIntervalType
        End Get
        Set(value As String)
            If Not FirstIntervalType = value Then
                tblInterval.fldFirstIntervalType = value
                HasChanged = True
            End If
        End Set
    End Property

    Public Property SecondEnabled As Boolean
        Get
            Return tblInterval.fldSecondEnabled
        End Get
        Set(value As Boolean)
            If Not SecondEnabled = value Then
                tblInterval.fldSecondEnabled = value
                HasChanged = True
            End If
        End Set
    End Property

    Public Property SecondAmount As Integer
        Get
            Return tblInterval.fldSecondAmount
        End Get
        Set(value As Integer)
            If Not SecondAmount = value Then
                tblInterval.fldSecondAmount = value
                HasChanged = True
            End If
        End Set
    End Property

    Public Property SecondIntervalType As String
        Get
            Return tblInterval.fldSecondIntervalType
        End Get
        Set(value As String)
            If Not SecondIntervalType = value Then
                tblInterval.fldSecondIntervalType = value
                HasChanged = True
            End If
        End Set
    End Property

    Public Property ThirdEnabled As Boolean
        Get
            Return tblInterval.fldThirdEnabled
        End Get
        Set(value As Boolean)
            If Not ThirdEnabled = value Then
                tblInterval.fldThirdEnabled = value
                HasChanged = True
            End If
        End Set
    End Property

    Public Property ThirdAmount As Integer
        Get
            Return tblInterval.fldThirdAmount
        End Get
        Set(value As Integer)
            If Not ThirdAmount = value Then
                tblInterval.fldThirdAmount = value
                HasChanged = True
            End If
        End Set
    End Property

    Public Property ThirdIntervalType As String
        Get
            Return tblInterval.fldThirdIntervalType
        End Get
        Set(value As String)
            If Not ThirdIntervalType = value Then
                tblInterval.fldThirdIntervalType = value
                HasChanged = True
            End If
        End Set
    End Property

    Public Property EventType As Integer
        Get
            ' A null event type reads as 0; because the setter compares against that value,
            ' assigning 0 to a null column writes nothing and the column stays null.
            Return nz(tblInterval.fldEventTypeID, 0)
        End Get
        Set(value As Integer)
            If Not EventType = value Then
                tblInterval.fldEventTypeID = value
                HasChanged = True
            End If
        End Set
    End Property

    Public Property TextEnabled As Boolean
        Get
            ' Same null handling as EventType: a null column reads as False, and assigning False
            ' leaves it null.
            Return nz(tblInterval.fldTextEnabled, False)
        End Get
        Set(value As Boolean)
            If Not TextEnabled = value Then
                tblInterval.fldTextEnabled = value
                HasChanged = True
            End If
        End Set
    End Property

    Public Property TextAmount As Integer
        Get
            Return tblInterval.fldTextAmount
        End Get
        Set(value As Integer)
            If Not TextAmount = value Then
                tblInterval.fldTextAmount = value
                HasChanged = True
            End If
        End Set
    End Property

    Public Property TextIntervalType As String
        Get
            Return tblInterval.fldTextIntervalType
        End Get
        Set(value As String)
            If Not TextIntervalType = value Then
                tblInterval.fldTextIntervalType = value
                HasChanged = True
            End If
        End Set
    End Property

    Public Property TextTemplate As String
        Get
            Return tblInterval.fldTextTemplate
        End Get
        Set(value As String)
            If Not TextTemplate = value Then
                tblInterval.fldTextTemplate = value
                HasChanged = True
            End If
        End Set
    End Property

    Public Property TextCustom As String
        Get
            Return tblInterval.fldTextCustom
        End Get
        Set(value As String)
            If Not TextCustom = value Then
                tblInterval.fldTextCustom = value
                HasChanged = True
            End If
        End Set
    End Property

    Public Property TextOptionID As Integer
        Get
            Return tblInterval.fldTextOptionID
        End Get
        Set(value As Integer)
            If Not TextOptionID = value Then
                tblInterval.fldTextOptionID = value
                HasChanged = True
            End If
        End Set
    End Property

    Public Overrides ReadOnly Property Identity As Integer
        Get
            ' The row's reminder ID is the identity the base class works with.
            Return ID
        End Get
    End Property

    Public Overrides Property DataSource As Object
        Get
            Return tblInterval
        End Get
        Set(value As Object)
            ' CType throws if the value is not a tblAutoReminderIntervals row; the new row
            ' replaces the old one without changing HasChanged.
            tblInterval = CType(value, tblAutoReminderIntervals)
        End Set
    End Property

    Protected Overrides Sub Dispose(disposing As Boolean)
        ' Only drops the row reference; the row itself is not disposed here.
        tblInterval = Nothing
    End Sub

    ''' <summary>
    ''' Builds a multi-line description of when each enabled reminder for one appointment will go
    ''' out. Email slots are reported only when allowEmail is set, and the text slot only when
    ''' allowText is set; a channel that is enabled but not allowed gets an "off" note instead. Each
    ''' send time is the appointment time, rounded down to a quarter hour and moved back by the
    ''' slot's amount and interval type. It is then compared with the current clock to say whether
    ''' the send is still ahead.
    ''' </summary>
    Public Function GetToolTipText(reminderName As String, myDate As Date, allowEmail As Boolean, allowText As Boolean, myEmail As String, myPhone As String) As String
        Dim notificationTime As New Date()
        Dim minutes As Integer = 0

        ' Rounds the minute down to 0, 15, 30 or 45; for example, 37 falls in 30–44 and becomes
        ' 30.
        If myDate.Minute >= 15 And myDate.Minute <= 29 Then
            minutes = 15
        ElseIf myDate.Minute >= 30 And myDate.Minute <= 44 Then
            minutes = 30
        ElseIf myDate.Minute >= 45 And myDate.Minute <= 59 Then
            minutes = 45
        End If

        Dim emailsEnabled As Boolean = False
        Dim textsEnabled As Boolean = False

        Dim myResult As String = ""

        Dim isEnabled As Boolean
        Dim amount As Integer
        Dim intervalType As String
        Dim reminderOn As Boolean = False

        ' Seconds are dropped too, so an appointment at 10:37:50 is treated as 10:30:00 for every
        ' send time below.
        Dim NormMyDate As Date = New Date(myDate.Year, myDate.Month, myDate.Day, myDate.Hour, minutes, 0)

        If allowEmail Then
            ' Loads the three email slots in turn into the shared isEnabled, amount and
            ' intervalType variables, which the text block reuses later.
            For i As Integer = 1 To 3
                Select Case i
                    Case 1
                        isEnabled = FirstEnabled
                        amount = FirstAmount
                        intervalType = FirstIntervalType
                    Case 2
                        isEnabled = SecondEnabled
                        amount = SecondAmount
                        intervalType = SecondIntervalType
                    Case 3
                        isEnabled = ThirdEnabled
                        amount = ThirdAmount
                        intervalType = ThirdIntervalType
                End Select

                If isEnabled Then
                    reminderOn = True
                    ' The case labels must match the AutoReminderIntervalTypes constants exactly.
                    ' With the 10:30 appointment, "Day(s)" with amount 2 gives 10:30 two days
                    ' earlier; "Week(s)" multiplies the amount by 7 days, and "Month(s)" steps
                    ' back whole calendar months.
                    Select Case intervalType
                        Case "Hour(s)"
                            notificationTime = NormMyDate.AddHours(-amount)
                        Case "Day(s)"
                            notificationTime = NormMyDate.AddDays(-amount)
                        Case "Week(s)"
                            notificationTime = NormMyDate.AddDays(-amount * 7)
                        Case "Month(s)"
                            notificationTime = NormMyDate.AddMonths(-amount)
                    End Select

                    emailsEnabled = True
                    ' A send time equal to now or earlier counts as passed.
                    If notificationTime > Date.Now() Then
                        myResult &= vbNewLine & $"Email #{i} will send on {notificationTime.ToShortDateString().ToString()} at {notificationTime.ToShortTimeString()}."
                    Else
                        myResult &= vbNewLine & $"Email #{i} will not send; it has passed the send date."
                    End If
                End If
            Next
        ElseIf FirstEnabled Or SecondEnabled Or ThirdEnabled Then
            myResult &= vbNewLine & $"This client has email Auto Reminders off"
        End If

        If allowText Then


            ' reminderOn is set only for channels that are both allowed and enabled, so it decides
            ' between the settings summary and the "none configured" message below.
            If TextEnabled = True Then
                reminderOn = True
                isEnabled = TextEnabled
                If isEnabled Then
                    amount = TextAmount
                    intervalType = TextIntervalType

                    ' Same interval mapping as the email slots, applied to the single text slot.
                    Select Case intervalType
                        Case "Hour(s)"
                            notificationTime = NormMyDate.AddHours(-amount)
                        Case "Day(s)"
                            notificationTime = NormMyDate.AddDays(-amount)
                        Case "Week(s)"
                            notificationTime = NormMyDate.AddDays(-amount * 7)
                        Case "Month(s)"
                            notificationTime = NormMyDate.AddMonths(-amount)
                    End Select

                    textsEnabled = True

                    If notificationTime > Date.Now() Then
                        myResult &= vbNewLine & $"Text Message will send on {notificationTime.ToShortDateString().ToString()} at {notificationTime.ToShortTimeString()}."
                    Else
                        myResult &= vbNewLine & $"Text Message will not send; it has passed the send date."
                    End If
                End If
            End If
        ElseIf TextEnabled Then
            myResult &= vbNewLine & $"This client has text Auto Reminders off"
        End If

        ' When no allowed channel produced a send line, the whole result, including any "off"
        ' notes gathered above, is replaced by the "none configured" message.
        If reminderOn Then
            Dim destinations As String = ""
            ' A destination line appears only for a channel that produced a send line and has a
            ' non-empty address or number.
            If emailsEnabled And Not myEmail.IsNullOrEmpty Then
                destinations &= $"Any email will be sent to: {myEmail}" & vbNewLine
            End If
            If textsEnabled And Not myPhone.IsNullOrEmpty Then
                destinations &= $"Any text will be sent to: {myPhone}" & vbNewLine
            End If
            ' Adds a blank line between the destination lines and the settings header.
            If (emailsEnabled Or textsEnabled) And (Not myPhone.IsNullOrEmpty Or Not myEmail.IsNullOrEmpty) Then
                destinations &= vbNewLine
            End If

            ' Colons are stripped from the reminder name: "Checkup:" gives the header "Checkup
            ' Auto Reminder settings:", followed by the per-slot lines, each of which starts with
            ' a line break.
            myResult = destinations & $"{reminderName.Replace(":", "")} Auto Reminder settings:" & myResult
        Else
            myResult = " There are no Auto Reminder settings configured for " + reminderName.Replace(":", "")
        End If

        Return myResult
    End Function

    ''' <summary>
    ''' Fills a text-message template for one appointment and person. An explicit textMessage, even
    ''' an empty one, takes the place of the stored TextTemplate. Each &lt;&lt;...&gt;&gt;
    ''' placeholder is then replaced in turn, and any text that matches no placeholder stays as
    ''' written.
    ''' </summary>
    Public Function GetTextMessage(appointDate As Date, fName As String, lName As String, Optional textMessage As String = Nothing) As String
        Dim msg As String

        If Not textMessage Is Nothing Then
            msg = textMessage
        Else
            msg = TextTemplate
        End If
        ' The company name and phone come from the cached properties, so the first call may query
        ' the company table by this interval's CompanyID.
        msg = msg.Replace("<<MyCompanyName>>", MyCompanyName)

        msg = msg.Replace("<<MyCompanyPhone>>", MyCompanyPhone)

        msg = msg.Replace("<<Date>>", appointDate.ToShortDateString())
        msg = msg.Replace("<<DayName>>", appointDate.DayOfWeek.ToString())
        ' MonthShort is the month number without padding, such as 3, while MonthFull is the month
        ' name; DayName is the English weekday enum name.
        msg = msg.Replace("<<MonthShort>>", $"{appointDate.Month.ToString()}")
        msg = msg.Replace("<<MonthFull>>", $"{appointDate:MMMM}")
        ' Placeholder names do not overlap because each includes its angle brackets, so <<Date>>
        ' is not matched inside <<ProperDate>>, and the order of these replacements does not
        ' matter.
        msg = msg.Replace("<<ProperDate>>", ProperFormat(appointDate))
        msg = msg.Replace("<<ProperDateWithYear>>", ProperFormat(appointDate, True))
        msg = msg.Replace("<<Time>>", appointDate.ToShortTimeString())

        msg = msg.Replace("<<FirstName>>", fName)
        msg = msg.Replace("<<LastName>>", lName)

        Return msg
    End Function

    Private Property MyCompanyName As String
        Get
            ' Looks up the company name on first read by this row's fldCompanyID and keeps it for
            ' later calls; the setter can preset or clear the cached value.
            If _myCompanyName Is Nothing Then
                _myCompanyName = Utility.DLookup("fldCompanyName", "tblMyCompanyInfo", " fldCompanyID = " & tblInterval.fldCompanyID.ToString()).ToString()
            End If
            Return _myCompanyName
        End Get
        Set(value As String)
            _myCompanyName = value
        End Set
    End Property

    Private Property MyCompanyPhone As String
        Get
            If _myCompanyPhone Is Nothing Then
                ' Same lazy lookup as MyCompanyName, reading the first voice phone column.
                _myCompanyPhone = Utility.DLookup("fldVoicePhone1", "tblMyCompanyInfo", " fldCompanyID = " & tblInterval.fldCompanyID.ToString()).ToString()
            End If
            Return _myCompanyPhone
        End Get
        Set(value As String)
            _myCompanyPhone = value
        End Set
    End Property

    ''' <summary>
    ''' Formats a date as the month name and the day with its English ordinal suffix, optionally
    ''' followed by a comma and the four-digit year.
    ''' </summary>
    Private Function ProperFormat(dt As Date, Optional includeYear As Boolean = False)
        Dim ext As String = ""

        ' 11, 12 and 13 are checked first because their last digit would otherwise pick "st", "nd"
        ' or "rd"; 12 gives 12th, while 22 gives 22nd and 31 gives 31st.
        Select Case {11, 12, 13}.Contains(dt.Day)
            Case True
                ext = "th"
            Case Else
                Select Case dt.Day Mod 10
                    Case 1
                        ext = "st"
                    Case 2
                        ext = "nd"
                    Case 3
                        ext = "rd"
                    Case Else
                        ext = "th"
                End Select
        End Select

        If includeYear Then
            ' With includeYear the result has the form "<month name> 22nd, <year>".
            Return String.Format("{0:MMMM} {1}{2}, {0:yyyy}", dt, dt.Day, ext)
        Else
            Return String.Format("{0:MMMM} {1}{2}", dt, dt.Day, ext)
        End If
    End Function
End Class

''' <summary>
''' Interval strings stored in the interval rows; they must stay in step with the Select Case labels
''' in GetToolTipText, which compare against these exact values.
''' </summary>
Public Class AutoReminderIntervalTypes
    Public Const Months As String = "Month(s)"
    Public Const Weeks As String = "Week(s)"
    Public Const Days As String = "Day(s)"
    Public Const Hours As String = "Hour(s)"

    ''' <summary>
    ''' Returns the four types ordered from the shortest span to the longest.
    ''' </summary>
    Public Overloads Shared Function GetList() As List(Of String)
        Return New List(Of String) From {Hours, Days, Weeks, Months}
    End Function

End Class

''' <summary>
''' Fixed messages for reminder notices.
''' </summary>
Public Class AutoReminderBalloon
    Public Const Disabled As String = "This contact has Auto Reminders disabled."
    Public Const NotRunning As String = "Your PelriNor AutoReminder service is not currently running."
End Class

''' <summary>
''' Plain holder for the name, email and phone that a reminder is sent with.
''' </summary>
Public Class AutoReminderContact

    Public FirstName As String
    Public LastName As String
    Public Email As String
    Public Phone As String

    ''' <summary>
    ''' Passes the call to the Integer overload only when both IDs have values; otherwise returns a
    ''' contact whose four fields are empty strings rather than Nothing.
    ''' </summary>
    Public Overloads Shared Function GetContact(contactID As Integer?, contactType As Integer?) As AutoReminderContact
        If contactID.HasValue And contactType.HasValue Then
            Return AutoReminderContact.GetContact(contactID.Value, contactType.Value)
        End If
        Return New AutoReminderContact("", "", "", "")
    End Function

    Public Overloads Shared Function GetContact(contactID As Integer, contactType As Integer) As AutoReminderContact

        Dim contact As AutoReminderContact

        ' Type 2 reads tblContacts, type 1 reads tblFamilyInfos, and any other value, including 0
        ' or a negative one, reads tblAltContacts; each branch opens and closes its own data
        ' context.
        Select Case contactType
            Case 2
                Using context As New PelriNorDataContext(Utility.GetSQLConnectionString(120))
                    ' FirstOrDefault yields Nothing when no row has this ID, and that Nothing is
                    ' what the caller receives.
                    contact = (From x In context.tblContacts
                                      Where x.fldContactID = contactID
                                      Select New AutoReminderContact(x.fldFirstName,
                                                               x.fldLastName,
                                                               x.fldEmailAddress,
                                                               x.fldMobilePhone)).FirstOrDefault

                End Using
            Case 1
                Using context As New PelriNorDataContext(Utility.GetSQLConnectionString(120))
                    contact = (From x In context.tblFamilyInfos
                                      Where x.fldFamilyInfoID = contactID
                                      Select New AutoReminderContact(x.fldFirstName,
                                                               x.fldLastName,
                                                               x.fldEmail,
                                                               x.fldMobileNumber)).FirstOrDefault

                End Using
            Case Else
                Using context As New PelriNorDataContext(Utility.GetSQLConnectionString(120))
                    ' The alternate contact's email comes from an AltContact built over the row
                    ' rather than directly from a column.
                    contact = (From x In context.tblAltContacts
                                      Where x.fldAltContactID = contactID
                                      Select New AutoReminderContact(x.fldFirstName,
                                                               x.fldLastName,
                                                               New AltContact(x).EmailAddress,
                                                            x.fldMobile)).FirstOrDefault

                End Using
        End Select

        Return contact
    End Function

    ''' <summary>
    ''' Null names become empty strings, but email and phone are stored as given and can be Nothing.
    ''' </summary>
    Public Sub New(firstName As String, lastName As String, email As String, phone As String)
        Me.FirstName = If(firstName, "")
        Me.LastName = If(lastName, "")
        Me.Email = email
        Me.Phone = phone
    End Sub

End Class
