using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using Common.Logging;
using LinqLayer;

namespace ReportsGenerator
{
    /// <summary>
    /// The saved A/R and WIP reports: each Load* method reads the report's data for the period and
    /// selections given and lays it out as a ReportDataHolder, which ExportReport writes as a PDF.
    /// An empty ID list (or a count of 0) selects everything.
    /// </summary>
    public static partial class ReportGenerator
    {
        #region A/R realization

        public static ReportDataHolder LoadARRealizationSummary(DateTime periodStart, DateTime periodEnd, string sortPrimaryText, string billMgrText, string acctMgrText,
                                                                int accountManagerCount, string accountManagerIDs, int billingManagerCount, string billingManagerIDs,
                                                                int contactCount, string contactIDs, int officeCount, string officeIDs, bool groupByAccountManager,
                                                                string myCompanyName, string versionText, string officeCompanyName, bool titlePerPage,
                                                                bool oneAcctMgrPerPage, string customDescription)
        {
            var report = NewReport("A/R Realization Summary", periodStart, periodEnd, myCompanyName, officeCount, officeCompanyName, versionText, customDescription, titlePerPage,
                                   ("Sort", sortPrimaryText), ("Account Manager", acctMgrText), ("Billing Manager", billMgrText));
            return LoadARRealization(report, false, periodStart, periodEnd, accountManagerCount, accountManagerIDs, billingManagerCount, billingManagerIDs,
                                     contactCount, contactIDs, officeCount, officeIDs, groupByAccountManager, oneAcctMgrPerPage);
        }

        /// <summary>
        /// The summary with each invoice of the period listed under its client.
        /// </summary>
        public static ReportDataHolder LoadARRealizationPartial(DateTime periodStart, DateTime periodEnd, string sortPrimaryText, string billMgrText, string acctMgrText,
                                                                int accountManagerCount, string accountManagerIDs, int billingManagerCount, string billingManagerIDs,
                                                                int contactCount, string contactIDs, int officeCount, string officeIDs, bool groupByAccountManager,
                                                                string myCompanyName, string versionText, string officeCompanyName, bool titlePerPage,
                                                                bool oneAcctMgrPerPage, string customDescription)
        {
            var report = NewReport("A/R Realization Partial", periodStart, periodEnd, myCompanyName, officeCount, officeCompanyName, versionText, customDescription, titlePerPage,
                                   ("Sort", sortPrimaryText), ("Account Manager", acctMgrText), ("Billing Manager", billMgrText));
            return LoadARRealization(report, true, periodStart, periodEnd, accountManagerCount, accountManagerIDs, billingManagerCount, billingManagerIDs,
                                     contactCount, contactIDs, officeCount, officeIDs, groupByAccountManager, oneAcctMgrPerPage);
        }

        private class InvoiceLine
        {
            public tblContact Client;
            public tblInvoice Invoice;
            public double Billed;
            public double Collected;
        }

        /// <summary>
        /// Invoices dated in the period against what has been paid on them: billed, collected,
        /// outstanding and collected as a share of billed.
        /// </summary>
        private static ReportDataHolder LoadARRealization(ReportDataHolder report, bool listInvoices, DateTime periodStart, DateTime periodEnd,
                                                          int accountManagerCount, string accountManagerIDs, int billingManagerCount, string billingManagerIDs,
                                                          int contactCount, string contactIDs, int officeCount, string officeIDs,
                                                          bool groupByAccountManager, bool oneAcctMgrPerPage)
        {
            report.Columns.Add(new ReportColumn { Header = listInvoices ? "Client / Invoice" : "Client", Width = 4 });
            if (listInvoices)
            {
                report.Columns.Add(new ReportColumn { Header = "Date", Width = 1.5 });
            }
            report.Columns.Add(new ReportColumn { Header = "Billed", Width = 1.5, Numeric = true });
            report.Columns.Add(new ReportColumn { Header = "Collected", Width = 1.5, Numeric = true });
            report.Columns.Add(new ReportColumn { Header = "Outstanding", Width = 1.5, Numeric = true });
            report.Columns.Add(new ReportColumn { Header = "Realization", Width = 1.2, Numeric = true });

            var filter = new ClientFilter
            {
                AccountManagers = IDs(accountManagerCount, accountManagerIDs),
                BillingManagers = IDs(billingManagerCount, billingManagerIDs),
                Contacts = IDs(contactCount, contactIDs),
                Offices = IDs(officeCount, officeIDs),
            };

            List<InvoiceLine> lines;
            using (var db = NewDataContext())
            {
                var start = periodStart.Date;
                var end = periodEnd.Date.AddDays(1);
                var invoices = db.tblInvoices.Where(x => x.fldInvoiceDate >= start && x.fldInvoiceDate < end).ToList();
                var clients = Clients(db, invoices.Select(x => x.fldInvoiceContactID ?? 0), filter);
                var invoiceIDs = invoices.Select(x => (int?)x.fldInvoiceID).ToList();
                var collected = db.tblPaymentInvoices.Where(x => invoiceIDs.Contains(x.fldPIInvoiceID)).ToList()
                                  .GroupBy(x => x.fldPIInvoiceID.Value).ToDictionary(x => x.Key, x => x.Sum(y => y.fldPIAmount ?? 0));
                lines = invoices.Where(x => clients.ContainsKey(x.fldInvoiceContactID ?? 0))
                                .Select(x => new InvoiceLine
                                {
                                    Client = clients[x.fldInvoiceContactID.Value],
                                    Invoice = x,
                                    Billed = x.fldInvoiceAmount ?? 0,
                                    Collected = collected.TryGetValue(x.fldInvoiceID, out var paid) ? paid : 0,
                                }).ToList();
            }

            foreach (var manager in GroupsOf(lines, x => groupByAccountManager ? Utility.GetStaffFullName(x.Client.fldAssignedEmpID ?? 0) : null))
            {
                if (groupByAccountManager)
                {
                    report.Add(ReportLineKind.Group, "Account Manager: " + Named(manager.Key)).NewPage = oneAcctMgrPerPage;
                }
                foreach (var client in manager.GroupBy(x => x.Client).OrderBy(x => x.Key.fldCompanyName))
                {
                    if (listInvoices)
                    {
                        report.Add(ReportLineKind.Group, client.Key.fldCompanyName);
                        foreach (var line in client.OrderBy(x => x.Invoice.fldInvoiceDate))
                        {
                            report.Add(ReportLineKind.Detail, RealizationCells("Invoice " + line.Invoice.fldInvoiceNumber, line.Invoice.fldInvoiceDate?.ToShortDateString(), new[] { line }));
                        }
                        report.Add(ReportLineKind.Subtotal, RealizationCells("Total " + client.Key.fldCompanyName, "", client));
                    }
                    else
                    {
                        report.Add(ReportLineKind.Detail, RealizationCells(client.Key.fldCompanyName, null, client));
                    }
                }
                if (groupByAccountManager)
                {
                    report.Add(ReportLineKind.Subtotal, RealizationCells("Total " + Named(manager.Key), listInvoices ? "" : null, manager));
                }
            }
            report.Add(ReportLineKind.Total, RealizationCells("Report Total", listInvoices ? "" : null, lines));
            return report;
        }

        private static string[] RealizationCells(string label, string date, IEnumerable<InvoiceLine> lines)
        {
            double billed = lines.Sum(x => x.Billed), collected = lines.Sum(x => x.Collected);
            var cells = new List<string> { label };
            if (date != null)
            {
                cells.Add(date);
            }
            cells.Add(Money(billed));
            cells.Add(Money(collected));
            cells.Add(Money(billed - collected));
            cells.Add(billed == 0 ? "" : (collected / billed).ToString("P1"));
            return cells.ToArray();
        }

        #endregion

        #region WIP

        /// <summary>
        /// Unbilled work of the period, one line a client (grouped by contact) or a staff member.
        /// </summary>
        public static ReportDataHolder LoadWIPSummaryReport(string accountManagerIDs, string billingManagerIDs, string workCodeIDs, string departmentIDs, string staffIDs,
                                                            string billingOfficeIDs, string projectTypeIDs, string contactIDs, bool groupByContact,
                                                            DateTime periodStart, DateTime periodEnd, string myCompanyName, string versionText, int officeCount,
                                                            string officeCompanyName, string acctMgrText, string billMgrText, string companyText, string departmentText,
                                                            string staffText, string workCodeText, bool includeExpenses, string customDescription, bool titlePerPage)
        {
            var report = NewReport("WIP Summary", periodStart, periodEnd, myCompanyName, officeCount, officeCompanyName, versionText, customDescription, titlePerPage,
                                   ("Account Manager", acctMgrText), ("Billing Manager", billMgrText), ("Company", companyText), ("Department", departmentText),
                                   ("Staff", staffText), ("Work Code", workCodeText));
            var work = LoadWork(periodStart, periodEnd, includeExpenses, new ClientFilter
            {
                AccountManagers = IDs(accountManagerIDs),
                BillingManagers = IDs(billingManagerIDs),
                Offices = IDs(billingOfficeIDs),
                Contacts = IDs(contactIDs),
            }, IDs(workCodeIDs), IDs(departmentIDs), IDs(staffIDs), IDs(projectTypeIDs));

            report.Columns.Add(new ReportColumn { Header = groupByContact ? "Client" : "Staff", Width = 4 });
            AddWorkColumns(report, includeExpenses);
            foreach (var line in work.GroupBy(x => groupByContact ? x.Client.fldCompanyName : x.Staff).OrderBy(x => x.Key))
            {
                report.Add(ReportLineKind.Detail, WorkCells(includeExpenses, line, line.Key));
            }
            report.Add(ReportLineKind.Total, WorkCells(includeExpenses, work, "Report Total"));
            return report;
        }

        /// <summary>
        /// Every unbilled time card of the period, grouped as chosen (account manager, client, project,
        /// work code group), with subtotals, notes and a summary by staff member.
        /// </summary>
        public static ReportDataHolder LoadWIPFullReport(DateTime periodStart, DateTime periodEnd, string sortPrimaryText, string accountManagerIDs, string billingManagerIDs,
                                                         string billingOfficeIDs, string projectTypeIDs, string staffIDs, string workCodeIDs, int billingStatusID,
                                                         string billingStatusSelectedValue, string departmentIDs, string billingEntityTypeIDs, string contactIDs,
                                                         bool groupByContact, bool groupByAccountManager, int subGroupOrder, bool groupWorkCodeGroup, bool groupProject,
                                                         string sortSecondaryText, bool showSummaries, string myCompanyName, string versionText, int officeCount,
                                                         string officeCompanyName, bool oneAcctMgrPerPage, bool showBillingHistory, bool suppressSubTotals,
                                                         string customDescription, string acctMgrText, string billMgrText, string companyText, string departmentText,
                                                         string staffText, string workCodeText, bool oneContactPerPage, bool showSortSubtotals, bool showExpMil,
                                                         bool showFullAging, bool includeExpenses, bool showWriteUpHistory, bool projShowNotes, bool titlePerPage,
                                                         bool showStaffCosts, bool showAdjustments)
        {
            var report = NewReport("WIP Full", periodStart, periodEnd, myCompanyName, officeCount, officeCompanyName, versionText, customDescription, titlePerPage,
                                   ("Sort", string.Join(", ", new[] { sortPrimaryText, sortSecondaryText }.Where(x => !string.IsNullOrEmpty(x)))),
                                   ("Account Manager", acctMgrText), ("Billing Manager", billMgrText), ("Company", companyText), ("Department", departmentText),
                                   ("Staff", staffText), ("Work Code", workCodeText), ("Billing Status", billingStatusSelectedValue));
            var work = LoadWork(periodStart, periodEnd, includeExpenses, new ClientFilter
            {
                AccountManagers = IDs(accountManagerIDs),
                BillingManagers = IDs(billingManagerIDs),
                Offices = IDs(billingOfficeIDs),
                Contacts = IDs(contactIDs),
                EntityTypes = IDs(billingEntityTypeIDs),
            }, IDs(workCodeIDs), IDs(departmentIDs), IDs(staffIDs), IDs(projectTypeIDs));

            report.Columns.Add(new ReportColumn { Header = "Date", Width = 1.2 });
            report.Columns.Add(new ReportColumn { Header = "Staff", Width = 2 });
            report.Columns.Add(new ReportColumn { Header = groupByContact ? "Work Code" : "Client / Work Code", Width = 2.6 });
            if (showExpMil)
            {
                report.Columns.Add(new ReportColumn { Header = "E/M", Width = 0.6 });
            }
            AddWorkColumns(report, includeExpenses);
            if (showStaffCosts)
            {
                report.Columns.Add(new ReportColumn { Header = "Staff Cost", Width = 1.3, Numeric = true });
            }

            // The group levels, outermost first: a null key leaves a level out.
            var levels = new List<(Func<WorkLine, string> key, string label, bool newPage)>
            {
                (x => groupByAccountManager ? Utility.GetStaffFullName(x.Client.fldAssignedEmpID ?? 0) : null, "Account Manager: ", oneAcctMgrPerPage),
                (x => groupByContact ? x.Client.fldCompanyName : null, "", oneContactPerPage),
                (x => groupProject ? Utility.GetProjectDescription(x.Card.fldTimeCardProjectID ?? 0) : null, "Project: ", false),
                (x => groupWorkCodeGroup ? Utility.GetWorkCodeGroupDescription(Utility.GetWorkCodeGroup(x.Card.fldTimeCardWorkCodeID ?? 0)) : null, "Work Code Group: ", false),
            };
            WriteWorkGroups(report, work, levels, 0, groupByContact, showExpMil, includeExpenses, showStaffCosts, projShowNotes, suppressSubTotals);
            report.Add(ReportLineKind.Total, FullCells("Report Total", work, showExpMil, includeExpenses, showStaffCosts));

            if (showSummaries)
            {
                report.Add(ReportLineKind.Group, "Summary by Staff").NewPage = true;
                foreach (var staff in work.GroupBy(x => x.Staff).OrderBy(x => x.Key))
                {
                    report.Add(ReportLineKind.Detail, FullCells(staff.Key, staff, showExpMil, includeExpenses, showStaffCosts));
                }
            }
            return report;
        }

        private static void WriteWorkGroups(ReportDataHolder report, IEnumerable<WorkLine> work, List<(Func<WorkLine, string> key, string label, bool newPage)> levels, int level,
                                            bool groupByContact, bool showExpMil, bool includeExpenses, bool showStaffCosts, bool projShowNotes, bool suppressSubTotals)
        {
            if (level == levels.Count)
            {
                foreach (var line in work.OrderBy(x => x.Card.fldTimeCardDate))
                {
                    var label = groupByContact ? line.WorkCode : line.Client.fldCompanyName + " / " + line.WorkCode;
                    var cells = FullCells(label, new[] { line }, showExpMil, includeExpenses, showStaffCosts);
                    cells[0] = line.Card.fldTimeCardDate?.ToShortDateString();
                    cells[1] = line.Staff;
                    if (showExpMil)
                    {
                        cells[3] = line.ExpenseOrMileage;
                    }
                    report.Add(ReportLineKind.Detail, cells);
                    if (projShowNotes && !string.IsNullOrWhiteSpace(line.Card.fldTimeCardNote))
                    {
                        report.Add(ReportLineKind.Note, line.Card.fldTimeCardNote);
                    }
                }
                return;
            }
            foreach (var group in GroupsOf(work, levels[level].key))
            {
                if (group.Key != null)
                {
                    report.Add(ReportLineKind.Group, levels[level].label + Named(group.Key)).NewPage = levels[level].newPage;
                }
                WriteWorkGroups(report, group, levels, level + 1, groupByContact, showExpMil, includeExpenses, showStaffCosts, projShowNotes, suppressSubTotals);
                if (group.Key != null && !suppressSubTotals)
                {
                    report.Add(ReportLineKind.Subtotal, FullCells("Total " + Named(group.Key), group, showExpMil, includeExpenses, showStaffCosts));
                }
            }
        }

        /// <summary>Date, staff, label, [E/M], hours, time, [expenses], total, [staff cost]: the first two and E/M left empty.</summary>
        private static string[] FullCells(string label, IEnumerable<WorkLine> work, bool showExpMil, bool includeExpenses, bool showStaffCosts)
        {
            var lines = work.ToList();
            var cells = new List<string> { "", "", label };
            if (showExpMil)
            {
                cells.Add("");
            }
            cells.AddRange(WorkCells(includeExpenses, lines, null).Skip(1));
            if (showStaffCosts)
            {
                cells.Add(Money(lines.Sum(x => x.StaffCost)));
            }
            return cells.ToArray();
        }

        /// <summary>
        /// Unbilled work by client aged from the end of the period: up to 30 days, 31-60, 61-90 and
        /// over 90, grouped by account or billing manager.
        /// </summary>
        public static ReportDataHolder LoadWIPAgedSummaryReport(DateTime periodStart, DateTime periodEnd, bool includeExpenses, string sortPrimaryText,
                                                                string accountManagerIDs, string billingManagerIDs, int officeCount, string billingOfficeIDs,
                                                                string contactIDs, bool groupByAccountManager, bool groupByBillingManager, bool titlePerPage,
                                                                string myCompanyName, string versionText, string officeCompanyName, string acctMgrText,
                                                                string customDescription, string billMgrText)
        {
            var report = NewReport("WIP Aged Summary", periodStart, periodEnd, myCompanyName, officeCount, officeCompanyName, versionText, customDescription, titlePerPage,
                                   ("Sort", sortPrimaryText), ("Account Manager", acctMgrText), ("Billing Manager", billMgrText));
            var work = LoadWork(periodStart, periodEnd, includeExpenses, new ClientFilter
            {
                AccountManagers = IDs(accountManagerIDs),
                BillingManagers = IDs(billingManagerIDs),
                Offices = IDs(billingOfficeIDs),
                Contacts = IDs(contactIDs),
            }, null, null, null, null);

            report.Columns.Add(new ReportColumn { Header = "Client", Width = 4 });
            foreach (var bucket in new[] { "0-30", "31-60", "61-90", "Over 90", "Total" })
            {
                report.Columns.Add(new ReportColumn { Header = bucket, Width = 1.4, Numeric = true });
            }

            Func<WorkLine, string> manager = x => groupByAccountManager ? "Account Manager: " + Named(Utility.GetStaffFullName(x.Client.fldAssignedEmpID ?? 0))
                                                : groupByBillingManager ? "Billing Manager: " + Named(Utility.GetStaffFullName(x.Client.fldBillingManagerID ?? 0))
                                                : null;
            foreach (var group in GroupsOf(work, manager))
            {
                if (group.Key != null)
                {
                    report.Add(ReportLineKind.Group, group.Key);
                }
                foreach (var client in group.GroupBy(x => x.Client.fldCompanyName).OrderBy(x => x.Key))
                {
                    report.Add(ReportLineKind.Detail, AgedCells(client.Key, client, periodEnd));
                }
                if (group.Key != null)
                {
                    report.Add(ReportLineKind.Subtotal, AgedCells("Total", group, periodEnd));
                }
            }
            report.Add(ReportLineKind.Total, AgedCells("Report Total", work, periodEnd));
            return report;
        }

        private static string[] AgedCells(string label, IEnumerable<WorkLine> work, DateTime periodEnd)
        {
            var buckets = new double[4];
            foreach (var line in work)
            {
                var age = (periodEnd.Date - line.Card.fldTimeCardDate.Value.Date).Days;
                buckets[age <= 30 ? 0 : age <= 60 ? 1 : age <= 90 ? 2 : 3] += line.Total;
            }
            return new[] { label }.Concat(buckets.Select(Money)).Concat(new[] { Money(buckets.Sum()) }).ToArray();
        }

        private class WorkLine
        {
            public tblTimeCard Card;
            public tblContact Client;
            public string Staff;
            public string WorkCode;
            public string ExpenseOrMileage;
            public double Hours;
            public double TimeAmount;
            public double ExpenseAmount;
            public double StaffCost;
            public double Total => TimeAmount + ExpenseAmount;
        }

        /// <summary>
        /// The billable time cards of the period not yet on an invoice, of the clients and with the
        /// work codes, departments, staff and project types selected. Amounts are LinqLayer's own
        /// (TimeCard); expenses and mileage count only when included.
        /// </summary>
        private static List<WorkLine> LoadWork(DateTime periodStart, DateTime periodEnd, bool includeExpenses, ClientFilter filter,
                                               HashSet<int> workCodes, HashSet<int> departments, HashSet<int> staff, HashSet<int> projectTypes)
        {
            using (var db = NewDataContext())
            {
                var start = periodStart.Date;
                var end = periodEnd.Date.AddDays(1);
                var cards = db.tblTimeCards.Where(x => x.fldTimeCardDate >= start && x.fldTimeCardDate < end && x.fldTimeCardBillable == true
                                                       && (x.fldTimeCardInvoiceID == null || x.fldTimeCardInvoiceID == 0)).ToList();
                if (departments != null)
                {
                    var departmentIDs = departments.Select(x => (int?)x).ToList();
                    var departmentWorkCodes = db.tblWorkCodeDeptRelationships.Where(x => departmentIDs.Contains(x.fldWorkCodeDeptID)).Select(x => x.fldWorkCodeID ?? 0).ToList();
                    cards = cards.Where(x => departmentWorkCodes.Contains(x.fldTimeCardWorkCodeID ?? 0)).ToList();
                }
                if (projectTypes != null)
                {
                    var types = projectTypes.Select(x => (int?)x).ToList();
                    var projects = db.tblProjects.Where(x => types.Contains(x.fldProjectType)).Select(x => x.fldProjectID).ToList();
                    cards = cards.Where(x => projects.Contains(x.fldTimeCardProjectID ?? 0)).ToList();
                }
                cards = cards.Where(x => (workCodes == null || workCodes.Contains(x.fldTimeCardWorkCodeID ?? 0))
                                         && (staff == null || staff.Contains(x.fldTimeCardEmployeeID ?? 0))).ToList();
                var clients = Clients(db, cards.Select(x => x.fldTimeCardContactID ?? 0), filter);

                return cards.Where(x => clients.ContainsKey(x.fldTimeCardContactID ?? 0)).Select(x =>
                {
                    var card = new TimeCard(x);
                    return new WorkLine
                    {
                        Card = x,
                        Client = clients[x.fldTimeCardContactID.Value],
                        Staff = Utility.GetStaffFullName(x.fldTimeCardEmployeeID ?? 0),
                        WorkCode = Utility.GetWorkCodeDescription(x.fldTimeCardWorkCodeID ?? 0),
                        ExpenseOrMileage = card.ExpenseOrMileage,
                        Hours = card.BillableTime,
                        TimeAmount = card.BillableAmountPlusOverRide,
                        ExpenseAmount = includeExpenses && (card.Expense || card.Mileage) ? card.ExpenseMileageAmount : 0,
                        StaffCost = card.StaffCost,
                    };
                }).ToList();
            }
        }

        private static void AddWorkColumns(ReportDataHolder report, bool includeExpenses)
        {
            report.Columns.Add(new ReportColumn { Header = "Hours", Width = 1, Numeric = true });
            report.Columns.Add(new ReportColumn { Header = "Time", Width = 1.4, Numeric = true });
            if (includeExpenses)
            {
                report.Columns.Add(new ReportColumn { Header = "Expenses", Width = 1.4, Numeric = true });
            }
            report.Columns.Add(new ReportColumn { Header = "Total", Width = 1.4, Numeric = true });
        }

        private static string[] WorkCells(bool includeExpenses, IEnumerable<WorkLine> work, string label)
        {
            var lines = work.ToList();
            var cells = new List<string> { label, lines.Sum(x => x.Hours).ToString("N2"), Money(lines.Sum(x => x.TimeAmount)) };
            if (includeExpenses)
            {
                cells.Add(Money(lines.Sum(x => x.ExpenseAmount)));
            }
            cells.Add(Money(lines.Sum(x => x.Total)));
            return cells.ToArray();
        }

        #endregion

        #region Common

        /// <summary>The clients a report may show; a null set selects all.</summary>
        private class ClientFilter
        {
            public HashSet<int> AccountManagers;
            public HashSet<int> BillingManagers;
            public HashSet<int> Contacts;
            public HashSet<int> Offices;
            public HashSet<int> EntityTypes;

            public bool Takes(tblContact client)
            {
                return (AccountManagers == null || AccountManagers.Contains(client.fldAssignedEmpID ?? 0))
                    && (BillingManagers == null || BillingManagers.Contains(client.fldBillingManagerID ?? 0))
                    && (Contacts == null || Contacts.Contains(client.fldContactID))
                    && (Offices == null || Offices.Contains(client.fldCompanyID ?? 0))
                    && (EntityTypes == null || EntityTypes.Contains(client.fldEntityTypeID ?? 0));
            }
        }

        /// <summary>The contacts with these IDs that the filter takes, by ID.</summary>
        private static Dictionary<int, tblContact> Clients(PelriNorDataContext db, IEnumerable<int> contactIDs, ClientFilter filter)
        {
            var ids = contactIDs.Distinct().ToList();
            return db.tblContacts.Where(x => ids.Contains(x.fldContactID)).ToList().Where(filter.Takes).ToDictionary(x => x.fldContactID);
        }

        private static PelriNorDataContext NewDataContext()
        {
            return new PelriNorDataContext(Utility.GetSQLConnectionString(120));
        }

        /// <summary>"3,7,12" as a set; null (everything) when empty.</summary>
        private static HashSet<int> IDs(string commaSeparatedIDs)
        {
            var ids = (commaSeparatedIDs ?? "").Split(new[] { ',' }, StringSplitOptions.RemoveEmptyEntries).Select(x => int.Parse(x.Trim())).ToList();
            return ids.Any() ? new HashSet<int>(ids) : null;
        }

        private static HashSet<int> IDs(int count, string commaSeparatedIDs)
        {
            return count == 0 ? null : IDs(commaSeparatedIDs);
        }

        /// <summary>Groups in name order; one group with a null key when key gives null.</summary>
        private static IEnumerable<IGrouping<string, T>> GroupsOf<T>(IEnumerable<T> items, Func<T, string> key)
        {
            return items.GroupBy(key).OrderBy(x => x.Key);
        }

        private static string Named(string name) => string.IsNullOrEmpty(name) ? "(None)" : name;

        private static string Money(double amount) => amount.ToString("N2");

        private static ReportDataHolder NewReport(string title, DateTime periodStart, DateTime periodEnd, string myCompanyName, int officeCount, string officeCompanyName,
                                                  string versionText, string customDescription, bool titlePerPage, params (string name, string text)[] criteria)
        {
            var report = new ReportDataHolder
            {
                Title = title,
                CompanyName = myCompanyName,
                OfficeName = officeCount > 0 ? officeCompanyName : null,
                Period = $"{periodStart.ToShortDateString()} - {periodEnd.ToShortDateString()}",
                Description = customDescription,
                VersionText = versionText,
                TitlePerPage = titlePerPage,
            };
            report.Criteria.AddRange(criteria.Where(x => !string.IsNullOrEmpty(x.text)).Select(x => $"{x.name}: {x.text}"));
            return report;
        }

        /// <summary>The main company's name (company 0).</summary>
        public static string GetMyCompanyName()
        {
            return GetMyCompanyNameByID(0);
        }

        /// <summary>The name of the company (office) with this ID; "" when there is none.</summary>
        public static string GetMyCompanyNameByID(int companyID)
        {
            return MyCompany.get_Cache(companyID).MyCompany1?.CompanyName ?? string.Empty;
        }

        /// <summary>
        /// Writes the report as a PDF file at fileDestination (its folder is created); throws when
        /// it cannot.
        /// </summary>
        public static void ExportReport(ReportDataHolder reportDataHolder, ILog logger, string fileDestination)
        {
            Directory.CreateDirectory(Path.GetDirectoryName(fileDestination));
            File.WriteAllBytes(fileDestination, PdfReportWriter.Write(reportDataHolder));
            logger.Trace($"[Reports Generator] {reportDataHolder.Title} exported to {fileDestination}.");
        }

        #endregion
    }
}
