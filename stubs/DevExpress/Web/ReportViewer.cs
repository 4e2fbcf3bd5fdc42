// A stand-in for DevExpress' web report viewer and toolbar, written from the project's callers.
// The viewer renders its report's data as HTML tables; the toolbar prints the page or sends the
// report as PDF.
using System;
using System.Web.UI;
using System.Web.UI.WebControls;
using DevExpress.XtraPrinting;
using DevExpress.XtraReports.UI;

namespace DevExpress.XtraReports.Web
{
    public class ReportViewer : WebControl
    {
        public ReportViewer() : base(HtmlTextWriterTag.Div) { }

        public XtraReport Report { get; set; }

        protected override void RenderContents(HtmlTextWriter writer)
        {
            if (Report == null) return;
            Report.CreateDocument();
            writer.Write(Report.PrintingSystem.Document.ToHtmlBody());
        }
    }

    public class ReportToolbar : WebControl, IPostBackEventHandler
    {
        public ReportToolbar() : base(HtmlTextWriterTag.Div) { }

        public ReportViewer ReportViewer { get; set; }

        protected override void RenderContents(HtmlTextWriter writer)
        {
            writer.Write("<input type=\"button\" value=\"Print\" onclick=\"window.print();\" /> ");
            if (Page != null)
                writer.Write("<input type=\"button\" value=\"PDF\" onclick=\"" + Page.ClientScript.GetPostBackEventReference(this, "pdf") + "\" />");
        }

        public void RaisePostBackEvent(string eventArgument)
        {
            if (eventArgument != "pdf" || ReportViewer == null || ReportViewer.Report == null) return;
            System.Web.HttpResponse r = Page.Response;
            r.Clear();
            r.ContentType = "application/pdf";
            r.AddHeader("Content-Disposition", "attachment; filename=report.pdf");
            ReportViewer.Report.ExportToPdf(r.OutputStream);
            r.End();
        }
    }
}
