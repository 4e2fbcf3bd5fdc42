Imports GARRATO.GarroNex.BLL

''' <summary>
''' Lists every rate returned by Rates.GetItems(True) as read-only HTML. Label texts are looked up
''' once, then each rate gets a header and a two-column table with its region, rate, type, charge,
''' cost, account number and description. The markup is built in one StringBuilder and handed to the
''' litDetails literal at the end.
''' </summary>
Public Class RatesView
    Inherits BaseThemePage
    Implements System.Web.SessionState.IRequiresSessionState

    Protected rsm As Telerik.Web.UI.RadScriptManager
    Protected rfd As Telerik.Web.UI.RadFormDecorator
    Protected litDetails As System.Web.UI.WebControls.Literal
    Protected form1 As System.Web.UI.HtmlControls.HtmlForm

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        Util.Localize(Page)
        ' The localized title set here is also reused as the page header text further down.
        Page.Title = Util.LocaleText("Common.Rates")

        Dim s As New System.Text.StringBuilder()

        'Rates section
        Dim rateList As Rates = Rates.GetItems(True)
        ' Labels are fetched once before the loop so each rate's table reuses them.
        Dim rateNoun As String = Util.LocaleText("Schedule.Rate")
        Dim rateTypeLocale As String = Util.LocaleText("Rate.RateType")
        Dim rateTypeTime As String = Util.LocaleText("Rate.RateType.Time")
        Dim rateTypeItem As String = Util.LocaleText("Rate.RateType.Item")
        Dim chargeLocale As String = Util.LocaleText("Common.Charge")
        Dim costLocale As String = Util.LocaleText("Common.Cost")
        Dim accountNumberLocale As String = Util.LocaleText("Rate.AccountNumber")
        Dim descriptionLocale As String = Util.LocaleText("Common.Description")
        Dim regionLocale As String = Util.LocaleText("Common.Region")
        ' The region list is indexed by each rate's RegionID to show the region name instead of
        ' its ID.
        Dim regions As RegionList = RegionList.GetList("")

        s.Append("<div class=divHeader>" & Page.Title & "</div><br/>")


        'Rates list
        For Each r As Rate In rateList
            s.Append("<div class='divSectionHeader'>")
            s.Append(Server.HtmlEncode(r.Name))
            s.Append("<div class='divSectionHeaderRight'>")
            s.Append("</div></div><div class='divSectionData'><table class='TableData' width = '100%'>")
            s.Append("<tr><td class='tdHead'>")
            s.Append(regionLocale)
            s.Append("</td><td>")
            s.Append(Server.HtmlEncode(regions(r.RegionID)))
            s.Append("<tr><td class='tdHead'>")
            s.Append(rateNoun)
            s.Append("</td><td>")
            s.Append(r.ContractRate.ToString())
            s.Append("<tr><td class='tdHead'>")
            s.Append(rateTypeLocale)
            s.Append("</td><td>")
            ' Only RateTypes.Service shows the time label; any other rate type shows the item
            ' label.
            s.Append(If(CType(r.RateType, RateTypes) = RateTypes.Service, rateTypeTime, rateTypeItem))
            s.Append("<tr><td class='tdHead'>")
            s.Append(chargeLocale)
            s.Append("</td><td>")
            ' The "0.00" format always gives two decimals, so a charge of 12.5 shows as "12.50".
            s.Append(r.Charge.ToString("0.00"))
            s.Append("<tr><td class='tdHead'>")
            s.Append(costLocale)
            s.Append("</td><td>")
            s.Append(r.Cost.ToString("0.00"))
            s.Append("<tr><td class='tdHead'>")
            s.Append(accountNumberLocale)
            s.Append("</td><td>")
            s.Append(Server.HtmlEncode(r.AccountNumber))
            s.Append("<tr><td class='tdHead'>")
            s.Append(descriptionLocale)
            s.Append("</td><td>")
            ' The description goes through Util.StringWebify, not Server.HtmlEncode like the name,
            ' region and account number.
            s.Append(Util.StringWebify(r.Description))
            s.Append("</td></tr></table></div><br />")
        Next

        ' The literal is set only once, after every rate's markup has been appended.
        litDetails.Text = s.ToString()
    End Sub
End Class
