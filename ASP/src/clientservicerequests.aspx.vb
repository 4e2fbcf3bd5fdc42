Imports GARRATO.GarroNex.BLL
Imports Telerik.Web.UI
Imports System.Web.UI
Imports System.Web.UI.WebControls

Partial Class ClientServiceRequests
    Inherits BaseThemePage

    Public mDataSource As ClientServiceRequestList

    ''' <summary>
    ''' Users who are neither client nor head office accounts, or who have a ClientServiceRequest
    ''' right below 2, are denied before loading.
    ''' </summary>
    Protected Sub Page_Init()

        If Not Util.CurrentUser.IsClientOrHeadOfficeAccount OrElse AyaBizUtils.Right("Object.ClientServiceRequest") < 2 Then
            Util.Denied(Context)
        End If

    End Sub

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)

        divError.Visible = False
        ' The client picker is filled only on the first request, not on postbacks or AJAX
        ' callbacks.
        If Not IsPostBack AndAlso Not IsAjaxCallback Then
            'Mandant Lesen
            Dim myuser As User
            myuser = Util.CurrentUser
            If myuser.IsHeadOfficeAccount Then
                Dim ddlMandant As DropDownList = CType(Me.mnu.Items.FindItemByValue("create").FindControl("ddlMandant"), DropDownList)
                ' The empty GUID entry stands for all clients. DataSource then loads the whole
                ' head office list, and "new" refuses it.
                ddlMandant.Items.Add(New ListItem(Util.LocaleText("Alle"), Guid.Empty.ToString))
                For Each client As ClientPickList.ClientPickListInfo In ClientPickList.GetListForHeadOffice(myuser.HeadOfficeID)
                    ddlMandant.Items.Add(New ListItem(client.Name, client.ID.ToString))
                Next
                ddlMandant.SelectedValue = Guid.Empty.ToString
            Else
                ' Only head office users get the client picker, so the create item is hidden for
                ' everyone else.
                Me.mnu.Items.FindItemByValue("create").Visible = False
            End If
            Util.Localize(Page)
            Util.LocalizeGrid(Me.Grid)

        End If
        Title = Util.LocaleText("ClientServiceRequests2BeDone")
        ' Right thresholds: 2 may view, above 2 shows "new", above 1 shows refresh.
        mnu.Items.FindItemByValue("new").Visible = AyaBizUtils.Right("Object.ClientServiceRequest") > 2

        mnu.Items.FindItemByValue("refresh").Visible = AyaBizUtils.Right("Object.ClientServiceRequest") > 1



    End Sub

    ''' <summary>
    ''' Every full postback drops the cached list and rebinds, so a changed client selection is
    ''' picked up. AJAX callbacks keep the cache.
    ''' </summary>
    Protected Sub Page_LoadComplete(ByVal sender As Object, ByVal e As EventArgs)
        If IsPostBack AndAlso Not IsAjaxCallback Then
            Me.Reload()
            Me.Grid.Rebind()
        End If
    End Sub
    Private Sub Reload()
        mDataSource = Nothing
        ' This key must match the one DataSource reads and writes.
        Session.Remove("DBO.ClientServiceRequestList")
        Me.Grid.DataSource = Nothing
    End Sub
    ''' <summary>
    ''' Lookup order is field, then session, then a load chosen by account type. For a user of
    ''' neither type the result stays Nothing, and Nothing is stored in session.
    ''' </summary>
    Protected ReadOnly Property DataSource() As ClientServiceRequestList
        Get
            If mDataSource IsNot Nothing Then
                Return mDataSource
            End If
            mDataSource = Session("DBO.ClientServiceRequestList")
            If mDataSource Is Nothing Then
                Try
                    Dim myuser As User
                    myuser = Util.CurrentUser
                    If myuser.IsClientAccount Then
                        mDataSource = ClientServiceRequestList.GetListForClient(myuser.ClientID)
                    ElseIf myuser.IsHeadOfficeAccount Then
                        Dim ddlMandant As DropDownList = CType(Me.mnu.Items.FindItemByValue("create").FindControl("ddlMandant"), DropDownList)
                        Dim MandantID As New Guid(ddlMandant.SelectedValue)
                        If MandantID = Guid.Empty Then
                            mDataSource = ClientServiceRequestList.GetListForHeadOffice(myuser.HeadOfficeID)
                        Else
                            mDataSource = ClientServiceRequestList.GetListForClient(MandantID)
                        End If
                    End If
                    Session("DBO.ClientServiceRequestList") = mDataSource
                Catch ex As Security.SecurityException
                    Util.Denied(Context)
                End Try
            End If
            Return mDataSource
        End Get
    End Property

    Protected Sub Grid_NeedDataSource(ByVal source As Object, ByVal e As Telerik.Web.UI.GridNeedDataSourceEventArgs)
        Me.Grid.DataSource = Me.DataSource
    End Sub

    Protected Sub Grid_ItemDataBound(ByVal sender As Object, ByVal e As Telerik.Web.UI.GridItemEventArgs)
        Dim item As Telerik.Web.UI.GridDataItem = TryCast(e.Item, GridDataItem)
        If item IsNot Nothing Then
            Dim rowview As ClientServiceRequestList.ClientServiceRequestListInfo = CType(e.Item.DataItem, ClientServiceRequestList.ClientServiceRequestListInfo)
            Dim gncell As GridNameValueCellItem
            gncell = rowview.LT_O_ClientServiceRequest
            Dim gnGridCell As Telerik.Web.UI.GridDataItem = TryCast(e.Item, GridDataItem)
            Dim column As GridColumn = e.Item.OwnerTableView.Columns.FindByUniqueName("LT_O_ClientServiceRequest")
            Dim HyperLink As System.Web.UI.WebControls.HyperLink = TryCast(gnGridCell(column).Controls(0), System.Web.UI.WebControls.HyperLink)
            ' Links are set only for non-empty IDs. Otherwise the hyperlink keeps its markup
            ' defaults.
            If gncell.Value <> Guid.Empty Then
                HyperLink.NavigateUrl = "clientservicerequestedit.aspx?id=" & gncell.Value.ToString
                HyperLink.Target = "_blank"
            End If
            gncell = CType(e.Item.DataItem, ClientServiceRequestList.ClientServiceRequestListInfo).LT_O_Workorder
            column = e.Item.OwnerTableView.Columns.FindByUniqueName("LT_O_Workorder")
            HyperLink = TryCast(gnGridCell(column).Controls(0), System.Web.UI.WebControls.HyperLink)
            If gncell.Value <> Guid.Empty Then
                ' A work order link needs both a configured client work order report and a
                ' Workorder right above 1.
                If Util.IntegrationData.ClientWorkorderReportID <> Guid.Empty AndAlso AyaBizUtils.Right(AyaBizUtils.RIGHTS_RELATED_CWO) > 1 Then
                    HyperLink.NavigateUrl = "clientworkorderview.aspx?id=" & gncell.Value.ToString
                    HyperLink.Target = "_blank"
                End If
            End If
        End If
    End Sub

    Protected Sub mnu_ItemClick(ByVal sender As Object, ByVal e As Telerik.Web.UI.RadMenuEventArgs)
        Select Case CType(e.Item, ControlItem).Value
            Case "new"
                Dim myuser As User = Util.CurrentUser
                Dim mid As Guid = Guid.Empty
                If myuser.IsClientAccount Then
                    mid = myuser.ClientID
                ElseIf myuser.IsHeadOfficeAccount Then
                    Dim ddlMandant As DropDownList = CType(Me.mnu.Items.FindItemByValue("create").FindControl("ddlMandant"), DropDownList)
                    mid = New Guid(ddlMandant.SelectedValue)
                End If
                ' Head office users with "all" selected, and users of neither type, get an error
                ' instead of a new request window.
                If mid = Guid.Empty Then
                    divError.Visible = True
                    phErrors.Controls.Add(New LiteralControl(Util.LocaleText("sel_Mandant")))
                    Return
                End If
                divError.Visible = False
                Dim url As String = "clientservicerequestedit.aspx?newClienrtid=" & mid.ToString

                Response.Write("<script language='javascript'>")
                Response.Write("var w = window.open('" & url & "','_blank');")
                Response.Write("</script>")

        End Select
    End Sub
End Class
