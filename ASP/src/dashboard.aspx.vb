Imports GARRATO.GarroNex.BLL
Imports Telerik.Web.UI
Imports System.Text

Partial Class dashboard
    Inherits BaseThemePage

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        Util.Localize(Me.Page)
        Me.Page.Title = Util.LocaleText("DashBoard")
        CreateTableView()


    End Sub


    ''' <summary>
    ''' Builds the personal and the company panel as HTML tables and sets their float layout. Each
    ''' panel is filled only when its visibility flag is set.
    ''' </summary>
    Private Sub CreateTableView()
        Dim mydb As DashBoardInfo
        Dim sb As StringBuilder
        mydb = DashBoardInfo.Get(Util.LocaleText("Name"))
        If mydb.MyPanelVisible Then

            sb = New StringBuilder
            ' The header row spans all five columns and shows the signed-in user's name. The list
            ' sections add their rows after it.
            sb = sb.Append("<table  style=""width:98%;border-style: solid; border-width: 1px;""  cellspacing=""2"" cellpadding=""2"" ><tr><td colspan=""5"">" & HttpUtility.HtmlEncode(System.Threading.Thread.CurrentPrincipal.Identity.Name) & "</td></tr>")

            If mydb.HasMyOverdueList Then
                AppendDashBoardTable(mydb.myOverdueList, "OverdueWorkorders", sb)
            End If
            If mydb.HasMyScheduledList Then
                AppendDashBoardTable(mydb.myScheduledList, "ScheduledWorkorders", sb)
            End If
            If mydb.HasMyServiceRateSummaryList Then
                AppendDashBoardTable(mydb.myServiceRateSummaryList, "Rate Summary", sb)
            End If
            If mydb.HasMyReminderList Then
                AppendDashBoardTable(mydb.myRemindersList, "Reminders", sb)

            End If
            If mydb.HasMyNewMemoList Then
                AppendDashBoardTable(mydb.myNewMemosList, "newMemos", sb)

            End If


            Me.litMy.Text = sb.ToString

        End If
        If mydb.CompPanelVisible Then
            sb = New StringBuilder
            ' Same layout as the personal table, headed by the company or region name.
            sb = sb.Append("<table  style=""width:98%;border-style: solid; border-width: 1px;""  cellspacing=""2"" cellpadding=""2"" ><tr><td colspan=""5"">" & HttpUtility.HtmlEncode(mydb.CurrentCompanyOrRegionName) & "</td></tr>")


            If mydb.HasCompNotAssignedList Then
                AppendDashBoardTable(mydb.compNotAssignedList, "WorkordersNotAssigned", sb)
            End If
            If mydb.HasCompOverdueList Then
                AppendDashBoardTable(mydb.compOverdueList, "OverdueWorkorders", sb)
            End If
            If mydb.HasCompScheduledList Then
                AppendDashBoardTable(mydb.compScheduledList, "ScheduledWorkorders", sb)
            End If
            If mydb.HasCompServiceRateSummaryList Then
                AppendDashBoardTable(mydb.compServiceRateSummaryList, "Rate Summary", sb)
            End If

            If mydb.HasCompServiceRequestList Then
                AppendDashBoardTable(mydb.compServiceRequestsList, "ClientServiceRequests2BeDone", sb)
            End If


            Me.litCompany.Text = sb.ToString


        End If


        ' When both panels show, they float left side by side. A single visible panel floats
        ' right.
        If mydb.MyPanelVisible AndAlso mydb.CompPanelVisible Then
            pnlCompany.Attributes.Add("style", "float: left")
            pnlMy.Attributes.Add("style", "float: left")
            pnlCompany.Visible = True
            pnlMy.Visible = True
        Else
            If Not mydb.MyPanelVisible Then
                pnlCompany.Visible = True
                pnlMy.Visible = False
                pnlCompany.Attributes.Add("style", "float: right")
            Else
                pnlCompany.Visible = False
                pnlMy.Visible = True
                pnlMy.Attributes.Add("style", "float: right")
            End If
        End If

    End Sub

    ''' <summary>
    ''' Appends a localized title row and one data row of cells. Items with a non-empty ID become
    ''' links that open in a new window. Unlinked items are written only until the first linked
    ''' item; after that they are skipped.
    ''' </summary>
    Private Shared Sub AppendDashBoardTable(ByVal liste As List(Of GARRATO.GarroNex.BLL.DashBoardInfoItem), ByVal myTitle As String, ByVal sb As StringBuilder)

        sb = sb.Append("<tr class=""AyaInfoText""><td style=""width:100%;border-style: solid; border-width: 1px;"" colspan=""5"">" & Util.LocaleText(myTitle) & "</td></tr>")
        Dim LStatusUnKnown As Boolean = False
        sb = sb.Append("<tr style=""border-style: solid; border-width: 1px;"">")

        For Each item As DashBoardInfoItem In liste
            If item.id.ID <> Guid.Empty Then
                sb = sb.Append("<td style=""width:15%; border-style: solid; border-width: 1px;""  colspan=""1"">")
                LStatusUnKnown = True
                sb = sb.Append("<a  href=""" & GetUrl(item.id) & """ target=_blank >")
                sb = sb.Append(HttpUtility.HtmlEncode(item.item))
                sb = sb.Append("</a>")
                sb = sb.Append("</td>")
            Else
                If LStatusUnKnown Then
                    Continue For
                Else
                    sb = sb.Append("<td style=""width:15%; border-style: solid; border-width: 1px;""  colspan=""1"">")
                    sb = sb.Append(HttpUtility.HtmlEncode(item.item))
                    sb = sb.Append("</td>")

                End If
            End If
        Next

        sb = sb.Append("</tr>")
    End Sub

    ''' <summary>
    ''' Maps the item's root object type name to an edit page. Example: "Client" with ID G gives
    ''' "clientedit.aspx?id=G"; a scheduled user opens its work order. Any other name X gives
    ''' "XEdit.aspx", with "?id=" added only for a non-empty ID.
    ''' </summary>
    Private Shared Function GetUrl(ByVal id As TypeAndID) As String
        Dim ret As String = ""
        Dim myroot As String = id.RootObjectType.ToString
        Select Case myroot
            Case "Client"
                ret = "clientedit.aspx?id=" & id.ID.ToString

            Case "Equipment"
                ret = "equipmentedit.aspx?id=" & id.ID.ToString
            Case "WorkorderItemScheduledUser"

                ' Work order links use the ID of the work order returned by the lookup, not the
                ' item's own ID.
                ret = "workorderedit.aspx?id=" & GARRATO.GarroNex.BLL.Workorder.GetWorkorderByRelativeNoMRU(id.RootObjectType, id.ID).ID.ToString
            Case Else
                If id.ID = Guid.Empty Then
                    ret = myroot & "Edit.aspx"
                Else
                    ret = myroot & "Edit.aspx?id=" & id.ID.ToString
                End If

        End Select
        Return ret
    End Function

    Protected Sub btnNewWo_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' If the browser blocks the popup, window.open returns null and the current window
        ' navigates to the editor instead.
        Response.Write("<script language='javascript'>var w = window.open('workordernew.aspx','_blank');  if ((w == null) || (typeof(w) == 'undefined')) { window.location='workordernew.aspx'; }</script>")
    End Sub

    Protected Sub btnNewClient_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Response.Write("<script language='javascript'>var w = window.open('clientedit.aspx','_blank');  if ((w == null) || (typeof(w) == 'undefined')) { window.location='clientedit.aspx'; }</script>")

    End Sub

    ''' <summary>
    ''' The postback alone reruns Page_Load, which rebuilds both tables.
    ''' </summary>
    Protected Sub btnRefresh_Click(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub
End Class
