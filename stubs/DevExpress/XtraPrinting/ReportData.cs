// Part of the DevExpress stand-in (written from the project's callers): the "document" a report makes
// is its heading texts and the rows of its data source(s) as plain tables, which preview and
// export show.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Globalization;
using System.Net;
using System.Text;
using DevExpress.XtraReports.UI;

namespace DevExpress.XtraPrinting
{
    internal class ReportTable
    {
        public string Title = "";
        public string[] Columns = new string[0];
        public List<string[]> Rows = new List<string[]>();
    }

    internal class ReportDocument
    {
        public string Title = "";
        public string Watermark = "";
        public List<string> Lines = new List<string>();
        public List<ReportTable> Tables = new List<ReportTable>();

        public string ToText()
        {
            StringBuilder sb = new StringBuilder();
            if (Watermark != "") sb.AppendLine(Watermark);
            if (Title != "") sb.AppendLine(Title);
            foreach (string l in Lines) sb.AppendLine(l);
            foreach (ReportTable t in Tables)
            {
                sb.AppendLine();
                if (t.Title != "") sb.AppendLine(t.Title);
                sb.AppendLine(string.Join("\t", t.Columns));
                foreach (string[] r in t.Rows) sb.AppendLine(string.Join("\t", r));
            }
            return sb.ToString();
        }

        public string ToHtml()
        {
            return "<html><head><meta charset=\"utf-8\"><title>" + WebUtility.HtmlEncode(Title) + "</title></head><body>\n" + ToHtmlBody() + "</body></html>\n";
        }

        public string ToHtmlBody()
        {
            StringBuilder sb = new StringBuilder();
            if (Watermark != "") sb.Append("<p style=\"color:gray;font-size:24pt\">").Append(WebUtility.HtmlEncode(Watermark)).Append("</p>\n");
            if (Title != "") sb.Append("<h1>").Append(WebUtility.HtmlEncode(Title)).Append("</h1>\n");
            foreach (string l in Lines) sb.Append("<p>").Append(WebUtility.HtmlEncode(l)).Append("</p>\n");
            foreach (ReportTable t in Tables)
            {
                if (t.Title != "") sb.Append("<h2>").Append(WebUtility.HtmlEncode(t.Title)).Append("</h2>\n");
                sb.Append("<table border=\"1\" cellspacing=\"0\" cellpadding=\"2\">\n<tr>");
                foreach (string c in t.Columns) sb.Append("<th>").Append(WebUtility.HtmlEncode(c)).Append("</th>");
                sb.Append("</tr>\n");
                foreach (string[] r in t.Rows)
                {
                    sb.Append("<tr>");
                    foreach (string v in r) sb.Append("<td>").Append(WebUtility.HtmlEncode(v)).Append("</td>");
                    sb.Append("</tr>\n");
                }
                sb.Append("</table>\n");
            }
            return sb.ToString();
        }
    }

    internal static class ReportData
    {
        /// <summary>
        /// The document gets only report-header and page-header texts plus the detail bands' bound
        /// fields as table rows. Footers, group bands, expressions and page layout, which a
        /// rendered report of the library holds, are left out.
        /// </summary>
        public static ReportDocument Collect(XtraReport report)
        {
            ReportDocument doc = new ReportDocument();
            doc.Title = report.Name ?? "";
            doc.Watermark = report.Watermark.Text;
            foreach (Band b in report.Bands)
            {
                if (b.BandKind == BandKind.ReportHeader || b.BandKind == BandKind.PageHeader)
                    AddTexts(b, doc.Lines);
            }
            AddTables(report, null, doc);
            return doc;
        }

        private static void AddTexts(XRControl c, List<string> lines)
        {
            foreach (XRControl child in c.Controls)
            {
                if (child.Visible && child.DataField == "" && child.Text.Trim() != "") lines.Add(child.Text);
                AddTexts(child, lines);
            }
        }

        private static void AddTables(XtraReportBase rb, object parentSource, ReportDocument doc)
        {
            object src = rb.DataSource ?? (rb is DetailReportBand ? parentSource : null);
            if (src != null)
            {
                List<string> fields = new List<string>();
                foreach (Band b in rb.Bands)
                    if (b.BandKind == BandKind.Detail) CollectFields(b, fields);
                foreach (DataTable t in ToTables(src, rb.DataMember))
                    doc.Tables.Add(ToReportTable(t, fields));
            }
            foreach (Band b in rb.Bands)
            {
                DetailReportBand d = b as DetailReportBand;
                if (d != null) AddTables(d, src ?? parentSource, doc);
            }
        }

        private static void CollectFields(XRControl c, List<string> fields)
        {
            foreach (XRControl child in c.Controls)
            {
                if (child.DataField != "") fields.Add(child.DataField);
                CollectFields(child, fields);
            }
        }

        private static ReportTable ToReportTable(DataTable t, List<string> fields)
        {
            List<DataColumn> cols = new List<DataColumn>();
            foreach (string f in fields)
            {
                string name = f.Contains(".") ? f.Substring(f.LastIndexOf('.') + 1) : f;
                if (t.Columns.Contains(name)) cols.Add(t.Columns[name]);
            }
            // When no bound field matches a column, every column of the table is shown, which a
            // report of the library would not print.
            if (cols.Count == 0)
                foreach (DataColumn c in t.Columns) cols.Add(c);
            ReportTable rt = new ReportTable();
            rt.Title = t.TableName ?? "";
            rt.Columns = cols.ConvertAll(c => string.IsNullOrEmpty(c.Caption) ? c.ColumnName : c.Caption).ToArray();
            foreach (DataRow r in t.Rows)
            {
                if (r.RowState == DataRowState.Deleted) continue;
                rt.Rows.Add(cols.ConvertAll(c => Format(r[c])).ToArray());
            }
            return rt;
        }

        private static string Format(object v)
        {
            if (v == null || v == DBNull.Value) return "";
            // Values are formatted only with the current culture. Any format string set on a
            // control is not applied.
            return Convert.ToString(v, CultureInfo.CurrentCulture);
        }

        /// <summary>The tables a data source and data member stand for.</summary>
        public static List<DataTable> ToTables(object src, string member)
        {
            List<DataTable> l = new List<DataTable>();
            string first = string.IsNullOrEmpty(member) ? "" : member.Split('.')[0];
            DataSet ds = src as DataSet;
            if (ds != null)
            {
                if (first != "" && ds.Tables.Contains(first))
                {
                    // a member path through relations ("Header.Header_Item") stands for the last child table
                    DataTable t = ds.Tables[first];
                    foreach (string rel in member.Split('.'))
                        if (ds.Relations.Contains(rel)) t = ds.Relations[rel].ChildTable;
                    l.Add(t);
                }
                else foreach (DataTable t in ds.Tables) l.Add(t);
                return l;
            }
            if (src is DataTable) { l.Add((DataTable)src); return l; }
            if (src is DataView) { l.Add(((DataView)src).ToTable()); return l; }
            IListSource ls = src as IListSource;
            if (ls != null) src = ls.GetList();
            IEnumerable en = src as IEnumerable;
            if (en == null || src is string) return l;

            DataTable dt = new DataTable(src.GetType().Name);
            PropertyDescriptorCollection props = null;
            ITypedList tl = src as ITypedList;
            if (tl != null) props = tl.GetItemProperties(null);
            foreach (object item in en)
            {
                if (props == null) props = TypeDescriptor.GetProperties(item);
                if (dt.Columns.Count == 0)
                    foreach (PropertyDescriptor p in props) dt.Columns.Add(p.Name, typeof(string)).Caption = p.DisplayName;
                DataRow r = dt.NewRow();
                for (int i = 0; i < props.Count; i++) r[i] = Format(props[i].GetValue(item));
                dt.Rows.Add(r);
            }
            if (dt.Columns.Count == 0 && props != null)
                foreach (PropertyDescriptor p in props) dt.Columns.Add(p.Name, typeof(string));
            l.Add(dt);
            return l;
        }
    }
}
