// Part of the stand-in for Microsoft ReportViewer for WinForms: writes lines of text as a PDF
// (Courier, A4 landscape pages) or as a TIFF image. No layout beyond lines of text.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using System.Text;

namespace Microsoft.Reporting.WinForms
{
    internal static class TextPages
    {
        private const int LinesPerPage = 50;

        public static byte[] ToPdf(List<string> lines)
        {
            // WinAnsiEncoding is Windows code page 1252; characters outside it are written as "?".
            Encoding ansi = Encoding.GetEncoding(1252, new EncoderReplacementFallback("?"), new DecoderReplacementFallback("?"));
            List<string> objects = new List<string>();
            List<int> pageIds = new List<int>();
            int pageCount = Math.Max(1, (lines.Count + LinesPerPage - 1) / LinesPerPage);

            // Object numbers: 1 catalog, 2 page tree, 3 font, then a page and its content per page.
            objects.Add("<< /Type /Catalog /Pages 2 0 R >>");
            objects.Add(null);
            objects.Add("<< /Type /Font /Subtype /Type1 /BaseFont /Courier /Encoding /WinAnsiEncoding >>");
            for (int p = 0; p < pageCount; p++)
            {
                StringBuilder content = new StringBuilder("BT /F1 9 Tf 11 TL 36 559 Td\n");
                for (int i = p * LinesPerPage; i < Math.Min(lines.Count, (p + 1) * LinesPerPage); i++)
                    content.Append('(').Append(Escape(lines[i])).Append(") Tj T*\n");
                content.Append("ET");
                int pageId = objects.Count + 1;
                pageIds.Add(pageId);
                objects.Add("<< /Type /Page /Parent 2 0 R /MediaBox [0 0 842 595] /Resources << /Font << /F1 3 0 R >> >> /Contents " + (pageId + 1) + " 0 R >>");
                objects.Add("<< /Length " + ansi.GetByteCount(content.ToString()) + " >>\nstream\n" + content + "\nendstream");
            }
            objects[1] = "<< /Type /Pages /Kids [" + string.Join(" ", pageIds.ConvertAll(id => id + " 0 R")) + "] /Count " + pageCount + " >>";

            MemoryStream pdf = new MemoryStream();
            List<long> offsets = new List<long>();
            Action<string> write = text => { byte[] bytes = ansi.GetBytes(text); pdf.Write(bytes, 0, bytes.Length); };
            write("%PDF-1.4\n");
            for (int i = 0; i < objects.Count; i++)
            {
                offsets.Add(pdf.Length);
                write((i + 1) + " 0 obj\n" + objects[i] + "\nendobj\n");
            }
            long xref = pdf.Length;
            write("xref\n0 " + (objects.Count + 1) + "\n0000000000 65535 f \n");
            foreach (long offset in offsets)
                write(offset.ToString("D10") + " 00000 n \n");
            write("trailer\n<< /Size " + (objects.Count + 1) + " /Root 1 0 R >>\nstartxref\n" + xref + "\n%%EOF\n");
            return pdf.ToArray();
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

        public static byte[] ToTiff(List<string> lines)
        {
            using (Font font = new Font(FontFamily.GenericMonospace, 9f))
            {
                int lineHeight = (int)Math.Ceiling(font.GetHeight(96f));
                int longest = 1;
                foreach (string line in lines) longest = Math.Max(longest, line.Length);
                int width, height = lineHeight * lines.Count + 20;
                using (Bitmap measure = new Bitmap(1, 1))
                using (Graphics g = Graphics.FromImage(measure))
                    width = (int)Math.Ceiling(g.MeasureString(new string('W', longest), font).Width) + 20;

                using (Bitmap image = new Bitmap(width, height))
                {
                    using (Graphics g = Graphics.FromImage(image))
                    {
                        g.Clear(Color.White);
                        for (int i = 0; i < lines.Count; i++)
                            g.DrawString(lines[i], font, Brushes.Black, 10, 10 + i * lineHeight);
                    }
                    using (MemoryStream tiff = new MemoryStream())
                    {
                        image.Save(tiff, ImageFormat.Tiff);
                        return tiff.ToArray();
                    }
                }
            }
        }
    }
}
