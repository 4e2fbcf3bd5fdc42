// Part of the DevExpress stand-in (written from the project's callers): writes a report document as a
// plain PDF (landscape pages of monospaced text lines, one table after another).
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Text;

namespace DevExpress.XtraPrinting
{
    /// <summary>
    /// Unlike DevExpress's PDF export, which keeps the report's designed layout and fonts, this
    /// writes every line as 7-point Courier text, 62 lines to a landscape page, with columns cut to
    /// 30 characters and lines to 170.
    /// </summary>
    internal static class PdfTableWriter
    {
        private const int LinesPerPage = 62;
        private const int CharsPerLine = 170;
        private const int MaxColumnWidth = 30;

        private static List<string> ToLines(ReportDocument doc)
        {
            List<string> lines = new List<string>();
            if (doc.Title != "") lines.Add(doc.Title);
            lines.AddRange(doc.Lines);
            foreach (ReportTable t in doc.Tables)
            {
                lines.Add("");
                if (t.Title != "") lines.Add(t.Title);
                int[] w = new int[t.Columns.Length];
                for (int i = 0; i < w.Length; i++)
                {
                    w[i] = t.Columns[i].Length;
                    foreach (string[] r in t.Rows) w[i] = Math.Max(w[i], r[i].Length);
                    w[i] = Math.Min(w[i], MaxColumnWidth);
                }
                lines.Add(Row(t.Columns, w));
                lines.Add(new string('-', Math.Min(CharsPerLine, Row(t.Columns, w).Length)));
                foreach (string[] r in t.Rows) lines.Add(Row(r, w));
            }
            if (lines.Count == 0) lines.Add("");
            return lines;
        }

        private static string Row(string[] cells, int[] w)
        {
            StringBuilder sb = new StringBuilder();
            for (int i = 0; i < cells.Length; i++)
            {
                string v = cells[i].Replace("\r", " ").Replace("\n", " ").Replace("\t", " ");
                if (v.Length > w[i]) v = v.Substring(0, w[i]);
                sb.Append(v.PadRight(w[i])).Append("  ");
            }
            return sb.ToString().TrimEnd();
        }

        private static string Escape(string s)
        {
            if (s.Length > CharsPerLine) s = s.Substring(0, CharsPerLine);
            StringBuilder sb = new StringBuilder();
            foreach (char c in s)
            {
                // Characters below 32 or above 255 come out as '?', so text in other scripts is
                // lost, unlike DevExpress, which embeds fonts for it.
                if (c == '\\' || c == '(' || c == ')') sb.Append('\\').Append(c);
                else if (c < 32 || c > 255) sb.Append('?');
                else sb.Append(c);
            }
            return sb.ToString();
        }

        public static void Write(ReportDocument doc, Stream output)
        {
            List<string> lines = ToLines(doc);
            Encoding latin1 = Encoding.GetEncoding(28591);
            MemoryStream ms = new MemoryStream();
            List<long> offsets = new List<long>();
            Action<string> put = s => { byte[] b = latin1.GetBytes(s); ms.Write(b, 0, b.Length); };
            put("%PDF-1.4\n");

            int pageCount = (lines.Count + LinesPerPage - 1) / LinesPerPage;
            // objects: 1 catalog, 2 pages, 3 font, then page/content pairs
            StringBuilder kids = new StringBuilder();
            for (int p = 0; p < pageCount; p++) kids.Append(4 + p * 2).Append(" 0 R ");

            offsets.Add(ms.Position); put("1 0 obj << /Type /Catalog /Pages 2 0 R >> endobj\n");
            offsets.Add(ms.Position); put("2 0 obj << /Type /Pages /Kids [" + kids + "] /Count " + pageCount + " >> endobj\n");
            offsets.Add(ms.Position); put("3 0 obj << /Type /Font /Subtype /Type1 /BaseFont /Courier /Encoding /WinAnsiEncoding >> endobj\n");
            for (int p = 0; p < pageCount; p++)
            {
                StringBuilder content = new StringBuilder();
                if (doc.Watermark != "")
                    content.Append("BT /F1 36 Tf 0.75 g 200 300 Td (").Append(Escape(doc.Watermark)).Append(") Tj ET\n");
                content.Append("BT /F1 7 Tf 0 g 36 576 Td 9 TL\n");
                for (int i = p * LinesPerPage; i < Math.Min(lines.Count, (p + 1) * LinesPerPage); i++)
                    content.Append("(").Append(Escape(lines[i])).Append(") Tj T*\n");
                content.Append("ET\n");
                byte[] cb = latin1.GetBytes(content.ToString());

                offsets.Add(ms.Position);
                put((4 + p * 2) + " 0 obj << /Type /Page /Parent 2 0 R /MediaBox [0 0 792 612] /Resources << /Font << /F1 3 0 R >> >> /Contents " + (5 + p * 2) + " 0 R >> endobj\n");
                offsets.Add(ms.Position);
                put((5 + p * 2) + " 0 obj << /Length " + cb.Length + " >> stream\n");
                ms.Write(cb, 0, cb.Length);
                put("\nendstream endobj\n");
            }
            long xref = ms.Position;
            put("xref\n0 " + (offsets.Count + 1) + "\n0000000000 65535 f \n");
            foreach (long o in offsets) put(o.ToString("D10", CultureInfo.InvariantCulture) + " 00000 n \n");
            put("trailer << /Size " + (offsets.Count + 1) + " /Root 1 0 R >>\nstartxref\n" + xref + "\n%%EOF\n");
            ms.WriteTo(output);
            output.Flush();
        }
    }
}
