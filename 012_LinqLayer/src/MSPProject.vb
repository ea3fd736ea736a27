' Wraps one flat-rate invoice schedule row (tblInvoiceFlatRate) in InvoiceFlatRate, and keeps a
' fixed list of three invoice detail levels with display text. Most properties read a column of
' the wrapped row, and their setters write it back and raise HasChanged so callers know the row
' needs saving. Read-only properties derive the next invoice date and the billing period from
' NextInvoiceDate, Interval and IntervalUnits. From that period, the WIP properties find billable,
' uninvoiced time cards that no flat-rate schedule covers. Expense definitions live in the row as
' XML, are deserialized lazily into FlatRateExpenses, and are written back to XML whenever
' HasChanged is read.
Imports System.Data.SqlClient

''' <summary>
''' Pairs one invoice detail level with the text shown for it.
''' </summary>
Public Class InvoiceDetail
    Private _Value As InvoiceManager.InvoiceDetailLevel
    Private _Description As String

    Public Sub New(ByVal Detail As InvoiceManager.InvoiceDetailLevel)
        _Value = Detail

        ' A level other than these three leaves _Description as Nothing.
        Select Case Detail
            Case InvoiceManager.InvoiceDetailLevel.Summary_Detail
                _Description = "Summary Detail"

            Case InvoiceManager.InvoiceDetailLevel.Partial_Detail
                _Description = "Partial Detail"

            Case InvoiceManager.InvoiceDetailLevel.Full_Detail
                _Description = "Full Detail"
        End Select
    End Sub

    Public ReadOnly Property Description() As String
        Get
            Return _Description
        End Get
    End Property

    ''' <summary>
    ''' Returns the enum as its Integer value through implicit conversion.
    ''' </summary>
    Public ReadOnly Property Value() As Integer
        Get
            Return _Value
        End Get
    End Property
End Class

''' <summary>
''' Each new instance holds exactly three entries, in the order Summary, Partial, Full.
''' </summary>
Public Class InvoiceDetailManager
    Inherits List(Of InvoiceDetail)

    Public Sub New()
        Add(New InvoiceDetail(InvoiceManager.InvoiceDetailLevel.Summary_Detail))
        Add(New InvoiceDetail(InvoiceManager.InvoiceDetailLevel.Partial_Detail))
        Add(New InvoiceDetail(InvoiceManager.InvoiceDetailLevel.Full_Detail))
    End Sub
End Class

Public Class InvoiceFlatRate
    ''' <summary>
    ''' Declared as Object but holding a Boolean; the HasChanged property converts it on read and
    ''' write.
    ''' </summary>
    Private _HasChanged As Object = False
    Private _InvoiceFlatRateTable As tblInvoiceFlatRate

    ''' <summary>
    ''' A new, empty row starts as changed so it gets saved, while wrapping an existing row (next
    ''' constructor) leaves the flag False until a setter runs.
    ''' </summary>
    Public Sub New()
        Me.InvoiceFlatRateTable = New tblInvoiceFlatRate
        Me.HasChanged = True
    End Sub

    Public Sub New(ByVal tbl As tblInvoiceFlatRate)
        Me.InvoiceFlatRateTable = tbl
    End Sub

    Public Property InvoiceFlatRateTable() As tblInvoiceFlatRate
        Get
            Return _InvoiceFlatRateTable
        End Get
        Set(value As tblInvoiceFlatRate)
            _InvoiceFlatRateTable = value
        End Set
    End Property

    ''' <summary>
    ''' Reading this flag has a side effect: if the expense list reports edits, it is first
    ''' serialized into ExpenseXML, and that setter raises the flag when the XML text differs, so a
    ''' read can return True after an earlier False.
    ''' </summary>
    Public Property HasChanged() As Boolean
        Get
            If FlatRateExpenses.HasChanged Then
                SetExpensesXML()
            End If

            Return _HasChanged
        End Get
        Set(value As Boolean)
            _HasChanged = value
        End Set
    End Property

    Public Property InvoiceFlatRateID() As Integer
        Get
            Return nz(_InvoiceFlatRateTable.fldInvoiceFlatRateID, 0)
        End Get
        Set(value As Integer)
            _InvoiceFlatRateTable.fldInvoiceFlatRateID = value
            Me.HasChanged = True
        End Set
    End Property

    Public Property InvoiceAmount() As Decimal
        Get
            Return nz(_InvoiceFlatRateTable.fldInvoiceAmount, 0)
        End Get
        Set(value As Decimal)
            _InvoiceFlatRateTable.fldInvoiceAmount = value
            Me.HasChanged = True
        End Set
    End Property

    Public Property NumberOfInvoices() As Integer
        Get
            Return nz(_InvoiceFlatRateTable.fldNumberOfInvoices, 0)
        End Get
        Set(value As Integer)
            _InvoiceFlatRateTable.fldNumberOfInvoices = value
            Me.HasChanged = True
        End Set
    End Property

    Public Property CurrentInvoiceID() As Integer
        Get
            Return nz(_InvoiceFlatRateTable.fldCurrentInvoiceID, 0)
        End Get
        Set(value As Integer)
            _InvoiceFlatRateTable.fldCurrentInvoiceID = value
            Me.HasChanged = True
        End Set
    End Property

    Public Property ContactID() As Integer
        Get
            Return nz(_InvoiceFlatRateTable.fldContactID, 0)
        End Get
        Set(value As Integer)
            _InvoiceFlatRateTable.fldContactID = value
            Me.HasChanged = True
        End Set
    End Property

    ''' <summary>
    ''' Looked up on every read from the current ContactID; nothing is stored in the row.
    ''' </summary>
    Public ReadOnly Property ContactCompanyID() As Integer
        Get
            Return GetContactCompanyID(Me.ContactID)
        End Get
    End Property

    Public Property StartingDate() As DateTime?
        Get
            Return _InvoiceFlatRateTable.fldStartingDate
        End Get
        Set(value As DateTime?)
            _InvoiceFlatRateTable.fldStartingDate = value
            Me.HasChanged = True
        End Set
    End Property

    Public Property Interval() As Integer
        Get
            Return nz(_InvoiceFlatRateTable.fldInterval, 0)
        End Get
        Set(value As Integer)
            _InvoiceFlatRateTable.fldInterval = value
            Me.HasChanged = True
        End Set
    End Property

    Public Property IntervalUnits() As String
        Get
            Return nz(_InvoiceFlatRateTable.fldIntervalUnits, "")
        End Get
        Set(value As String)
            _InvoiceFlatRateTable.fldIntervalUnits = value
            Me.HasChanged = True
        End Set
    End Property

    Public Property SummaryParagraph() As String
        Get
            ' An empty summary falls back to the description text; comparing with > "" is true
            ' only for a non-empty string.
            If (nz(_InvoiceFlatRateTable.fldSummaryParagraph, "") > "") Then
                Return nz(_InvoiceFlatRateTable.fldSummaryParagraph, "")
            Else
                Return nz(_InvoiceFlatRateTable.fldDescription, "")
            End If
        End Get
        Set(value As String)
            ' Writes only the summary, whereas the Description setter writes both description and
            ' summary.
            _InvoiceFlatRateTable.fldSummaryParagraph = value
            Me.HasChanged = True
        End Set
    End Property

    Public Property Enabled() As Boolean
        Get
            Return nz(_InvoiceFlatRateTable.fldEnabled, False)
        End Get
        Set(value As Boolean)
            _InvoiceFlatRateTable.fldEnabled = value
            Me.HasChanged = True
        End Set
    End Property

    Public Property InvoiceCount() As Integer
        Get
            Return nz(_InvoiceFlatRateTable.fldInvoiceCount, 0)
        End Get
        Set(value As Integer)
            _InvoiceFlatRateTable.fldInvoiceCount = value
            Me.HasChanged = True
        End Set
    End Property

    Public Property CurrentInvoiceDate() As DateTime?
        Get
            Return _InvoiceFlatRateTable.fldCurrentInvoiceDate
        End Get
        Set(value As DateTime?)
            _InvoiceFlatRateTable.fldCurrentInvoiceDate = value
            Me.HasChanged = True
        End Set
    End Property

    Public Property NextInvoiceDate() As DateTime?
        Get
            Return _InvoiceFlatRateTable.fldNextInvoiceDate
        End Get
        Set(value As DateTime?)
            _InvoiceFlatRateTable.fldNextInvoiceDate = value
            Me.HasChanged = True
        End Set
    End Property

    ''' <summary>
    ''' A stored NextInvoiceDate wins, shown as a date only, and is pushed out by WaitDays when
    ''' remaining WIP is included and exists (WaitDays 5 shows it five days later). With no stored
    ''' date, an enabled schedule with invoices left adds one Interval to CurrentInvoiceDate: "m"
    ''' months, "d" days, "ww" weeks, so Interval 2 with "ww" adds 14 days. That branch needs
    ''' CurrentInvoiceDate to have a value, and other unit codes leave the default DateTime.
    ''' </summary>
    Public ReadOnly Property DisplayedNextInvoiceDate() As DateTime
        Get
            If NextInvoiceDate.HasValue Then
                DisplayedNextInvoiceDate = NextInvoiceDate.Value.Date
                ' RemainingWIPExists is read only when IncludeRemainingWip is set; it uses
                ' PeriodBegin and PeriodEnd, which need the NextInvoiceDate this branch has just
                ' checked.
                If Me.IncludeRemainingWip AndAlso RemainingWIPExists Then DisplayedNextInvoiceDate = NextInvoiceDate.Value.Date.AddDays(Me.WaitDays)

            ElseIf Me.Enabled AndAlso Me.InvoiceCount < Me.NumberOfInvoices Then

                Select Case Me.IntervalUnits
                    Case "m"
                        DisplayedNextInvoiceDate = CurrentInvoiceDate.Value.Date.AddMonths(Me.Interval)

                    Case "d"
                        DisplayedNextInvoiceDate = CurrentInvoiceDate.Value.Date.AddDays(Me.Interval)

                    Case "ww"
                        DisplayedNextInvoiceDate = CurrentInvoiceDate.Value.Date.AddDays(Me.Interval * 7)

                End Select

            Else
                ' shouldn't ever come here
                DisplayedNextInvoiceDate = CurrentInvoiceDate.GetValueOrDefault().Date
            End If
        End Get
    End Property

    ''' <summary>
    ''' WipLock guards processedwip and haswip, so concurrent reads of RemainingWIPExists run the
    ''' count query once.
    ''' </summary>
    Private WipLock As New Object
    Private processedwip As Boolean = False

    Private haswip As Boolean
    Public ReadOnly Property RemainingWIPExists() As Boolean
        Get
            SyncLock WipLock
                ' Only the first read queries the database; later reads return the cached haswip,
                ' even if dates or flags change afterwards.
                If Not processedwip Then
                    processedwip = True

                    If Me.IncludeRemainingWip Then
                        Dim itemcount As Integer

                        ' Counts billable time cards for this contact dated from PeriodBegin to
                        ' PeriodEnd inclusive. A card counts when it has no invoice or an invoice
                        ' status below 3, an invoice code other than 2 or 3, and is not flat rate.
                        ' IsFlatRate is 1 when any flat-rate row of the card's contact lists its
                        ' project or work code in a comma list. The four LIKE patterns match a
                        ' one-item list, a middle entry, the first entry and the last entry; in
                        ' "4,12,30", project 12 matches '%,12,%'.
                        itemcount = ScalarConnection.RunScalar("select count(fldTimeCardID) from tblTimeCard " &
                                                               "left join tblInvoice on fldInvoiceID = fldTimeCardInvoiceID " &
                                                               "left join ( " &
                                                               "select fldTimeCardID as [TimeCardID], " &
                                                               "case when ( " &
                                                               "select count(fldInvoiceFlatRateID) from tblInvoiceFlatRate where fldContactID " _
                                                                 & "= fldTimeCardContactID and ( fldProjectIDs like cast( fldTimeCardProjectID as nvarchar ) or " _
                                                                 & "fldProjectIDs like '%,' + cast( fldTimeCardProjectID as nvarchar ) + ',%' or " _
                                                                 & "fldProjectIDs like cast( fldTimeCardProjectID as nvarchar ) + ',%' or " _
                                                                 & "fldProjectIDs like '%,' + cast( fldTimeCardProjectID as nvarchar ) or " _
                                                                 & "fldWorkCodeIDs like cast( fldTimeCardWorkCodeID as nvarchar ) or " _
                                                                 & "fldWorkCodeIDs like '%,' + cast( fldTimeCardWorkCodeID as nvarchar ) + ',%' or " _
                                                                 & "fldWorkCodeIDs like cast( fldTimeCardWorkCodeID as nvarchar ) + ',%' or " _
                                                                 & "fldWorkCodeIDs like '%,' + cast( fldTimeCardWorkCodeID as nvarchar ) ) ) " _
                                                                 & "> 0 then 1 else 0 end as [IsFlatRate] from tblTimeCard ) f on f.TimeCardID = fldTimeCardID " _
                                                                 & "where fldTimeCardBillable = 1 and isnull( fldInvoiceStatusID, 0 ) < 3 " _
                                                                 & "and fldTimeCardInvoiceCodeID not in ( 2,3 ) and IsFlatRate = 0 " _
                                                                 & " and fldTimeCardContactID = " & CStr(Me.ContactID) _
                                                                 & " and fldTimeCardDate >= '" & Utility.ToSQLLongDateFormat(Me.PeriodBegin) & "'" _
                                                                 & " and fldTimeCardDate <= '" & Utility.ToSQLLongDateFormat(Me.PeriodEnd) & "'")


                        ' Any matching card, even one, makes haswip True.
                        haswip = itemcount > 0
                    Else
                        haswip = False
                    End If
                End If
                Return haswip
            End SyncLock

        End Get
    End Property

    ''' <summary>
    ''' Cache for RemainingWIPAmount; unlike haswip it is filled without taking WipLock.
    ''' </summary>
    Private wipamt As Double
    Private processedwipamt As Boolean = False

    ''' <summary>
    ''' True when a flat rate schedule of the contact lists the project or the work code: the rule
    ''' RemainingWIPExists applies in SQL (fldProjectIDs / fldWorkCodeIDs comma lists).
    ''' </summary>
    Private Shared Function IsFlatRate(ByVal contactID As Integer?, ByVal workCodeID As Integer?, ByVal projectID As Integer?) As Boolean
        ' Opens a new data context on each call; RemoveAll calls this once per time card, so a
        ' list of N cards runs N lookups.
        Using db As New PelriNorDataContext(GetSQLConnectionString(120))
            For Each fr In db.tblInvoiceFlatRates.Where(Function(x) x.fldContactID = contactID)
                If projectID.HasValue AndAlso GetIntListFromDelimitedString(fr.fldProjectIDs).Contains(projectID.Value) Then Return True
                If workCodeID.HasValue AndAlso GetIntListFromDelimitedString(fr.fldWorkCodeIDs).Contains(workCodeID.Value) Then Return True
            Next
        End Using
        Return False
    End Function

    Public ReadOnly Property RemainingWIPAmount() As Double
        Get
            ' Computed on the first read only. When IncludeRemainingWip is False, wipamt keeps its
            ' default of 0.
            If Not processedwipamt Then
                Dim newwipamt As Double = 0

                If Me.IncludeRemainingWip Then
                    Dim tc As New TimeCardManager(Me.ContactID, TimeCardManager.InvoicedType.Not_Invoiced, Me.PeriodBegin, Me.PeriodEnd)
                    ' Drops cards covered by a flat-rate schedule, mirroring the IsFlatRate
                    ' exclusion of the SQL count in RemainingWIPExists.
                    tc.RemoveAll(Function(t) IsFlatRate(t.ContactID, t.WorkCodeID, t.ProjectID))

                    ' Each card is rounded to cents, half away from zero, before summing: 10.005
                    ' becomes 10.01. A sum of rounded values can differ from rounding the total.
                    newwipamt = tc.Sum(Function(t) Math.Round(t.BillableAmount, 2, MidpointRounding.AwayFromZero))
                    ' Disposed here because only the sum leaves this getter.
                    tc.Dispose()

                    wipamt = newwipamt
                End If

                processedwipamt = True
            End If

            Return wipamt
        End Get
    End Property

    ''' <summary>
    ''' Builds a fresh, uncached list on every read with the same filter as RemainingWIPAmount; the
    ''' caller gets a new instance each time.
    ''' </summary>
    Public ReadOnly Property RemainingWIP() As TimeCardManager
        Get
            If Me.IncludeRemainingWip Then
                Dim tc As New TimeCardManager(Me.ContactID, TimeCardManager.InvoicedType.Not_Invoiced, Me.PeriodBegin, Me.PeriodEnd)
                tc.RemoveAll(Function(t) IsFlatRate(t.ContactID, t.WorkCodeID, t.ProjectID))
                Return tc
            Else
                ' Without remaining WIP, returns a TimeCardManager constructed with 0 rather than
                ' the contact's cards.
                Return New TimeCardManager(0)
            End If
        End Get
    End Property

    ''' <summary>
    ''' Steps back one Interval from NextInvoiceDate: 1 "m" gives one month earlier, 2 "ww" gives 14
    ''' days earlier. It needs NextInvoiceDate to have a value, and any other unit code returns the
    ''' default DateTime.
    ''' </summary>
    Public ReadOnly Property PeriodBegin() As DateTime
        Get
            Select Case Me.IntervalUnits
                Case "m"
                    Return Me.NextInvoiceDate.Value.Date.AddMonths(Me.Interval * -1)

                Case "d"
                    Return Me.NextInvoiceDate.Value.Date.AddDays(Me.Interval * -1)

                Case "ww"
                    Return Me.NextInvoiceDate.Value.Date.AddDays(Me.Interval * -7)

            End Select
        End Get
    End Property

    ''' <summary>
    ''' Starts from StartingDate, which must have a value. With a NextInvoiceDate the period ends
    ''' the day before it. For monthly schedules, a next date on the last day of its month (where
    ''' adding a day changes the month) is itself the end. AddDays(-1) keeps any time of day, while
    ''' .Date drops it.
    ''' </summary>
    Public ReadOnly Property PeriodEnd() As DateTime
        Get
            PeriodEnd = Me.StartingDate.Value
            If Me.NextInvoiceDate.HasValue Then

                If Me.IntervalUnits = "m" Then
                    Dim month As Integer
                    month = Me.NextInvoiceDate.Value.Month
                    If month = Me.NextInvoiceDate.Value.AddDays(1).Month Then
                        PeriodEnd = Me.NextInvoiceDate.Value.AddDays(-1)
                    Else
                        PeriodEnd = Me.NextInvoiceDate.Value.Date
                    End If
                Else
                    PeriodEnd = Me.NextInvoiceDate.Value.AddDays(-1)
                End If

            End If
        End Get
    End Property

    Public Property Create() As Boolean
        Get
            Return nz(_InvoiceFlatRateTable.fldCreate, False)
        End Get
        Set(value As Boolean)
            _InvoiceFlatRateTable.fldCreate = value
            Me.HasChanged = True
        End Set
    End Property

    ''' <summary>
    ''' Returns an empty list unless IncludeWip is set; the setter stores the value regardless of
    ''' that flag.
    ''' </summary>
    Public Property WorkCodeIDs() As String
        Get
            If (Me.IncludeWip) Then
                Return nz(_InvoiceFlatRateTable.WorkCodeIDs, "")
            Else
                Return ""
            End If
        End Get
        Set(value As String)
            _InvoiceFlatRateTable.WorkCodeIDs = value
            Me.HasChanged = True
        End Set
    End Property

    ''' <summary>
    ''' Same IncludeWip gate as WorkCodeIDs. A stored single project ID of 0 is cleared to Nothing
    ''' during the read, without raising HasChanged.
    ''' </summary>
    Public Property ProjectIDs() As String
        Get
            If (Me.IncludeWip) Then
                If (_InvoiceFlatRateTable.fldProjectID.HasValue) Then
                    If (_InvoiceFlatRateTable.fldProjectID = 0) Then
                        _InvoiceFlatRateTable.fldProjectID = Nothing
                    End If
                End If
                ' When there is no project list, the single fldProjectID is returned as text.
                Return nz(_InvoiceFlatRateTable.fldProjectIDs, nz(_InvoiceFlatRateTable.fldProjectID, "").ToString)
            Else
                Return ""
            End If
        End Get
        Set(value As String)
            ' Raises HasChanged only when the list text actually differs.
            If (Not _InvoiceFlatRateTable.fldProjectIDs = value) Then
                _InvoiceFlatRateTable.fldProjectIDs = value
                Me.HasChanged = True
            End If
        End Set
    End Property

    Public Property IncludeWip() As Boolean
        Get
            Return nz(_InvoiceFlatRateTable.fldIncludeWip, False)
        End Get
        Set(value As Boolean)
            _InvoiceFlatRateTable.fldIncludeWip = value
            Me.HasChanged = True
        End Set
    End Property

    Public Property IncludeRemainingWip() As Boolean
        Get
            Return nz(_InvoiceFlatRateTable.fldIncludeRemainingWip, False)
        End Get
        Set(value As Boolean)
            _InvoiceFlatRateTable.fldIncludeRemainingWip = value
            Me.HasChanged = True
        End Set
    End Property

    Public Property ContactIDs() As String
        Get
            Return nz(_InvoiceFlatRateTable.ContactIDs, "")
        End Get
        Set(value As String)
            _InvoiceFlatRateTable.ContactIDs = value
            Me.HasChanged = True
        End Set
    End Property

    Public Property WaitDays() As Integer
        Get
            Return nz(_InvoiceFlatRateTable.fldWaitDays, 0)
        End Get
        Set(value As Integer)
            _InvoiceFlatRateTable.fldWaitDays = value
            Me.HasChanged = True
        End Set
    End Property

    Public Property Description() As String
        Get
            Return nz(_InvoiceFlatRateTable.fldDescription, "")
        End Get
        Set(value As String)
            _InvoiceFlatRateTable.fldDescription = value
            ' Writes the summary too, so the two stay equal until SummaryParagraph is set on its
            ' own.
            _InvoiceFlatRateTable.fldSummaryParagraph = value
            Me.HasChanged = True
        End Set
    End Property

    Public Property GLID() As Integer
        Get
            Return nz(_InvoiceFlatRateTable.fldGLID, 0)
        End Get
        Set(value As Integer)
            _InvoiceFlatRateTable.fldGLID = value
            Me.HasChanged = True
        End Set
    End Property

    Public Property FlatRateWorkCode() As Integer
        Get
            Return nz(_InvoiceFlatRateTable.fldFlatRateWorkCode, 0)
        End Get
        Set(value As Integer)
            _InvoiceFlatRateTable.fldFlatRateWorkCode = value
            Me.HasChanged = True
        End Set
    End Property

    Public ReadOnly Property CompanyName() As String
        Get
            Return GetCompanyName(Me.ContactID)
        End Get
    End Property

    ''' <summary>
    ''' Any unit code other than "d" or "ww" is shown as "Months".
    ''' </summary>
    Public ReadOnly Property IntervalUnitDesc() As String
        Get
            Select Case Me.IntervalUnits
                Case "d"
                    Return "Days"

                Case "ww"
                    Return "Weeks"

                Case Else
                    Return "Months"
            End Select
        End Get
    End Property

    Public Property InvoiceType() As InvoiceManager.InvoiceType
        Get
            ' A missing type is derived and written into the row, without raising HasChanged. It
            ' is 8 when both WIP flags are set and projects are listed, 2 when both are set and
            ' work codes are listed, and 1 otherwise. And does not short-circuit, so every operand
            ' is evaluated.
            If (Not Me.InvoiceFlatRateTable.InvoiceType.HasValue) Then
                If (Me.IncludeWip And Me.IncludeRemainingWip And Not Me.ProjectIDs = "") Then
                    Me.InvoiceFlatRateTable.InvoiceType = 8
                ElseIf (Me.IncludeWip And Me.IncludeRemainingWip And Me.WorkCodeIDs > "") Then
                    Me.InvoiceFlatRateTable.InvoiceType = 2
                Else
                    Me.InvoiceFlatRateTable.InvoiceType = 1
                End If
            End If
            Return Me.InvoiceFlatRateTable.InvoiceType
        End Get
        Set(value As InvoiceManager.InvoiceType)
            Me.InvoiceFlatRateTable.InvoiceType = value
        End Set
    End Property

    Public Property LevelOfDetail() As InvoiceManager.InvoiceDetailLevel
        Get
            If (Not Me.InvoiceFlatRateTable.LevelOfDetail.HasValue) Then
                ' A missing level is stored as 256 on first read, again without raising
                ' HasChanged.
                Me.InvoiceFlatRateTable.LevelOfDetail = 256
            End If
            Return Me.InvoiceFlatRateTable.LevelOfDetail
        End Get
        Set(value As InvoiceManager.InvoiceDetailLevel)
            Me.InvoiceFlatRateTable.LevelOfDetail = value
        End Set
    End Property

    Public Property InvoiceStatus() As InvoiceManager.InvoiceStatus
        Get
            If (Not Me.InvoiceFlatRateTable.InvoiceStatus.HasValue) Then
                ' Both WIP flags plus any project or work code list give Review; everything else
                ' gives Final. The result is stored in the row on first read.
                If (Me.IncludeWip And Me.IncludeRemainingWip And (Not Me.ProjectIDs = "" Or Me.WorkCodeIDs > "")) Then
                    Me.InvoiceFlatRateTable.InvoiceStatus = InvoiceManager.InvoiceStatus.Review
                Else
                    Me.InvoiceFlatRateTable.InvoiceStatus = InvoiceManager.InvoiceStatus.Final
                End If
            End If
            Return Me.InvoiceFlatRateTable.InvoiceStatus
        End Get
        Set(value As InvoiceManager.InvoiceStatus)
            Me.InvoiceFlatRateTable.InvoiceStatus = value
        End Set
    End Property

    ''' <summary>
    ''' The three ID properties convert the enums to and from Integer; like the enum setters, they
    ''' do not raise HasChanged.
    ''' </summary>
    Public Property InvoiceTypeID() As Integer
        Get
            Return Me.InvoiceType
        End Get
        Set(value As Integer)
            Me.InvoiceType = value
        End Set
    End Property

    Public Property LevelOfDetailID() As Integer
        Get
            Return Me.LevelOfDetail
        End Get
        Set(value As Integer)
            Me.LevelOfDetail = value
        End Set
    End Property

    Public Property InvoiceStatusID() As Integer
        Get
            Return Me.InvoiceStatus
        End Get
        Set(value As Integer)
            Me.InvoiceStatus = value
        End Set
    End Property

    Public Property AutoAddExpenseItems As Boolean
        Get
            ' Stored as a small integer column and converted to Boolean on read.
            Return Convert.ToBoolean(Utility.nz(Me.InvoiceFlatRateTable.AutoAddExpenseItems, False))
        End Get
        Set(value As Boolean)
            ' Raises HasChanged only on an actual change; True is stored as 1 and False as 0 by
            ' Convert.ToInt16.
            If (value <> Me.AutoAddExpenseItems) Then
                Me.HasChanged = True
                Me.InvoiceFlatRateTable.AutoAddExpenseItems = Convert.ToInt16(value)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Typed as Object and compared with the stored column; HasChanged is raised only when they
    ''' differ.
    ''' </summary>
    Public Property ExpenseItemsWorkCodeID As Object
        Get
            Return Utility.nz(Me.InvoiceFlatRateTable.ExpenseTimeCardWorkCodeID, 0)
        End Get
        Set(value As Object)
            If (value <> Me.InvoiceFlatRateTable.ExpenseTimeCardWorkCodeID) Then
                Me.HasChanged = True
                Me.InvoiceFlatRateTable.ExpenseTimeCardWorkCodeID = value
            End If
        End Set
    End Property

    Public Property ExpenseTimeCardNote As String
        Get
            Return Utility.nz(Me.InvoiceFlatRateTable.ExpenseTimeCardNote, "")
        End Get
        Set(value As String)
            ' A changed note raises HasChanged before it is written.
            If (value <> Me.InvoiceFlatRateTable.ExpenseTimeCardNote) Then
                Me.HasChanged = True
                Me.InvoiceFlatRateTable.ExpenseTimeCardNote = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Backing text for FlatRateExpenses; the setter raises HasChanged only when the XML text
    ''' changes.
    ''' </summary>
    Private Property ExpenseXML() As String
        Get
            Return Utility.nz(InvoiceFlatRateTable.ExpenseXML, "")
        End Get
        Set(value As String)
            If value <> ExpenseXML Then
                Me.HasChanged = True
                InvoiceFlatRateTable.ExpenseXML = value
            End If
        End Set
    End Property

    Private _projExpenses As ExpenseDefinitionItemManager
    ''' <summary>
    ''' The first read deserializes ExpenseXML, or creates an empty manager when the XML is empty,
    ''' and caches it. Later edits to ExpenseXML are not read back into the cache. The setter
    ''' compares references, so assigning another instance raises HasChanged and serializes at once.
    ''' </summary>
    Public Property FlatRateExpenses() As ExpenseDefinitionItemManager
        Get
            If _projExpenses Is Nothing Then
                If ExpenseXML = "" Then
                    _projExpenses = New ExpenseDefinitionItemManager
                Else
                    _projExpenses = OtpXMLSerializer.FromXMLString(Of ExpenseDefinitionItemManager)(ExpenseXML)
                End If
            End If

            Return _projExpenses
        End Get
        Set(value As ExpenseDefinitionItemManager)
            If _projExpenses IsNot value Then
                Me.HasChanged = True
                _projExpenses = value
                SetExpensesXML()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Serializes the current expense list into the row. Reading FlatRateExpenses here creates an
    ''' empty one if none is loaded, and the ExpenseXML setter raises HasChanged only when the text
    ''' differs.
    ''' </summary>
    Public Sub SetExpensesXML()
        ExpenseXML = OtpXMLSerializer.ToXMLString(Me.FlatRateExpenses)
    End Sub
End Class
