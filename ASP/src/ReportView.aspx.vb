Imports System.Web
Imports System.Web.Profile

Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Drawing

Imports DevExpress.XtraReports.UI


Partial Public Class ReportView
    Inherits BaseThemePage
    Implements System.Web.SessionState.IRequiresSessionState


#Region "Business Code"
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)


        'Grab report setup information
        Dim rpt As GARRATO.GarroNex.BLL.Report = GARRATO.GarroNex.BLL.Report.GetItem(New Guid(Request.QueryString("ReportId")))
        Title = rpt.Name

        'Get the report dataset from the cache or load it and save it to cache
        Dim ds As Object = Cache(Request.QueryString("ReportDataSetKey"))
        Dim ReportDataset As GARRATO.GarroNex.BLL.ReportDataSet = Nothing
        If TypeOf ds Is GARRATO.GarroNex.BLL.ReportDataSet Then
            ReportDataset = DirectCast(ds, GARRATO.GarroNex.BLL.ReportDataSet)
        Else
            Dim ReportDataAdapter As New GARRATO.GarroNex.BLL.ReportDataSetAdapter
            ReportDataset = New GARRATO.GarroNex.BLL.ReportDataSet()
            ReportDataAdapter.Fill(ReportDataset, ds)
        End If

        'Add localized strings to the dataset
        ReportDataset.LocaleTextTable = Util.LocaleTextTable
        ReportDataset.DisplayName = "Localized Strings"

        'Create a new report instance
        Dim report As New DevExpress.XtraReports.UI.XtraReport
        report.LoadLayout(CType(rpt.GetReportContent, System.IO.Stream))

        report.ScriptReferences = GARRATO.GarroNex.BLL.AyaBizUtils.GetBizObjectLibraryDllPaths

        'Set the report datasource
        If ReportDataset.Tables.Count = 1 Then
            report.DataSource = ReportDataset
        Else
            report.DataSource = Nothing

            Dim b As DetailReportBand = TryCast(report.Bands(BandKind.DetailReport), DetailReportBand)
            While b IsNot Nothing
                b.DataSource = ReportDataset
                Exit While
            End While
        End If

        'Set the report in the viewer
        ReportViewer1.Report = report


        'Handle signature authorization if necessary
        Dim wonumber As String = Request.QueryString("wonumber") 'We must have a work order id for signature capture to work
        If wonumber IsNot Nothing Then

            'Handle things differently if this is a post back for signature capture as opposed to showing or printing the report
            If Page.IsPostBack Then

                'Get the new signature, which will be get joined in a postback by the javascript code in the signature capture page
                Dim newsig As Object = Page.Request("SIGNLINE")
                'If the object is not empty we will assume that the user signed the report and so we will load the workorder 
                'in question stamp the signature and save it back.
                If newsig IsNot Nothing AndAlso (Not String.IsNullOrWhiteSpace(newsig.ToString)) Then
                    Dim sigHandle As New GARRATO.GarroNex.BLL.AySignature(newsig.ToString)
                    If sigHandle.HasSignature Then
                        Dim valsSigString As String = newsig.ToString

                        Dim wo As GARRATO.GarroNex.BLL.Workorder = GARRATO.GarroNex.BLL.Workorder.GetItem(New Guid(Request.QueryString("wonumber")))
                        wo.WorkorderService.SetSignature = newsig.ToString
                        wo.Save()
                    End If
                End If

            Else
                'Not a Post back but is this a work order report with a signature requested?
                'If so set up teh signature capture.
                'Set the signature line at the bottom
                sigdiv.Visible = True
                lblSignTitleTop.Visible = True
                'Set the strings
                lblSignTitleTop.Text = Util.GlobalSettings.SignatureTitle
                lblSignTitle.Text = lblSignTitleTop.Text
                lblSignHeader.Text = Util.GlobalSettings.SignatureHeader
                lblSignFooter.Text = Util.GlobalSettings.SignatureFooter

            End If

        Else 'Not a WO report
            'Report is not a workorder report, hide sign div
            sigdiv.Visible = False
            lblSignTitleTop.Visible = False
        End If

    End Sub

    Friend Shared Sub SetRTLSetting(report As XtraReport, rtl As Boolean)
        If rtl Then
            report.RightToLeft = DevExpress.XtraReports.UI.RightToLeft.Yes
            report.RightToLeftLayout = DevExpress.XtraReports.UI.RightToLeftLayout.Yes
        Else
            DirectCast(report.Watermark, DevExpress.XtraPrinting.Drawing.PageWatermark).Text = ""

        End If
    End Sub
#End Region

End Class
