Imports GARRATO.GarroNex.BLL
Imports Telerik.Web.Ui

Partial Public Class ClientClientServiceRequests
    Inherits BaseThemePage
    Implements System.Web.SessionState.IRequiresSessionState 'This is Telerik's additional requirement to get around their client-call 'feature' of resetting the session

#Region "Properites"
    Public mDataSource As ClientClientServiceRequestList

    Protected ReadOnly Property DataSource() As ClientClientServiceRequestList
        Get
            ' The list is cached in the field for this request and in Session across requests. It
            ' is fetched only when both are empty, and ResetData clears both.
            If mDataSource Is Nothing Then
                mDataSource = CType(Session("ClientClientServiceRequests"), ClientClientServiceRequestList)
                If mDataSource Is Nothing Then
                    Try
                        With Util.CurrentUser
                            If .IsClientAccount Then
                                mDataSource = ClientClientServiceRequestList.GetListForClient(.ClientID)
                            ElseIf .IsHeadOfficeAccount Then
                                Dim rccClient As RadComboBox = CType(mnu.Items.FindItemByValue("client").FindControl("rccClient"), RadComboBox)
                                ' The placeholder item carries Guid.Empty, so until a client is
                                ' picked a head-office user sees the list for the whole head
                                ' office.
                                If New Guid(rccClient.SelectedValue) = Guid.Empty Then
                                    mDataSource = ClientClientServiceRequestList.GetListForHeadOffice(.HeadOfficeID)
                                Else
                                    mDataSource = ClientClientServiceRequestList.GetListForClient(New Guid(rccClient.SelectedValue))
                                End If
                            End If
                            ' When the user is neither a client nor a head-office account, Nothing
                            ' is stored here, so every later read fetches again.
                            Session("ClientClientServiceRequests") = mDataSource
                        End With
                    Catch ex As System.Security.SecurityException
                        ' A business-layer rights failure while fetching ends in the denied page,
                        ' not an error.
                        Util.Denied(Context)
                    End Try
                End If
            End If
            Return mDataSource
        End Get
    End Property

    ''' <summary>
    ''' All three copies must be cleared together, or NeedDataSource would be handed the stale list.
    ''' </summary>
    Private Sub ResetData()
        mDataSource = Nothing
        Session.Remove("ClientClientServiceRequests")
        Grid.DataSource = Nothing
    End Sub
#End Region

#Region "Pageevents"
    Protected Sub Page_Init()
        ' A rights level below 2 denies the page outright. The "new" item below needs more than 2.
        If Not Util.CurrentUser.IsClientOrHeadOfficeAccount OrElse AyaBizUtils.Right(AyaBizUtils.RIGHTS_RELATED_CLIENTSERVICEREQUESTS) < 2 Then Util.Denied(Context)

    End Sub

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        divError.Visible = False

        If Not IsPostBack AndAlso Not IsAjaxCallback Then
            With Util.CurrentUser
                If .IsHeadOfficeAccount Then
                    Dim rcc As RadComboBox = CType(mnu.Items.FindItemByValue("client").FindControl("rccClient"), RadComboBox)
                    ' This placeholder must stay first and stay selected so the list defaults to
                    ' the head-office-wide view.
                    rcc.Items.Add(New RadComboBoxItem(Util.LocaleText("<click to select and load>"), Guid.Empty.ToString))
                    For Each clientInfo As ClientPickList.ClientPickListInfo In ClientPickList.GetListForHeadOffice(.HeadOfficeID)
                        rcc.Items.Add(New RadComboBoxItem(clientInfo.Name, clientInfo.ID.ToString))
                    Next
                    rcc.SelectedValue = Guid.Empty.ToString
                Else
                    mnu.Items.FindItemByValue("client").Visible = False
                End If
            End With

            Util.Localize(Page)
            Util.LocalizeGrid(Grid)
        End If 'Not IsPostBack 

        Title = Util.LocaleText("Client Client Service Requests")
        mnu.Items.FindItemByValue("new").Visible = AyaBizUtils.Right(AyaBizUtils.RIGHTS_RELATED_CLIENTSERVICEREQUESTS) > 2

        mnu.Items.FindItemByValue("refresh").Visible = AyaBizUtils.Right(AyaBizUtils.RIGHTS_RELATED_CLIENTSERVICEREQUESTS) > 1
    End Sub

    Protected Sub Page_LoadComplete(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Every full postback drops the cached list and refetches, so a new client choice takes
        ' effect. AJAX callbacks such as paging and filtering skip this and reuse the session
        ' copy.
        If IsPostBack AndAlso Not IsAjaxCallback Then
            Me.ResetData()
            Grid.Rebind()
        End If 'IsPostBack and not ajax callback
    End Sub
#End Region

#Region "Grid events"
    Protected Sub Grid_NeedDataSource(ByVal source As Object, ByVal e As Telerik.Web.UI.GridNeedDataSourceEventArgs)
        Grid.DataSource = Me.DataSource
    End Sub

    Protected Sub Grid_ItemDataBound(ByVal sender As Object, ByVal e As Telerik.Web.UI.GridItemEventArgs)
        Dim item As Telerik.Web.UI.GridDataItem = TryCast(e.Item, Telerik.Web.UI.GridDataItem)
        If item IsNot Nothing Then 'Doesn't get called on footers/headers/paging etc
            Dim id As Guid = CType(e.Item.DataItem, ClientClientServiceRequestList.ClientClientServiceRequestListInfo).ID
            Dim hyp As System.Web.UI.WebControls.HyperLink
            Dim column As Telerik.Web.UI.GridColumn

            'Grid name (required)
            column = e.Item.OwnerTableView.Columns.FindByUniqueName("Name")
            ' This assumes the column's first control is a HyperLink. Rows with an empty ID keep
            ' no link.
            hyp = TryCast(item(column).Controls(0), System.Web.UI.WebControls.HyperLink)

            If id <> Guid.Empty Then
                hyp.NavigateUrl = "clientservicerequestedit.aspx?id=" & id.ToString
                hyp.Target = "_top"
            End If

            'Workorder link
            id = CType(e.Item.DataItem, ClientClientServiceRequestList.ClientClientServiceRequestListInfo).WorkorderID
            column = e.Item.OwnerTableView.Columns.FindByUniqueName("WorkorderNumber")
            hyp = TryCast(item(column).Controls(0), System.Web.UI.WebControls.HyperLink)
            ' The work order number stays as unlinked text unless there is a work order, a
            ' printout report is defined, and the user's right is above 1.
            If id <> Guid.Empty Then
                If Util.IntegrationData.ClientWorkorderReportID <> Guid.Empty Then
                    'Only enable link to report if one has been defined
                    If AyaBizUtils.Right(AyaBizUtils.RIGHTS_RELATED_CWO) > 1 Then
                        hyp.NavigateUrl = "clientworkorderview.aspx?id=" & id.ToString
                        hyp.Target = "_top"
                    End If 'Right is not denied
                End If 'report defined
            End If 'non empty id
        End If 'not nothing
    End Sub

#End Region

#Region "Toolbar"

    Protected Sub mnu_ItemClick(ByVal sender As Object, ByVal e As Telerik.Web.UI.RadMenuEventArgs)
        Dim id As Guid = Guid.Empty
        Dim rcc As RadComboBox
        Select Case CType(e.Item, ControlItem).Value
            Case "new"
                With Util.CurrentUser
                    If .IsClientAccount Then
                        id = .ClientID
                    ElseIf .IsHeadOfficeAccount Then
                        rcc = CType(mnu.Items.FindItemByValue("client").FindControl("rccClient"), RadComboBox)
                        id = New Guid(rcc.SelectedValue)
                    End If

                    ' Guid.Empty here means a head-office user left the placeholder selected.
                    If id = Guid.Empty Then
                        'They're head office and still haven't selected a client
                        divError.Visible = True
                        phErrors.Controls.Add(New LiteralControl("You must select a client to refresh"))
                        Exit Sub
                    Else
                        divError.Visible = False
                    End If

                    'Redirect to page and tell it to refresh
                    Dim strQuery As String = "ReloadClientid=" & id.ToString
                    ' A zero-second meta refresh reloads this page with the chosen client in the
                    ' query string.
                    Response.Write("<html>")
                    Response.Write("<head><meta http-equiv=""refresh"" content=""0;url=ClientClientServiceRequests.aspx?" & strQuery & """ /></head>")
                    Response.Write("</html>")
                End With

        End Select
    End Sub

#End Region

#Region "Filter Menu"
    Protected Sub Grid_Init(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim filterMenu As Telerik.Web.UI.GridFilterMenu = Grid.FilterMenu
        Me.HideFilterMenuOption(filterMenu, "NoFilter")
        Me.HideFilterMenuOption(filterMenu, "Contains")
        Me.HideFilterMenuOption(filterMenu, "DoesNotContain")
        Me.HideFilterMenuOption(filterMenu, "StartsWith")
        Me.HideFilterMenuOption(filterMenu, "EndsWith")
        Me.HideFilterMenuOption(filterMenu, "EqualTo")
    End Sub

    Private Sub HideFilterMenuOption(ByVal rgcmFilter As Telerik.Web.UI.GridFilterMenu, ByVal fieldName As String)
        ' Matching is by the item's displayed text. When no item has that text, nothing is
        ' removed.
        Dim menuItem As Telerik.Web.UI.RadMenuItem = CType(rgcmFilter.Items.FindItemByText(fieldName), Telerik.Web.UI.RadMenuItem)
        If Not menuItem Is Nothing Then
            rgcmFilter.Items.Remove(menuItem)
        End If
    End Sub
#End Region


End Class
