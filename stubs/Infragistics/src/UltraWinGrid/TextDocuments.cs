// Part of the stand-in for the Infragistics document exporter: writes lines of text as a plain PDF
// (Courier, no embedded font) or XPS (a system TrueType font) document, A4 landscape pages.
// The PDF is written by PlainPdf, shared with the ReportViewer stand-in.
using System;
using System.Collections.Generic;
using System.IO;
using System.IO.Compression;
using System.Security;
using System.Text;
using StandIns;
using static StandIns.PlainPdf;

namespace Infragistics.Win.UltraWinGrid.DocumentExport
{
    internal static class TextDocuments
    {
        /// <summary>The font size (9 pt, smaller for wide lines; a monospace character is 0.6 em wide) and how many lines fit on a page.</summary>
        private static void Layout(List<string> lines, out double size, out int perPage)
        {
            int longest = 1;
            foreach (string line in lines) longest = Math.Max(longest, line.Length);
            size = Math.Round(Math.Max(4, Math.Min(9, (PageWidth - 2 * Margin) / (0.6 * longest))), 1);
            perPage = (int)((PageHeight - 2 * Margin) / (size * 1.2));
        }

        public static void WritePdf(List<string> lines, string fileName)
        {
            double size; int perPage;
            Layout(lines, out size, out perPage);
            using (FileStream pdf = new FileStream(fileName, FileMode.Create, FileAccess.Write))
                PlainPdf.Write(pdf, lines, size, perPage);
        }

        public static void WriteXps(List<string> lines, string fileName)
        {
            string font = FindFont();
            string fontPart = "/Resources/" + Path.GetFileNameWithoutExtension(font) + ".ttf";
            double size; int perPage;
            Layout(lines, out size, out perPage);
            // XPS page units are 1/96 inch, points are 1/72 inch.
            Func<double, string> px = pt => (pt * 96 / 72).ToString("0.##", System.Globalization.CultureInfo.InvariantCulture);
            const string xps = "http://schemas.microsoft.com/xps/2005/06", rels = "http://schemas.openxmlformats.org/package/2006/relationships";

            if (File.Exists(fileName)) File.Delete(fileName);
            using (ZipArchive zip = ZipFile.Open(fileName, ZipArchiveMode.Create))
            {
                Action<string, string> part = (name, xml) =>
                {
                    using (StreamWriter w = new StreamWriter(zip.CreateEntry(name).Open(), new UTF8Encoding(false))) w.Write(xml);
                };
                part("[Content_Types].xml", "<Types xmlns=\"http://schemas.openxmlformats.org/package/2006/content-types\">"
                    + "<Default Extension=\"rels\" ContentType=\"application/vnd.openxmlformats-package.relationships+xml\"/>"
                    + "<Default Extension=\"fdseq\" ContentType=\"application/vnd.ms-package.xps-fixeddocumentsequence+xml\"/>"
                    + "<Default Extension=\"fdoc\" ContentType=\"application/vnd.ms-package.xps-fixeddocument+xml\"/>"
                    + "<Default Extension=\"fpage\" ContentType=\"application/vnd.ms-package.xps-fixedpage+xml\"/>"
                    + "<Default Extension=\"ttf\" ContentType=\"application/vnd.ms-opentype\"/></Types>");
                part("_rels/.rels", "<Relationships xmlns=\"" + rels + "\"><Relationship Id=\"R0\" Type=\"" + xps + "/fixedrepresentation\" Target=\"/FixedDocumentSequence.fdseq\"/></Relationships>");
                part("FixedDocumentSequence.fdseq", "<FixedDocumentSequence xmlns=\"" + xps + "\"><DocumentReference Source=\"/Documents/1/FixedDocument.fdoc\"/></FixedDocumentSequence>");
                StringBuilder document = new StringBuilder("<FixedDocument xmlns=\"" + xps + "\">");
                for (int start = 0, n = 1; start == 0 || start < lines.Count; start += perPage, n++)
                {
                    document.Append("<PageContent Source=\"/Documents/1/Pages/" + n + ".fpage\"/>");
                    StringBuilder page = new StringBuilder("<FixedPage xmlns=\"" + xps + "\" Width=\"" + px(PageWidth) + "\" Height=\"" + px(PageHeight) + "\" xml:lang=\"und\">");
                    for (int i = start; i < Math.Min(lines.Count, start + perPage); i++)
                    {
                        // An empty UnicodeString is not allowed; a leading "{" must be escaped as "{}{".
                        if (lines[i].Length == 0) continue;
                        page.Append("<Glyphs Fill=\"#FF000000\" FontUri=\"" + fontPart + "\" FontRenderingEmSize=\"" + px(size) + "\" OriginX=\"" + px(Margin)
                            + "\" OriginY=\"" + px(Margin + size + (i - start) * size * 1.2) + "\" UnicodeString=\"" + (lines[i].StartsWith("{") ? "{}" : "") + SecurityElement.Escape(lines[i]) + "\"/>");
                    }
                    part("Documents/1/Pages/" + n + ".fpage", page.Append("</FixedPage>").ToString());
                    part("Documents/1/Pages/_rels/" + n + ".fpage.rels", "<Relationships xmlns=\"" + rels + "\"><Relationship Id=\"R0\" Type=\"" + xps + "/required-resource\" Target=\"" + fontPart + "\"/></Relationships>");
                }
                part("Documents/1/FixedDocument.fdoc", document.Append("</FixedDocument>").ToString());
                zip.CreateEntryFromFile(font, fontPart.Substring(1));
            }
        }

        /// <summary>A monospace TrueType font of the system (Courier New on Windows), else any TrueType font.</summary>
        private static string FindFont()
        {
            foreach (string f in new[] { Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Fonts), "cour.ttf"),
                "/usr/share/fonts/truetype/dejavu/DejaVuSansMono.ttf", "/usr/share/fonts/truetype/liberation/LiberationMono-Regular.ttf" })
                if (File.Exists(f)) return f;
            if (Directory.Exists("/usr/share/fonts"))
                foreach (string f in Directory.EnumerateFiles("/usr/share/fonts", "*.ttf", SearchOption.AllDirectories)) return f;
            throw new FileNotFoundException("No TrueType font was found for the XPS document.");
        }
    }
}
