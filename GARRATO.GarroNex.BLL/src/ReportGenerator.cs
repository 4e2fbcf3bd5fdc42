using System;
using System.IO;
using CSLA;
using CSLA.Data;


namespace GARRATO.GarroNex.BLL
{
	/// <summary>
	/// Report Generator
	/// Accepts any report and datasource object paid and fills the report 
	/// returns a pdf'ed memory stream object
	/// </summary>
	public class ReportGenerator
	{
        public static MemoryStream GetReportAsPDF(Report r, object DataSource)
        {
            //AyaBiz Fetch puts a reportdataset in here but other sources like
            //portal core don't, so figure out what we recieve and if its not one of mine
            //then we create one and memory stream it.

            ReportDataSet dss = null;
            if (DataSource is ReportDataSet)
            {
                dss = (ReportDataSet)DataSource;
            }
            else
            {
                ReportDataSetAdapter dapt = new ReportDataSetAdapter();
                dss = new ReportDataSet();
                dapt.Fill(dss, DataSource);                
            }
            
            //added AyaBizUtils.LocaleText as trouble shooting effort for a layout issue
            if (AyaBizUtils.LocaleText == null)
            {
                throw new ApplicationException("Generate report -> AyaBizUtils.LocaleText is null");
            }
            DevExpress.XtraReports.UI.XtraReport s = new DevExpress.XtraReports.UI.XtraReport();


            s.LoadLayout(r.GetReportContent());

            LocalizeReport(s);

            //////////////////////////////////////////                                
            //this part was missing from all report generators, without it the report designer 
            //would not open the report again once saved to the db 
            //(the main datasource was just ds with no tablename and that worked at runtime but prevented
            //the report from being opened again)
            //if the report is made from a datasource with only one
            //table this will work, however for multiple tables (eg mysql) 
            //it seems the assignment to MasterReport of the typedef doesn't work at
            //all and just results in a missing data source report
            //unlike with sql server which didn't work either way
            //so detect the type of report here and undo the designer friendly assignment
            if (dss.Tables.Count == 1)
            {
                s.DataSource = dss;
            }
            else
            {
                //Fix for  mySQL multiple tables
                s.DataSource = null;
                DevExpress.XtraReports.UI.DetailReportBand rpt = s.Bands[DevExpress.XtraReports.UI.BandKind.DetailReport] as DevExpress.XtraReports.UI.DetailReportBand;
                if (rpt != null)
                {
                    rpt.DataSource = dss;
                }



            }

            //the memory stream which should be handed to the browser now
            System.IO.MemoryStream ms = new MemoryStream();

            //Output to stream                
            s.ExportToPdf(ms);


            return ms;
        }

        private static void LocalizeReport(DevExpress.XtraReports.UI.XtraReport x)
        {

            foreach (DevExpress.XtraReports.UI.Band b in x.Bands)
            {
                LocalizeReportControl(b);
            }
        }

        private static void LocalizeReportControl(DevExpress.XtraReports.UI.XRControl c)
        {
            if (c.Text.StartsWith("LT"))
            {
                c.Text = AyaBizUtils.LocaleText.GetLocalizedText(c.Text.Replace("LT:", ""));
            }       
            foreach (DevExpress.XtraReports.UI.XRControl ctrl in c.Controls)
            {
                LocalizeReportControl(ctrl);
            }
        }

        /// <summary>
        /// Watermark the whole document
        /// </summary>
        /// <param name="x">XtraReport object</param>
        internal static void WatermarkReport(DevExpress.XtraReports.UI.XtraReport x)
        {
            x.Watermark.Text = "TRIAL SAMPLE";
            x.Watermark.Font = new System.Drawing.Font("Tahoma", 72, System.Drawing.FontStyle.Bold);
            x.Watermark.TextTransparency = (byte)128;
            x.Watermark.ShowBehind = false;
        }
    }
}
