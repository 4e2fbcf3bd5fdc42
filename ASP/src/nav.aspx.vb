Imports GARRATO.GarroNex.BLL
Imports Telerik.Web.UI

Partial Class nav
    Inherits BaseThemePage

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Page_Init runs before Page_Load, so the items built by LoadNav already exist when the
        ' page is localized.
        If Not IsPostBack Then
            'LOCALIZE
            Util.Localize(Page)
        End If
    End Sub

    ''' <summary>
    ''' Takes no arguments and does two things in order: it turns away client and head office
    ''' accounts, then, on a first request only, fills NavPanel through LoadNav.
    ''' </summary>
    Protected Sub Page_Init()

        ' Client and head office accounts are turned away before any navigation is built.
        If Util.CurrentUser.IsClientOrHeadOfficeAccount() Then
            Util.Denied(Context)
        End If
        ' Items are built only on the first request. A postback does not re-read the rights, so a
        ' rights change shows only after a fresh load.
        If Not IsPostBack Then
            ' LoadNav is the only place that fills NavPanel. Every item in it comes from the
            ' GetNavItem helpers below or from an inline RadPanelItem.
            LoadNav()
        End If

    End Sub

    ''' <summary>
    ''' Adds the top-level entries in a fixed order, and the order of the Items.Add calls is the
    ''' order shown: knowledge base, work order, PM, service contract, tech assist, inventory,
    ''' search, dispatch, bulletin board, wiki, admin, admin tools, tools. Every right check passes
    ''' a RightType or a RootObjectTypes value to AyaBizUtils.Right. Almost every check needs a
    ''' result above 1; TaskGroup in the admin tools group needs a result above 2.
    ''' </summary>
    Private Sub LoadNav()

        ' Only one group can be open at a time.
        NavPanel.ExpandMode = PanelBarExpandMode.SingleExpandedItem

        ' The outer gate only skips the scheduling groups when none of the three rights is held.
        ' Each group below checks its own right again.
        Dim bFoundOne As Boolean = False
        'KNOWLEDGE BASE
        Dim kb As New Telerik.Web.UI.RadPanelItem
        ' The knowledge base entry is added for every user who gets past Page_Init, with no rights
        ' check.
        kb.PreventCollapse = False
        ' Unlike the group headers made by GetNavItemWithValue, this header has its own Target and
        ' NavigateUrl, so clicking it opens a page.
        kb.Target = DefaultPageTarget
        ' The entry point is KnowledgeBasePage & "OverView". Most links below are built by joining
        ' a key onto KnowledgeBasePage in the same way.
        kb.NavigateUrl = KnowledgeBasePage & "OverView"
        kb.ImageUrl = "Images/KB.png"
        kb.Text = "KBName"
        NavPanel.Items.Add(kb)

        'WORK SCHEDULE
        If AyaBizUtils.Right(RightType.WorkOrder) > 1 OrElse AyaBizUtils.Right(RightType.ServiceContractBasic) > 1 OrElse AyaBizUtils.Right(RightType.PMBasic) > 1 Then
            ' For example, a WorkOrder right of 1 with a PMBasic right of 2 sets the flag. Only
            ' the PM group is then built, because each group checks its own right again.
            bFoundOne = True
        End If

        If bFoundOne Then
            ' One variable serves all three scheduling groups. Each group assigns a fresh item
            ' before adding it, so children never carry over.
            Dim ws As Telerik.Web.UI.RadPanelItem = Nothing

            'WORKORDER...
            If AyaBizUtils.Right(RightType.WorkOrder) > 1 Then
                ' The header's Value holds a schedule page path instead of a key.
                ' GetNavItemWithValue sets no NavigateUrl, so the header does not navigate by
                ' itself.
                ws = GetNavItemWithValue("ScheduleName", "Scheduling/searchschedjb2.aspx?pm=0", "Images/WSO2.png")
                ws.PreventCollapse = False
                ' The three-argument GetNavItem wraps the path, giving
                ' "~/Objects/NThing-nav.aspx?O=Templates/searchjobnumber-direct.aspx".
                ws.Items.Add(GetNavItem("WorkOrder", "Images/nav/WSINT.png", "Templates/searchjobnumber-direct.aspx"))
                ws.Items.Add(GetNavItem("NavWorkOrderList", "Images/nav/MultiJobsSmall.png", "Templates/searchjb-direct.aspx"))

                ' From here the child checks pass RootObjectTypes values rather than RightType
                ' values to AyaBizUtils.Right, with the same threshold of above 1.
                If AyaBizUtils.Right(RootObjectTypes.WorkorderItemScheduledUser) > 1 Then
                    ws.Items.Add(GetNavItem("NavWorkOrderSchedule", "Images/nav/JobSched.png", "Scheduling/searchschedjb2.aspx"))
                End If
                If AyaBizUtils.Right(RootObjectTypes.Part) > 1 Then
                    ' The search page links differ only by their T query value: 30 parts, 32
                    ' inventory adjustments, 26 expenses, 60 labor and 28 travel. The same values
                    ' are reused in the PM and service contract groups.
                    ws.Items.Add(GetNavItem("NavPartListTypeSearch", "Images/nav/PartsSmall.png", "SINT/search.aspx?T=30"))
                End If
                If AyaBizUtils.Right(RootObjectTypes.PartInventoryAdjustment) > 1 Then
                    ws.Items.Add(GetNavItem("NavPartInvTransList", "Images/nav/PartXferSmall.png", "SINT/search.aspx?T=32"))
                End If
                If AyaBizUtils.Right(RootObjectTypes.WorkorderItemMiscExpense) > 1 Then
                    ws.Items.Add(GetNavItem("NavExpenseList", "Images/nav/ExpSmall.png", "SINT/search.aspx?T=26"))
                End If
                If AyaBizUtils.Right(RootObjectTypes.WorkorderItemLabor) > 1 Then
                    ws.Items.Add(GetNavItem("NavLaborList", "Images/nav/DispatchToday.png", "SINT/search.aspx?T=60"))
                End If
                If AyaBizUtils.Right(RootObjectTypes.WorkorderItemTravel) > 1 Then
                    ws.Items.Add(GetNavItem("NavTravelList", "Images/nav/TravelSmall.png", "SINT/search.aspx?T=28"))
                End If
                ' Util.ShowCustomFields decides this link, not a rights value. AyaType.WorkOrder
                ' is joined onto the query string with the & operator.
                If Util.ShowCustomFields(AyaType.WorkOrder) Then
                    ws.Items.Add(GetNavItem("NavSearchByCustomFieldList", "Images/nav/CustomFieldSmall.png", "tools/SearchCustomFieldData.aspx?AyaType=" & AyaType.WorkOrder))
                End If
                ' The group is added only after all of its children, so it sits right after the
                ' knowledge base entry with whatever children passed.
                NavPanel.Items.Add(ws)
            End If

            'PM SCHED
            If AyaBizUtils.Right(RightType.PMBasic) > 1 Then
                ' The pm=4 and O=4 suffixes set these links apart from the same pages in the work
                ' order group. The service contract group uses 5 instead.
                ws = GetNavItemWithValue("NavPMSchedule", "WorkOrderPM", "Images/PMSched.png")
                ws.PreventCollapse = False
                ' Both this group and the service contract group use the same PMAuto.aspx link
                ' with no pm or O suffix.
                ws.Items.Add(GetNavItem("PMGenToday", "Images/nav/PMGen.png", "Scheduling/PMAuto.aspx"))
                ' The suffix ends up inside the O value, giving
                ' "~/Objects/NThing-nav.aspx?O=Templates/searchjb-direct.aspx?O=4".
                ws.Items.Add(GetNavItem("NavWorkOrderList", "Images/nav/MultiJobsSmall.png", "Templates/searchjb-direct.aspx?O=4"))
                If AyaBizUtils.Right(RootObjectTypes.WorkorderItemScheduledUser) > 1 Then
                    ws.Items.Add(GetNavItem("NavWorkOrderSchedule", "Images/nav/JobSched.png", "Scheduling/searchschedjb2.aspx?pm=4"))
                End If
                If AyaBizUtils.Right(RootObjectTypes.Part) > 1 Then
                    ws.Items.Add(GetNavItem("NavPartListTypeSearch", "Images/nav/PartsSmall.png", "SINT/search.aspx?T=30&pm=4"))
                End If
                If AyaBizUtils.Right(RootObjectTypes.PartInventoryAdjustment) > 1 Then
                    ws.Items.Add(GetNavItem("NavPartInvTransList", "Images/nav/PartXferSmall.png", "SINT/search.aspx?T=32&pm=4"))
                End If
                If AyaBizUtils.Right(RootObjectTypes.WorkorderItemMiscExpense) > 1 Then
                    ' Unlike the work order group, this group offers no labor or travel list.
                    ws.Items.Add(GetNavItem("NavExpenseList", "Images/nav/ExpSmall.png", "SINT/search.aspx?T=26&pm=4"))
                End If
                If Util.ShowCustomFields(AyaType.WorkOrder) Then
                    ws.Items.Add(GetNavItem("NavSearchByCustomFieldList", "Images/nav/CustomFieldSmall.png", "tools/SearchCustomFieldData.aspx?AyaType=" & AyaType.WorkOrder))
                End If
                NavPanel.Items.Add(ws)
            End If

            'SERVICE CONTRACT SCHED
            If AyaBizUtils.Right(RightType.ServiceContractBasic) > 1 Then
                ' The header Value "WorkOrderSC" matches the "WorkOrderPM" key used by the PM
                ' group.
                ws = GetNavItemWithValue("NavServiceContractSchedule", "WorkOrderSC", "Images/nav/ServiceContractSched.png")
                ws.PreventCollapse = False

                ' This is the same PM generation page as in the preventive maintenance group.
                ws.Items.Add(GetNavItem("PMGenToday", "Images/nav/PMGen.png", "Scheduling/PMAuto.aspx"))
                ' O=5 is the service contract counterpart of the PM group's O=4.
                ws.Items.Add(GetNavItem("NavWorkOrderList", "Images/nav/MultiJobsSmall.png", "Templates/searchjb-direct.aspx?O=5"))
                If AyaBizUtils.Right(RootObjectTypes.WorkorderItemScheduledUser) > 1 Then
                    ws.Items.Add(GetNavItem("NavWorkOrderSchedule", "Images/nav/JobSched.png", "Scheduling/searchschedjb2.aspx?pm=5"))
                End If
                If AyaBizUtils.Right(RootObjectTypes.Part) > 1 Then
                    ws.Items.Add(GetNavItem("NavPartListTypeSearch", "Images/nav/PartsSmall.png", "SINT/search.aspx?T=30&pm=5"))
                End If
                If AyaBizUtils.Right(RootObjectTypes.PartInventoryAdjustment) > 1 Then
                    ws.Items.Add(GetNavItem("NavPartInvTransList", "Images/nav/PartXferSmall.png", "SINT/search.aspx?T=32&pm=5"))
                End If
                If AyaBizUtils.Right(RootObjectTypes.WorkorderItemMiscExpense) > 1 Then
                    ws.Items.Add(GetNavItem("NavExpenseList", "Images/nav/ExpSmall.png", "SINT/search.aspx?T=26&pm=5"))
                End If
                If Util.ShowCustomFields(AyaType.WorkOrder) Then
                    ws.Items.Add(GetNavItem("NavSearchByCustomFieldList", "Images/nav/CustomFieldSmall.png", "tools/SearchCustomFieldData.aspx?AyaType=" & AyaType.WorkOrder))
                End If
                NavPanel.Items.Add(ws)
            End If

        End If

        'TECH ASSIST LIST
        If AyaBizUtils.Right(RightType.ScheduleTechnician) > 1 Then
            Dim tech As Telerik.Web.UI.RadPanelItem
            ' Value keeps the tech assist key, while the header itself navigates to GlobalJob in
            ' DefaultPageTarget.
            tech = GetNavItemWithValue("TechAssistListName", KnowledgeBasePage & "TechAssistSchedule", "Images/TechAsst.png")
            tech.PreventCollapse = False
            tech.NavigateUrl = GlobalJob
            tech.Target = DefaultPageTarget
            ' This group has no children. It is a single clickable header, shown only with a
            ' ScheduleTechnician right above 1.
            NavPanel.Items.Add(tech)
        End If

        'INVENTORY
        If (AyaBizUtils.Right(RightType.Part) > 1) OrElse (AyaBizUtils.Right(RightType.PartWarehouse) > 1) OrElse (AyaBizUtils.Right(RightType.PartInventory) > 1) OrElse (AyaBizUtils.Right(RightType.Vendor) > 1) OrElse (AyaBizUtils.Right(RightType.PartInventoryReserve) > 1) OrElse (AyaBizUtils.Right(RightType.PurchaseOrder) > 1) Then
            ' Six rights open this group, but only Part, PartInventory, PartInventoryReserve and
            ' Vendor add children, and the last three do so only in UseInventory mode. A user
            ' holding only PurchaseOrder or PartWarehouse gets an empty group.
            Dim inv As Telerik.Web.UI.RadPanelItem = GetNavItemWithValue("InventoryGroup", "Sint/search.aspx?T=30", "Images/Inventory.png")
            inv.PreventCollapse = False
            ' UseInventory is read once. It gates the Transactions, reservations and Vendors
            ' children, but not Parts.
            Dim bUseInventory As Boolean = Util.GlobalSettings.UseInventory

            If AyaBizUtils.Right(RightType.Part) > 1 Then
                inv.Items.Add(GetNavItem("Parts", "Images/nav/PartsSmall.png", "Sint/search.aspx?T=30"))
            End If
            'only in useinventory mode
            If bUseInventory Then
                If AyaBizUtils.Right(RightType.PartInventory) > 1 Then
                    inv.Items.Add(GetNavItem("Transactions", "Images/nav/PartXferSmall.png", "Sint/search.aspx?T=32"))
                    ' An empty ImagePath goes through the guard in GetNavItem, so "Inventory by
                    ' location" gets no ImageUrl. The same happens for totals and for reservations
                    ' by part.
                    inv.Items.Add(GetNavItem("Inventory by location", "", "tools/InvQtyByLoc.aspx"))
                    ' This link uses a restrict query value instead of a T number.
                    inv.Items.Add(GetNavItem("Inventory quantities", "Images/nav/PartInvSmall.png", "Sint/search.aspx?restrict=partinventory"))
                    inv.Items.Add(GetNavItem("Inventory totals", "", "Sint/search.aspx?T=34"))
                End If
                If AyaBizUtils.Right(RightType.PartInventoryReserve) > 1 Then
                    inv.Items.Add(GetNavItem("Inventory reservations", "Images/nav/PartReserveSmall.png", "sint/search.aspx?T=36"))
                    inv.Items.Add(GetNavItem("Inventory reservations by part", "", "tools/InvResByPart.aspx"))
                End If
                If AyaBizUtils.Right(RightType.Vendor) > 1 Then
                    inv.Items.Add(GetNavItem("Vendors", "Images/nav/VendorSmall.png", "Sint/search.aspx?T=51"))
                End If
            End If

            NavPanel.Items.Add(inv)
        End If

        'SEARCH
        Dim s As Telerik.Web.UI.RadPanelItem = Nothing
        If (AyaBizUtils.Right(RightType.Customer) > 1) OrElse (AyaBizUtils.Right(RightType.Contact) > 1) OrElse (AyaBizUtils.Right(RightType.CustomerOffice) > 1) OrElse (AyaBizUtils.Right(RightType.CustomerAccount) > 1) OrElse (AyaBizUtils.Right(RightType.CustomerGroup) > 1) Then

            ' The header and its CustomerOffice child both use the text "SearchName". The header
            ' carries KnowledgeBasePage & "Search" only as its Value.
            s = GetNavItemWithValue("SearchName", KnowledgeBasePage & "Search", "Images/Search.png")
            s.PreventCollapse = False

            If AyaBizUtils.Right(RightType.CustomerOffice) > 1 Then
                s.Items.Add(GetNavItem("SearchName", "Images/nav/OfcSearch.png", "SINT/search.aspx?T=35"))
            End If

            If AyaBizUtils.Right(RightType.Customer) > 1 Then
                s.Items.Add(GetNavItem("customer", "Images/nav/CompanySearch.png", "SINT/search.aspx?T=10"))
            End If

            If AyaBizUtils.Right(RightType.Contact) > 1 Then
                s.Items.Add(GetNavItem("contact", "Images/nav/ContactSearch.png", "SINT/search.aspx?T=13"))
            End If

            If AyaBizUtils.Right(RightType.CustomerAccount) > 1 Then
                s.Items.Add(GetNavItem("CustomerAccount", "Images/nav/CustomerAccountSearch.png", "SINT/search.aspx?T=12"))
            End If

            If AyaBizUtils.Right(RightType.CustomerGroup) > 1 Then
                s.Items.Add(GetNavItem("CustomerGroup", "Images/nav/CustomerGroupSearch.png", "SINT/search.aspx?T=11"))
            End If

            NavPanel.Items.Add(s)
        End If

        'DISPATCH GROUP
        If (AyaBizUtils.Right(RightType.DispatchAssign) > 1) OrElse (AyaBizUtils.Right(RightType.DispatchBoard) > 1) OrElse (AyaBizUtils.Right(RightType.DispatchToday) > 1) Then
            ' The dispatch header has an empty Value and, like the other GetNavItemWithValue
            ' headers, no link.
            Dim d As Telerik.Web.UI.RadPanelItem = GetNavItemWithValue("NavDispatchGroup", "", "Images/nav/DispatchGroup.png")
            d.PreventCollapse = False
            If AyaBizUtils.Right(RightType.DispatchAssign) > 1 Then
                ' KnowledgeBasePage & "DispatchList" is wrapped as the O value, giving
                ' "~/Objects/NThing-nav.aspx?O=" followed by the knowledge base path.
                d.Items.Add(GetNavItem("NavDispatchGroup", "Images/nav/DispatchAssign.png", KnowledgeBasePage & "DispatchList"))
            End If
            If AyaBizUtils.Right(RightType.DispatchBoard) > 1 Then
                d.Items.Add(GetNavItem("NavDispatchBoard", "Images/dispatchboard.png", KnowledgeBasePage & "DispatchBoard"))
            End If
            If AyaBizUtils.Right(RightType.DispatchToday) > 1 Then
                d.Items.Add(GetNavItem("NavDispatchToday", "Images/nav/DispatchToday.png", KnowledgeBasePage & "DispatchToday"))
            End If
            NavPanel.Items.Add(d)
        End If

        'BULLETIN BOARD
        If AyaBizUtils.Right(RightType.NewsBulletinBoard) > 1 Then
            ' The bulletin board group always holds exactly one child. The header and the child
            ' share the same text and image.
            s = GetNavItemWithValue("BulletinBoardName", "BulletinBoard", "Images/bb.png")
            s.PreventCollapse = False
            s.Items.Add(GetNavItem("BulletinBoardName", "Images/bb.png", KnowledgeBasePage & "BulletinBoard"))
            NavPanel.Items.Add(s)
        End If

        'WIKI
        Dim bShowWikiLink As Boolean = WikiPage.ShowWikiLink(RootObjectTypes.WikiPage, Util.CurrentUserID())
        If AyaBizUtils.Right(RightType.WikiSearch) > 1 OrElse bShowWikiLink OrElse AyaBizUtils.Right(RightType.Wiki) > 1 OrElse AyaBizUtils.Right(RightType.GarroNexAdmin) > 1 Then
            ' The group header shows the signed-in user's identity name rather than a fixed label.
            s = GetNavItemWithValue(System.Threading.Thread.CurrentPrincipal.Identity.Name, "NOW", "Images/NOW.png")
            s.PreventCollapse = False

            If AyaBizUtils.Right(RightType.WikiSearch) > 1 Then
                s.Items.Add(GetNavItem("WikiSearchList", "Images/WikiSmall.png", KnowledgeBasePage & "wikisearch"))
            End If
            If bShowWikiLink Then
                ' TypeAndID pairs the WikiPage type with the current user's ID. Its
                ' ToAyaURLQueryParameter output is appended after "a=view&" in the wiki view URL.
                Dim item As TypeAndID = New TypeAndID(RootObjectTypes.WikiPage, Util.CurrentUserID())
                ' This helper takes the URL as given, not wrapped in NThing-nav, and opens it in
                ' NonIntranetRawNavLoadTarget.
                s.Items.Add(GetNavItem_ForNonIntranetRawNav("NavWikiMyPage", "Images/WikiSmall.png", "WikiPage", "Objects/wiki-view.aspx?a=view&" & item.ToAyaURLQueryParameter()))
            End If
            If AyaBizUtils.Right(RightType.Wiki) > 1 Then
                ' Every argument after the text is empty, so the item gets text
                ' "NavWikiMyButtons", no ImageUrl and an empty NavigateUrl.
                s.Items.Add(GetNavItem_ForNonIntranetDirectNav("NavWikiMyButtons", "", "", ""))
            End If
            ' This needs both the right and the GarroNexAdmin user type, so the group can open on
            ' the right alone and still lack this item.
            If AyaBizUtils.Right(RightType.GarroNexAdmin) > 1 AndAlso Util.CurrentUser.UserType = UserTypes.Administrator Then
                s.Items.Add(GetNavItem("UserAgreementLink", "Images/UserAgreement.png", KnowledgeBasePage & "UserManageAgree"))
            End If
            NavPanel.Items.Add(s)
        End If

        'ADMIN
        Dim a As New Telerik.Web.UI.RadPanelItem
        ' Always added, like the knowledge base entry.
        a.PreventCollapse = False
        ' The admin header, like the knowledge base header, navigates by itself to
        ' KnowledgeBasePage & "Admin" in DefaultPageTarget.
        a.Target = DefaultPageTarget
        a.NavigateUrl = KnowledgeBasePage & "Admin"
        a.ImageUrl = "Images/admin.png"
        a.Text = "AdminName"
        NavPanel.Items.Add(a)

        'ADMINISTRATION TOOLS
        If (AyaBizUtils.Right(RightType.TaskGroup) > 2 OrElse AyaBizUtils.Right(RightType.Pref) > 1 OrElse AyaBizUtils.Right(RightType.Custom) > 1 OrElse AyaBizUtils.Right(RightType.Wiki) > 1 OrElse AyaBizUtils.Right(RightType.AssetType) > 1 OrElse AyaBizUtils.Right(RightType.ServiceBank) > 1 OrElse AyaBizUtils.Right(RightType.SystemSettings) > 1 OrElse AyaBizUtils.Right(RightType.GarroNexAdmin) > 1) AndAlso Util.CurrentUser.UserType = UserTypes.Administrator Then
            Dim adm As Telerik.Web.UI.RadPanelItem = GetNavItemWithValue("AdminToolsName", "AdminTools", "Images/admintools.png")
            adm.PreventCollapse = False
            If AyaBizUtils.Right(RightType.TaskGroup) > 2 Then
                ' The task group list opens through the non-intranet helper, so its URL is used as
                ' given and it opens in NonIntranetRawNavLoadTarget.
                adm.Items.Add(GetNavItem_ForNonIntranetDirectNav("TaskGroupList", "Images/nav/TaskGroup.png", "TaskGroups", "Objects/taskgroup-list.aspx"))
            End If
            If AyaBizUtils.Right(RightType.Wiki) > 1 Then
                adm.Items.Add(GetNavItem("NavWikiManage", "Images/WikiSmall.png", KnowledgeBasePage & "WikiManage"))
            End If
            If AyaBizUtils.Right(RightType.SystemSettings) > 1 Then
                adm.Items.Add(GetNavItem("preferences", "Images/prefs.png", KnowledgeBasePage & "SystemPrefs"))
            End If

            'REPORTS
            If System.IO.File.Exists(Server.MapPath("~/Reports/reports.xml")) Then
                ' The four-argument overload puts "~/Reports/reports.xml" straight into
                ' NavigateUrl, and the empty image path leaves ImageUrl unset.
                adm.Items.Add(GetNavItem("ReportName", "", "--", "~/Reports/reports.xml"))
            End If

            If AyaBizUtils.Right(RightType.GarroNexAdmin) > 1 Then
                ' The text matches the wiki group's "UserAgreementLink" item, but this one points
                ' to KnowledgeBasePage & "UserAgreements" instead of "UserManageAgree".
                adm.Items.Add(GetNavItem("UserAgreementLink", "Images/UserAgreement.png", KnowledgeBasePage & "UserAgreements"))
            End If
            NavPanel.Items.Add(adm)
        End If

        'TOOLS
        Dim t As Telerik.Web.UI.RadPanelItem = GetNavItemWithValue("tools", "ToolsGroup", "Images/tools.png")
        t.PreventCollapse = False

        If AyaBizUtils.Right(RightType.SearchTool) > 1 Then
            ' The one-argument overload makes both text and link from the one string, so "search"
            ' links to KnowledgeBasePage & "search".
            t.Items.Add(GetNavItem("search"))
        End If
        If AyaBizUtils.Right(RightType.ImportTool) > 1 Then
            t.Items.Add(GetNavItem("import"))
        End If
        If AyaBizUtils.Right(RightType.ExportTool) > 1 Then
            t.Items.Add(GetNavItem("export"))
        End If
        If AyaBizUtils.Right(RightType.UserMaintenance) > 1 Then
            ' With the one-argument overload, "User Register" is shown as typed and links to
            ' KnowledgeBasePage & "UserRegister".
            t.Items.Add(GetNavItem("User Register"))
        End If
        If AyaBizUtils.Right(RightType.PartWarehouse) > 1 Then
            t.Items.Add(GetNavItem("Part Warehouses"))
        End If
        If AyaBizUtils.Right(RightType.UserSessions) > 1 Then
            t.Items.Add(GetNavItem("User Session"))
        End If
        If AyaBizUtils.Right(RightType.ChangePassword) > 1 Then
            ' This item passes its full URL to the four-argument overload. The empty image path
            ' means no ImageUrl is set.
            t.Items.Add(GetNavItem("Change Password", "", "", KnowledgeBasePage & "PasswordChange"))
        End If
        If AyaBizUtils.Right(RightType.DispatchBoard) > 1 Then
            ' Dispatch Zones is gated by the DispatchBoard right, the same right that adds the
            ' dispatch board link in the dispatch group.
            t.Items.Add(GetNavItem("Dispatch Zones"))
        End If
        If AyaBizUtils.Right(RightType.Region) > 1 Then
            t.Items.Add(GetNavItem("Regions"))
        End If
        If AyaBizUtils.Right(RightType.Priority) > 1 Then
            t.Items.Add(GetNavItem("Priorities"))
        End If
        If AyaBizUtils.Right(RightType.WorkorderStatus) > 1 Then
            t.Items.Add(GetNavItem("Workorder Status"))
        End If
        If AyaBizUtils.Right(RightType.Rate) > 1 Then
            t.Items.Add(GetNavItem("Rates"))
        End If
        If AyaBizUtils.Right(RightType.UnitModel) > 1 Then
            t.Items.Add(GetNavItem("Unit Models"))
        End If
        If AyaBizUtils.Right(RightType.Project) > 1 Then
            t.Items.Add(GetNavItem("Projects"))
        End If
        If AyaBizUtils.Right(RightType.ServerInfo) > 1 Then
            t.Items.Add(GetNavItem("Server Info"))
        End If

        ' This is the only group that is dropped when empty. The other groups are added even when
        ' none of their children passed its rights check.
        If t.Items.Count > 0 Then
            NavPanel.Items.Add(t)
        End If

    End Sub

    ''' <summary>
    ''' Builds a child from a single string with no image. The link is always KnowledgeBasePage
    ''' followed by the cleaned string, opened in DefaultPageTarget.
    ''' </summary>
    Private Function GetNavItem(ByVal page As String) As RadPanelItem
        Dim _page As New RadPanelItem
        _page.Target = DefaultPageTarget
        ' Spaces and hyphens are stripped only from the URL, while Text keeps them. For example,
        ' "User Register" is shown as typed and links to KnowledgeBasePage & "UserRegister".
        _page.NavigateUrl = KnowledgeBasePage & page.Replace(" ", "").Replace("-", "")
        _page.Text = page
        Return _page
    End Function

    ''' <summary>
    ''' The base overload, to which the three-argument GetNavItem delegates. NavUrl is used exactly
    ''' as given, with no prefix and no wrapping.
    ''' </summary>
    Private Function GetNavItem(ByVal Text As String, ByVal ImagePath As String, ByVal Tooltip As String, ByVal NavUrl As String) As RadPanelItem
        Dim item As New RadPanelItem()
        item.Target = DefaultPageTarget
        item.NavigateUrl = NavUrl
        item.Text = Text
        ' An empty ImagePath leaves ImageUrl unset. Any other value is used as given.
        If Not String.IsNullOrEmpty(ImagePath) Then
            item.ImageUrl = ImagePath
        End If
        Return item
    End Function

    ''' <summary>
    ''' Sets the same properties as GetNavItem_ForNonIntranetRawNav, so the choice of helper changes
    ''' nothing in the built item.
    ''' </summary>
    Private Function GetNavItem_ForNonIntranetDirectNav(ByVal Text As String, ByVal ImagePath As String, ByVal Tooltip As String, ByVal NavUrl As String) As RadPanelItem
        Dim item As New RadPanelItem()
        ' Opens in NonIntranetRawNavLoadTarget rather than DefaultPageTarget.
        item.Target = NonIntranetRawNavLoadTarget
        item.NavigateUrl = NavUrl
        item.Text = Text
        ' Only a non-empty ImagePath reaches the Else branch and sets ImageUrl.
        If String.IsNullOrEmpty(ImagePath) Then
        Else
            item.ImageUrl = ImagePath
        End If
        Return item
    End Function

    ''' <summary>
    ''' Used for the personal wiki page link. It differs from the base GetNavItem only in its
    ''' Target.
    ''' </summary>
    Private Function GetNavItem_ForNonIntranetRawNav(ByVal Text As String, ByVal ImagePath As String, ByVal Tooltip As String, ByVal NavUrl As String) As RadPanelItem
        Dim item As New RadPanelItem()
        ' Opens in NonIntranetRawNavLoadTarget rather than DefaultPageTarget.
        item.Target = NonIntranetRawNavLoadTarget
        item.NavigateUrl = NavUrl
        item.Text = Text
        If Not String.IsNullOrEmpty(ImagePath) Then
            item.ImageUrl = ImagePath
        End If
        Return item
    End Function

    Private Function GetNavItem(ByVal Text As String, ByVal ImagePath As String, ByVal Tooltip As String) As RadPanelItem
        ' The third argument becomes the O query value of the link. For example,
        ' "Templates/searchjb-direct.aspx" gives
        ' "~/Objects/NThing-nav.aspx?O=Templates/searchjb-direct.aspx".
        Return GetNavItem(Text, ImagePath, Tooltip, "~/Objects/NThing-nav.aspx?O=" & Tooltip)
    End Function

    Private Function GetNavItemWithValue(ByVal Text As String, ByVal Value As String, ByVal ImagePath As String) As RadPanelItem
        Dim item As New RadPanelItem()
        item.Text = Text
        item.Value = Value
        ' ImagePath is used as given, even when empty. No Target or NavigateUrl is set, so
        ' the item acts as a group header unless the caller sets one.
        item.ImageUrl = ImagePath
        Return item

    End Function

    ''' <summary>
    ''' Like GetNavItemWithValue but leaves ImageUrl unset, which gives a header with text and Value
    ''' only.
    ''' </summary>
    Private Function GetNoImageNavItemWithValue(ByVal Text As String, ByVal Value As String) As RadPanelItem
        Dim item As New RadPanelItem()
        item.Text = Text
        item.Value = Value
        Return item
    End Function
End Class
