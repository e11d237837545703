// Part of the stand-ins for Microsoft ReportViewer and the Infragistics document exporter (linked into both):
// writes lines of text as a plain PDF, Courier without an embedded font, on A4 landscape pages.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Text;

namespace StandIns
{
    internal static class PlainPdf
    {
        // A4 landscape in points, half-inch margins.
        public const double PageWidth = 842, PageHeight = 595, Margin = 36;

        /// <summary>Writes the lines in Courier of the given size, perPage lines to a page, 1.2 times the size apart.</summary>
        public static void Write(Stream pdf, List<string> lines, double size, int perPage)
        {
            // WinAnsiEncoding is Windows code page 1252; characters outside it are written as "?".
            Encoding ansi = Encoding.GetEncoding(1252, new EncoderReplacementFallback("?"), new DecoderReplacementFallback("?"));
            Func<double, string> number = n => n.ToString("0.##", CultureInfo.InvariantCulture);
            List<string> objects = new List<string>();
            List<string> kids = new List<string>();

            // Object numbers: 1 catalog, 2 page tree, 3 font, then a page and its content per page.
            objects.Add("<< /Type /Catalog /Pages 2 0 R >>");
            objects.Add(null);
            objects.Add("<< /Type /Font /Subtype /Type1 /BaseFont /Courier /Encoding /WinAnsiEncoding >>");
            for (int start = 0; start == 0 || start < lines.Count; start += perPage)
            {
                StringBuilder content = new StringBuilder("BT /F1 " + number(size) + " Tf " + number(size * 1.2) + " TL " + Margin + " " + number(PageHeight - Margin - size) + " Td\n");
                for (int i = start; i < Math.Min(lines.Count, start + perPage); i++)
                    content.Append('(').Append(Escape(lines[i])).Append(") Tj T*\n");
                content.Append("ET");
                kids.Add((objects.Count + 1) + " 0 R");
                objects.Add("<< /Type /Page /Parent 2 0 R /MediaBox [0 0 " + PageWidth + " " + PageHeight + "] /Resources << /Font << /F1 3 0 R >> >> /Contents " + (objects.Count + 2) + " 0 R >>");
                objects.Add("<< /Length " + ansi.GetByteCount(content.ToString()) + " >>\nstream\n" + content + "\nendstream");
            }
            objects[1] = "<< /Type /Pages /Kids [" + string.Join(" ", kids) + "] /Count " + kids.Count + " >>";

            List<long> offsets = new List<long>();
            Action<string> write = text => { byte[] bytes = ansi.GetBytes(text); pdf.Write(bytes, 0, bytes.Length); };
            write("%PDF-1.4\n");
            for (int i = 0; i < objects.Count; i++)
            {
                offsets.Add(pdf.Position);
                write((i + 1) + " 0 obj\n" + objects[i] + "\nendobj\n");
            }
            long xref = pdf.Position;
            write("xref\n0 " + (objects.Count + 1) + "\n0000000000 65535 f \n");
            foreach (long offset in offsets) write(offset.ToString("D10") + " 00000 n \n");
            write("trailer\n<< /Size " + (objects.Count + 1) + " /Root 1 0 R >>\nstartxref\n" + xref + "\n%%EOF\n");
        }

        private static string Escape(string line)
        {
            StringBuilder escaped = new StringBuilder();
            foreach (char c in line)
            {
                if (c == '\\' || c == '(' || c == ')') escaped.Append('\\').Append(c);
                else escaped.Append(c < 32 ? '?' : c);
            }
            return escaped.ToString();
        }
    }
}
