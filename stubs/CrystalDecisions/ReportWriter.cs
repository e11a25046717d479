// Part of the stand-in for the Crystal Reports runtime: writes a report's lines as a tab separated
// sheet (Excel), an RTF document (Word, RichText) or a plain PDF with one Courier text page per
// 75 lines.
using System;
using System.Collections.Generic;
using System.IO;
using System.Text;
using CrystalDecisions.Shared;

namespace CrystalDecisions.CrystalReports.Engine
{
    internal static class ReportWriter
    {
        private static readonly Encoding Latin1 = Encoding.GetEncoding("iso-8859-1");

        public static string Extension(ExportFormatType t)
        {
            switch (t)
            {
                case ExportFormatType.Excel: return ".xls";
                case ExportFormatType.WordForWindows: return ".doc";
                case ExportFormatType.PortableDocFormat: return ".pdf";
                default: return ".rtf";
            }
        }

        public static string ContentType(ExportFormatType t)
        {
            switch (t)
            {
                case ExportFormatType.Excel: return "application/vnd.ms-excel";
                case ExportFormatType.WordForWindows: return "application/msword";
                case ExportFormatType.PortableDocFormat: return "application/pdf";
                default: return "application/rtf";
            }
        }

        public static byte[] Render(ExportFormatType t, List<string[]> lines)
        {
            switch (t)
            {
                case ExportFormatType.Excel:
                    StringBuilder sb = new StringBuilder();
                    foreach (string[] l in lines) sb.Append(string.Join("\t", l)).Append("\r\n");
                    // Excel output here is tab-separated UTF-8 text with a byte order mark, not
                    // the binary workbook the Crystal Reports exporter writes, even though
                    // Extension still names it .xls.
                    return Concat(Encoding.UTF8.GetPreamble(), Encoding.UTF8.GetBytes(sb.ToString()));
                case ExportFormatType.PortableDocFormat:
                    // PDF and RTF exports carry only the report's text in padded columns from
                    // ToText, without the fonts, images and layout of the designed report that
                    // Crystal Reports renders.
                    return Pdf(ToText(lines));
                default:
                    return Rtf(ToText(lines));
            }
        }

        // Lines of text with the cells of each line padded to the widest cell of its column.
        public static List<string> ToText(List<string[]> lines)
        {
            List<int> width = new List<int>();
            foreach (string[] l in lines)
                if (l.Length > 1)
                    for (int i = 0; i < l.Length; i++)
                    {
                        if (width.Count <= i) width.Add(0);
                        width[i] = Math.Max(width[i], (l[i] ?? "").Length);
                    }
            List<string> text = new List<string>();
            foreach (string[] l in lines)
            {
                StringBuilder sb = new StringBuilder();
                for (int i = 0; i < l.Length; i++)
                    sb.Append(l.Length > 1 && i < l.Length - 1 ? (l[i] ?? "").PadRight(width[i] + 2) : l[i]);
                text.Add(sb.ToString());
            }
            return text;
        }

        private static byte[] Concat(byte[] a, byte[] b)
        {
            byte[] r = new byte[a.Length + b.Length];
            a.CopyTo(r, 0);
            b.CopyTo(r, a.Length);
            return r;
        }

        private static byte[] Rtf(List<string> text)
        {
            StringBuilder sb = new StringBuilder(@"{\rtf1\ansi\deff0{\fonttbl{\f0\fmodern Courier New;}}\f0\fs18" + "\r\n");
            foreach (string line in text)
            {
                foreach (char c in line)
                {
                    if (c == '\\' || c == '{' || c == '}') sb.Append('\\').Append(c);
                    else if (c > 127) sb.Append(@"\u").Append((int)(short)c).Append('?');
                    else sb.Append(c);
                }
                sb.Append("\\par\r\n");
            }
            sb.Append('}');
            return Encoding.ASCII.GetBytes(sb.ToString());
        }

        private static byte[] Pdf(List<string> text)
        {
            const int perPage = 75;
            int pages = Math.Max(1, (text.Count + perPage - 1) / perPage);
            MemoryStream ms = new MemoryStream();
            List<long> offsets = new List<long>();
            Action<string> write = s => { byte[] b = Latin1.GetBytes(s); ms.Write(b, 0, b.Length); };
            Action<int, string> obj = (n, body) => { offsets.Add(ms.Position); write(n + " 0 obj\n" + body + "\nendobj\n"); };
            write("%PDF-1.4\n");
            obj(1, "<< /Type /Catalog /Pages 2 0 R >>");
            StringBuilder kids = new StringBuilder();
            for (int p = 0; p < pages; p++) kids.Append(4 + 2 * p).Append(" 0 R ");
            obj(2, "<< /Type /Pages /Kids [" + kids + "] /Count " + pages + " >>");
            obj(3, "<< /Type /Font /Subtype /Type1 /BaseFont /Courier /Encoding /WinAnsiEncoding >>");
            for (int p = 0; p < pages; p++)
            {
                StringBuilder c = new StringBuilder("BT /F1 8 Tf 10 TL 30 810 Td\n");
                for (int i = p * perPage; i < Math.Min(text.Count, (p + 1) * perPage); i++)
                    c.Append('(').Append(text[i].Replace("\\", "\\\\").Replace("(", "\\(").Replace(")", "\\)")).Append(") Tj T*\n");
                c.Append("ET");
                obj(4 + 2 * p, "<< /Type /Page /Parent 2 0 R /MediaBox [0 0 595 842] /Resources << /Font << /F1 3 0 R >> >> /Contents " + (5 + 2 * p) + " 0 R >>");
                obj(5 + 2 * p, "<< /Length " + Latin1.GetByteCount(c.ToString()) + " >>\nstream\n" + c + "\nendstream");
            }
            long xref = ms.Position;
            StringBuilder x = new StringBuilder("xref\n0 " + (offsets.Count + 1) + "\n0000000000 65535 f \n");
            foreach (long o in offsets) x.Append(o.ToString("0000000000")).Append(" 00000 n \n");
            x.Append("trailer\n<< /Size " + (offsets.Count + 1) + " /Root 1 0 R >>\nstartxref\n" + xref + "\n%%EOF\n");
            write(x.ToString());
            return ms.ToArray();
        }
    }
}
