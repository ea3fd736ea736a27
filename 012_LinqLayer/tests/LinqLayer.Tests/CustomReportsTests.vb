Imports Xunit

''' <summary>
''' A custom report's delivery schedule, which the report automation module reads to know when to
''' run the report and for which period.
''' </summary>
Public Class CustomReportsTests

    <Fact>
    Public Sub ScheduleIsSavedApartFromTheFiltersAndReadBack()
        Dim row As New ReportsCustom
        Dim report As New CustomReports(row)
        report.AutomationSettings.NextDeliveryDate = #3/1/2024#
        report.AutomationSettings.DeliveryTime = #7:30:00 AM#
        report.AutomationSettings.ReportingPeriodPriorValue = 1
        report.AutomationSettings.ReportingPeriodPriorUnit = Utility.AutomationReportingPeriodUnit.Months
        report.AutomationSettings.SelectedStaffEmails = New List(Of String) From {"staff@example.test"}

        report.SaveAutomationSettings()

        Assert.True(report.HasChanged)
        Dim reread As New CustomReports(row)
        Assert.Equal(#3/1/2024 7:30:00 AM#, reread.NextAutomationRunTime)
        Assert.Equal(#2/1/2024#, reread.ReportingPeriodPriorDate)
        Assert.Equal(#3/1/2024#, reread.ReportingPeriodForwardDate)
        Assert.Equal({"staff@example.test"}, reread.SelectedStaffEmails)
        Assert.DoesNotContain("staff@example.test", OtpXMLSerializer.ToXMLString(reread))
    End Sub

    <Fact>
    Public Sub UnscheduledReportHasNoRunTime()
        Assert.Equal(NullDate, New CustomReports(New ReportsCustom).NextAutomationRunTime)
    End Sub

End Class
