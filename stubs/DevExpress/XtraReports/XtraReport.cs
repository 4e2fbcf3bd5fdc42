// A stand-in for DevExpress XtraReports' report classes, written from the project's callers.
// The layout is kept as plain XML (bands, controls and their settings); the report is not drawn,
// its data source is shown or exported as plain tables (see ReportData).
using System;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Reflection;
using System.Xml;
using DevExpress.XtraPrinting;
using DevExpress.XtraPrinting.Drawing;
using DevExpress.XtraReports.UserDesigner;

namespace DevExpress.XtraReports.UI
{
    public enum RightToLeft { Inherit, No, Yes }

    public enum RightToLeftLayout { No, Yes }

    public abstract class XtraReportBase : Band
    {
        private BandCollection bands;

        protected XtraReportBase() { bands = new BandCollection(this); }

        public BandCollection Bands { get { return bands; } }
        public object DataSource { get; set; }
        public string DataMember { get; set; } = "";
    }

    public class DetailReportBand : XtraReportBase
    {
        public override BandKind BandKind { get { return BandKind.DetailReport; } }
    }

    public class XtraReport : XtraReportBase
    {
        private readonly PageWatermark watermark = new PageWatermark();
        private PrintingSystem printingSystem;

        public override BandKind BandKind { get { return BandKind.None; } }

        public PageWatermark Watermark { get { return watermark; } }

        /// <summary>
        /// RightToLeft and RightToLeftLayout are only stored in this stub and change no output,
        /// whereas XtraReports mirrors text and control placement when they are set.
        /// </summary>
        public RightToLeft RightToLeft { get; set; }

        public RightToLeftLayout RightToLeftLayout { get; set; }

        public PrintingSystem PrintingSystem
        {
            get
            {
                if (printingSystem == null) printingSystem = new PrintingSystem();
                return printingSystem;
            }
        }

        /// <summary>
        /// Report scripts are never compiled in this stub, so ScriptReferences is only stored;
        /// XtraReports uses these assemblies when it compiles a report's scripts.
        /// </summary>
        public string[] ScriptReferences { get; set; } = new string[0];

        public event DesignerLoadedEventHandler DesignerLoaded;

        public static event FilterControlPropertiesEventHandler FilterControlProperties;

        internal void OnDesignerLoaded(DesignerLoadedEventArgs e)
        {
            if (DesignerLoaded != null) DesignerLoaded(this, e);
        }

        internal static void OnFilterControlProperties(object sender, FilterControlPropertiesEventArgs e)
        {
            if (FilterControlProperties != null) FilterControlProperties(sender, e);
        }

        #region Layout

        public void SaveLayout(string fileName)
        {
            using (FileStream fs = File.Create(fileName)) SaveLayout(fs);
        }

        /// <summary>Writes the report's bands, controls and settings as XML, leaving the stream open.</summary>
        public void SaveLayout(Stream stream)
        {
            XmlWriterSettings ws = new XmlWriterSettings();
            ws.Indent = true;
            ws.CloseOutput = false;
            using (XmlWriter w = XmlWriter.Create(stream, ws))
            {
                w.WriteStartDocument();
                WriteControl(w, this);
                w.WriteEndDocument();
            }
            stream.Flush();
        }

        public void LoadLayout(string fileName)
        {
            using (FileStream fs = File.OpenRead(fileName)) LoadLayout(fs);
        }

        /// <summary>Replaces bands and settings by those of a layout written by SaveLayout; an empty stream gives an empty report.</summary>
        public void LoadLayout(Stream stream)
        {
            if (stream.CanSeek)
            {
                stream.Position = 0;
                if (stream.Length == 0) return;
            }
            XmlDocument doc = new XmlDocument();
            doc.Load(stream);
            Controls.Clear();
            ReadControl(doc.DocumentElement, this);
        }

        /// <summary>
        /// Only the attributes written here reach the layout, so RightToLeft, RightToLeftLayout and
        /// ScriptReferences are lost on a save and load, unlike the library's layout, which keeps
        /// such report properties too.
        /// </summary>
        private static void WriteControl(XmlWriter w, XRControl c)
        {
            w.WriteStartElement("Control");
            w.WriteAttributeString("Type", c.GetType().FullName);
            if (!string.IsNullOrEmpty(c.Name)) w.WriteAttributeString("Name", c.Name);
            if (c.Text != "") w.WriteAttributeString("Text", c.Text);
            if (c.DataField != "") w.WriteAttributeString("DataField", c.DataField);
            w.WriteAttributeString("Bounds", string.Format("{0},{1},{2},{3}", c.Left, c.Top, c.Width, c.Height));
            if (!c.Visible) w.WriteAttributeString("Visible", "false");
            if (c.Font != null) w.WriteAttributeString("Font", c.Font.Name + "," + c.Font.SizeInPoints.ToString(System.Globalization.CultureInfo.InvariantCulture) + "," + (int)c.Font.Style);
            if (!c.ForeColor.IsEmpty) w.WriteAttributeString("ForeColor", c.ForeColor.ToArgb().ToString());
            if (!c.BackColor.IsEmpty) w.WriteAttributeString("BackColor", c.BackColor.ToArgb().ToString());
            XtraReportBase rb = c as XtraReportBase;
            if (rb != null && !string.IsNullOrEmpty(rb.DataMember)) w.WriteAttributeString("DataMember", rb.DataMember);
            XtraReport r = c as XtraReport;
            if (r != null && r.Watermark.Text != "") w.WriteAttributeString("Watermark", r.Watermark.Text);
            foreach (XRControl child in c.Controls) WriteControl(w, child);
            w.WriteEndElement();
        }

        private static void ReadControl(XmlElement e, XRControl c)
        {
            c.Name = e.GetAttribute("Name");
            if (c.Name == "") c.Name = null;
            c.Text = e.GetAttribute("Text");
            c.DataField = e.GetAttribute("DataField");
            string[] b = e.GetAttribute("Bounds").Split(',');
            if (b.Length == 4)
            {
                c.Left = int.Parse(b[0]); c.Top = int.Parse(b[1]); c.Width = int.Parse(b[2]); c.Height = int.Parse(b[3]);
            }
            c.Visible = e.GetAttribute("Visible") != "false";
            string f = e.GetAttribute("Font");
            if (f != "")
            {
                string[] fp = f.Split(',');
                c.Font = new Font(fp[0], float.Parse(fp[1], System.Globalization.CultureInfo.InvariantCulture), (FontStyle)int.Parse(fp[2]));
            }
            if (e.HasAttribute("ForeColor")) c.ForeColor = Color.FromArgb(int.Parse(e.GetAttribute("ForeColor")));
            if (e.HasAttribute("BackColor")) c.BackColor = Color.FromArgb(int.Parse(e.GetAttribute("BackColor")));
            XtraReportBase rb = c as XtraReportBase;
            if (rb != null) rb.DataMember = e.GetAttribute("DataMember");
            XtraReport r = c as XtraReport;
            if (r != null) r.Watermark.Text = e.GetAttribute("Watermark");
            foreach (XmlNode n in e.ChildNodes)
            {
                XmlElement ce = n as XmlElement;
                if (ce == null) continue;
                Type t = typeof(XtraReport).Assembly.GetType(ce.GetAttribute("Type"));
                if (t == null || !typeof(XRControl).IsAssignableFrom(t))
                    throw new InvalidDataException("Unknown report control type '" + ce.GetAttribute("Type") + "' in layout");
                XRControl child = (XRControl)Activator.CreateInstance(t);
                c.Controls.Add(child);
                ReadControl(ce, child);
            }
        }

        #endregion

        #region Output

        public void CreateDocument()
        {
            PrintingSystem.Document = ReportData.Collect(this);
        }

        public void ExportToPdf(string path)
        {
            using (FileStream fs = File.Create(path)) ExportToPdf(fs);
        }

        public void ExportToPdf(Stream stream)
        {
            CreateDocument();
            PdfTableWriter.Write(PrintingSystem.Document, stream);
        }

        public void ExportToHtml(string path)
        {
            using (FileStream fs = File.Create(path)) ExportToHtml(fs);
        }

        public void ExportToHtml(Stream stream)
        {
            CreateDocument();
            StreamWriter sw = new StreamWriter(stream);
            sw.Write(PrintingSystem.Document.ToHtml());
            sw.Flush();
        }

        public void ExportToText(Stream stream)
        {
            CreateDocument();
            StreamWriter sw = new StreamWriter(stream);
            sw.Write(PrintingSystem.Document.ToText());
            sw.Flush();
        }

        public void ShowPreviewDialog()
        {
            CreateDocument();
            using (System.Windows.Forms.Form f = new PreviewForm(PrintingSystem.Document)) f.ShowDialog();
        }

        public void ShowPreview()
        {
            CreateDocument();
            new PreviewForm(PrintingSystem.Document).Show();
        }

        #endregion
    }
}
