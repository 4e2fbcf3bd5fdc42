// Part of the DevExpress stand-in (written from the project's callers): the report preview, a form
// showing the report's heading and each table of its data in a grid, with export to PDF or HTML.
using System;
using System.Data;
using System.Drawing;
using System.IO;
using System.Windows.Forms;

namespace DevExpress.XtraPrinting
{
    /// <summary>The report's heading lines and one grid tab per data table.</summary>
    internal class PreviewView : Panel
    {
        public PreviewView(ReportDocument doc)
        {
            TabControl tabs = new TabControl();
            tabs.Dock = DockStyle.Fill;
            foreach (ReportTable t in doc.Tables)
            {
                DataTable dt = new DataTable();
                foreach (string c in t.Columns) dt.Columns.Add().Caption = c;
                foreach (string[] r in t.Rows) dt.Rows.Add(r);
                DataGridView grid = new DataGridView();
                grid.Dock = DockStyle.Fill;
                grid.ReadOnly = true;
                grid.AllowUserToAddRows = false;
                grid.DataSource = dt;
                grid.DataBindingComplete += (s, e) =>
                {
                    for (int i = 0; i < grid.Columns.Count && i < t.Columns.Length; i++) grid.Columns[i].HeaderText = t.Columns[i];
                };
                TabPage page = new TabPage(t.Title == "" ? "Data" : t.Title);
                page.Controls.Add(grid);
                tabs.TabPages.Add(page);
            }
            Controls.Add(tabs);

            Label head = new Label();
            head.Dock = DockStyle.Top;
            head.AutoSize = true;
            head.Padding = new Padding(4);
            head.Text = (doc.Watermark != "" ? doc.Watermark + Environment.NewLine : "") + string.Join(Environment.NewLine, doc.Lines.ToArray());
            Controls.Add(head);
        }
    }

    /// <summary>
    /// Unlike the DevExpress print preview, which shows the rendered report pages and can print
    /// them, this form shows only the data tables in read-only grids and offers export to PDF or
    /// HTML, with no printing.
    /// </summary>
    internal class PreviewForm : Form
    {
        public PreviewForm(ReportDocument doc)
        {
            Text = doc.Title;
            Size = new Size(900, 600);
            StartPosition = FormStartPosition.CenterParent;
            PreviewView view = new PreviewView(doc);
            view.Dock = DockStyle.Fill;
            Controls.Add(view);

            ToolStrip bar = new ToolStrip();
            bar.Items.Add("PDF...", null, (s, e) => Export("PDF (*.pdf)|*.pdf", fs => PdfTableWriter.Write(doc, fs)));
            bar.Items.Add("HTML...", null, (s, e) => Export("HTML (*.html)|*.html", fs => { StreamWriter w = new StreamWriter(fs); w.Write(doc.ToHtml()); w.Flush(); }));
            bar.Items.Add("Close", null, (s, e) => Close());
            Controls.Add(bar);
        }

        private void Export(string filter, Action<Stream> write)
        {
            using (SaveFileDialog d = new SaveFileDialog())
            {
                d.Filter = filter;
                if (d.ShowDialog(this) != DialogResult.OK) return;
                using (FileStream fs = File.Create(d.FileName)) write(fs);
            }
        }
    }
}
