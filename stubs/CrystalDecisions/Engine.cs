// A stand-in for CrystalDecisions.CrystalReports.Engine of the Crystal Reports runtime. There is no
// .rpt layout here: a report is its summary, its formula values and the rows given to SetDataSource,
// and exporting or printing writes them out as a plain table.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Drawing.Printing;
using System.IO;
using System.Reflection;
using CrystalDecisions.Shared;

namespace CrystalDecisions.CrystalReports.Engine
{
    public class ReportDocument : Component
    {
        private object mDataSource;
        private readonly DataDefinition mDataDefinition = new DataDefinition();
        private readonly SummaryInfo mSummaryInfo = new SummaryInfo();
        private readonly PrintOptions mPrintOptions = new PrintOptions();
        private readonly ReportDefinition mReportDefinition = new ReportDefinition();
        private readonly ExportOptions mExportOptions = new ExportOptions();

        public DataDefinition DataDefinition { get { return mDataDefinition; } }
        public SummaryInfo SummaryInfo { get { return mSummaryInfo; } }
        public PrintOptions PrintOptions { get { return mPrintOptions; } }
        public ReportDefinition ReportDefinition { get { return mReportDefinition; } }
        public ExportOptions ExportOptions { get { return mExportOptions; } }

        // The source is kept by reference and read when the report is exported or printed.
        public void SetDataSource(object dataSource)
        {
            mDataSource = dataSource;
        }

        public void ExportToDisk(ExportFormatType formatType, string fileName)
        {
            File.WriteAllBytes(fileName, ReportWriter.Render(formatType, Lines()));
        }

        public void ExportToHttpResponse(ExportFormatType formatType, System.Web.HttpResponse response, bool asAttachment, string attachmentName)
        {
            byte[] data = ReportWriter.Render(formatType, Lines());
            response.Clear();
            response.ContentType = ReportWriter.ContentType(formatType);
            if (asAttachment)
                response.AddHeader("Content-Disposition", "attachment; filename=" + attachmentName + ReportWriter.Extension(formatType));
            response.BinaryWrite(data);
            response.End();
        }

        // Prints on the named printer, or on the default one when no name is set. Pages are
        // numbered from 1; startPage = endPage = 0 prints them all.
        public void PrintToPrinter(int nCopies, bool collated, int startPage, int endPage)
        {
            List<string> lines = ReportWriter.ToText(Lines());
            using (PrintDocument doc = new PrintDocument())
            using (Font font = new Font(FontFamily.GenericMonospace, 9))
            {
                if (!string.IsNullOrEmpty(mPrintOptions.PrinterName))
                    doc.PrinterSettings.PrinterName = mPrintOptions.PrinterName;
                if (!doc.PrinterSettings.IsValid)
                    throw new InvalidPrinterException(doc.PrinterSettings);
                doc.PrinterSettings.Copies = (short)Math.Max(1, nCopies);
                doc.PrinterSettings.Collate = collated;
                int next = 0, page = 0;
                doc.PrintPage += (s, e) =>
                {
                    int perPage = Math.Max(1, (int)(e.MarginBounds.Height / font.GetHeight(e.Graphics)));
                    // Skips the pages before the range without drawing them.
                    while (startPage > 0 && page + 1 < startPage && next < lines.Count) { next += perPage; page++; }
                    page++;
                    float y = e.MarginBounds.Top;
                    for (int i = 0; i < perPage && next < lines.Count; i++, next++, y += font.GetHeight(e.Graphics))
                        e.Graphics.DrawString(lines[next], font, Brushes.Black, e.MarginBounds.Left, y);
                    e.HasMorePages = next < lines.Count && (endPage <= 0 || page < endPage);
                };
                doc.Print();
            }
        }

        public virtual void Close()
        {
            // This stub only drops its data source reference; the real ReportDocument.Close also
            // releases the loaded report.
            mDataSource = null;
        }

        // Summary lines, one line per formula value, then the header and rows of the data source.
        private List<string[]> Lines()
        {
            List<string[]> lines = new List<string[]>();
            foreach (string s in new string[] { mSummaryInfo.ReportTitle, mSummaryInfo.ReportAuthor, mSummaryInfo.ReportComments })
                if (!string.IsNullOrEmpty(s)) lines.Add(new string[] { s });
            foreach (FormulaFieldDefinition f in mDataDefinition.FormulaFields)
                lines.Add(new string[] { f.Name, f.Value });
            lines.Add(new string[0]);
            IEnumerable rows = mDataSource as IEnumerable;
            if (mDataSource is DataSet) rows = ((DataSet)mDataSource).Tables.Count > 0 ? ((DataSet)mDataSource).Tables[0].Rows : null;
            else if (mDataSource is DataTable) rows = ((DataTable)mDataSource).Rows;
            if (rows == null) return lines;
            PropertyInfo[] props = null;
            foreach (object row in rows)
            {
                object item = row is DataRowView ? ((DataRowView)row).Row : row;
                if (item is DataRow)
                {
                    DataRow dr = (DataRow)item;
                    if (props == null)
                    {
                        props = new PropertyInfo[0];
                        List<string> head = new List<string>();
                        foreach (DataColumn c in dr.Table.Columns) head.Add(c.ColumnName);
                        lines.Add(head.ToArray());
                    }
                    lines.Add(Array.ConvertAll(dr.ItemArray, v => Convert.ToString(v)));
                    continue;
                }
                if (props == null)
                {
                    props = Array.FindAll(item.GetType().GetProperties(BindingFlags.Public | BindingFlags.Instance),
                                          p => p.CanRead && p.GetIndexParameters().Length == 0);
                    lines.Add(Array.ConvertAll(props, p => p.Name));
                }
                lines.Add(Array.ConvertAll(props, p => Convert.ToString(p.GetValue(item, null))));
            }
            return lines;
        }
    }

    public class ReportClass : ReportDocument
    {
        /// <summary>
        /// Here ResourceName is only stored and loads nothing, whereas a real ReportClass loads its
        /// embedded report from it.
        /// </summary>
        public virtual string ResourceName { get; set; }
    }

    public class DataDefinition
    {
        private readonly FormulaFieldDefinitions mFormulaFields = new FormulaFieldDefinitions();
        public FormulaFieldDefinitions FormulaFields { get { return mFormulaFields; } }
    }

    // Without a report layout every name asked for is a formula field of the report.
    public class FormulaFieldDefinitions : IEnumerable
    {
        private readonly List<FormulaFieldDefinition> mItems = new List<FormulaFieldDefinition>();

        public FormulaFieldDefinition this[string fieldName]
        {
            get
            {
                FormulaFieldDefinition f = mItems.Find(x => string.Equals(x.Name, fieldName, StringComparison.OrdinalIgnoreCase));
                // An unknown name adds a new field with null Text in this stub, unlike Crystal
                // Reports, which throws for a name not defined in the report.
                if (f == null) { f = new FormulaFieldDefinition(fieldName); mItems.Add(f); }
                return f;
            }
        }

        public FormulaFieldDefinition this[int index] { get { return mItems[index]; } }
        public int Count { get { return mItems.Count; } }
        public IEnumerator GetEnumerator() { return mItems.GetEnumerator(); }
    }

    public class FormulaFieldDefinition
    {
        public FormulaFieldDefinition(string name) { Name = name; }
        public string Name { get; private set; }
        public string Text { get; set; }

        // The value of the formula where it is a string literal ('x' or "x"), else its text.
        public string Value
        {
            get
            {
                string t = (Text ?? "").Trim();
                if (t.Length >= 2 && (t[0] == '\'' || t[0] == '"') && t[t.Length - 1] == t[0])
                    return t.Substring(1, t.Length - 2).Replace(new string(t[0], 2), new string(t[0], 1));
                return t;
            }
        }
    }

    public class SummaryInfo
    {
        public string ReportTitle { get; set; }
        public string ReportAuthor { get; set; }
        public string ReportComments { get; set; }
    }

    public class PrintOptions
    {
        public string PrinterName { get; set; }
    }

    // The five standard sections of a report: report header, page header, details, report
    // footer, page footer.
    public class ReportDefinition
    {
        private readonly Sections mSections = new Sections();
        public Sections Sections { get { return mSections; } }
    }

    public class Sections : IEnumerable
    {
        /// <summary>
        /// This stub always has these five sections, whereas the real collection holds the sections
        /// of the loaded report layout.
        /// </summary>
        private readonly Section[] mItems =
        {
            new Section("Section1"), new Section("Section2"), new Section("Section3"), new Section("Section4"), new Section("Section5")
        };

        public Section this[int index] { get { return mItems[index]; } }
        public int Count { get { return mItems.Length; } }
        public IEnumerator GetEnumerator() { return mItems.GetEnumerator(); }
    }

    public class Section
    {
        public Section(string name) { Name = name; }
        public string Name { get; private set; }
    }
}
