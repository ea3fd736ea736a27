using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Text;
using UglyToad.PdfPig.Content;
using UglyToad.PdfPig.Core;
using UglyToad.PdfPig.Fonts.Standard14Fonts;
using UglyToad.PdfPig.Writer;

namespace ReportsGenerator
{
    /// <summary>
    /// Lays a report out on US Letter pages (heading, column titles, lines, page footer) and
    /// returns the PDF file's bytes.
    /// </summary>
    internal class PdfReportWriter
    {
        private const double Margin = 36;
        private const double FontSize = 9;
        private const double LineHeight = 12;

        private readonly ReportDataHolder report;
        private readonly PdfDocumentBuilder builder = new PdfDocumentBuilder();
        private readonly PdfDocumentBuilder.AddedFont regular;
        private readonly PdfDocumentBuilder.AddedFont bold;
        private readonly Dictionary<char, bool> drawable = new Dictionary<char, bool>();
        private readonly List<PdfPageBuilder> pages = new List<PdfPageBuilder>();
        private PdfPageBuilder page;
        private double y;
        // Lines other than group headings on the current page: a page of headings alone is not left behind.
        private int linesOnPage;

        private PdfReportWriter(ReportDataHolder report)
        {
            this.report = report;
            regular = builder.AddStandard14Font(Standard14Font.Helvetica);
            bold = builder.AddStandard14Font(Standard14Font.HelveticaBold);
        }

        public static byte[] Write(ReportDataHolder report)
        {
            return new PdfReportWriter(report).Build();
        }

        private double Width => PageWidth - 2 * Margin;
        private double PageWidth => page.PageSize.Width;

        private byte[] Build()
        {
            NewPage();
            foreach (var line in report.Lines)
            {
                if (line.NewPage && linesOnPage > 0)
                {
                    NewPage();
                }
                if (y - LineHeight < Margin + 2 * LineHeight)
                {
                    NewPage();
                }
                WriteLine(line);
                if (line.Kind != ReportLineKind.Group)
                {
                    linesOnPage++;
                }
            }
            if (report.Lines.Count == 0)
            {
                Text("No records for the selected period and criteria.", Margin, regular);
            }

            // Footer: the version text and "Page n of m" on every page.
            for (int i = 0; i < pages.Count; i++)
            {
                page = pages[i];
                var footerY = Margin;
                foreach (var versionLine in Enumerable.Reverse((report.VersionText ?? "").Split(new[] { "\r\n", "\n" }, StringSplitOptions.None)))
                {
                    Text(versionLine, Margin, regular, footerY, 7);
                    footerY += 9;
                }
                var pageText = $"Page {i + 1} of {pages.Count}";
                Text(pageText, PageWidth - Margin - Measure(pageText, regular, 7), regular, Margin, 7);
            }
            return builder.Build();
        }

        private double Top() => page.PageSize.Height - Margin;

        private void NewPage()
        {
            page = builder.AddPage(PageSize.Letter);
            pages.Add(page);
            linesOnPage = 0;
            y = Top();
            if (pages.Count == 1 || report.TitlePerPage)
            {
                Heading();
            }
            ColumnTitles();
        }

        private void Heading()
        {
            Centered(report.CompanyName, bold, 12);
            if (!string.IsNullOrEmpty(report.OfficeName) && report.OfficeName != report.CompanyName)
            {
                Centered(report.OfficeName, regular, 10);
            }
            Centered(report.Title, bold, 14);
            Centered(report.Period, regular, 10);
            if (!string.IsNullOrEmpty(report.Description))
            {
                Centered(report.Description, regular, 10);
            }
            foreach (var criterion in report.Criteria)
            {
                Text(criterion, Margin, regular);
                y -= LineHeight;
            }
            y -= LineHeight / 2;
        }

        private void Centered(string text, PdfDocumentBuilder.AddedFont font, double size)
        {
            if (string.IsNullOrEmpty(text))
            {
                return;
            }
            Text(text, (PageWidth - Measure(text, font, size)) / 2, font, y - size, size);
            y -= size + 4;
        }

        private void ColumnTitles()
        {
            WriteCells(report.Columns.Select(column => column.Header).ToArray(), bold);
            y -= 3;
            page.DrawLine(new PdfPoint(Margin, y), new PdfPoint(Margin + Width, y), 0.75);
            y -= 3;
        }

        private void WriteLine(ReportLine line)
        {
            switch (line.Kind)
            {
                case ReportLineKind.Group:
                    y -= LineHeight / 2;
                    Text(line.Cells.FirstOrDefault(), Margin, bold);
                    y -= LineHeight;
                    break;
                case ReportLineKind.Note:
                    Text(line.Cells.FirstOrDefault(), Margin + 18, regular, y - FontSize, FontSize - 1);
                    y -= LineHeight;
                    break;
                case ReportLineKind.Subtotal:
                case ReportLineKind.Total:
                    page.DrawLine(new PdfPoint(Margin, y), new PdfPoint(Margin + Width, y), line.Kind == ReportLineKind.Total ? 1 : 0.5);
                    y -= 2;
                    WriteCells(line.Cells, bold);
                    y -= line.Kind == ReportLineKind.Total ? LineHeight / 2 : 0;
                    break;
                default:
                    WriteCells(line.Cells, regular);
                    break;
            }
        }

        private void WriteCells(string[] cells, PdfDocumentBuilder.AddedFont font)
        {
            double x = Margin;
            double totalWidth = report.Columns.Sum(column => column.Width);
            for (int i = 0; i < report.Columns.Count; i++)
            {
                var column = report.Columns[i];
                var cellWidth = Width * column.Width / totalWidth;
                var text = Fit(i < cells.Length ? cells[i] : "", font, cellWidth - 4);
                var left = column.Numeric ? x + cellWidth - 2 - Measure(text, font, FontSize) : x + 2;
                Text(text, left, font);
                x += cellWidth;
            }
            y -= LineHeight;
        }

        /// <summary>Cuts the text to what fits in the width.</summary>
        private string Fit(string text, PdfDocumentBuilder.AddedFont font, double width)
        {
            text = Printable(text ?? "");
            while (text.Length > 0 && Measure(text, font, FontSize) > width)
            {
                text = text.Substring(0, text.Length - 1);
            }
            return text;
        }

        private void Text(string text, double x, PdfDocumentBuilder.AddedFont font)
        {
            Text(text, x, font, y - FontSize, FontSize);
        }

        private void Text(string text, double x, PdfDocumentBuilder.AddedFont font, double baseline, double size)
        {
            text = Printable(text);
            if (text.Length > 0)
            {
                page.AddText(text, size, new PdfPoint(x, baseline), font);
            }
        }

        private double Measure(string text, PdfDocumentBuilder.AddedFont font, double size)
        {
            text = Printable(text);
            if (text.Length == 0)
            {
                return 0;
            }
            var letters = page.MeasureText(text, size, new PdfPoint(0, 0), font);
            return letters.Last().EndBaseLine.X - letters.First().StartBaseLine.X;
        }

        /// <summary>
        /// The standard PDF fonts hold only part of Unicode: a letter they lack is written as its
        /// compatibility form (the trademark sign as "TM") or, failing that, as '?'.
        /// </summary>
        private string Printable(string text)
        {
            var printable = new StringBuilder();
            foreach (var letter in text ?? "")
            {
                if (CanDraw(letter))
                {
                    printable.Append(letter);
                    continue;
                }
                foreach (var part in letter.ToString().Normalize(NormalizationForm.FormKD))
                {
                    if (CharUnicodeInfo.GetUnicodeCategory(part) != UnicodeCategory.NonSpacingMark)
                    {
                        printable.Append(CanDraw(part) ? part : '?');
                    }
                }
            }
            return printable.ToString();
        }

        private bool CanDraw(char letter)
        {
            if (char.IsControl(letter))
            {
                return false;
            }
            if (!drawable.TryGetValue(letter, out var canDraw))
            {
                try
                {
                    page.MeasureText(letter.ToString(), FontSize, new PdfPoint(0, 0), bold);
                    page.MeasureText(letter.ToString(), FontSize, new PdfPoint(0, 0), regular);
                    canDraw = true;
                }
                catch (InvalidOperationException)
                {
                    canDraw = false;
                }
                drawable[letter] = canDraw;
            }
            return canDraw;
        }
    }
}
