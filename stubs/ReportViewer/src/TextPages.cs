// Part of the stand-in for Microsoft ReportViewer for WinForms: writes lines of text as a PDF
// (Courier, A4 landscape pages, see PlainPdf) or as a TIFF image. No layout beyond lines of text.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;

namespace Microsoft.Reporting.WinForms
{
    internal static class TextPages
    {
        public static byte[] ToPdf(List<string> lines)
        {
            using (MemoryStream pdf = new MemoryStream())
            {
                StandIns.PlainPdf.Write(pdf, lines, 9, 50);
                return pdf.ToArray();
            }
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
