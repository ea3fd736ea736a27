using System.Collections.Generic;

namespace ReportsGenerator
{
    /// <summary>
    /// A report ready to export: the heading, the columns and the lines in print order.
    /// </summary>
    public class ReportDataHolder
    {
        public string Title { get; set; }
        public string CompanyName { get; set; }
        public string OfficeName { get; set; }
        public string Period { get; set; }
        public string Description { get; set; }
        public string VersionText { get; set; }
        /// <summary>The report's selections as the user named them (e.g. "Account Manager: All").</summary>
        public List<string> Criteria { get; } = new List<string>();
        /// <summary>The heading is printed on every page, not only the first.</summary>
        public bool TitlePerPage { get; set; }
        public List<ReportColumn> Columns { get; } = new List<ReportColumn>();
        public List<ReportLine> Lines { get; } = new List<ReportLine>();

        public ReportLine Add(ReportLineKind kind, params string[] cells)
        {
            var line = new ReportLine { Kind = kind, Cells = cells };
            Lines.Add(line);
            return line;
        }
    }

    public class ReportColumn
    {
        public string Header { get; set; }
        /// <summary>Share of the page width.</summary>
        public double Width { get; set; }
        public bool Numeric { get; set; }
    }

    public enum ReportLineKind
    {
        /// <summary>A group's heading: its first cell across the page.</summary>
        Group,
        Detail,
        /// <summary>A group's totals, under a rule.</summary>
        Subtotal,
        /// <summary>The report's totals, under a rule.</summary>
        Total,
        /// <summary>Free text under the line before it (a time card's note).</summary>
        Note,
    }

    public class ReportLine
    {
        public ReportLineKind Kind { get; set; }
        public string[] Cells { get; set; }
        /// <summary>The line starts a new page.</summary>
        public bool NewPage { get; set; }
    }
}
