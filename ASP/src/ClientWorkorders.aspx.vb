Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports GARRATO.GarroNex

Partial Public Class ClientWorkorders
    Inherits BaseThemePage

#Region "properties"
    ''' <summary>
    ''' The field holds the list for this request only; the session entry keeps it across requests
    ''' until DataSourceClear removes it.
    ''' </summary>
    Public mDataSource As BLL.ClientWorkorderListEx
    Protected ReadOnly Property DataSource() As BLL.ClientWorkorderListEx
        Get
            If mDataSource IsNot Nothing Then Return mDataSource
            mDataSource = DirectCast(Session(A.M.A(34108)), BLL.ClientWorkorderListEx)

            'If the cache could not supply the dataset then create it and Set the cache
            If (mDataSource Is Nothing) Then
                ' The list is rebuilt only when the session has none, and it uses the current
                ' state of the menu's closed checkbox and client dropdown.
                Try
                    Dim cbShowClosed As CheckBox = DirectCast(mnu.Items.FindItemByValue("shw").FindControl("shw"), CheckBox)
                    Dim c As BLL.User = Util.CurrentUser

                    ' A client account is always limited to its own ClientID; only a head office
                    ' account can pick a client.
                    If c.IsClientAccount Then
                        mDataSource = BLL.ClientWorkorderListEx.GetListForClient(c.ClientID, cbShowClosed.Checked)
                    ElseIf c.IsHeadOfficeAccount Then
                        Dim dlClients As DropDownList = DirectCast(mnu.Items.FindItemByValue("hoclt").FindControl("hoclt"), DropDownList)
                        ' The "All clients" entry added in Page_Load carries Guid.Empty, so any
                        ' other value is one of this head office's clients.
                        Dim SelectedClientID As Guid = New Guid(dlClients.SelectedValue)
                        If SelectedClientID = Guid.Empty Then 'as head office and no specific client selected
                            mDataSource = BLL.ClientWorkorderListEx.GetListForHeadOffice(c.HeadOfficeID, cbShowClosed.Checked)
                        Else 'by selected client
                            mDataSource = BLL.ClientWorkorderListEx.GetListForClient(SelectedClientID, cbShowClosed.Checked)
                        End If
                    End If

                    ' A Nothing result is stored as well, and the next read rebuilds it.
                    Session(A.M.A(34108)) = mDataSource
                Catch ex As System.Security.SecurityException
                    ' Rights failures while fetching the list go to the denied handler and are not
                    ' shown as an error.
                    Util.Denied(Context)
                End Try
            End If

            Return mDataSource
        End Get
    End Property

    ''' <summary>
    ''' Dispose of the working dataview
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub DataSourceClear()
        ' All three are cleared so the next NeedDataSource fetches again with the current filter
        ' values.
        mDataSource = Nothing
        Session.Remove(A.M.A(34108))
        Grid.DataSource = Nothing
    End Sub
#End Region

    Protected Sub Page_Init()
        'Verify it's a client account and check rights
        If Util.CurrentUser.IsClientOrHeadOfficeAccount Then
            ' A right level below 2, or an account that is neither client nor head office, reaches
            ' Denied.
            Dim nWoCl As Integer = BLL.AyaBizUtils.Right(BLL.AyaBizUtils.RIGHTS_RELATED_CWO)
            If nWoCl >= 2 Then Exit Sub
        End If
        Util.Denied(Context)
    End Sub

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        divError.Visible = False

        If Not IsPostBack Then
            If Not Me.IsAjaxCallback Then
                'set dropdown control that isn't server control so not remembering values
                Dim u As BLL.User = Util.CurrentUser
                If u.IsHeadOfficeAccount Then
                    Dim dlClients As DropDownList = DirectCast(mnu.Items.FindItemByValue("hoclt").FindControl("hoclt"), DropDownList)
                    ' Guid.Empty here means the whole head office in DataSource.
                    dlClients.Items.Add(New ListItem(Util.LocaleText("AllClients"), Guid.Empty.ToString()))
                    Dim pk As BLL.ClientPickList = BLL.ClientPickList.GetListForHeadOffice(u.HeadOfficeID)
                    For Each p As BLL.ClientPickList.ClientPickListInfo In pk
                        dlClients.Items.Add(New ListItem(p.Name, p.ID.ToString))
                    Next
                    dlClients.SelectedValue = Guid.Empty.ToString
                Else 'client account
                    ' Client accounts never read this dropdown, so it is hidden.
                    mnu.Items.FindItemByValue("hoclt").Visible = False
                End If

                'Localize
                Util.Localize(Me.Page)
                Util.LocalizeGrid(Grid)
            End If
        End If

        Me.Title = Util.LocaleText("ClientWorkorderActivityTitle")
        'hide wiki area if not allowed
        If Not Util.IntegrationData.ClientViewWorkorderWiki Then
            ' This runs on every request, postbacks included, so the column stays hidden.
            Dim c As Telerik.Web.UI.GridColumn
            c = Grid.Columns.FindByUniqueName("wti")
            c.Visible = False
        End If
    End Sub

    Protected Sub Page_LoadComplete(sender As Object, e As EventArgs)
        ' A full postback comes from a menu filter change, so the cached list is dropped and
        ' rebuilt. AJAX callbacks keep the session list.
        If IsPostBack AndAlso Not Me.IsAjaxCallback Then
            DataSourceClear()
            Grid.Rebind()
        End If
    End Sub

#Region "Grid Items"
    Protected Sub Grid_NeedDataSource(ByVal source As Object, ByVal e As Telerik.Web.UI.GridNeedDataSourceEventArgs)
        Grid.DataSource = DataSource
    End Sub
    Protected Sub Grid_ItemDataBound(ByVal sender As Object, ByVal e As Telerik.Web.UI.GridItemEventArgs)

        'THE FOLLOWING CODE PREPARES THE GRID COLUMNS TO BE MADE INTO HYPERLINKS SO 
        'THAT THE ROW ITEMS CAN BE OPENED IN A NEW WINDOW BY THE BROWSER
        If TypeOf e.Item Is Telerik.Web.UI.GridDataItem Then
            'Get the datakey in a way that actually works for a change
            Dim nWoID As Guid = DirectCast(e.Item.DataItem, BLL.ClientWorkorderListEx.ClientWorkorderListExInfo).ID
            Dim di As Telerik.Web.UI.GridDataItem = TryCast(e.Item, Telerik.Web.UI.GridDataItem)
            Dim bHasWiki As Boolean = DirectCast(e.Item.DataItem, BLL.ClientWorkorderListEx.ClientWorkorderListExInfo).HasWikiPage

            ' Rows with an empty ID get no links.
            If nWoID <> Guid.Empty Then
                'Setup link data to open a new window with URL that the browser will recognize
                If Util.IntegrationData.ClientWorkorderReportID <> Guid.Empty Then
                    Dim col As Telerik.Web.UI.GridColumn = e.Item.OwnerTableView.Columns.FindByUniqueName("woov")
                    Dim hl As WebControls.HyperLink = TryCast(DirectCast(di, Telerik.Web.UI.GridEditableItem)(col).Controls(0), WebControls.HyperLink)
                    'row url item
                    hl.NavigateUrl = "clientworkorderview.aspx?id=" & nWoID.ToString
                    ' Both links use the same target name, so they open in the same named browser
                    ' window.
                    hl.Target = A.M.A(12577)
                End If

                If Util.IntegrationData.ClientViewWorkorderWiki Then
                    '#Wiki url
                    If bHasWiki Then
                        Dim col2 As Telerik.Web.UI.GridColumn = e.Item.OwnerTableView.Columns.FindByUniqueName("wti")
                        Dim hl As WebControls.HyperLink = TryCast(DirectCast(di, Telerik.Web.UI.GridEditableItem)(col2).Controls(0), WebControls.HyperLink)
                        hl.NavigateUrl = "wiki.aspx?" & BLL.TypeAndID.ToAyaURLQueryParameter(BLL.RootObjectTypes.Workorder, nWoID)
                        hl.Target = A.M.A(12577)
                        hl.ImageUrl = "Images/toolbar/doc.gif"
                        hl.ToolTip = Util.LocaleText("ViewWikiPage")
                    End If
                End If
            End If
        End If

    End Sub
#End Region

    Protected Sub mnu_ItemClick(ByVal sender As Object, ByVal e As Telerik.Web.UI.RadMenuEventArgs)


    End Sub

    Protected Sub Grid_Init(sender As Object, e As EventArgs)
        'remove undesired default filter menu options
        Dim gfm As Telerik.Web.UI.GridFilterMenu = Grid.FilterMenu
        ' Options are matched by their menu text, and any that are not found are skipped.
        RemoveFilterMenuItem(gfm, A.M.A(34380))
        RemoveFilterMenuItem(gfm, A.M.A(34393))
        RemoveFilterMenuItem(gfm, A.M.A(34412))
        RemoveFilterMenuItem(gfm, A.M.A(34427))
        RemoveFilterMenuItem(gfm, A.M.A(34448))
        RemoveFilterMenuItem(gfm, A.M.A(34463))
    End Sub
    Private Sub RemoveFilterMenuItem(gfm As Telerik.Web.UI.GridFilterMenu, sItem As String)
        Dim fm As Telerik.Web.UI.RadMenuItem = gfm.Items.FindItemByText(sItem)
        If fm IsNot Nothing Then
            gfm.Items.Remove(fm)
        End If
    End Sub

End Class
