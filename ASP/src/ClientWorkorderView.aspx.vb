Imports System.Web.Caching
Imports GARRATO.GarroNex.BLL

'Accepts the rowkey, displays report
Partial Public Class ClientWorkorderView
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    Protected form1 As System.Web.UI.HtmlControls.HtmlForm

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim rowKey As String = Request.QueryString(Const_qsWorkorderID)
        Dim entityID As Guid = Guid.Empty
        If (Not String.IsNullOrEmpty(rowKey)) Then
            entityID = New Guid(rowKey)
        Else
            Throw New ApplicationException("ID can not be missing")
        End If

        Dim reportData As Object = Nothing

        'Get the report object
        Dim rep As Report = Report.GetItem(Util.IntegrationData.ClientWorkorderReportID)
        Dim reportKey As String = rep.ReportKey

        'Fetch Data
        If reportKey = WorkorderServiceList.ReportKey Then
            reportData = WorkorderServiceList.GetListForSingleItem(entityID)
        Else
            reportData = WorkorderServiceDetailedReportData.GetItem(entityID)
        End If

        'Store this entity data list in cache and pass the 
        'Data key as a query parameter. 
        'This will allow the report data to be localized and rebound to
        'the report when the report is displayed
        'NOTE that the cache is made user specific and
        'the user id will be passed along with the CACHEKEY
        If (Not reportData Is Nothing) Then
            Cache.Insert(Util.CurrentUserID.ToString & reportKey, reportData, Nothing, Cache.NoAbsoluteExpiration, TimeSpan.FromMinutes(2))
            Response.Redirect("reportview.aspx?ReportId=" & rep.ID.ToString & "&ReportDataSetKey=" & Util.CurrentUserID.ToString & reportKey)
        Else
            Response.Write("<div style='margin-top: 200px; margin-left:100px;font-size:16px'>Error:<br>Report can not be generated because of missing data</div>")
        End If

    End Sub

End Class
