/*
 * Builds AR realization and WIP reports from a saved CustomReports definition and exports each to
 * a file, one private method per report kind in this part of the module class. Each method follows
 * the same path: keep the caller's AutomationSettings and ReportsCustomTable, rebuild the report
 * object from its XML SerializedString, put those two values back, and flatten the ID selections
 * into comma-joined strings and counts. It then calls the matching ReportGenerator loader, gets a
 * path from GetFileName and exports to it. Each returns the export path, or an empty string when
 * loading or exporting throws; the logger and GetFileName are shared class members.
 */
using System;
using System.IO;
using System.Linq;
using System.Xml.Serialization;
using LinqLayer;
using Ninject.Extensions.Conventions;
using ReportsGenerator;

namespace CustomReportsAutomation.Module.Modules
{
	public partial class CustomReportAutomationModule : ICustomReportAutomationModule
	{
		/// <summary>
		/// Returns the exported file path or an empty string. Deserialization runs before the try
		/// block, so a SerializedString that cannot be read as CustomReports throws out of this
		/// method instead of producing the empty-string result.
		/// </summary>
		private string GenerateARRealizationSummary(CustomReports customReport)
		{
			var fileDestination = string.Empty;

			// Both values are read from the incoming object before it is replaced, because the
			// deserialized copy would otherwise carry whatever the XML held for these properties.
			var automationSettings = customReport.AutomationSettings;
			var customTable = customReport.ReportsCustomTable;

			// The parameter variable is reassigned, so every later read, including the ID lists
			// and flags, comes from the rebuilt object, not the one the caller passed.
			var xSer = new XmlSerializer(typeof(CustomReports));
			var reader = new StringReader(customReport.SerializedString);
			customReport = (CustomReports)xSer.Deserialize(reader);

			// Reattaching here makes the rebuilt report keep the caller's table and automation
			// settings.
			customReport.ReportsCustomTable = customTable;
			customReport.AutomationSettings = automationSettings;

			// IDs are joined with commas, e.g. IDs 3, 7
			// and 12 become "3,7,12". An empty selection yields an empty string rather than null.
			var AccountManagerCommaSeparatedList = (customReport.AccountManagerIDs.Any()) ? string.Join(",", customReport.AccountManagerIDs) : string.Empty;
			var BillingManagerCommaSeparatedList = (customReport.BillingManagerIDs.Any()) ? string.Join(",", customReport.BillingManagerIDs) : string.Empty;
			var ContactCommaSeparatedList = (customReport.ContactIDs.Any()) ? string.Join(",", customReport.ContactIDs) : string.Empty;
			var OfficeCommaSeparatedList = (customReport.OfficeCompanyIDs.Any()) ? string.Join(",", customReport.OfficeCompanyIDs) : string.Empty;
			// Only the first office company ID is used, to look up an office name for the report
			// header; IDs 5 and 9 give 5, and an empty list gives 0, since the Any check runs
			// before FirstOrDefault.
			var OfficeCompanyID = (customReport.OfficeCompanyIDs.Any()) ? customReport.OfficeCompanyIDs.FirstOrDefault() : 0;

			try
			{
				_logger.Trace("[Report Automation Module] Generating AR realization summary report.");

				// The loader takes each filter as a count followed by its joined list, e.g. three
				// account managers give 3 and "3,7,12", and an empty selection gives 0 and "". The
				// arguments are positional and several neighbours share a type, so a swapped pair
				// still compiles.
				var reportDataHolder = ReportGenerator.LoadARRealizationSummary(customReport.ReportingPeriodPriorDate, customReport.ReportingPeriodForwardDate
										  , customReport.SortPrimaryText, customReport.BillMgrText, customReport.AcctMgrText
										  , (customReport.AccountManagerIDs.Any()) ? customReport.AccountManagerIDs.Count() : 0
										  , AccountManagerCommaSeparatedList
										  , (customReport.BillingManagerIDs.Any()) ? customReport.BillingManagerIDs.Count() : 0
										  , BillingManagerCommaSeparatedList
										  , (customReport.ContactIDs.Any()) ? customReport.ContactIDs.Count() : 0
										  , ContactCommaSeparatedList

										  , (customReport.OfficeCompanyIDs.Any()) ? customReport.OfficeCompanyIDs.Count() : 0
										  , OfficeCommaSeparatedList

										  , customReport.GroupByAccountManager
										  , ReportGenerator.GetMyCompanyName(), ReportUtility.REPORT_VERSION_STRING
										  , ReportGenerator.GetMyCompanyNameByID(OfficeCompanyID)
										  , customReport.TitlePerPage
										  , customReport.OneAcctMgrPerPage
										  , customReport.CustomDescription);

				// The path is assigned before exporting, so if ExportReport throws, the catch
				// block below still has to clear it.
				fileDestination = this.GetFileName("ARRealization_Summary");
				ReportGenerator.ExportReport(reportDataHolder, _logger, fileDestination);
			}
			catch (Exception ex)
			{
				// Clearing the path tells the caller that no usable report was produced; the
				// exception itself is logged at Debug level only, not rethrown.
				fileDestination = string.Empty;
				_logger.Debug("[Report Automation Module] Failed to generate or export report.", ex);
			}

			// Callers can test for an empty string to tell failure from success.
			return fileDestination;
		}

		/// <summary>
		/// Follows the same steps as GenerateARRealizationSummary with identical arguments; only
		/// the loader called and the file name prefix differ.
		/// </summary>
		private string GenerateARRealizationPartial(CustomReports customReport)
		{
			var fileDestination = string.Empty;

			var automationSettings = customReport.AutomationSettings;
			var customTable = customReport.ReportsCustomTable;

			var xSer = new XmlSerializer(typeof(CustomReports));
			var reader = new StringReader(customReport.SerializedString);
			// As in the summary method, a deserialization failure here happens outside the try
			// block and is not turned into an empty result.
			customReport = (CustomReports)xSer.Deserialize(reader);

			customReport.ReportsCustomTable = customTable;
			customReport.AutomationSettings = automationSettings;

			var AccountManagerCommaSeparatedList = (customReport.AccountManagerIDs.Any()) ? string.Join(",", customReport.AccountManagerIDs) : string.Empty;
			var BillingManagerCommaSeparatedList = (customReport.BillingManagerIDs.Any()) ? string.Join(",", customReport.BillingManagerIDs) : string.Empty;
			var ContactCommaSeparatedList = (customReport.ContactIDs.Any()) ? string.Join(",", customReport.ContactIDs) : string.Empty;
			var OfficeCommaSeparatedList = (customReport.OfficeCompanyIDs.Any()) ? string.Join(",", customReport.OfficeCompanyIDs) : string.Empty;
			// The first office company ID, or 0 when none are selected, is used only for the
			// office name lookup.
			var OfficeCompanyID = (customReport.OfficeCompanyIDs.Any()) ? customReport.OfficeCompanyIDs.FirstOrDefault() : 0;

			try
			{
				_logger.Trace("[Report Automation Module] Generating AR realization partial report.");

				// The count and list pairs follow the same order as the summary loader, and each
				// count is 0 for an empty selection.
				var reportDataHolder = ReportGenerator.LoadARRealizationPartial(customReport.ReportingPeriodPriorDate, customReport.ReportingPeriodForwardDate
										  , customReport.SortPrimaryText, customReport.BillMgrText, customReport.AcctMgrText
										  , (customReport.AccountManagerIDs.Any()) ? customReport.AccountManagerIDs.Count() : 0
										  , AccountManagerCommaSeparatedList
										  , (customReport.BillingManagerIDs.Any()) ? customReport.BillingManagerIDs.Count() : 0
										  , BillingManagerCommaSeparatedList
										  , (customReport.ContactIDs.Any()) ? customReport.ContactIDs.Count() : 0
										  , ContactCommaSeparatedList

										  , (customReport.OfficeCompanyIDs.Any()) ? customReport.OfficeCompanyIDs.Count() : 0
										  , OfficeCommaSeparatedList

										  , customReport.GroupByAccountManager
										  , ReportGenerator.GetMyCompanyName(), ReportUtility.REPORT_VERSION_STRING
										  , ReportGenerator.GetMyCompanyNameByID(OfficeCompanyID)
										  , customReport.TitlePerPage
										  , customReport.OneAcctMgrPerPage
										  , customReport.CustomDescription);

				// The "ARRealization_Partial" prefix keeps this output apart from the summary
				// file.
				fileDestination = this.GetFileName("ARRealization_Partial");
				ReportGenerator.ExportReport(reportDataHolder, _logger, fileDestination);
			}
			catch (Exception ex)
			{
				// Any loader or export exception leaves the method returning an empty string.
				fileDestination = string.Empty;
				_logger.Debug("[Report Automation Module] Failed to generate or export report.", ex);
			}

			return fileDestination;
		}

		/// <summary>
		/// Uses a different filter set from the AR methods: work codes, departments, staff and
		/// project types are joined, while account and billing manager lists are passed without
		/// counts.
		/// </summary>
		private string GenerateWIPSummaryReport(CustomReports customReport)
		{
			var fileDestination = string.Empty;

			var automationSettings = customReport.AutomationSettings;
			var customTable = customReport.ReportsCustomTable;

			var xSer = new XmlSerializer(typeof(CustomReports));
			var reader = new StringReader(customReport.SerializedString);
			customReport = (CustomReports)xSer.Deserialize(reader);

			customReport.ReportsCustomTable = customTable;
			customReport.AutomationSettings = automationSettings;

			var AccountManagerCommaSeparatedList = (customReport.AccountManagerIDs.Any()) ? string.Join(",", customReport.AccountManagerIDs) : string.Empty;
			var BillingManagerCommaSeparatedList = (customReport.BillingManagerIDs.Any()) ? string.Join(",", customReport.BillingManagerIDs) : string.Empty;
			// Each of these joins turns an empty selection into "" rather than a null string
			// before it reaches the loader.
			var WorkCodeCommaSeparatedList = (customReport.workCodeIDValues.Any()) ? string.Join(",", customReport.workCodeIDValues) : string.Empty;
			var DepartmentCommaSeparatedList = (customReport.departmentIDValues.Any()) ? string.Join(",", customReport.departmentIDValues) : string.Empty;
			var StaffCommaSeparatedList = (customReport.staffIDs.Any()) ? string.Join(",", customReport.staffIDs) : string.Empty;
			var ProjectTypeCommaSeparatedList = (customReport.projectTypeIDs.Any()) ? string.Join(",", customReport.projectTypeIDs) : string.Empty;
			var ContactCommaSeparatedList = (customReport.ContactIDs.Any()) ? string.Join(",", customReport.ContactIDs) : string.Empty;

			// Office companies are not joined here; only the first ID is kept, for the office name
			// lookup, with 0 when the list is empty.
			var OfficeCompanyID = (customReport.OfficeCompanyIDs.Any()) ? customReport.OfficeCompanyIDs.FirstOrDefault() : 0;

			try
			{
				_logger.Trace("[Report Automation Module] Generating WIP summary report.");

				// BillingOfficeCompanyIDs is passed as it is, without joining. The office count
				// argument is taken from OfficeIDs, not from OfficeCompanyIDs.
				var reportDataHolder = ReportGenerator.LoadWIPSummaryReport(AccountManagerCommaSeparatedList, BillingManagerCommaSeparatedList, WorkCodeCommaSeparatedList, DepartmentCommaSeparatedList, StaffCommaSeparatedList, customReport.BillingOfficeCompanyIDs, ProjectTypeCommaSeparatedList, ContactCommaSeparatedList
											, customReport.GroupByContact, customReport.ReportingPeriodPriorDate, customReport.ReportingPeriodForwardDate, ReportGenerator.GetMyCompanyName(), ReportUtility.REPORT_VERSION_STRING
											, (customReport.OfficeIDs.Any()) ? customReport.OfficeIDs.Count() : 0, ReportGenerator.GetMyCompanyNameByID(OfficeCompanyID), customReport.AcctMgrText
											, customReport.BillMgrText, customReport.CompanyText, customReport.DepartmentText, customReport.StaffText, customReport.WorkCodeText, customReport.IncludeExpenses, customReport.CustomDescription, customReport.TitlePerPage);

				// The "WIPReport_Summary" prefix names the output file.
				fileDestination = this.GetFileName("WIPReport_Summary");
				ReportGenerator.ExportReport(reportDataHolder, _logger, fileDestination);
			}
			catch (Exception ex)
			{
				// A failure anywhere in loading or export yields the empty string.
				fileDestination = string.Empty;
				_logger.Debug("[Report Automation Module] Failed to generate or export report.", ex);
			}

			return fileDestination;
		}

		/// <summary>
		/// Has the widest argument list of these methods, adding billing entity types, billing
		/// status, grouping, sorting and many display flags to the WIP filters.
		/// </summary>
		private string GenerateWIPFullReport(CustomReports customReport)
		{
			var fileDestination = string.Empty;

			var automationSettings = customReport.AutomationSettings;
			var customTable = customReport.ReportsCustomTable;

			var xSer = new XmlSerializer(typeof(CustomReports));
			var reader = new StringReader(customReport.SerializedString);
			customReport = (CustomReports)xSer.Deserialize(reader);

			customReport.ReportsCustomTable = customTable;
			customReport.AutomationSettings = automationSettings;

			var AccountManagerCommaSeparatedList = (customReport.AccountManagerIDs.Any()) ? string.Join(",", customReport.AccountManagerIDs) : string.Empty;
			var BillingManagerCommaSeparatedList = (customReport.BillingManagerIDs.Any()) ? string.Join(",", customReport.BillingManagerIDs) : string.Empty;
			var ProjectTypeCommaSeparatedList = (customReport.projectTypeIDs.Any()) ? string.Join(",", customReport.projectTypeIDs) : string.Empty;
			var StaffCommaSeparatedList = (customReport.staffIDs.Any()) ? string.Join(",", customReport.staffIDs) : string.Empty;
			var WorkCodeCommaSeparatedList = (customReport.workCodeIDValues.Any()) ? string.Join(",", customReport.workCodeIDValues) : string.Empty;
			var DepartmentCommaSeparatedList = (customReport.departmentIDValues.Any()) ? string.Join(",", customReport.departmentIDValues) : string.Empty;
			// Billing entity type IDs are joined like the other lists, e.g. 1 and 4 become "1,4".
			var BillingEntityTypesCommaSeparatedString = (customReport.BillingEntityTypesIDs.Any()) ? string.Join(",", customReport.BillingEntityTypesIDs) : string.Empty;
			var ContactCommaSeparatedList = (customReport.ContactIDs.Any()) ? string.Join(",", customReport.ContactIDs) : string.Empty;
			var OfficeCompanyID = (customReport.OfficeCompanyIDs.Any()) ? customReport.OfficeCompanyIDs.FirstOrDefault() : 0;

			try
			{
				_logger.Trace("[Report Automation Module] Generating WIP full report.");

				// Most trailing arguments are booleans in a fixed positional order, so adding or
				// moving one must be done at the same position in the loader's signature.
				var reportDataHolder = ReportGenerator.LoadWIPFullReport(customReport.ReportingPeriodPriorDate, customReport.ReportingPeriodForwardDate, customReport.SortPrimaryText, AccountManagerCommaSeparatedList
											, BillingManagerCommaSeparatedList, customReport.BillingOfficeCompanyIDs, ProjectTypeCommaSeparatedList, StaffCommaSeparatedList, WorkCodeCommaSeparatedList, customReport.BillingStatusID, customReport.billingStatusSelectedValue
											, DepartmentCommaSeparatedList, BillingEntityTypesCommaSeparatedString, ContactCommaSeparatedList, customReport.GroupByContact, customReport.WIPGrpByAcctMgr, customReport.WIPSubGrpOrder
											, customReport.GroupWorkCodeGroup, customReport.GroupProject, customReport.SortSecondaryText, customReport.ShowSummaries, ReportGenerator.GetMyCompanyName(), ReportUtility.REPORT_VERSION_STRING
											, (customReport.OfficeIDs.Any()) ? customReport.OfficeIDs.Count() : 0, ReportGenerator.GetMyCompanyNameByID(OfficeCompanyID), customReport.OneAcctMgrPerPage
											, customReport.ShowBillingHistory, customReport.SuppressSubTotals, customReport.CustomDescription, customReport.AcctMgrText, customReport.BillMgrText, customReport.CompanyText, customReport.DepartmentText
											, customReport.StaffText, customReport.WorkCodeText, customReport.OneContactPerPage, customReport.ShowSortSubtotals, customReport.ShowExpMil, customReport.ShowFullAging
											, customReport.IncludeExpenses, customReport.ShowWriteUpHistory, customReport.ProjShowNotes, customReport.TitlePerPage, customReport.ShowStaffCosts, customReport.ShowAdjustments);

				// The "WIPReport_Full" prefix keeps this output apart from the WIP summary file.
				fileDestination = this.GetFileName("WIPReport_Full");
				ReportGenerator.ExportReport(reportDataHolder, _logger, fileDestination);
			}
			catch (Exception ex)
			{
				// The empty path is what callers receive when the full report could not be built
				// or written.
				fileDestination = string.Empty;
				_logger.Debug("[Report Automation Module] Failed to generate or export report.", ex);
			}

			return fileDestination;
		}

		/// <summary>
		/// Builds the aged WIP summary, with the same deserialize-and-restore steps as the other
		/// methods and a smaller set of filters.
		/// </summary>
		private string GenerateWIPAgedSummaryReport(CustomReports customReport)
		{
			var fileDestination = string.Empty;

			var automationSettings = customReport.AutomationSettings;
			var customTable = customReport.ReportsCustomTable;

			var xSer = new XmlSerializer(typeof(CustomReports));
			var reader = new StringReader(customReport.SerializedString);
			customReport = (CustomReports)xSer.Deserialize(reader);

			customReport.ReportsCustomTable = customTable;
			customReport.AutomationSettings = automationSettings;

			var AccountManagerCommaSeparatedList = (customReport.AccountManagerIDs.Any()) ? string.Join(",", customReport.AccountManagerIDs) : string.Empty;
			var BillingManagerCommaSeparatedList = (customReport.BillingManagerIDs.Any()) ? string.Join(",", customReport.BillingManagerIDs) : string.Empty;
			// Unlike the WIP summary, the billing office filter here is built by joining
			// OfficeCompanyIDs, e.g. 2 and 6 become "2,6".
			var BillingOfficeCommaSeparatedString = (customReport.OfficeCompanyIDs.Any()) ? string.Join(",", customReport.OfficeCompanyIDs) : string.Empty;
			var ContactCommaSeparatedList = (customReport.ContactIDs.Any()) ? string.Join(",", customReport.ContactIDs) : string.Empty;
			// The same list also provides the first ID for the office name lookup, or 0 when
			// empty.
			var OfficeCompanyID = (customReport.OfficeCompanyIDs.Any()) ? customReport.OfficeCompanyIDs.FirstOrDefault() : 0;


			try
			{
				_logger.Trace("[Report Automation Module] Generating WIP aged summary report.");

				// The office count comes from OfficeIDs and is passed just before the joined
				// billing office string taken from OfficeCompanyIDs.
				var reportDataHolder = ReportGenerator.LoadWIPAgedSummaryReport(customReport.ReportingPeriodPriorDate, customReport.ReportingPeriodForwardDate, customReport.IncludeExpenses
																, customReport.SortPrimaryText, AccountManagerCommaSeparatedList, BillingManagerCommaSeparatedList, (customReport.OfficeIDs.Any()) ? customReport.OfficeIDs.Count() : 0
																, BillingOfficeCommaSeparatedString, ContactCommaSeparatedList, customReport.GroupByAccountManager, customReport.BillingGrpBillingMgr, customReport.TitlePerPage
																, ReportGenerator.GetMyCompanyName(), ReportUtility.REPORT_VERSION_STRING
																, ReportGenerator.GetMyCompanyNameByID(OfficeCompanyID)
																, customReport.AcctMgrText, customReport.CustomDescription, customReport.BillMgrText);

				// The "WIPAgedReport_Summary" prefix names the output file.
				fileDestination = this.GetFileName("WIPAgedReport_Summary");
				ReportGenerator.ExportReport(reportDataHolder, _logger, fileDestination);
			}
			catch (Exception ex)
			{
				// Clearing the path makes a failed aged report return an empty string, as in the
				// other methods.
				fileDestination = string.Empty;
				_logger.Debug("[Report Automation Module] Failed to generate or export report.", ex);
			}

			return fileDestination;
		}
	}
}
