Imports System.Xml.Serialization

''' <summary>
''' A saved custom report (a ReportsCustom row). The report's filters are the public properties
''' below; they are kept as this class's XML in SerializedString, which the automation module
''' reads back with an XmlSerializer. The delivery schedule (AutomationSettings) is kept as its own
''' XML in the AutomationSettings column and is not part of SerializedString.
''' </summary>
Public Class CustomReports
    Implements IDisposable

    Private _ReportsCustomTable As ReportsCustom
    Private _AutomationSettings As CustomReportAutomationSettings

    ''' <summary>
    ''' Used by the XmlSerializer; the row is attached afterwards.
    ''' </summary>
    Public Sub New()
    End Sub
    Public Sub New(ByVal tbl As ReportsCustom)
        ReportsCustomTable = tbl
    End Sub

#Region "Row"
    <XmlIgnore>
    Public Property ReportsCustomTable As ReportsCustom
        Get
            If _ReportsCustomTable Is Nothing Then _ReportsCustomTable = New ReportsCustom
            Return _ReportsCustomTable
        End Get
        Set(value As ReportsCustom)
            _ReportsCustomTable = value
        End Set
    End Property
    <XmlIgnore>
    Public Property HasChanged As Boolean

    Public ReadOnly Property CustomReportID As Integer
        Get
            Return ReportsCustomTable.CustomReportID
        End Get
    End Property
    ''' <summary>
    ''' The Reports row the custom report was saved from (which report it runs), 0 when unset.
    ''' </summary>
    Public ReadOnly Property ReportID As Integer
        Get
            Return nz(ReportsCustomTable.ReportID, 0)
        End Get
    End Property
    ''' <summary>
    ''' The report group (ReportManager.Group) the row belongs to.
    ''' </summary>
    Public ReadOnly Property Group As Integer
        Get
            Return nz(ReportsCustomTable.ReportType, 0)
        End Get
    End Property
    <XmlIgnore>
    Public Property AutomationEnabled As Boolean
        Get
            Return nz(ReportsCustomTable.AutomationEnabled, False)
        End Get
        Set(value As Boolean)
            If value <> AutomationEnabled OrElse ReportsCustomTable.AutomationEnabled Is Nothing Then
                ReportsCustomTable.AutomationEnabled = value
                HasChanged = True
            End If
        End Set
    End Property
    <XmlIgnore>
    Public Property SerializedString As String
        Get
            Return nz(ReportsCustomTable.SerializedString, "")
        End Get
        Set(value As String)
            If value <> SerializedString Then
                ReportsCustomTable.SerializedString = value
                HasChanged = True
            End If
        End Set
    End Property
#End Region

#Region "Automation"
    ''' <summary>
    ''' Read from the AutomationSettings column on first use; a report never scheduled gets empty
    ''' settings.
    ''' </summary>
    <XmlIgnore>
    Public Property AutomationSettings As CustomReportAutomationSettings
        Get
            If _AutomationSettings Is Nothing Then
                Dim xml As String = nz(ReportsCustomTable.AutomationSettings, "")
                If xml = "" Then
                    _AutomationSettings = New CustomReportAutomationSettings
                Else
                    _AutomationSettings = OtpXMLSerializer.FromXMLString(Of CustomReportAutomationSettings)(xml)
                End If
            End If
            Return _AutomationSettings
        End Get
        Set(value As CustomReportAutomationSettings)
            _AutomationSettings = value
        End Set
    End Property

    ''' <summary>
    ''' Writes AutomationSettings into its column; a different text marks the report changed.
    ''' </summary>
    Public Sub SaveAutomationSettings()
        If _AutomationSettings Is Nothing Then Exit Sub
        Dim xml As String = OtpXMLSerializer.ToXMLString(_AutomationSettings)
        If xml <> nz(ReportsCustomTable.AutomationSettings, "") Then
            ReportsCustomTable.AutomationSettings = xml
            HasChanged = True
        End If
    End Sub

    <XmlIgnore>
    Public Property NextDeliveryDate As Date
        Get
            Return AutomationSettings.NextDeliveryDate
        End Get
        Set(value As Date)
            AutomationSettings.NextDeliveryDate = value
        End Set
    End Property
    ''' <summary>
    ''' The next delivery date at the delivery time of day, e.g. 2024-03-01 with 07:30 gives
    ''' 2024-03-01 07:30. NullDate while no delivery date is set.
    ''' </summary>
    Public ReadOnly Property NextAutomationRunTime As Date
        Get
            If AutomationSettings.NextDeliveryDate = NullDate Then Return NullDate
            Return AutomationSettings.NextDeliveryDate.Date.Add(AutomationSettings.DeliveryTime.TimeOfDay)
        End Get
    End Property
    <XmlIgnore>
    Public ReadOnly Property SelectedStaffEmails As List(Of String)
        Get
            Return If(AutomationSettings.SelectedStaffEmails, New List(Of String))
        End Get
    End Property
    ''' <summary>
    ''' Start of the reporting period: the run day moved back by the prior value and unit, e.g.
    ''' 1 month before 2024-03-01 gives 2024-02-01.
    ''' </summary>
    Public ReadOnly Property ReportingPeriodPriorDate As Date
        Get
            Return MoveDate(RunDay, -AutomationSettings.ReportingPeriodPriorValue, AutomationSettings.ReportingPeriodPriorUnit)
        End Get
    End Property
    ''' <summary>
    ''' End of the reporting period: the run day moved forward by the forward value and unit.
    ''' </summary>
    Public ReadOnly Property ReportingPeriodForwardDate As Date
        Get
            Return MoveDate(RunDay, AutomationSettings.ReportingPeriodForwardValue, AutomationSettings.ReportingPeriodForwardUnit)
        End Get
    End Property

    ''' <summary>
    ''' The day the report runs for: the scheduled delivery day, or today when none is set.
    ''' </summary>
    Private ReadOnly Property RunDay As Date
        Get
            If AutomationSettings.NextDeliveryDate = NullDate Then Return Date.Today
            Return AutomationSettings.NextDeliveryDate.Date
        End Get
    End Property

    Private Shared Function MoveDate(ByVal day As Date, ByVal count As Integer, ByVal unit As Utility.AutomationReportingPeriodUnit) As Date
        Select Case unit
            Case Utility.AutomationReportingPeriodUnit.Weeks : Return day.AddDays(7 * count)
            Case Utility.AutomationReportingPeriodUnit.Months : Return day.AddMonths(count)
            Case Utility.AutomationReportingPeriodUnit.Years : Return day.AddYears(count)
            Case Else : Return day.AddDays(count)
        End Select
    End Function
#End Region

#Region "Filters (serialized)"
    Public Property AccountManagerIDs As New List(Of Integer)
    Public Property BillingManagerIDs As New List(Of Integer)
    Public Property ContactIDs As New List(Of Integer)
    Public Property OfficeIDs As New List(Of Integer)
    Public Property OfficeCompanyIDs As New List(Of Integer)
    Public Property staffIDs As New List(Of Integer)
    Public Property workCodeIDValues As New List(Of Integer)
    Public Property departmentIDValues As New List(Of Integer)
    Public Property projectTypeIDs As New List(Of Integer)
    Public Property BillingEntityTypesIDs As New List(Of Integer)
    ''' <summary>
    ''' The billing offices as a comma-separated id list.
    ''' </summary>
    Public Property BillingOfficeCompanyIDs As String = ""
    Public Property BillingStatusID As Integer
    Public Property billingStatusSelectedValue As String = ""
    Public Property WIPSubGrpOrder As Integer

    Public Property CustomDescription As String = ""
    Public Property SortPrimaryText As String = ""
    Public Property SortSecondaryText As String = ""
    Public Property AcctMgrText As String = ""
    Public Property BillMgrText As String = ""
    Public Property CompanyText As String = ""
    Public Property DepartmentText As String = ""
    Public Property StaffText As String = ""
    Public Property WorkCodeText As String = ""

    Public Property TitlePerPage As Boolean
    Public Property OneAcctMgrPerPage As Boolean
    Public Property OneContactPerPage As Boolean
    Public Property GroupByAccountManager As Boolean
    Public Property GroupByContact As Boolean
    Public Property GroupWorkCodeGroup As Boolean
    Public Property GroupProject As Boolean
    Public Property WIPGrpByAcctMgr As Boolean
    Public Property BillingGrpBillingMgr As Boolean
    Public Property IncludeExpenses As Boolean
    Public Property ShowSummaries As Boolean
    Public Property ShowSortSubtotals As Boolean
    Public Property SuppressSubTotals As Boolean
    Public Property ShowBillingHistory As Boolean
    Public Property ShowExpMil As Boolean
    Public Property ShowFullAging As Boolean
    Public Property ShowWriteUpHistory As Boolean
    Public Property ProjShowNotes As Boolean
    Public Property ShowStaffCosts As Boolean
    Public Property ShowAdjustments As Boolean
#End Region

    Public Sub Dispose() Implements IDisposable.Dispose
        _ReportsCustomTable = Nothing
        _AutomationSettings = Nothing
    End Sub
End Class

''' <summary>
''' The custom reports of one report group.
''' </summary>
Public Class ReportManager
    Implements IDisposable

    Public Enum Group
        WIP = 0
        AR = 1
        AP = 2
        GL = 3
        Other = 4
    End Enum

    Private ReadOnly _customReports As CustomReportsManager

    Public Sub New(ByVal reportGroup As Group)
        _customReports = New CustomReportsManager(reportGroup)
    End Sub

    ''' <summary>
    ''' Nothing when the group has no report with this id.
    ''' </summary>
    Public Function GetCustomReport(ByVal customReportID As Integer) As CustomReports
        Return _customReports.FirstOrDefault(Function(x) x.CustomReportID = customReportID)
    End Function

    Public Sub Save(ByVal report As CustomReports)
        _customReports.Save(report)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _customReports.Dispose()
    End Sub
End Class
