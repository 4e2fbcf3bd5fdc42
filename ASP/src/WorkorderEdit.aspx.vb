#Region " Imports "

Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Drawing

Imports Telerik.Web.UI
Imports GARRATO.GarroNex.BLL

#End Region

Partial Public Class WorkorderEdit
    Inherits BaseEditPage

    ''' <summary>
    ''' Cache for CurrentWorkorderItemID within one request; Guid.Empty means not yet read.
    ''' </summary>
    Private ezID As Guid = Guid.Empty
    ''' <summary>
    ''' Rights level of the current workorder, set in Page_Init; it stays 1 until then.
    ''' </summary>
    Private fAppRitem As Integer = 1
    Private fAppRpageName As String = ""
    ''' <summary>
    ''' Built only when the global settings list hidden controls.
    ''' </summary>
    Private fHiddenControlsList As List(Of String)
    ''' <summary>
    ''' Set by updateFields when Closed or Service Completed is newly ticked. Page_LoadComplete
    ''' either applies the change or clears the flag.
    ''' </summary>
    Private fCauseLoanerReturn As Boolean
    Private fCausePartRequestOrder As Boolean

#Region "Properties"


    Public mWorkorder As Workorder

    ''' <summary>
    ''' Returns the workorder for the "ID" query-string value and resolves it once per request:
    ''' session first, then a copy handed over through the application cache, then the database.
    ''' Throws ApplicationException when the ID is missing.
    ''' </summary>
    Protected ReadOnly Property CurrentWorkorder() As Workorder
        Get
            If mWorkorder Is Nothing Then
                Dim id As String = Request.QueryString(QS.ID)

                If String.IsNullOrEmpty(id) Then
                    Throw New ApplicationException("UnableToLoadCurrentWorkorderMissingString")
                Else
                    ' Keyed per workorder ID, so windows for different workorders in one session
                    ' do not share a copy.
                    mWorkorder = CType(Session(CSK.CurrentWorkorder & id), Workorder)
                    If mWorkorder Is Nothing Then
                        'fetch it
                        mWorkorder = CType(Cache(CSK.CurrentWorkorder & id), Workorder)
                        'add from cache into session object if loaded
                        If mWorkorder IsNot Nothing Then
                            ' A cached copy is moved into the session and removed from the cache,
                            ' so it is picked up only once.
                            Session(CSK.CurrentWorkorder & id) = mWorkorder
                            Cache.Remove(CSK.CurrentWorkorder & id)
                        End If
                    End If
                    'If it's not in the session there is a dependant child object browser which has updated the object in it's own 
                    'session so we need to refresh it here
                    If mWorkorder Is Nothing Then
                        ' A fresh load forgets the stored item selection, so
                        ' CurrentWorkorderItemID falls back to the first item of the loaded copy.
                        CheckIfStaleRelativeParentAndCloseIfSoClear()
                        Try
                            If (Not Request.QueryString("rt") Is Nothing) Then
                                ' With an "rt" value, the ID belongs to a related object of that
                                ' root type, and the workorder is looked up through it.
                                mWorkorder = Workorder.GetWorkorderByRelative(CType(Integer.Parse(Request.QueryString("rt")), RootObjectTypes), New Guid(id))
                            Else
                                mWorkorder = Workorder.GetItem(New Guid(id))
                            End If
                            Session(CSK.CurrentWorkorder & id) = mWorkorder
                        Catch ex As System.Security.SecurityException
                            ' Without read access the window is closed and Nothing is returned,
                            ' since mWorkorder stays Nothing.
                            CloseMe()
                        End Try
                    End If
                End If
            End If
            Return mWorkorder
        End Get
    End Property

    Dim ey As WorkorderItem

    ''' <summary>
    ''' Resolved lazily from CurrentWorkorderItemID and cached in ey; setting the ID clears ey.
    ''' showServiceBankBalance and updateWorkorderItemPartR read ey directly, so this property must
    ''' have been read earlier in the same request.
    ''' </summary>
    Protected ReadOnly Property CurrentWorkorderItem() As WorkorderItem
        Get
            If ey Is Nothing Then
                ey = CurrentWorkorder.WorkorderItems(CurrentWorkorderItemID)
            End If
            Return ey
        End Get
    End Property


    'current id is bound to a session variable
    Protected Property CurrentWorkorderItemID() As Guid
        Get
            ' The ID is read from session once and reused for the rest of the request.
            If ezID <> Guid.Empty Then Return ezID

            ' With no stored selection the first item is used and stored. This relies on the
            ' workorder always keeping at least one item, which the item delete command enforces.
            Dim oID = Session("CurrentWorkorderItemID" & Request.QueryString(QS.ID))
            If oID Is Nothing Then
                ezID = CurrentWorkorder.WorkorderItems(0).ID
                Session("CurrentWorkorderItemID" & Request.QueryString(QS.ID)) = ezID
            Else
                ezID = CType(oID, Guid)
            End If
            Return ezID
        End Get

        Set(ByVal value As Guid)
            ezID = value
            ' Guid.Empty removes the stored selection instead of storing it, so the next read
            ' picks the first item again.
            If ezID = Guid.Empty Then
                CheckIfStaleRelativeParentAndCloseIfSoClear()
            Else
                Session("CurrentWorkorderItemID" & Request.QueryString(QS.ID)) = ezID
            End If
            ' Makes CurrentWorkorderItem re-resolve for the new ID.
            ey = Nothing
        End Set
    End Property
#End Region


#Region "Page init"

    Protected Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs)

        'Clear session flags
        If Not IsPostBack AndAlso Not IsAjaxCallback Then
            ' The first GET drops any session copy and the stored item selection, so the page
            ' starts from the cache hand-off or the database.
            Session.Remove(CSK.CurrentWorkorder & Request.QueryString(QS.ID))
            CheckIfStaleRelativeParentAndCloseIfSoClear()
        End If

        If (Not IsCallback) AndAlso IsPostBack Then
            ' Custom-field controls are created dynamically, so on postbacks they are rebuilt here
            ' in Init, before posted values are loaded into them. They are built with no item here
            ' and filled later by displayData or the item-change handler.
            Util.ShowCustomFields(BizType.WorkorderItem, Nothing, CustomFields, phCustom, False, rc1.ID, rt1.ID)
        End If

        'Security level
        If CurrentWorkorder Is Nothing Then
            Util.Denied(Context)
            Exit Sub
        End If
        fAppRitem = CInt(CurrentWorkorder.Rights)
        ' Rights below 2 mean no read access. Client and head-office accounts are always refused.
        If Util.CurrentUser.IsClientOrHeadOfficeAccount OrElse fAppRitem < 2 Then Util.Denied(Context)

        'Ajax - update these panels when the event is triggered
        If CurrentWorkorder.IsServiceWorkorder Then
            ' AjaxSettings(0) and AjaxSettings(4) are positional indexes. Reordering the Ajax
            ' settings changes which trigger these controls attach to.
            RadAjaxManager1.AjaxSettings(0).UpdatedControls.Add(New AjaxUpdatedControl("pnlCustomGrid", ""))
            RadAjaxManager1.AjaxSettings(0).UpdatedControls.Add(New AjaxUpdatedControl("edWarrantyInfo", ""))
            If Util.GlobalSettings.UseInventory Then
                RadAjaxManager1.AjaxSettings(0).UpdatedControls.Add(New AjaxUpdatedControl("pv7", ""))
            End If
            RadAjaxManager1.AjaxSettings(0).UpdatedControls.Add(New AjaxUpdatedControl("cbSentTo", ""))
            ' pv9 is localized here on callbacks because the full Localize in Page_LoadComplete
            ' runs only on non-Ajax requests.
            If IsAjaxCallback Then
                Util.Localize(pv9)
            End If

            If Util.GlobalSettings.UseInventory Then
                RadAjaxManager1.AjaxSettings(4).UpdatedControls.Add(New AjaxUpdatedControl("pv7", ""))
            End If

        Else
            'Not service so hide tabs
            pv7.Visible = False
            ' Tab index n pairs with page view pv(n+1) throughout this page, so a tab and its view
            ' must be hidden together.
            pv8.Visible = False
            pv9.Visible = False
            RadTabStrip1.Tabs(6).Visible = False
            RadTabStrip1.Tabs(7).Visible = False
            RadTabStrip1.Tabs(8).Visible = False
            lblPartRequests.Visible = False
            gridPartRequests.Visible = False
        End If


        'If the user has no rights to a part of the workorder item then hide its tab
        If AyaBizUtils.Right(RootObjectTypes.WorkorderItemLabor) < 2 Then
            ' A right below 2 on a workorder item part hides its tab and page view completely; the
            ' checks below follow the same rule.
            pv5.Visible = False
            RadTabStrip1.Tabs(4).Visible = False
        End If

        If AyaBizUtils.Right(RootObjectTypes.WorkorderItemUnit) < 2 Then
            pv1.Visible = False
            RadTabStrip1.Tabs(0).Visible = False
        End If

        If AyaBizUtils.Right(RootObjectTypes.WorkorderItemPart) < 2 Then
            pv4.Visible = False
            RadTabStrip1.Tabs(3).Visible = False
        End If
        If AyaBizUtils.Right(RootObjectTypes.WorkorderItemTravel) < 2 Then
            pv6.Visible = False
            RadTabStrip1.Tabs(5).Visible = False
        End If

        If AyaBizUtils.Right(RootObjectTypes.WorkorderItemScheduledUser) < 2 Then
            pv2.Visible = False
            RadTabStrip1.Tabs(1).Visible = False
        End If
        If AyaBizUtils.Right(RootObjectTypes.WorkorderItemTask) < 2 Then
            pv3.Visible = False
            RadTabStrip1.Tabs(2).Visible = False
        End If
        If AyaBizUtils.Right(RootObjectTypes.WorkorderItemMiscExpense) < 2 Then
            pv7.Visible = False
            RadTabStrip1.Tabs(6).Visible = False
        End If
        If AyaBizUtils.Right(RootObjectTypes.WorkorderItemLoan) < 2 Then
            pv8.Visible = False
            RadTabStrip1.Tabs(7).Visible = False
        End If
        If AyaBizUtils.Right(RootObjectTypes.WorkorderItemOutsideService) < 2 Then
            pv9.Visible = False
            RadTabStrip1.Tabs(8).Visible = False
        End If

        'Custom fields
        If Not Util.ShowCustomFields(BizType.WorkorderItem) Then
            ' The custom-field tab is hidden when no custom fields are defined for workorder
            ' items.
            pv10.Visible = False
            RadTabStrip1.Tabs(9).Visible = False
        End If


        'Hidden tabs are not updated by ajax
        If Not pv2.Visible Then buildSettingString(0, "tabWorkorderItemTasks")
        If Not pv3.Visible Then buildSettingString(0, "tabWorkorderItemParts")
        If Not pv4.Visible Then
            buildSettingString(0, "tabWorkorderItemLabor")
            buildSettingString(0, "pv7")
        End If

        If Not pv5.Visible Then buildSettingString(0, "tabWorkorderItemTravel")
        If Not pv6.Visible Then buildSettingString(0, "tabWorkorderItemMiscExpense")
        If Not pv8.Visible Then buildSettingString(0, "pnlCustomGrid")
        If Not pv7.Visible Then buildSettingString(0, "edWarrantyInfo")

        If Not pv9.Visible Then buildSettingString(0, "cbSentTo")
        If Not pv1.Visible Then
            buildSettingString(0, "tabWorkorderItems")
            buildSettingString(0, "gridWorkorderItems")
            buildSettingString(0, "rp1")
        End If

    End Sub
    ''' <summary>
    ''' Removes the first UpdatedControl of the given Ajax setting whose ControlID equals s; does
    ''' nothing when none matches.
    ''' </summary>
    Private Sub buildSettingString(ByVal index As Integer, ByVal s As String)
        Dim iCount As Integer = RadAjaxManager1.AjaxSettings(index).UpdatedControls.Count
        Dim iFound As Integer = -1
        Dim i As Integer = 0
        While i < iCount
            If RadAjaxManager1.AjaxSettings(index).UpdatedControls(i).ControlID = s Then
                iFound = i
                Exit While
            End If
            i += 1
        End While

        If iFound <> -1 Then
            RadAjaxManager1.AjaxSettings(index).UpdatedControls.RemoveAt(iFound)
        End If
    End Sub

#End Region

#Region "Page load"

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)

        ' Grid layout and the extra menu items are set up only on the first GET.
        If Not IsPostBack AndAlso Not IsAjaxCallback Then
            'Set grid state
            Util.GridInitEditable(GridStateKey.gridWorkorderItems_View, gridWorkorderItems, BizType.WorkorderItem)
            Util.GridInitEditable(GridStateKey.gridScheduledUsers_View, gridScheduledUsers, BizType.WorkorderItemScheduledUser)
            Util.GridInitEditable(GridStateKey.gridTasks_View, gridTasks, BizType.WorkorderItemTask)
            Util.GridInitEditable(GridStateKey.gridParts_View, gridParts, BizType.WorkorderItemPart)
            Util.GridInitEditable(GridStateKey.gridPartRequests_View, gridPartRequests, BizType.WorkorderItemPartRequest)


            Util.GridInitEditable(BizType.WorkorderItemLabor, gridLabor, BizType.WorkorderItemLabor)
            'Estimate column only when there is a bankable object
            gridLabor.MasterTableView.Columns.FindByUniqueName("ColumnEstimate").Display = (Me.ESB IsNot Nothing)

            Util.GridInitEditable(BizType.WorkorderItemTravel, gridTravel, BizType.WorkorderItemTravel)
            gridTravel.MasterTableView.Columns.FindByUniqueName("ColumnEstimate").Display = (Me.ESB IsNot Nothing)


            Util.GridInitEditable(GridStateKey.gridExpense_View, gridExpense, BizType.WorkorderItemMiscExpense)
            Util.GridInitEditable(BizType.WorkorderItemLoan, gridLoan, BizType.WorkorderItemLoan)

            initWorkorderItemPartGrid()

            'Menu item - view source object
            Dim mi As New RadMenuItem
            mi.ToolTip = Util.LocaleText("ViewSourceObjectToolTip")
            mi.ImageUrl = CT.URL.ITEM_GO_TO
            With CurrentWorkorder.FollowTypeAndID
                ' Opens the workorder viewer for the followed object, with its root type appended
                ' as an integer.
                mi.NavigateUrl = CT.URL.WORKORDER_VIEW & .ID.ToString() & CT.URL.RT & CInt(.RootObjectType).ToString()
            End With

            mi.Target = "_blank"
            Master.Menu.Items.Add(mi)

            'Menu item - view owner client
            Dim ms As New RadMenuItem
            ms.ToolTip = Util.LocaleText("ViewClientToolTip")
            ms.ImageUrl = CT.URL.CLIENT_GO_TO
            ms.NavigateUrl = CT.URL.CLIENT_READONLY & CurrentWorkorder.ClientID.ToString()
            ms.Target = "_blank"
            Master.Menu.Items.Add(ms)
            If CurrentWorkorder.IsServiceWorkorder AndAlso CurrentWorkorder.IsEditable Then
                Dim msu As New RadMenuItem
                msu.ToolTip = Util.LocaleText("ScheduleWorkorderServiceUtilizationReportToolTip")
                msu.ImageUrl = CT.URL.GRAPH
                ' Toolbar matches this value against CT.OnSaveAll, which marks all remaining parts
                ' used and rebinds the parts grid.
                msu.Value = CT.OnSaveAll
                Master.Menu.Items.Add(msu)
            End If

            'Menu item - view owner contract
            If CurrentWorkorder.ContractResolved() IsNot Nothing AndAlso Not CurrentWorkorder.IsTemplate Then
                Dim msc As New RadMenuItem
                msc.ToolTip = Util.LocaleText("ViewContractToolTip")
                msc.ImageUrl = CT.URL.WORKORDER_CONTRACT_GO_TO
                msc.NavigateUrl = CT.URL.WORKORDER_CONTRACT_VIEW & CurrentWorkorder.ContractIDResolved().ToString()
                msc.Target = "_blank"
                Master.Menu.Items.Add(msc)
            End If

            ' The wiki menu item is added only when the workorder allows it.
            If CurrentWorkorder.CanWiki Then Util.WikiPageInsertMenuItem(Master.Menu, CurrentWorkorder.RootObjectType, CurrentWorkorder.ID)

            If CurrentWorkorder.IsServiceWorkorder AndAlso CurrentWorkorder.IsEditable Then

                'Menu item - schedule
                Dim mst As New RadMenuItem
                mst.ToolTip = Util.LocaleText("ActionScheduleToolTip")
                mst.ImageUrl = CT.URL.SCHEDULED_WORK
                ' Toolbar matches this value against CT.OnProviderListChanged, which creates labor
                ' lines from the selected scheduled-user rows.
                mst.Value = CT.OnProviderListChanged
                Master.Menu.Items.Add(mst)

            End If

        End If

    End Sub


    Protected Sub Page_LoadComplete(ByVal sender As Object, ByVal e As System.EventArgs)

        ' Posted values are copied into the workorder only on full postbacks, and this must happen
        ' before the completion flags are read below.
        If IsPostBack AndAlso Not IsAjaxCallback Then
            updateFields()
        End If


        ' fCausePartRequestOrder means Service Completed was newly ticked, and fCauseLoanerReturn
        ' means Closed was newly ticked; only updateFields sets them. Each check below that finds
        ' a blocker clears both flags and shows an alert. When completion was requested, it also
        ' puts ServiceCompleted back to False. The save further down therefore runs only if no
        ' check fired.
        If fCausePartRequestOrder OrElse fCauseLoanerReturn Then
            'service completed and closed can both cause this action
            If CurrentWorkorder.HasPartRequestsOnOrder Then

                If fCausePartRequestOrder Then
                    CurrentWorkorder.ServiceCompleted = False
                End If

                fCausePartRequestOrder = False
                fCauseLoanerReturn = False
                Util.PopupAlert(Me.Page, Util.LocaleText("PartsOnBackorderCannotClose"), CT.IMG.INFO)
            End If
            ' This runs even when the check above already fired, so requests both on order and
            ' unordered raise both alerts.
            If CurrentWorkorder.HasPartRequestsUnOrdered Then
                If fCausePartRequestOrder Then
                    CurrentWorkorder.ServiceCompleted = False
                End If

                fCausePartRequestOrder = False
                fCauseLoanerReturn = False
                Util.PopupAlert(Me.Page, Util.LocaleText("PartsUnOrderedCannotClose"), CT.IMG.INFO)
            End If
            ' Outstanding loan items are checked only while a request is still pending after the
            ' two part-request checks.
            If fCausePartRequestOrder OrElse fCauseLoanerReturn Then
                If CurrentWorkorder.HasOutstandingLoanItems Then
                    If fCausePartRequestOrder Then
                        CurrentWorkorder.ServiceCompleted = False
                    End If
                    fCausePartRequestOrder = False
                    fCauseLoanerReturn = False
                    Util.PopupAlert(Me.Page, Util.LocaleText("OutstandingLoanItemsCannotClose"), CT.IMG.INFO)
                End If
            End If
        End If

        ' Broken rules cancel the request the same way, but the errors are listed in the master
        ' page instead of popping an alert.
        If (fCausePartRequestOrder Or fCauseLoanerReturn) AndAlso Not CurrentWorkorder.IsValid Then
            If fCausePartRequestOrder Then
                CurrentWorkorder.ServiceCompleted = False
            End If
            fCausePartRequestOrder = False
            fCauseLoanerReturn = False
            Master.SetErrors(Util.WorkorderBrokenRuleFinder(CurrentWorkorder))
        End If

        ' A flag still set here means nothing blocked it. Remaining parts are marked used, the
        ' requested state is applied and the workorder is saved. After a successful save the
        ' window closes and nothing below runs.
        If fCausePartRequestOrder Or fCauseLoanerReturn Then
            If Not CurrentWorkorder.AllPartsUsed Then CurrentWorkorder.SetAllPartsUsed()
            If fCausePartRequestOrder Then CurrentWorkorder.ServiceCompleted = True
            If fCauseLoanerReturn Then CurrentWorkorder.Closed = True
            ' When SaveData returns False its errors are already shown. The page then renders
            ' normally with the requested state still applied in memory.
            If SaveData() Then
                DoExit()
                Exit Sub
            End If
        End If

        ' Full requests rebuild rights, read-only state and every field. Ajax callbacks only
        ' refresh the title and handle non-toolbar messages.
        If Not IsAjaxCallback Then
            initializeFields()
            ' Toolbar clicks are handled before displayData so that a save, which drops the cached
            ' workorder, is shown in the fields from the reloaded copy.
            If Master.AyMessage IsNot Nothing AndAlso Master.AyMessage.MessageType = AYMessageType.ToolBarClick Then
                'Pass to toolbar
                Toolbar()
            End If
            displayData()
            Util.Localize(Me.Page)
        End If

        displayTitle()

        ' Other message types (background updates, print) are handled after the display, and also
        ' on Ajax callbacks.
        If Master.AyMessage IsNot Nothing AndAlso Master.AyMessage.MessageType <> AYMessageType.ToolBarClick Then
            Toolbar()
        End If

    End Sub
#End Region

#Region "Initialize fields"
    Private Sub initializeFields()

        'Readonly mode
        If Not CurrentWorkorder.IsEditable Then
            ' Everything is made read-only first. The lines below re-enable single fields whose
            ' own rights allow editing, so they must stay after this call.
            Util.SetReadOnly(Me.Page)
        End If
        'Set special fields even if in read only mode for this workorder, based on singular field rights
        ckServiceCompleted.Enabled = CurrentWorkorder.IsServiceCompletedEditable
        ' Status editability follows the completion checkbox.
        cbWorkorderStatusID.Enabled = ckServiceCompleted.Enabled
        edInvoiceNumber.Enabled = CurrentWorkorder.IsInvoiceNumberEditable

        'Save menu items visibility
        Master.Menu.Items.FindItemByValue(CT.Click.SAVE).Visible = CurrentWorkorder.IsSaveAllowed
        Master.Menu.Items.FindItemByValue(CT.Click.SAVEEXIT).Visible = CurrentWorkorder.IsSaveAllowed
        'Kill menu item
        Master.Menu.Items.FindItemByValue(CT.Click.KILL).Visible = CurrentWorkorder.IsDeleteable
        ' Print Menu
        Master.Menu.Items.FindItemByValue(CT.Click.REPORT).Visible = Report.UserCanViewReports


        dtCloseByDate.Enabled = CurrentWorkorder.IsCloseByDateAllowed

        'Inner grids have their own rights
        Dim bIsEditable As Boolean = CurrentWorkorder.IsWorkorderItemEditable

        ' Outside service is read-only whenever items are not editable or outside service is not
        ' allowed, even on an editable workorder.
        If Not bIsEditable OrElse Not CurrentWorkorder.IsOutsideServiceAllowed Then
            Util.SetReadOnly(pv9)
        End If

        ' Within each tab, a right below 3 makes the page view read-only; a right of exactly 3
        ' keeps editing but removes delete from the grid.
        If CurrentWorkorder.IsEditable Then 'don't check in for delete if wo is non editable
            If bIsEditable Then
                ' Deleting items requires both a deletable workorder and an item right of 4.
                If Not mWorkorder.IsDeleteable OrElse AyaBizUtils.Right(RightsType.WorkorderItem) < 4 Then Util.GridSetNoDelete(gridWorkorderItems)
            Else
                Util.SetReadOnly(gridWorkorderItems)
            End If

            If Not bIsEditable OrElse AyaBizUtils.Right(RightsType.ServiceBankOther) < 3 Then
                Util.SetReadOnly(pv6)
            Else
                If Not bIsEditable OrElse AyaBizUtils.Right(RightsType.ServiceBankOther) < 4 Then Util.GridSetNoDelete(gridTravel)
            End If

            If Not bIsEditable OrElse AyaBizUtils.Right(RightsType.TaskList) < 3 Then
                Util.SetReadOnly(pv3)
            Else
                If Not bIsEditable OrElse AyaBizUtils.Right(RightsType.TaskList) < 4 Then Util.GridSetNoDelete(gridTasks)
            End If

            If Not bIsEditable OrElse AyaBizUtils.Right(RightsType.ReservedPartStock) < 3 Then
                Util.SetReadOnly(pv2)
            Else
                If Not bIsEditable OrElse AyaBizUtils.Right(RightsType.ReservedPartStock) < 4 Then Util.GridSetNoDelete(gridScheduledUsers)
            End If
            If Not bIsEditable OrElse AyaBizUtils.Right(RightsType.Tool) < 3 Then
                Util.SetReadOnly(pv4)
            Else
                If Not bIsEditable OrElse AyaBizUtils.Right(RightsType.Tool) < 4 Then Util.GridSetNoDelete(gridParts)
                If Not bIsEditable OrElse AyaBizUtils.Right(RightsType.Tool) < 4 Then Util.GridSetNoDelete(gridPartRequests)
            End If
            If Not bIsEditable OrElse AyaBizUtils.Right(RightsType.ServiceBankLabor) < 3 Then
                Util.SetReadOnly(pv7)
            Else
                If Not bIsEditable OrElse AyaBizUtils.Right(RightsType.ServiceBankLabor) < 4 Then Util.GridSetNoDelete(gridExpense)
            End If

            If Not bIsEditable OrElse AyaBizUtils.Right(RightsType.MiscExpense) < 3 Then
                Util.SetReadOnly(pv8)
            Else
                If Not bIsEditable OrElse AyaBizUtils.Right(RightsType.MiscExpense) < 4 Then Util.GridSetNoDelete(gridLoan)
            End If
            If Not bIsEditable OrElse AyaBizUtils.Right(RightsType.Loan) < 3 Then
                Util.SetReadOnly(pv5)
            Else
                If Not bIsEditable OrElse AyaBizUtils.Right(RightsType.Loan) < 4 Then Util.GridSetNoDelete(gridLabor)
            End If

            'Custom fields
            If Not bIsEditable Then Util.SetReadOnly(pv10)

            If Not bIsEditable OrElse AyaBizUtils.Right(RightsType.Repair) < 3 Then
                Util.SetReadOnly(pv1)
            End If
        End If

        'Can close?
        ckClosed.Enabled = CurrentWorkorder.IsCloseAllowed

        'Hidden controls?

        If Util.GlobalSettings.HiddenControls.Count > 0 Then
            'Only do this check if there is something to hide

            fHiddenControlsList = New List(Of String)
            'a list of my controls by id here:
            fHiddenControlsList.Add("btnWorkorderStatusID")
            ' Only controls whose IDs are on this list can be hidden by the global setting. An ID
            ' that is not present on the page is never matched.
            fHiddenControlsList.Add("cbWorkorderStatusID")
            fHiddenControlsList.Add("pnlService")
            fHiddenControlsList.Add("lblPreparedBy")
            fHiddenControlsList.Add("cbPreparedByID")
            fHiddenControlsList.Add("lblIntroduction")
            fHiddenControlsList.Add("edIntroduction")
            fHiddenControlsList.Add("lblDateApproved")
            fHiddenControlsList.Add("dtDateApproved")
            fHiddenControlsList.Add("lblDateSubmitted")
            fHiddenControlsList.Add("dtDateSubmitted")
            fHiddenControlsList.Add("lblQuoteStatus")
            fHiddenControlsList.Add("cbQuoteStatus")
            fHiddenControlsList.Add("lblQuoteRequestDate")
            fHiddenControlsList.Add("dtQuoteRequestDate")
            fHiddenControlsList.Add("lblValidUntilDate")
            fHiddenControlsList.Add("dtValidUntilDate")
            fHiddenControlsList.Add("pnlQuote")
            fHiddenControlsList.Add("ckPMActive")
            fHiddenControlsList.Add("lblPMGenerateSpan")
            fHiddenControlsList.Add("edPMGenerateSpan")
            fHiddenControlsList.Add("cbPMGenerateSpanUnit")
            fHiddenControlsList.Add("lblPMThresholdSpan")
            fHiddenControlsList.Add("edPMThresholdSpan")
            fHiddenControlsList.Add("cbPMThresholdSpanUnit")
            fHiddenControlsList.Add("lblPMDayOfTheWeek")
            fHiddenControlsList.Add("cbPMDayOfTheWeek")
            fHiddenControlsList.Add("lblPMNextServiceDate")
            fHiddenControlsList.Add("dtPMNextServiceDate")
            fHiddenControlsList.Add("lblPMStopGeneratingDate")
            fHiddenControlsList.Add("dtPMStopGeneratingDate")
            fHiddenControlsList.Add("btnPMWorkorderStatusID")
            fHiddenControlsList.Add("cbPMWorkorderStatusID")
            fHiddenControlsList.Add("pnlPM")
            fHiddenControlsList.Add("tabWorkorderItems")
            fHiddenControlsList.Add("gridWorkorderItems")
            fHiddenControlsList.Add("tabWorkorderItemTasks")
            fHiddenControlsList.Add("cbWorkorderItemTasks")
            fHiddenControlsList.Add("btnNew2")
            fHiddenControlsList.Add("gridTasks")
            fHiddenControlsList.Add("tabWorkorderItemParts")
            fHiddenControlsList.Add("gridParts")
            fHiddenControlsList.Add("lblPartRequests")
            fHiddenControlsList.Add("gridPartRequests")
            fHiddenControlsList.Add("tabWorkorderItemLabor")
            fHiddenControlsList.Add("gridLabor")
            fHiddenControlsList.Add("lblServiceBankBalance")
            fHiddenControlsList.Add("tabWorkorderItemTravel")
            fHiddenControlsList.Add("gridTravel")
            'call my function
            fAppRpageName = "page-" & mWorkorder.WorkorderType.ToString() & "-edit"
            ' Keys take the form "page-<WorkorderType>-edit-<control ID>", e.g.
            ' "page-Service-edit-gridLabor" for a service workorder.
            workorderSetHiddenControls(fAppRpageName, Me)

        End If

    End Sub

    ''' <summary>
    ''' Walks the whole control tree below oControl. Each listed control whose full key is in the
    ''' global hidden list is hidden, and the children of a hidden control are still visited.
    ''' </summary>
    Private Sub workorderSetHiddenControls(ByVal sBaseStr As String, ByVal oControl As Control)
        Dim sFullString As String

        'Build the full string of a control (by concat with it's parent) and check it against the list
        If fHiddenControlsList.Contains(oControl.ID) Then
            sFullString = sBaseStr & "-" & oControl.ID
            If Util.GlobalSettings.HiddenControls.Contains(sFullString) Then
                oControl.Visible = False
            End If
        End If

        For Each c As Control In oControl.Controls
            workorderSetHiddenControls(sBaseStr, c)
        Next

    End Sub
#End Region

#Region "Display"
    Private Sub displayTitle()
        Dim o As Workorder = CurrentWorkorder

        ' A number of 0 means none has been assigned yet, so the title is only the localized type
        ' name. Otherwise service number 1042, for example, gives "<WorkorderControl text>:1042".
        Select Case o.WorkorderType
            Case WorkorderTypes.Service
                If o.WorkorderService.ServiceNumber <> 0 Then
                    Me.Title = Util.LocaleText("WorkorderControl") & ":" & o.WorkorderService.ServiceNumber.ToString()
                Else
                    Me.Title = Util.LocaleText("WorkorderControl")
                End If
            Case WorkorderTypes.Quote
                If o.WorkorderQuote.QuoteNumber <> 0 Then
                    Me.Title = Util.LocaleText("WorkorderQuote") & ":" & o.WorkorderQuote.QuoteNumber.ToString()
                Else
                    Me.Title = Util.LocaleText("WorkorderQuote")
                End If
            Case WorkorderTypes.PreventiveMaintenance
                If o.WorkorderPreventiveMaintenance.PreventiveMaintenanceNumber <> 0 Then
                    Me.Title = Util.LocaleText("WorkorderPM") & ":" & o.WorkorderPreventiveMaintenance.PreventiveMaintenanceNumber.ToString()
                Else
                    Me.Title = Util.LocaleText("WorkorderPM")
                End If

        End Select
    End Sub

    Private Sub displayData()
        Dim o As Workorder = CurrentWorkorder

        Util.ComboInitialize(cbProjectID, BizType.Project, o.ProjectID)
        Util.ComboInitialize(cbWorkorderCategoryID, BizType.WorkorderCategory, o.WorkorderCategoryID)
        edClient.Text = getClientHeader()

        edSummary.Text = o.Summary
        edCustomerContactName.Text = o.CustomerContactName
        edCustomerReferenceNumber.Text = o.CustomerReferenceNumber
        edInternalReferenceNumber.Text = o.InternalReferenceNumber
        ckOnsite.Checked = o.Onsite

        ' All three type panels are hidden first; only the panel for this workorder type is then
        ' shown.
        pnlService.Visible = False
        pnlQuote.Visible = False
        pnlPM.Visible = False

        ckClosed.Checked = o.Closed

        Select Case o.WorkorderType
            Case WorkorderTypes.Service
                pnlService.Visible = True
                If AyaBizUtils.Right(RightsType.ReportWorkorder) < 2 Then
                    ' The first master menu item carries the report list, and it is hidden when
                    ' report rights are below 2.
                    Master.Menu.Items(0).Visible = False
                Else
                    Util.ReportFillList(Master.Menu.Items(0), WorkorderServiceList.ReportKey, WorkorderServiceDetailedReportData.ReportKey)
                End If
                Util.ComboInitialize(cbWorkorderStatusID, BizType.WorkorderStatus, o.WorkorderService.WorkorderStatusID)
                dtCloseByDate.DbSelectedDate = o.WorkorderService.CloseByDate
                edInvoiceNumber.Text = o.WorkorderService.InvoiceNumber
                dtServiceDate.DbSelectedDate = o.WorkorderService.ServiceDate
                ckServiceCompleted.Checked = o.ServiceCompleted

            Case WorkorderTypes.Quote
                pnlQuote.Visible = True
                If AyaBizUtils.Right(RightsType.ReportWorkorder) < 2 Then
                    Master.Menu.Items(0).Visible = False
                Else
                    Util.ReportFillList(Master.Menu.Items(0), WorkorderQuoteList.ReportKey, WorkorderQuoteDetailedReportData.ReportKey)
                End If
                Util.ComboInitialize(cbPreparedByID, BizType.User, o.WorkorderQuote.PreparedByID)
                Util.ComboInitializeNonBiz(cbWorkorderQuoteStatusID, NonBizType.WorkorderQuoteStatus, CInt(o.WorkorderQuote.QuoteStatus))
                edIntroduction.Text = o.WorkorderQuote.Introduction
                dtDateApproved.DateInput.DbSelectedDate = o.WorkorderQuote.DateApproved
                dtDateSubmitted.DateInput.DbSelectedDate = o.WorkorderQuote.DateSubmitted
                dtQuoteRequestDate.DbSelectedDate = o.WorkorderQuote.QuoteRequestDate
                dtValidUntilDate.DbSelectedDate = o.WorkorderQuote.ValidUntilDate
            Case WorkorderTypes.PreventiveMaintenance
                pnlPM.Visible = True
                If AyaBizUtils.Right(RightsType.ReportWorkorder) < 2 Then
                    Master.Menu.Items(0).Visible = False
                Else
                    Util.ReportFillList(Master.Menu.Items(0), WorkorderPMList.ReportKey, WorkorderPMDetailedReportData.ReportKey)
                End If

                Util.ComboInitialize(cbPMWorkorderStatusID, BizType.WorkorderStatus, o.WorkorderPreventiveMaintenance.WorkorderStatusID)
                Util.ComboInitializeNonBiz(cbPMGenerateSpanUnit, NonBizType.UnitsOfTime, CInt(o.WorkorderPreventiveMaintenance.GenerateSpanUnit))
                Util.ComboInitializeNonBiz(cbPMThresholdSpanUnit, NonBizType.UnitsOfTime, CInt(o.WorkorderPreventiveMaintenance.ThresholdSpanUnit))
                Util.ComboInitializeNonBiz(cbPMDayOfTheWeek, NonBizType.DayOfWeek, CInt(o.WorkorderPreventiveMaintenance.DayOfTheWeek))
                ckPMActive.Checked = o.WorkorderPreventiveMaintenance.Active
                edPMGenerateSpan.Text = o.WorkorderPreventiveMaintenance.GenerateSpan.ToString()
                edPMThresholdSpan.Text = o.WorkorderPreventiveMaintenance.ThresholdSpan.ToString()
                dtPMNextServiceDate.DbSelectedDate = o.WorkorderPreventiveMaintenance.NextServiceDate
                dtPMStopGeneratingDate.DbSelectedDate = o.WorkorderPreventiveMaintenance.StopGeneratingDate

                ' PM workorders never show the expense, loan or outside-service tabs.
                pv7.Visible = False
                pv8.Visible = False
                pv9.Visible = False
                RadTabStrip1.Tabs(6).Visible = False
                RadTabStrip1.Tabs(7).Visible = False
                RadTabStrip1.Tabs(8).Visible = False
        End Select

        ' These read CurrentWorkorderItem, which also fills ey for showServiceBankBalance below.
        UnitComboboxes()
        InitWorkorderItemComboboxes()

        If CurrentWorkorder.IsServiceWorkorder Then
            initOutsideServiceTab()
        End If

        getWarranty()

        Util.ShowCustomFields(BizType.WorkorderItem, CurrentWorkorderItem, CustomFields, phCustom, Not CurrentWorkorder.IsWorkorderItemEditable, rc1.ID, rt1.ID)
        showServiceBankBalance()
        initMeteredHyperLink()

    End Sub
#End Region

#Region "Update fields"
    Private Sub updateFields()
        Dim o As Workorder = CurrentWorkorder

        ' A non-editable workorder still takes completion, invoice number, status and Closed when
        ' completion is separately editable; no other field is read.
        If Not o.IsEditable Then
            'Even though the workorder itself isn't editable some of the fields
            'depend on different rights so we need to allow them to be updated if so
            If o.IsServiceCompletedEditable Then
                If Not o.ServiceCompleted Then
                    ' Ticking completion only raises a request, and Page_LoadComplete decides
                    ' whether it is applied. Unticking takes effect at once below.
                    If ckServiceCompleted.Checked Then fCausePartRequestOrder = True
                End If
                o.WorkorderService.InvoiceNumber = edInvoiceNumber.Text

                CurrentWorkorder.WorkorderService.WorkorderStatusID = Util.ComboValue(cbWorkorderStatusID)
                ' Closed can only be set through the request path; nothing here clears Closed when
                ' the box is unticked.
                If ckClosed.Checked AndAlso Not o.Closed Then fCauseLoanerReturn = True

                If Not ckServiceCompleted.Checked Then
                    o.ServiceCompleted = False
                End If
            End If
            Exit Sub
        End If

        o.ProjectID = Util.ComboValue(cbProjectID)
        o.WorkorderCategoryID = Util.ComboValue(cbWorkorderCategoryID)

        o.Summary = edSummary.Text
        o.CustomerContactName = edCustomerContactName.Text
        o.CustomerReferenceNumber = edCustomerReferenceNumber.Text
        o.InternalReferenceNumber = edInternalReferenceNumber.Text

        o.Onsite = ckOnsite.Checked

        Select Case o.WorkorderType
            Case WorkorderTypes.Service
                CurrentWorkorder.WorkorderService.WorkorderStatusID = Util.ComboValue(cbWorkorderStatusID)
                updateOutsideService()

                ' Without permission the close-by date keeps its stored value.
                If o.IsCloseByDateAllowed Then o.WorkorderService.CloseByDate = dtCloseByDate.DbSelectedDate

                o.WorkorderService.ServiceDate = dtServiceDate.DbSelectedDate

                'check service completion
                If Not o.ServiceCompleted Then
                    If ckServiceCompleted.Checked Then fCausePartRequestOrder = True
                Else
                    ' Unticking clears completion immediately, with no checks.
                    If Not ckServiceCompleted.Checked Then o.ServiceCompleted = ckServiceCompleted.Checked
                End If

                'Closed
                If ckClosed.Checked AndAlso Not o.Closed Then fCauseLoanerReturn = True

            Case WorkorderTypes.Quote
                CurrentWorkorder.WorkorderQuote.PreparedByID = Util.ComboValue(cbPreparedByID)
                CurrentWorkorder.WorkorderQuote.QuoteStatus = cb2e(Of WorkorderQuoteStatusTypes).[get](cbWorkorderQuoteStatusID)
                o.WorkorderQuote.Introduction = edIntroduction.Text
                o.WorkorderQuote.DateApproved = dtDateApproved.DbSelectedDate
                o.WorkorderQuote.DateSubmitted = dtDateSubmitted.DbSelectedDate
                o.WorkorderQuote.QuoteRequestDate = dtQuoteRequestDate.DbSelectedDate
                o.WorkorderQuote.ValidUntilDate = dtValidUntilDate.DbSelectedDate

            Case WorkorderTypes.PreventiveMaintenance
                CurrentWorkorder.WorkorderPreventiveMaintenance.WorkorderStatusID = Util.ComboValue(cbPMWorkorderStatusID)
                CurrentWorkorder.WorkorderPreventiveMaintenance.GenerateSpanUnit = cb2e(Of AyaUnitsOfTime).[get](cbPMGenerateSpanUnit)
                CurrentWorkorder.WorkorderPreventiveMaintenance.ThresholdSpanUnit = cb2e(Of AyaUnitsOfTime).[get](cbPMThresholdSpanUnit)
                CurrentWorkorder.WorkorderPreventiveMaintenance.DayOfTheWeek = cb2e(Of AyaDayOfWeek).[get](cbPMDayOfTheWeek)
                o.WorkorderPreventiveMaintenance.Active = ckPMActive.Checked
                ' Integer.Parse throws on empty or non-numeric span text.
                o.WorkorderPreventiveMaintenance.GenerateSpan = Integer.Parse(edPMGenerateSpan.Text)
                o.WorkorderPreventiveMaintenance.ThresholdSpan = Integer.Parse(edPMThresholdSpan.Text)
                o.WorkorderPreventiveMaintenance.NextServiceDate = dtPMNextServiceDate.DbSelectedDate
                o.WorkorderPreventiveMaintenance.StopGeneratingDate = dtPMStopGeneratingDate.DbSelectedDate

        End Select

        ' Item-level fields are read only when items are editable.
        If Not o.IsWorkorderItemEditable Then Exit Sub

        'update the current workorder item
        updateWorkorderItem()

        'Update custom fields
        Util.GetCustomFields(BizType.WorkorderItem, CurrentWorkorderItem, phCustom)

        updateWorkorderItem()

    End Sub

#End Region

#Region "Client fields"

    'Client panel header
    Private Function getClientHeader() As String
        If mWorkorder.IsTemplate Then
            Return mWorkorder.NameAndAddress
        Else
            Return mWorkorder.NameAndAddress
        End If
    End Function

#End Region

#Region "Project fields"

    Protected Sub cbProject_ItemsRequested(ByVal o As Object, ByVal e As RadComboBoxItemsRequestedEventArgs)
        Util.ComboPopulateBizList(BizType.Project, cbProjectID, True, e, True)
    End Sub


#End Region

#Region "User defined workorder type fields (category,status, etc"

    Protected Sub cbWorkorderCategory_ItemsRequested(ByVal o As Object, ByVal e As RadComboBoxItemsRequestedEventArgs)
        Util.ComboPopulateBizList(BizType.WorkorderCategory, cbWorkorderCategoryID, True, e, False)
    End Sub


    Protected Sub cbWorkorderStatus_ItemsRequested(ByVal o As Object, ByVal e As RadComboBoxItemsRequestedEventArgs)
        Util.ComboPopulateBizList(BizType.WorkorderStatus, cbWorkorderStatusID, True, e, False)
    End Sub

    Protected Sub cbPreparedBy_ItemsRequested(ByVal o As Object, ByVal e As RadComboBoxItemsRequestedEventArgs)
        Util.ComboPopulateBizList(BizType.User, cbPreparedByID, True, e, False)
    End Sub
    Protected Sub cbPMWorkorderStatus_ItemsRequested(ByVal o As Object, ByVal e As RadComboBoxItemsRequestedEventArgs)
        Util.ComboPopulateBizList(BizType.WorkorderStatus, cbPMWorkorderStatusID, True, e, False)
    End Sub


#End Region

#Region "WorkorderItems"

    Protected Sub gridWorkorderItems_NeedDataSource(ByVal source As Object, ByVal e As Telerik.Web.UI.GridNeedDataSourceEventArgs)
        gridWorkorderItems.DataSource = CurrentWorkorder.WorkorderItems
        ' The first row is selected on the first GET, matching CurrentWorkorderItemID's default of
        ' item 0.
        If Not IsPostBack Then
            gridWorkorderItems.SelectedIndexes.Add(0)
        End If
    End Sub

    Protected Sub gridWorkorderItems_ItemDataBound(sender As Object, e As Telerik.Web.UI.GridItemEventArgs)

        If TypeOf e.Item Is GridEditFormItem AndAlso TypeOf e.Item.DataItem Is WorkorderItem Then

            Dim ssID As String = CType(e.Item.DataItem, WorkorderItem).WorkorderStatusID.ToString
            Dim stID As String = CType(e.Item.DataItem, WorkorderItem).TypeID.ToString
            Dim spID As String = CType(e.Item.DataItem, WorkorderItem).PriorityID.ToString

            If e.Item.IsInEditMode Then
                'Status
                Dim rs As RadComboBox = TryCast(e.Item.FindControl("cbStatus"), RadComboBox)
                UpdateCombobox(Me.dtWorkorderItemStatus, rs, ssID)

                'Type
                rs = TryCast(e.Item.FindControl("cbType"), RadComboBox)
                UpdateCombobox(Me.dtWorkorderItemType, rs, stID)

                'Priority
                rs = TryCast(e.Item.FindControl("cbPriority"), RadComboBox)
                UpdateCombobox(Me.dtWorkorderItemPriority, rs, spID)

                'Request date
                Dim dp As RadDateTimePicker = TryCast(e.Item.FindControl("dtRequestDateEdit"), RadDateTimePicker)
                dp.DbSelectedDate = CType(e.Item.DataItem, WorkorderItem).RequestDate
                dp.SharedCalendar = Me.rc1
                dp.SharedTimeView = Me.rt1

                Dim rt As TextBox = TryCast(e.Item.FindControl("tbSummary"), TextBox)
                rt.Text = CType(e.Item.DataItem, WorkorderItem).TechNotes


                TryCast(TryCast(e.Item, GridEditableItem)("WorkorderItemUnitID").Controls(0), TextBox).MaxLength = 255

                Dim dataItemEdit As GridEditFormItem = TryCast(e.Item, GridEditFormItem)
                dataItemEdit("ID").Style.Add(HtmlTextWriterStyle.Width, "180px")

            End If
        ElseIf TypeOf e.Item Is GridDataItem AndAlso TypeOf e.Item.DataItem Is WorkorderItem Then

            Dim ssID As String = CType(e.Item.DataItem, WorkorderItem).WorkorderStatusID.ToString
            Dim stID As String = CType(e.Item.DataItem, WorkorderItem).TypeID.ToString
            Dim spID As String = CType(e.Item.DataItem, WorkorderItem).PriorityID.ToString

            'Status
            Dim rl As System.Web.UI.WebControls.Label = TryCast(e.Item.FindControl("lblStatus"), System.Web.UI.WebControls.Label)
            rl.Text = GetComboName(Me.dtWorkorderItemStatus, ssID)

            'type
            rl = TryCast(e.Item.FindControl("lblType"), System.Web.UI.WebControls.Label)
            rl.Text = GetComboName(Me.dtWorkorderItemType, stID)

            'priority
            rl = TryCast(e.Item.FindControl("lblPriority"), System.Web.UI.WebControls.Label)
            Dim icon As System.Web.UI.WebControls.Image = TryCast(e.Item.FindControl("imgPriority"), System.Web.UI.WebControls.Image)

            ' A priority of Guid.Empty means none, so the label and icon are hidden.
            If spID = Guid.Empty.ToString Then
                rl.Visible = False
                icon.Visible = False
            Else
                rl.Text = GetComboName(Me.dtWorkorderItemPriority, spID)
                icon.ImageUrl = CT.URL.TASKPRIORITY & GetImage(spID)
            End If

            'request datetime
            rl = TryCast(e.Item.FindControl("lblRequestDate"), System.Web.UI.WebControls.Label)
            rl.Text = CType(e.Item.DataItem, WorkorderItem).RequestDate.ToString

            rl = TryCast(e.Item.FindControl("lblSummary"), System.Web.UI.WebControls.Label)
            ' The label text is HTML-encoded, while the tooltip takes the raw notes.
            rl.Text = Server.HtmlEncode(CType(e.Item.DataItem, WorkorderItem).TechNotes)
            rl.ToolTip = CType(e.Item.DataItem, WorkorderItem).TechNotes

        End If
    End Sub


    Private _dtWorkorderItemType As DataTable
    Private ReadOnly Property dtWorkorderItemType() As DataTable
        Get
            ' Built once per request and shared by every row's lookup.
            If (_dtWorkorderItemType Is Nothing) Then _dtWorkorderItemType = Util.GetDataBiz(BizType.WorkorderItemQuickType, Guid.Empty, True, Guid.Empty, CurrentWorkorder.ListOfWorkorderItemTypesSelected(), False)
            Return _dtWorkorderItemType
        End Get
    End Property

    Private _dtWorkorderItemPriority As DataTable
    Private ReadOnly Property dtWorkorderItemPriority() As DataTable
        Get
            If (_dtWorkorderItemPriority Is Nothing) Then _dtWorkorderItemPriority = Util.GetDataBiz(BizType.Priority, Guid.Empty, True, Guid.Empty, CurrentWorkorder.ListOfWorkorderItemPrioritiesSelected(), False)
            Return _dtWorkorderItemPriority
        End Get
    End Property

    Private _dtWorkorderItemStatus As DataTable
    Private ReadOnly Property dtWorkorderItemStatus() As DataTable
        Get
            If (_dtWorkorderItemStatus Is Nothing) Then _dtWorkorderItemStatus = Util.GetDataBiz(BizType.WorkorderItemQuickStatus, Guid.Empty, True, Guid.Empty, CurrentWorkorder.ListOfWorkorderItemStatusSelected(), False)
            Return _dtWorkorderItemStatus
        End Get
    End Property

    ''' <summary>
    ''' Returns the icon file for a priority ID, or the blank icon when the ID is empty or not in
    ''' the list. Matching is by string, so both sides must use the same Guid text format.
    ''' </summary>
    Private Function GetImage(ByVal id As String) As String
        If String.IsNullOrEmpty(id) Then Return "icon_blank_16x16.gif"

        For Each dr As DataRow In Me.dtWorkorderItemPriority.Rows
            If dr(DBName.ID).ToString = id Then Return dr(DBName.ICON).ToString
        Next

        Return "icon_blank_16x16.gif" 'not found
    End Function

    ''' <summary>
    ''' Returns the NAME column for an ID, or "" when the ID is empty or not found.
    ''' </summary>
    Private Function GetComboName(ByVal dt As DataTable, ByVal id As String) As String
        If String.IsNullOrEmpty(id) Then Return ""

        For Each dr As DataRow In dt.Rows
            If dr(DBName.ID).ToString = id Then Return dr(DBName.NAME).ToString
        Next

        Return "" 'not found
    End Function

    ''' <summary>
    ''' Binds the ID and NAME columns. The selection is set only when s is non-empty; otherwise the
    ''' combo's default stays.
    ''' </summary>
    Private Sub UpdateCombobox(ByVal dt As DataTable, ByVal rs As RadComboBox, ByVal s As String)
        rs.DataSource = dt
        rs.DataValueField = DBName.ID
        rs.DataTextField = DBName.NAME
        rs.DataBind()
        If Not String.IsNullOrEmpty(s) Then rs.SelectedValue = s
    End Sub


    Protected Sub gridWorkorderItems_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)

        'Save the outside service of the item being left unless the service is completed
        If fAppRitem >= 3 AndAlso Not CurrentWorkorder.Closed Then
            ' The outgoing item's outside service is written only with rights of 3 or above, on an
            ' open workorder, and not once a service workorder is completed. This must run before
            ' the ID changes below, while CurrentWorkorderItem still points at that item.
            If CurrentWorkorder.WorkorderType <> WorkorderTypes.Service OrElse Not CurrentWorkorder.ServiceCompleted Then
                updateOutsideService()
            End If
        End If

        ' Custom fields and unit fields also belong to the outgoing item, so they are read before
        ' the switch.
        Util.GetCustomFields(BizType.WorkorderItem, CurrentWorkorderItem, phCustom)
        updateWorkorderItem()

        Dim i As GridDataItem = TryCast(gridWorkorderItems.SelectedItems(0), GridDataItem)
        ' Setting the ID clears ey, so everything below works on the newly selected item.
        CurrentWorkorderItemID = New Guid(i("ID").Text)

        'Rebind all grids 
        gridScheduledUsers.Rebind()
        gridParts.Rebind()
        gridPartRequests.Rebind()
        gridTasks.Rebind()
        gridLabor.Rebind()
        gridTravel.Rebind()
        If CurrentWorkorder.IsServiceWorkorder Then
            ' The expense and loan grids exist only for service workorders.
            gridExpense.Rebind()
            gridLoan.Rebind()
        End If


        getWarranty()

        UnitComboboxes()

        initOutsideServiceTab()

        Util.ShowCustomFields(BizType.WorkorderItem, CurrentWorkorderItem, CustomFields, phCustom, Not CurrentWorkorder.IsWorkorderItemEditable, rc1.ID, rt1.ID)

        initMeteredHyperLink()
    End Sub

    Private Sub getWarranty()
        edWarrantyInfo.Visible = True
        edWarrantyInfo.Text = GetWarrantyInfo(CurrentWorkorderItem.UnitID.ToString)
    End Sub


    Private Sub updateWorkorderItemR(ByVal e As GridCommandEventArgs)

        ' New Guid on each combo's SelectedValue throws when the value is not a Guid string.
        Dim rd As Hashtable = Util.GridExtractValues(e.Item)
        Dim l As WorkorderItem = CurrentWorkorder.WorkorderItems(rd("ID").ToString)

        Dim rs As RadComboBox = CType(e.Item.FindControl("cbStatus"), RadComboBox)
        l.WorkorderStatusID = New Guid(rs.SelectedValue)

        Dim rt As RadComboBox = CType(e.Item.FindControl("cbType"), RadComboBox)
        l.TypeID = New Guid(rt.SelectedValue)

        Dim ru As RadComboBox = CType(e.Item.FindControl("cbPriority"), RadComboBox)
        l.PriorityID = New Guid(ru.SelectedValue)

        'Request date
        Dim rv As RadDateTimePicker = CType(e.Item.FindControl("dtRequestDateEdit"), RadDateTimePicker)
        l.RequestDate = rv.DbSelectedDate

        l.WarrantyService = Util.ParseBool(rd("WorkorderItemWarrantyService"))

        l.Summary = Util.ObjectToString(rd("WorkorderItemUnitID"))

        Dim rw As TextBox = TryCast(e.Item.FindControl("tbSummary"), TextBox)
        l.TechNotes = Util.ParseMultiLineText(rw.Text)

        Util.GridCheckForBrokenRule(l, e)

        Me.getWarranty()

    End Sub


    Protected Sub gridWorkorderItems_ItemCommand(ByVal source As Object, ByVal e As Telerik.Web.UI.GridCommandEventArgs)
        Select Case e.CommandName
            Case CT.GridAction.REBIND
                getWarranty()
                Exit Select
            Case CT.GridAction.UPDATE
                Me.updateWorkorderItemR(e)
                Exit Select
            Case CT.GridAction.CANCEL

                ' This command adds a row. Default handling is cancelled, a new item is added and
                ' made current, and the grid opens it as an insert row with today's working date.
                e.Canceled = True
                'perform insert
                CurrentWorkorderItemID = CurrentWorkorder.WorkorderItems.Add(CurrentWorkorder).ID
                'set default start date value for new item
                CurrentWorkorderItem.RequestDate = DBUtil.CurrentWorkingDateTime
                'The final item will be inserted now
                e.Item.OwnerTableView.InsertItem(CurrentWorkorderItem)

                Exit Select
            Case CT.GridAction.INSERT
                Me.updateWorkorderItemR(e)
                Exit Select
            Case CT.GridAction.DELETE
                ' The last remaining item cannot be deleted, so a workorder always keeps at least
                ' one item.
                If CurrentWorkorder.WorkorderItems.Count < 2 Then
                    e.Canceled = True
                    Exit Select
                End If


                Dim rd As Hashtable = Util.GridExtractValues(e.Item)

                If rd("ID") Is Nothing Then Exit Select

                Dim IDDeletedItem As Guid = New Guid(rd("ID").ToString)

                ' Deleting the selected item clears the selection, so the first remaining item
                ' becomes current.
                If IDDeletedItem = CurrentWorkorderItem.ID Then

                    CurrentWorkorderItemID = Guid.Empty
                End If

                CurrentWorkorder.WorkorderItems.Remove(rd("ID").ToString)


                Exit Select
            Case CT.GridAction.REMOVE
                ' Only an unsaved insert row can be removed this way.
                If TypeOf e.Item Is Telerik.Web.UI.GridDataInsertItem Then
                    Dim rc As Hashtable = Util.GridExtractValues(e.Item)

                    If (Not rc("ID") Is Nothing) Then
                        Dim WorkorderItemIDRemove As New Guid(rc("ID").ToString)
                        If WorkorderItemIDRemove = CurrentWorkorderItem.ID Then

                            CurrentWorkorderItemID = Guid.Empty

                        End If

                        CurrentWorkorder.WorkorderItems.Remove(rc("ID").ToString)
                    End If
                End If
                Exit Select
        End Select
    End Sub

    Private Sub updateWorkorderItem()

        ' Unit and service type need a Repair right of 3 or above.
        If AyaBizUtils.Right(RightsType.Repair) < 3 Then Exit Sub

        CurrentWorkorderItem.UnitID = Util.ComboValue(cbWorkorderItemUnitID)
        CurrentWorkorderItem.WorkorderItemUnitServiceTypeID = Util.ComboValue(cbWorkorderItemUnitServiceTypeID)

    End Sub

#End Region

#Region "Metered item features"

    Private Sub initMeteredHyperLink()
        If CurrentWorkorderItem.HasMeteredUnit Then
            hlMetered.Visible = True
            hlMetered.Text = Util.LocaleText("MeterReadingsClickHereToEnterReadings")
            ' The link carries the unit ID and, after CT.URL.WIP, this item's ID.
            hlMetered.NavigateUrl = CT.URL.CLIENT_UNIT_READONLY & CurrentWorkorderItem.UnitID.ToString & CT.URL.WIP & CurrentWorkorderItem.ID.ToString
            hlMetered.Target = "_blank"
        Else
            hlMetered.Visible = False
        End If
    End Sub

#End Region

#Region "WorkItem: Unit, UnitServiceType"


    Private Sub UnitComboboxes()
        Util.ComboInitialize(cbWorkorderItemUnitServiceTypeID, BizType.UnitServiceType, CurrentWorkorderItem.WorkorderItemUnitServiceTypeID)
        ' The unit list is limited to the workorder's client.
        Util.ComboPopulateBizList(BizType.Unit, cbWorkorderItemUnitID, False, CurrentWorkorder.ClientID, CurrentWorkorder.ListOfUnitsSelected(), Nothing, False)
        Me.cbWorkorderItemUnitID.SelectedValue = CurrentWorkorderItem.UnitID.ToString()
    End Sub


    Protected Sub cbWorkorderItemUnitID_ItemsRequested(o As Object, e As Telerik.Web.UI.RadComboBoxItemsRequestedEventArgs)
        Util.ComboPopulateBizList(BizType.Unit, cbWorkorderItemUnitID, False, CurrentWorkorder.ClientID, Nothing, Nothing, False)
    End Sub

    Protected Sub cbWorkorderItemUnitServiceTypeID_ItemsRequested(o As Object, e As Telerik.Web.UI.RadComboBoxItemsRequestedEventArgs)
        Util.ComboPopulateBizList(BizType.UnitServiceType, cbWorkorderItemUnitServiceTypeID, True, e, False)
    End Sub

    Protected Sub cbWorkorderItemUnitID_SelectedIndexChanged(sender As Object, e As System.EventArgs)


    End Sub


#End Region

#Region "ScheduledUsers"

    Protected Sub gridScheduledUsers_NeedDataSource(ByVal source As Object, ByVal e As Telerik.Web.UI.GridNeedDataSourceEventArgs)

        gridScheduledUsers.DataSource = CurrentWorkorderItem.ScheduledUsers


    End Sub

    Protected Sub gridScheduledUsers_ItemDataBound(sender As Object, e As Telerik.Web.UI.GridItemEventArgs)


        Dim itemEdit As GridDataItem = TryCast(e.Item, GridDataItem)
        If itemEdit IsNot Nothing AndAlso TypeOf e.Item.DataItem Is WorkorderItemScheduledUser Then
            Dim id As String = CType(e.Item.DataItem, WorkorderItemScheduledUser).UserID.ToString
            Dim ss As String = CType(e.Item.DataItem, WorkorderItemScheduledUser).ServiceRateID.ToString

            If e.Item.IsInEditMode Then
                'combo User:
                Dim rProvider As RadComboBox = TryCast(e.Item.FindControl("cbScheduledUserEdit"), RadComboBox)
                Util.ComboPopulateBizList(BizType.User, rProvider, True, Guid.Empty, CurrentWorkorder.ListOfScheduledUsersSelected(), Nothing, True)
                rProvider.SelectedValue = id

                'combo Service Rate:
                rProvider = TryCast(e.Item.FindControl("cbScheduledUserServiceRateEdit"), RadComboBox)
                Util.ComboPopulateBizList(BizType.ServiceRate, rProvider, True, CurrentWorkorder.ContractIDResolved(), CurrentWorkorder.ListOfScheduledUsersLaborRatesSelected(), Nothing, True)
                rProvider.SelectedValue = ss

                'start date
                Dim dpstart As RadDateTimePicker = TryCast(e.Item.FindControl("dtScheduledUserStartDateEdit"), RadDateTimePicker)
                dpstart.DbSelectedDate = CType(e.Item.DataItem, WorkorderItemScheduledUser).StartDate

                'stop date
                dpstart = TryCast(e.Item.FindControl("dtScheduledUserStopDateEdit"), RadDateTimePicker)
                dpstart.DbSelectedDate = CType(e.Item.DataItem, WorkorderItemScheduledUser).StopDate

            Else
                'Cell renderer - Scheduled User
                Dim r As System.Web.UI.WebControls.Label = TryCast(e.Item.FindControl("lblScheduledUser"), System.Web.UI.WebControls.Label)
                r.Text = Util.GetBizObjectName(BizType.User, id)

                r = TryCast(e.Item.FindControl("lblServiceRate"), System.Web.UI.WebControls.Label)
                r.Text = Util.GetBizObjectName(BizType.ServiceRate, ss)

                'start date
                r = TryCast(e.Item.FindControl("lblScheduledUserStartDate"), System.Web.UI.WebControls.Label)
                r.Text = CType(e.Item.DataItem, WorkorderItemScheduledUser).StartDate.ToString

                'stop date
                r = TryCast(e.Item.FindControl("lblScheduledUserStopDate"), System.Web.UI.WebControls.Label)
                r.Text = CType(e.Item.DataItem, WorkorderItemScheduledUser).StopDate.ToString

            End If

            ' All pickers share rc1 and rt1, so a single calendar and time view are rendered for
            ' the page.
            Dim rd As RadDateTimePicker = CType(e.Item.FindControl("dtScheduledUserStartDateEdit"), RadDateTimePicker)
            If rd IsNot Nothing Then
                rd.SharedCalendar = Me.rc1
                rd.SharedTimeView = Me.rt1
            End If

            rd = CType(e.Item.FindControl("dtScheduledUserStopDateEdit"), RadDateTimePicker)
            If rd IsNot Nothing Then
                rd.SharedCalendar = Me.rc1
                rd.SharedTimeView = Me.rt1
            End If

        End If
    End Sub

    ''' <summary>
    ''' ItemCreated also runs when rows are rebuilt from view state without rebinding, so the shared
    ''' calendar is reattached here for insert rows.
    ''' </summary>
    Protected Sub gridScheduledUsers_ItemCreated(sender As Object, e As Telerik.Web.UI.GridItemEventArgs)
        If TypeOf e.Item Is GridDataInsertItem Then
            Dim itemInsert As GridDataInsertItem = TryCast(e.Item, GridDataInsertItem)

            Dim rd As RadDateTimePicker = CType(itemInsert.FindControl("dtScheduledUserStartDateEdit"), RadDateTimePicker)
            If rd IsNot Nothing Then
                rd.SharedCalendar = Me.rc1
                rd.SharedTimeView = Me.rt1
            End If

            rd = CType(itemInsert.FindControl("dtScheduledUserStopDateEdit"), RadDateTimePicker)
            If rd IsNot Nothing Then
                rd.SharedCalendar = Me.rc1
                rd.SharedTimeView = Me.rt1
            End If
        End If
    End Sub

    Private Sub updateScheduledUserR(ByVal e As GridCommandEventArgs)

        Dim rd As Hashtable = Util.GridExtractValues(e.Item)
        ' Rows without an ID are ignored.
        If rd("ID") Is Nothing Then Exit Sub

        Dim l As WorkorderItemScheduledUser = CurrentWorkorderItem.ScheduledUsers(rd("ID").ToString)

        Dim r As RadComboBox = TryCast(e.Item.FindControl("cbScheduledUserEdit"), RadComboBox)
        l.UserID = Util.ComboValue(r)
        'service rate
        r = TryCast(e.Item.FindControl("cbScheduledUserServiceRateEdit"), RadComboBox)
        l.ServiceRateID = Util.ComboValue(r)


        Dim rds0 As RadDateTimePicker = CType(e.Item.FindControl("dtScheduledUserStartDateEdit"), RadDateTimePicker)
        Dim rds1 As RadDateTimePicker = CType(e.Item.FindControl("dtScheduledUserStopDateEdit"), RadDateTimePicker)
        ' When both dates or neither are given, both are written, stop before start. When only one
        ' is given, only that one is written and the other keeps its stored value.
        If rds0.DbSelectedDate IsNot Nothing AndAlso rds1.DbSelectedDate IsNot Nothing OrElse rds0.DbSelectedDate Is Nothing AndAlso rds1.DbSelectedDate Is Nothing Then
            l.StopDate = rds1.DbSelectedDate
            l.StartDate = rds0.DbSelectedDate
        Else
            'One or the other
            If rds0.DbSelectedDate Is Nothing Then
                l.StopDate = rds1.DbSelectedDate
            Else
                l.StartDate = rds0.DbSelectedDate
            End If
        End If

        'estimated
        l.EstimatedQuantity = Util.ParseDecimal(rd("WorkorderItemScheduledUserEstimatedQuantity"))

        Util.GridCheckForBrokenRule(l, e)

    End Sub

    Protected Sub gridScheduledUsers_ItemCommand(ByVal source As Object, ByVal e As Telerik.Web.UI.GridCommandEventArgs)
        Select Case e.CommandName
            Case CT.GridAction.UPDATE
                updateScheduledUserR(e)
                Exit Select
            Case CT.GridAction.CANCEL

                ' Same add pattern as for items: a new scheduled user is added to the current item
                ' and opened as an insert row.
                e.Canceled = True

                'The final item will be inserted now
                e.Item.OwnerTableView.InsertItem(CurrentWorkorderItem.ScheduledUsers.Add(CurrentWorkorderItem))

                Exit Select
            Case CT.GridAction.INSERT
                updateScheduledUserR(e)
                Exit Select
            Case CT.GridAction.DELETE
                Dim rd As Hashtable = Util.GridExtractValues(e.Item)

                If (rd("ID") Is Nothing) Then Exit Select

                Dim IDDeletedItem As Guid = New Guid(rd("ID").ToString)

                CurrentWorkorderItem.ScheduledUsers.Remove(IDDeletedItem)

                Exit Select
            Case CT.GridAction.REMOVE
                If TypeOf e.Item Is GridDataInsertItem Then
                    Dim rd As Hashtable = Util.GridExtractValues(e.Item)
                    If (rd("ID") Is Nothing) Then Exit Select
                    Dim IDDeletedItem As Guid = New Guid(rd("ID").ToString)
                    CurrentWorkorderItem.ScheduledUsers.Remove(IDDeletedItem)
                End If
                Exit Select
        End Select
    End Sub

#End Region

#Region "Tasks"

    Protected Sub gridTasks_NeedDataSource(ByVal source As Object, ByVal e As Telerik.Web.UI.GridNeedDataSourceEventArgs)

        gridTasks.DataSource = CurrentWorkorderItem.Tasks

    End Sub

    Protected Sub gridTasks_ItemDataBound(sender As Object, e As Telerik.Web.UI.GridItemEventArgs)
        Dim itemEdit As GridDataItem = TryCast(e.Item, GridDataItem)
        If itemEdit IsNot Nothing AndAlso TypeOf e.Item.DataItem Is WorkorderItemTask Then

            Dim completion As WorkorderItemTaskCompletionTypes = CType(e.Item.DataItem, WorkorderItemTask).WorkorderItemTaskCompletionType
            Dim id As String = CType(e.Item.DataItem, WorkorderItemTask).TaskID.ToString

            If e.Item.IsInEditMode Then

                'combo Task:
                Dim rTask As RadComboBox = TryCast(e.Item.FindControl("cbTaskCompletionEdit"), RadComboBox)
                Util.ComboInitializeNonBiz(rTask, NonBizType.TaskCompletion, CInt(completion))

                Dim r As System.Web.UI.WebControls.Label = TryCast(e.Item.FindControl("lblTask"), System.Web.UI.WebControls.Label)
                r.Text = Util.GetBizObjectName(BizType.Task, id)
            Else
                Dim rl As System.Web.UI.WebControls.Label = TryCast(e.Item.FindControl("lblTask"), System.Web.UI.WebControls.Label)
                rl.Text = Util.GetBizObjectName(BizType.Task, id)

                Dim f As System.Web.UI.WebControls.FontInfo = rl.Font
                Dim c As Color = rl.ForeColor

                ' NotApplicable is shown gray, Cancelled gray italic and Mandatory bold black; any
                ' other type keeps the label's default look.
                Select Case completion
                    Case WorkorderItemTaskCompletionTypes.NotApplicable
                        f.Bold = False
                        c = Color.Gray
                    Case WorkorderItemTaskCompletionTypes.Complete
                        f.Bold = False
                        f.Italic = True
                        c = Color.Gray
                    Case WorkorderItemTaskCompletionTypes.Incomplete
                        f.Bold = True
                        c = Color.Black
                End Select

                rl.Font.CopyFrom(f)
                rl.ForeColor = c

                rl = TryCast(e.Item.FindControl("lblTaskCompletion"), System.Web.UI.WebControls.Label)
                ' The completion label copies the same style as the task name.
                rl.Text = Util.GetNonBizName(NonBizType.TaskCompletion, CInt(completion))
                rl.Font.CopyFrom(f)
                rl.ForeColor = c

            End If
        End If
    End Sub

    Private Sub updateTaskR(ByVal e As GridCommandEventArgs)

        Dim rd As Hashtable = Util.GridExtractValues(e.Item)

        If rd("ID") Is Nothing Then Exit Sub

        Dim l As WorkorderItemTask = CurrentWorkorderItem.Tasks(rd("ID").ToString)

        Dim rTask As RadComboBox = TryCast(e.Item.FindControl("cbTaskCompletionEdit"), RadComboBox)
        l.WorkorderItemTaskCompletionType = cb2e(Of WorkorderItemTaskCompletionTypes).[get](rTask)

        Util.GridCheckForBrokenRule(l, e)


    End Sub

    Protected Sub gridTasks_ItemCommand(ByVal source As Object, ByVal e As Telerik.Web.UI.GridCommandEventArgs)
        Select Case e.CommandName
            Case CT.GridAction.UPDATE
                updateTaskR(e)
                Exit Select
            Case CT.GridAction.CANCEL

                e.Canceled = True

                'The final item will be inserted now
                e.Item.OwnerTableView.InsertItem(CurrentWorkorderItem.Tasks.Add(CurrentWorkorderItem))

                Exit Select
            Case CT.GridAction.INSERT
                updateTaskR(e)
                Exit Select
            Case CT.GridAction.DELETE
                Dim rd As Hashtable = Util.GridExtractValues(e.Item)
                If (Not rd("ID") Is Nothing) Then
                    Dim idDeletedItem As New Guid(rd("ID").ToString)
                    CurrentWorkorderItem.Tasks.Remove(idDeletedItem)
                End If

                Exit Select
        End Select
    End Sub

#End Region

#Region "WorkorderItemTask"
    Private Sub InitWorkorderItemComboboxes()
        Util.ComboPopulateBizList(BizType.Taskgroup, cbWorkorderItemTasks, True, Nothing, False)
    End Sub

    '//add all tasks from the selected task group
    Protected Sub btnAddTask_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs)

        Dim newTaskGroupID As Guid = Util.ComboValue(cbWorkorderItemTasks)
        ' With no group selected, nothing is added.
        If newTaskGroupID = Guid.Empty Then Return

        Dim oTaskGroup As TaskGroup = TaskGroup.GetItem(newTaskGroupID)

        ' Adds one task per group task, all Mandatory. Adding the same group twice adds its tasks
        ' twice.
        For Each oTaskGroupTask As TaskGroupTask In oTaskGroup.Tasks

            'add a WorkorderItemTask from the taskgrouptask
            Dim oTask As WorkorderItemTask = CurrentWorkorderItem.Tasks.Add(CurrentWorkorderItem)

            oTask.TaskID = oTaskGroupTask.TaskID
            oTask.TaskGroupID = oTaskGroup.ID
            oTask.WorkorderItemTaskCompletionType = WorkorderItemTaskCompletionTypes.Incomplete

        Next
        Me.gridTasks.Rebind()
    End Sub

#End Region

#Region "WorkorderItemParts"


    Private Sub initWorkorderItemPartGrid()

        ' Cost, price and used columns, plus part requests, appear only for service workorders
        ' that use inventory.
        Dim bShow As Boolean = CurrentWorkorder.UseInventory AndAlso CurrentWorkorder.WorkorderType = WorkorderTypes.Service

        gridParts.Columns.FindByUniqueName("WorkorderItemPartCostActual").Visible = bShow
        gridParts.Columns.FindByUniqueName("WorkorderItemPartPrice").Visible = bShow
        gridParts.Columns.FindByUniqueName("WorkorderItemPartUsed").Visible = bShow

        gridPartRequests.Visible = bShow

        bShow = CurrentWorkorder.HasReservedParts
        Dim col As GridColumn = gridParts.Columns.FindByUniqueName("LinkButton23")
        col.Visible = bShow
        If bShow Then
            ' The reserved column is headed UnitDiscount for workorders created from a quote and
            ' PartsReserved otherwise.
            If CurrentWorkorder.FromQuoteID <> Guid.Empty Then
                col.HeaderText = Util.LocaleText("UnitDiscount")
            Else
                col.HeaderText = Util.LocaleText("PartsReserved")
            End If
        End If

    End Sub
    Protected Sub gridParts_NeedDataSource(ByVal source As Object, ByVal e As Telerik.Web.UI.GridNeedDataSourceEventArgs)

        gridParts.DataSource = CurrentWorkorderItem.Parts
    End Sub

    Protected Sub gridParts_ItemDataBound(sender As Object, e As Telerik.Web.UI.GridItemEventArgs)


        If TypeOf e.Item Is GridDataItem AndAlso TypeOf e.Item.DataItem Is WorkorderItemPart Then

            Dim strWarehouseID As Guid = CType(e.Item.DataItem, WorkorderItemPart).PartWarehouseID
            Dim strPartID As Guid = CType(e.Item.DataItem, WorkorderItemPart).PartID
            Dim sTax As String = CType(e.Item.DataItem, WorkorderItemPart).TaxPartSaleID.ToString()
            Dim sSn As String = CType(e.Item.DataItem, WorkorderItemPart).PartSerialID.ToString()
            Dim dQty As Decimal = CType(e.Item.DataItem, WorkorderItemPart).Quantity

            If e.Item.IsInEditMode Then

                'Warehouse
                Dim rWh As RadComboBox = TryCast(e.Item.FindControl("cbWarehouseEdit"), RadComboBox)
                Util.ComboPopulateBizList(BizType.PartWarehouse, rWh, True, Guid.Empty, CurrentWorkorder.ListOfPartWarehousesSelected(), Nothing, True)
                rWh.SelectedValue = strWarehouseID.ToString()

                'Part
                rWh = TryCast(e.Item.FindControl("cbParts"), RadComboBox)
                Util.ComboPopulateBizList(BizType.Part, rWh, True, Guid.Empty, CurrentWorkorder.ListOfPartsSelected(), Nothing, False)
                rWh.SelectedValue = strPartID.ToString()
                rWh.DropDownWidth = System.Web.UI.WebControls.Unit.Pixel(400)

                'Tax sale code
                rWh = TryCast(e.Item.FindControl("cbTSC"), RadComboBox)
                Util.ComboPopulateBizList(BizType.TaxCode, rWh, True, Nothing, False)
                rWh.SelectedValue = sTax

                ' Serial numbers depend on both part and warehouse, so the list is filled only
                ' when both are set.
                If strWarehouseID <> Guid.Empty AndAlso strPartID <> Guid.Empty Then
                    'Serial number
                    rWh = TryCast(e.Item.FindControl("cbSerialNumber"), RadComboBox)
                    Util.ComboPopulateBizList(BizType.SerialNumber, rWh, True, strPartID, strWarehouseID, Nothing, Nothing, False)
                    rWh.SelectedValue = sSn
                End If


                'Quantity
                Dim p As TextBox = TryCast(e.Item.FindControl("tbQuantity"), TextBox)
                ' Invariant culture always writes "." as the decimal separator, e.g. 2.5, whatever
                ' the user's culture.
                p.Text = dQty.ToString(Globalization.CultureInfo.InvariantCulture)

            Else

                'Warehouse
                Dim rl As System.Web.UI.WebControls.Label = TryCast(e.Item.FindControl("lblWarehouse"), System.Web.UI.WebControls.Label)
                rl.Text = Util.GetBizObjectName(BizType.PartWarehouse, strWarehouseID)

                rl = TryCast(e.Item.FindControl("lblPart"), System.Web.UI.WebControls.Label)
                rl.Text = Util.GetBizObjectName(BizType.Part, strPartID)

                rl = TryCast(e.Item.FindControl("lblTaxSaleCode"), System.Web.UI.WebControls.Label)
                rl.Text = Util.GetBizObjectName(BizType.TaxCode, sTax)

                rl = TryCast(e.Item.FindControl("lblSerialNumber"), System.Web.UI.WebControls.Label)
                rl.Text = Util.GetBizObjectName(BizType.SerialNumber, sSn)

                'lblQuantity
                rl = TryCast(e.Item.FindControl("lblQuantity"), System.Web.UI.WebControls.Label)
                rl.Text = dQty.ToString(Globalization.CultureInfo.InvariantCulture)

                Dim dItem As Hashtable = Util.GridExtractValues(e.Item)

                'used parts may not be removed
                If Util.ParseBool(dItem("WorkorderItemPartUsed")) Then
                    Dim itemEdit As GridDataItem = CType(e.Item, GridDataItem)
                    ' Clearing the delete cell leaves used parts with no delete control.
                    itemEdit("DeleteColumn").Controls.Clear()
                End If
            End If

        End If
    End Sub

    Private Sub updateWorkorderItemPartR(ByVal e As GridCommandEventArgs)
        Dim rd As Hashtable = Util.GridExtractValues(e.Item)
        If rd("ID") Is Nothing Then Exit Sub

        Dim q As WorkorderItemPart = CurrentWorkorderItem.Parts(rd("ID").ToString)

        Dim r As RadComboBox = TryCast(e.Item.FindControl("cbWarehouseEdit"), RadComboBox)
        q.PartWarehouseID = Util.ComboValue(r)

        r = TryCast(e.Item.FindControl("cbParts"), RadComboBox)
        q.PartID = Util.ComboValue(r)

        r = TryCast(e.Item.FindControl("cbTSC"), RadComboBox)
        q.TaxPartSaleID = Util.ComboValue(r)

        r = TryCast(e.Item.FindControl("cbSerialNumber"), RadComboBox)
        q.PartSerialID = Util.ComboValue(r)

        Dim p As TextBox = TryCast(e.Item.FindControl("tbQuantity"), TextBox)
        q.Quantity = Util.ParseDecimal(p.Text)

        'if a part is a serialized part then quantity can max be 1
        'and whatever is not in stock is moved to a part request
        If CurrentWorkorder.IsServiceWorkorder Then
            If Util.GlobalSettings.UseInventory AndAlso q.PartID <> Guid.Empty Then

                ' Serialized parts are limited to quantity 1. This runs before the stock check, so
                ' the shortfall is computed on the clamped quantity.
                If q.Quantity > 1 Then
                    Dim retrievePart As PartPickList = PartPickList.GetOnePart(q.PartID)
                    Dim oPick As PartPickList.PartPickListInfo

                    If retrievePart.Count > 0 Then
                        oPick = retrievePart(0)

                        If oPick.TrackSerialNumber Then
                            q.Quantity = 1
                        End If

                    End If
                End If

                Dim dQoh As Decimal
                dQoh = PartByWarehouseInventoryValuesFetcher.GetItem(q.PartID, q.PartWarehouseID, Nothing).QuantityOnHand
                ' The shortfall is moved to a part request: quantity 5 with 3 on hand moves 2. ey
                ' is set because CurrentWorkorderItem was read above.
                If dQoh < q.Quantity AndAlso Not q.PartID = Guid.Empty AndAlso Not q.PartWarehouseID = Guid.Empty Then

                    ey.MovePartToRequest(q.ID, q.Quantity - dQoh)

                End If

            End If
        End If

        q.Used = Util.ParseBool(rd("WorkorderItemPartUsed"))
        q.Price = Util.ParseDecimal(rd("WorkorderItemPartPrice"))
        q.Discount = Util.ParseDecimal(rd("WorkorderItemPartDiscountPercent"))
        q.Description = Util.ObjectToString(rd("WorkorderItemPartDescription"))
        Util.GridCheckForBrokenRule(q, e)
        ' Rebinds so that a request created above appears.
        gridPartRequests.Rebind()

    End Sub

    Protected Sub gridParts_ItemCommand(ByVal source As Object, ByVal e As Telerik.Web.UI.GridCommandEventArgs)
        Select Case e.CommandName
            Case CT.GridAction.UPDATE
                updateWorkorderItemPartR(e)
                Exit Select
            Case CT.GridAction.CANCEL
                e.Canceled = True
                'perform insert
                Dim newItem As WorkorderItemPart = CurrentWorkorderItem.Parts.Add(CurrentWorkorderItem)

                ' New lines default to the user's warehouse, but only if the user may use it;
                ' otherwise no warehouse is set.
                Dim vWH As Guid = Util.CurrentUser.DefaultWarehouseID
                If vWH <> Guid.Empty Then newItem.PartWarehouseID = vWH

                Dim list As List(Of Guid) = PartWarehouse.UserValidWarehouseIdList(Util.CurrentUserID, Guid.Empty) 'check security access
                If Not list.Contains(newItem.PartWarehouseID) Then
                    newItem.PartWarehouseID = Guid.Empty
                End If
                'The final item will be inserted now
                e.Item.OwnerTableView.InsertItem(newItem)
                Exit Select
            Case CT.GridAction.INSERT
                updateWorkorderItemPartR(e)
                Exit Select
            Case CT.GridAction.DELETE
                Dim rx As Hashtable = Util.GridExtractValues(e.Item)
                If rx("ID") Is Nothing Then Exit Select
                Dim IDDeletedItem As Guid = New Guid(rx("ID").ToString)
                CurrentWorkorderItem.Parts.Remove(IDDeletedItem)
                Exit Select
            Case CT.GridAction.REMOVE
                If TypeOf e.Item Is Telerik.Web.UI.GridDataInsertItem Then
                    Dim ry As Hashtable = Util.GridExtractValues(e.Item)
                    If ry("ID") Is Nothing Then Exit Select
                    Dim IDDeletedItem As Guid = New Guid(ry("ID").ToString)
                    CurrentWorkorderItem.Parts.Remove(IDDeletedItem)
                End If
                Exit Select
        End Select

    End Sub

    Dim partItem As GridEditableItem

    Protected Sub gridParts_InsertCommand(ByVal source As Object, ByVal e As Telerik.Web.UI.GridCommandEventArgs)

        partItem = TryCast(e.Item, GridEditableItem)
    End Sub

#Region "inventory hooks"


    Protected Sub cbpart_SelectedIndexChanged(o As Object, e As Telerik.Web.UI.RadComboBoxSelectedIndexChangedEventArgs)
        UpdateGridInventoryCheck("cbParts")
    End Sub
    Protected Sub cbwhs_SelectedIndexChanged(o As Object, e As Telerik.Web.UI.RadComboBoxSelectedIndexChangedEventArgs)
        UpdateGridInventoryCheck("cbwhs")
    End Sub
    Protected Sub cbsn_SelectedIndexChanged(o As Object, e As Telerik.Web.UI.RadComboBoxSelectedIndexChangedEventArgs)
        UpdateGridInventoryCheck("cbsn")
    End Sub
    Protected Sub tbqty_TextChanged(sender As Object, e As System.EventArgs)
        UpdateGridInventoryCheck("tbqty")
    End Sub


    'Common code called from all 4 part editing events
    Private Sub UpdateGridInventoryCheck(ByVal source As String)

        Dim editItem As Telerik.Web.UI.GridEditableItem
        ' Uses the row in edit mode, or the insert row when no row is being edited.
        If gridParts.EditItems.Count > 0 Then
            editItem = TryCast(gridParts.EditItems(0), GridEditableItem)
        Else
            editItem = gridParts.MasterTableView.GetInsertItem()
        End If

        Dim csn As RadComboBox = TryCast(editItem.FindControl("cbSerialNumber"), RadComboBox)

        Dim cpnum As RadComboBox = TryCast(editItem.FindControl("cbParts"), RadComboBox)

        Dim rc As RadComboBox = TryCast(editItem.FindControl("cbWarehouseEdit"), RadComboBox)
        Dim tbqty As TextBox = TryCast(editItem.FindControl("tbQuantity"), TextBox)
        Dim g As System.Web.UI.WebControls.Label = TryCast(editItem.FindControl("lblQoKDiplay"), System.Web.UI.WebControls.Label)
        ' The stock notice is hidden on every change and shown again only by OutOfStockNotice.
        g.Visible = False


        Dim dWarehouseID As Guid = Util.ComboValue(rc)
        Dim dPartID As Guid = Util.ComboValue(cpnum)

        ' Without both a part and a warehouse, the quantity text is reset and no lookup runs.
        If dPartID = Guid.Empty OrElse dWarehouseID = Guid.Empty Then
            tbqty.Text = "AutoZero"
            Exit Sub
        End If


        Select Case source

            ' Only part and serial-number changes fill other columns; warehouse and quantity
            ' changes go straight to the stock check below.
            Case "cbParts"
                If Util.ParseDecimal(tbqty.Text) = 0 Then
                    tbqty.Text = "AutoOne"
                End If
                Dim takeMeOut As Contract = CurrentWorkorder.ContractResolved()
                If takeMeOut IsNot Nothing Then
                    Dim lblWSC As Telerik.Web.UI.GridTextBoxColumnEditor = TryCast(editItem.EditManager.GetColumnEditor("WorkorderItemPartDiscountPercent"), GridTextBoxColumnEditor)
                    ' The contract's part discount is pre-filled into the discount column.
                    lblWSC.Text = takeMeOut.DiscountParts.ToString(Globalization.CultureInfo.InvariantCulture)
                End If
                updateGridSN(dPartID, dWarehouseID, csn)

                Dim getPart As PartPickList = PartPickList.GetOnePart(dPartID)

                If getPart.Count > 0 Then
                    Dim lblP As Telerik.Web.UI.GridTextBoxColumnEditor = TryCast(editItem.EditManager.GetColumnEditor("WorkorderItemPartPrice"), GridTextBoxColumnEditor)

                    ' The part's retail price is pre-filled into the price column.
                    lblP.Text = getPart(0).Retail.ToString(Globalization.CultureInfo.InvariantCulture)
                End If

            Case "cbsn"
                If Util.GlobalSettings.UseInventory Then
                    Dim lblWSC As Telerik.Web.UI.GridTextBoxColumnEditor = TryCast(editItem.EditManager.GetColumnEditor("WorkorderItemPartDescription"), GridTextBoxColumnEditor)
                    ' The selected serial text is copied into the description when inventory is
                    ' used.
                    lblWSC.Text = csn.Text
                End If


        End Select

        If CurrentWorkorder.IsServiceWorkorder Then
            If Util.GlobalSettings.UseInventory AndAlso dPartID <> Guid.Empty Then
                'real time inventory check when the part and warehouse selections are made
                Dim vbu As Decimal = Util.ParseDecimal(tbqty.Text)
                ' A zero quantity skips the stock check.
                If vbu <> 0 Then
                    Dim getPart As PartPickList = PartPickList.GetOnePart(dPartID)
                    If vbu <> 1 Then
                        If getPart.Count > 0 Then
                            If getPart(0).TrackSerialNumber Then
                                vbu = 1
                                tbqty.Text = "AutoOne"
                            End If
                        End If
                    End If

                    Try
                        Dim nqoh As Decimal = PartByWarehouseInventoryValuesFetcher.GetItem(dPartID, dWarehouseID, Nothing).QuantityOnHand 'check to see if there is inventory 
                        If nqoh < vbu Then
                            OutOfStockNotice(nqoh, vbu, g)
                        End If
                    Catch
                        ' A failed stock lookup is treated as nothing on hand.
                        OutOfStockNotice(0, vbu, g)
                    End Try
                End If

            End If
        End If


    End Sub


    ''' <summary>
    ''' The tooltip shows on-hand quantity and shortfall: 5 required with 3 on hand shows 3 and 2.
    ''' </summary>
    Private Sub OutOfStockNotice(ByVal qoh As Decimal, ByVal reqd As Decimal, ByVal lbl As System.Web.UI.WebControls.Label)
        lbl.Visible = True
        Dim q1 As Decimal = reqd - qoh
        lbl.Text = "AutoHyphen"
        lbl.ForeColor = Color.Red
        lbl.ToolTip = String.Format(Util.LocaleText("StockOnHandToolTip"), qoh, q1)
    End Sub

    Private Sub updateGridSN(ByVal pID As Guid, ByVal warehouseID As Guid, ByVal gridCB As RadComboBox)

        ' The current selection is read before Items.Clear, which would lose it, and is passed to
        ' the list query.
        Dim preID As Guid = Util.ComboValue(gridCB)
        gridCB.Items.Clear()
        If Not warehouseID = Guid.Empty Then
            If Not pID = Guid.Empty Then
                Util.ComboPopulateBizList(BizType.SerialNumber, gridCB, True, pID, warehouseID, CurrentWorkorder.ListOfSerialNumbersSelected(preID), Nothing, False)
            End If
        End If
    End Sub

#End Region
#End Region

#Region "WorkorderItemPartRequests"


    Protected Sub gridPartRequests_ItemDataBound(sender As Object, e As Telerik.Web.UI.GridItemEventArgs)


        If TypeOf e.Item Is GridDataItem AndAlso TypeOf e.Item.DataItem Is WorkorderItemPartRequest Then
            Dim strWarehouseID As Guid = CType(e.Item.DataItem, WorkorderItemPartRequest).PartWarehouseID
            Dim strPartID As Guid = CType(e.Item.DataItem, WorkorderItemPartRequest).PartID
            If Not e.Item.IsInEditMode Then

                'Warehouse
                Dim rl As System.Web.UI.WebControls.Label = TryCast(e.Item.FindControl("lblWarehouse"), System.Web.UI.WebControls.Label)
                rl.Text = Util.GetBizObjectName(BizType.PartWarehouse, strWarehouseID)

                rl = TryCast(e.Item.FindControl("lblPart"), System.Web.UI.WebControls.Label)
                rl.Text = Util.GetBizObjectName(BizType.Part, strPartID)


            End If

        End If

    End Sub

    Protected Sub gridPartRequests_NeedDataSource(ByVal source As Object, ByVal e As Telerik.Web.UI.GridNeedDataSourceEventArgs)

        ' Non-service workorders bind no data, and the grid and its label are hidden.
        If CurrentWorkorder.IsServiceWorkorder Then
            gridPartRequests.DataSource = CurrentWorkorderItem.PartRequests
        Else
            lblPartRequests.Visible = False
            gridPartRequests.Visible = False
        End If

    End Sub

    Protected Sub gridPartRequests_ItemCommand(ByVal source As Object, ByVal e As Telerik.Web.UI.GridCommandEventArgs)

        Select Case e.CommandName

            Case CT.GridAction.DELETE
                Dim rd As Hashtable = Util.GridExtractValues(e.Item)
                If rd("ID") Is Nothing Then Exit Select
                Dim idDeletedItem As New Guid(rd("ID").ToString)

                Dim ordered As Boolean = Util.ParseBool(rd("WorkorderItemPartRequestOrdered"))
                ' Ordered requests are not removed; only the alert is shown.
                If ordered Then
                    ' This item can not be deleted, kill order first
                    Util.PopupAlert(Me.Page, Util.LocaleText("CannotDeleteOrderedItem"), CT.IMG.INFO)
                Else
                    CurrentWorkorderItem.PartRequests.Remove(idDeletedItem)
                End If

        End Select
    End Sub

#End Region

#Region "WorkorderItemLabor"

    Protected Sub gridLabor_NeedDataSource(ByVal source As Object, ByVal e As Telerik.Web.UI.GridNeedDataSourceEventArgs)
        gridLabor.DataSource = CurrentWorkorderItem.Labors

        ' The balance is refreshed on every rebind, so a credit applied by SERVICECREDIT shows at
        ' once.
        showServiceBankBalance()

    End Sub

    'Service bank balance display:
    Private Sub showServiceBankBalance()

        ' Needs ey; callers read CurrentWorkorderItem first. A unit that uses banking takes
        ' precedence over the workorder's bankable object. When neither applies, the labor balance
        ' stays empty.
        lblServiceBankBalance.Text = ""
        Dim unitID As Guid = ey.UnitID
        If unitID <> Guid.Empty Then
            If GARRATO.GarroNex.BLL.Unit.GetItem(unitID).UsesBanking Then
                Dim sBalance As String = Util.StringWebify(ServiceBankCurrentBalanceFetcher.GetItem(unitID, RootObjectTypes.Unit).DisplayBalances)
                lblServiceBankBalance.Text = sBalance
                lblTravelServiceBankBalance.Text = sBalance
                Exit Sub
            End If
        End If

        If Me.ESB IsNot Nothing Then
            Dim sBalance As String = Util.StringWebify(ServiceBankCurrentBalanceFetcher.GetItem(esbTAI.ID, esbTAI.RootObjectType).DisplayBalances)
            lblServiceBankBalance.Text = sBalance
            lblTravelServiceBankBalance.Text = sBalance
        End If
    End Sub

    'Bankable object of the workorder
    Private ReadOnly Property ESB() As TypeAndID
        Get
            ' esbTAI starts as Unknown and is resolved on the first read. If BankableResolved
            ' returns Nothing, that is kept, and every later read returns Nothing.
            If esbTAI IsNot Nothing Then
                If esbTAI.RootObjectType = RootObjectTypes.Nothing Then
                    esbTAI = CurrentWorkorder.BankableResolved()
                End If
            End If
            Return esbTAI
        End Get
    End Property
    Dim esbTAI As New TypeAndID(RootObjectTypes.Nothing, Guid.Empty) 'jit

    Private ReadOnly Property IsNormalLabor() As Boolean
        Get
            'jit
            If Not bESB.HasValue Then
                ' Computed once per request. It is True only when the item's unit is found, uses
                ' banking and belongs to the workorder's client.
                bESB = False
                If CurrentWorkorderItem.UnitID <> Guid.Empty Then
                    Dim tmp As UnitPickList = UnitPickList.GetListOfOneSpecificUnit(CurrentWorkorderItem.UnitID)
                    If tmp.Count > 0 Then
                        Dim m As UnitPickList.UnitPickListInfo = tmp(0)
                        If m.UsesBanking AndAlso tmp(0).ClientID = CurrentWorkorder.ClientID Then
                            bESB = True
                        End If
                    End If
                End If

            End If
            Return bESB.Value
        End Get
    End Property

    Dim bESB As Nullable(Of Boolean) = Nothing

    Protected Sub gridLabor_ItemDataBound(sender As Object, e As Telerik.Web.UI.GridItemEventArgs)
        '//Labor
        If TypeOf e.Item Is GridEditFormItem AndAlso TypeOf e.Item.DataItem Is WorkorderItemLabor Then
            Dim id As String = CType(e.Item.DataItem, WorkorderItemLabor).UserID.ToString
            Dim ss As String = CType(e.Item.DataItem, WorkorderItemLabor).ServiceRateID.ToString
            Dim st As String = CType(e.Item.DataItem, WorkorderItemLabor).TaxRateSaleID.ToString
            If e.Item.IsInEditMode Then
                'combo Provider:
                Dim r As RadComboBox = TryCast(e.Item.FindControl("cbScheduledUserEdit"), RadComboBox)
                Util.ComboPopulateBizList(BizType.User, r, True, Guid.Empty, CurrentWorkorder.ListOfLaborUsersSelected(), Nothing, True)
                r.SelectedValue = id

                'combo Service Rate:
                r = TryCast(e.Item.FindControl("cbScheduledUserServiceRateEdit"), RadComboBox)
                Util.ComboPopulateBizList(BizType.ServiceRate, r, True, CurrentWorkorder.ContractIDResolved(), CurrentWorkorder.ListOfLaborRatesSelected(), Nothing, True)
                r.SelectedValue = ss

                'combo Tax Sale:
                r = TryCast(e.Item.FindControl("cbWorkorderItemPartTaxCodeID"), RadComboBox)
                Util.ComboPopulateBizList(BizType.TaxCode, r, True, Nothing, False)
                r.SelectedValue = st

                'Labor start date
                Dim dpstart As RadDateTimePicker = TryCast(e.Item.FindControl("dtServiceStartDate"), RadDateTimePicker)
                dpstart.DbSelectedDate = CType(e.Item.DataItem, WorkorderItemLabor).ServiceStartDate

                'Labor stop date
                dpstart = TryCast(e.Item.FindControl("dtServiceStopDate"), RadDateTimePicker)
                dpstart.DbSelectedDate = CType(e.Item.DataItem, WorkorderItemLabor).ServiceStopDate

                Dim rs As System.Web.UI.WebControls.TextBox = TryCast(e.Item.FindControl("tbServiceDetails"), System.Web.UI.WebControls.TextBox)
                rs.Text = CType(e.Item.DataItem, WorkorderItemLabor).ServiceDetails

                Dim dataItemEdit As GridEditFormItem = TryCast(e.Item, GridEditFormItem)
                dataItemEdit("ID").Style.Add(HtmlTextWriterStyle.Width, "180px")

            End If

        ElseIf TypeOf e.Item Is GridDataItem AndAlso TypeOf e.Item.DataItem Is WorkorderItemLabor Then
            Dim id As String = CType(e.Item.DataItem, WorkorderItemLabor).UserID.ToString
            Dim ss As String = CType(e.Item.DataItem, WorkorderItemLabor).ServiceRateID.ToString
            Dim st As String = CType(e.Item.DataItem, WorkorderItemLabor).TaxRateSaleID.ToString

            'Cell renderer - Scheduled User
            Dim r As System.Web.UI.WebControls.Label = TryCast(e.Item.FindControl("lblScheduledUser"), System.Web.UI.WebControls.Label)
            r.Text = Util.GetBizObjectName(BizType.User, id)

            r = TryCast(e.Item.FindControl("lblServiceRate"), System.Web.UI.WebControls.Label)
            r.Text = Util.GetBizObjectName(BizType.ServiceRate, ss)

            r = TryCast(e.Item.FindControl("lblWorkorderItemPartTaxCodeID"), System.Web.UI.WebControls.Label)
            r.Text = Util.GetBizObjectName(BizType.TaxCode, st)

            'labor start date
            r = TryCast(e.Item.FindControl("lblServiceStartDate"), System.Web.UI.WebControls.Label)
            r.Text = CType(e.Item.DataItem, WorkorderItemLabor).ServiceStartDate.ToString

            'labor stop date
            r = TryCast(e.Item.FindControl("lblServiceStopDate"), System.Web.UI.WebControls.Label)
            r.Text = CType(e.Item.DataItem, WorkorderItemLabor).ServiceStopDate.ToString

            r = TryCast(e.Item.FindControl("lblServiceDetails"), System.Web.UI.WebControls.Label)
            r.Text = Server.HtmlEncode(CType(e.Item.DataItem, WorkorderItemLabor).ServiceDetails)

            ' A line with a ServiceBankID is already banked, so its edit, delete and estimate
            ' controls are removed.
            Dim isESBAutoBanked As Boolean = CType(e.Item.DataItem, WorkorderItemLabor).ServiceBankID <> Guid.Empty
            Dim showEstimateService As Boolean = (Me.ESB IsNot Nothing) AndAlso Not isESBAutoBanked

            Dim rm As GridDataItem = TryCast(e.Item, GridDataItem)
            If isESBAutoBanked Then
                rm("DeleteColumn").Controls.Clear()
                rm("ColumnEstimate").Controls.Clear()
                rm("EditColumn").Controls.Clear()

            ElseIf Not showEstimateService Then
                'Hide the estimate column
                rm("ColumnEstimate").Controls.Clear()
            End If

        End If


        Dim rd As RadDateTimePicker = CType(e.Item.FindControl("dtServiceStartDate"), RadDateTimePicker)
        If rd IsNot Nothing Then
            rd.SharedCalendar = Me.rc1
            rd.SharedTimeView = Me.rt1
        End If

        rd = CType(e.Item.FindControl("dtServiceStopDate"), RadDateTimePicker)
        If rd IsNot Nothing Then
            rd.SharedCalendar = Me.rc1
            rd.SharedTimeView = Me.rt1
        End If

        '//end of labor
    End Sub

    Protected Sub gridLabor_ItemCreated(sender As Object, e As Telerik.Web.UI.GridItemEventArgs)
        If TypeOf e.Item Is GridEditFormItem Then

            Dim editform As GridEditFormItem = TryCast(e.Item, GridEditFormItem)
            Dim rd As RadDateTimePicker = CType(editform.FindControl("dtServiceStartDate"), RadDateTimePicker)
            If rd IsNot Nothing Then
                rd.SharedCalendar = Me.rc1
                rd.SharedTimeView = Me.rt1
            End If

            rd = CType(editform.FindControl("dtServiceStopDate"), RadDateTimePicker)
            If rd IsNot Nothing Then
                rd.SharedCalendar = Me.rc1
                rd.SharedTimeView = Me.rt1
            End If
        End If

    End Sub


    Private Sub updateLaborR(ByVal e As GridCommandEventArgs)
        Dim rd As Hashtable = Util.GridExtractValues(e.Item)
        If rd("ID") Is Nothing Then Exit Sub
        Dim l As WorkorderItemLabor = CurrentWorkorderItem.Labors(rd("ID").ToString)

        Dim r As RadComboBox = TryCast(e.Item.FindControl("cbScheduledUserEdit"), RadComboBox)
        l.UserID = Util.ComboValue(r)
        'provider service rate id
        r = TryCast(e.Item.FindControl("cbScheduledUserServiceRateEdit"), RadComboBox)
        l.ServiceRateID = Util.ComboValue(r)
        r = TryCast(e.Item.FindControl("cbWorkorderItemPartTaxCodeID"), RadComboBox)
        l.TaxRateSaleID = Util.ComboValue(r)

        Dim rds0 As RadDateTimePicker = CType(e.Item.FindControl("dtServiceStartDate"), RadDateTimePicker)
        Dim rds1 As RadDateTimePicker = CType(e.Item.FindControl("dtServiceStopDate"), RadDateTimePicker)
        If rds0.DbSelectedDate IsNot Nothing AndAlso rds1.DbSelectedDate IsNot Nothing OrElse rds0.DbSelectedDate Is Nothing AndAlso rds1.DbSelectedDate Is Nothing Then
            l.ServiceStopDate = rds1.DbSelectedDate
            l.ServiceStartDate = rds0.DbSelectedDate
        Else
            'One or the other
            If rds0.DbSelectedDate Is Nothing Then
                l.ServiceStopDate = rds1.DbSelectedDate
            Else
                l.ServiceStartDate = rds0.DbSelectedDate
            End If
        End If

        'Rate value
        l.ServiceRateQuantity = Util.ParseDecimal(rd("WorkorderItemLaborServiceRateQuantity"))
        l.NoChargeQuantity = Util.ParseDecimal(rd("WorkorderItemPartNoChargeQuantity"))
        Dim rt As TextBox = TryCast(e.Item.FindControl("tbServiceDetails"), TextBox)
        l.ServiceDetails = Util.ParseMultiLineText(rt.Text)
        Util.GridCheckForBrokenRule(l, e)

    End Sub

    Protected Sub gridLabor_ItemCommand(ByVal source As Object, ByVal e As Telerik.Web.UI.GridCommandEventArgs)
        Select Case e.CommandName
            Case CT.GridAction.UPDATE
                updateLaborR(e)
                Exit Select
            Case CT.GridAction.CANCEL

                e.Canceled = True
                'The final item will be inserted now
                e.Item.OwnerTableView.InsertItem(CurrentWorkorderItem.Labors.Add(CurrentWorkorderItem))
                Exit Select
            Case CT.GridAction.INSERT
                updateLaborR(e)
                Exit Select
            Case CT.GridAction.DELETE

                Dim rd As Hashtable = Util.GridExtractValues(e.Item)
                If rd("ID") Is Nothing Then Exit Select
                Dim IDDeletedItem As Guid = New Guid(rd("ID").ToString)
                CurrentWorkorderItem.Labors.Remove(IDDeletedItem)
                Exit Select
            Case CT.GridAction.REMOVE
                If TypeOf e.Item Is GridDataInsertItem Then
                    Dim rd As Hashtable = Util.GridExtractValues(e.Item)
                    If rd("ID") Is Nothing Then Exit Select
                    Dim IDDeletedItem As Guid = New Guid(rd("ID").ToString)
                    CurrentWorkorderItem.Labors.Remove(IDDeletedItem)
                End If
                Exit Select

            Case CT.GridAction.SERVICECREDIT

                Dim rd As Hashtable = Util.GridExtractValues(e.Item)
                Dim l As WorkorderItemLabor = CurrentWorkorderItem.Labors(rd("ID").ToString)

                If l.ServiceRateID = Guid.Empty Then Exit Select 'Don't perform any logic if the critical field is left blank
                If l.ServiceRateQuantity = 0 Then Exit Select 'Don't perform any logic if there's no data at all in this row

                If l.ServiceBankID <> Guid.Empty Then Exit Select 'this line is already banked

                ' The credit goes to the unit when IsNormalLabor holds, otherwise to the
                ' workorder's bankable object. With neither, nothing happens.
                Dim workingOnThis As TypeAndID = Nothing
                If IsNormalLabor Then
                    workingOnThis = New TypeAndID(RootObjectTypes.Unit, CurrentWorkorderItem.UnitID)
                End If
                If workingOnThis Is Nothing Then
                    If ESB Is Nothing Then Exit Select
                    workingOnThis = ESB
                End If

                'determine the rates which apply (normal vs specific contract)
                Dim ppr As Contract = CurrentWorkorder.ContractResolved()
                Dim rtl As RatePickList
                If ppr Is Nothing Then
                    'No contract = use default rate list
                    rtl = RatePickList.GetList(True)
                Else
                    rtl = RatePickList.GetListWithContract(CurrentWorkorder.ContractResolved().ID)
                End If

                ' The rate's Charge is the estimated credit value passed to the bank.
                Dim rateObj As RatePickList.RatePickListInfo = rtl(l.ServiceRateID)
                Dim dEstimatedCreditValue As Decimal = rateObj.Charge

                ' A bank entry already recorded for this line is linked instead of creating a
                ' second one.
                Dim alreadyBanked As Guid = ServiceBankCheckAlreadyBanked.GetBankID(l.ID, RootObjectTypes.WorkorderItemLabor)

                If alreadyBanked <> Guid.Empty Then
                    l.ApplyServiceBankID(alreadyBanked)
                Else
                    ' The source text ends with "#" and the service number, e.g. "#1042".
                    l.ApplyToServiceBank(workingOnThis, dEstimatedCreditValue, Util.LocaleText("WorkorderManualCreditSourceMessage") & "#" & CurrentWorkorder.WorkorderService.ServiceNumber.ToString)
                End If

                gridLabor.Rebind()

                Exit Select

        End Select
    End Sub


#End Region

#Region "Travel"

    Protected Sub gridTravel_NeedDataSource(ByVal source As Object, ByVal e As Telerik.Web.UI.GridNeedDataSourceEventArgs)
        gridTravel.DataSource = CurrentWorkorderItem.Travels

        showServiceBankBalance()

    End Sub

    Protected Sub gridTravel_ItemDataBound(sender As Object, e As Telerik.Web.UI.GridItemEventArgs)
        '//Travel
        If TypeOf e.Item Is GridEditFormItem Then
            Dim id As String = CType(e.Item.DataItem, WorkorderItemTravel).UserID.ToString
            Dim ss As String = CType(e.Item.DataItem, WorkorderItemTravel).TravelRateID.ToString
            Dim st As String = CType(e.Item.DataItem, WorkorderItemTravel).TaxRateSaleID.ToString
            If e.Item.IsInEditMode Then
                'combo Travel user:
                Dim r As RadComboBox = TryCast(e.Item.FindControl("cbScheduledUserEdit"), RadComboBox)
                Util.ComboPopulateBizList(BizType.User, r, True, Guid.Empty, CurrentWorkorder.ListOfTravelUsersSelected(), Nothing, True)
                r.SelectedValue = id

                'combo Travel rate:
                r = TryCast(e.Item.FindControl("cbScheduledUserServiceRateEdit"), RadComboBox)
                Util.ComboPopulateBizList(BizType.TravelRate, r, True, CurrentWorkorder.ContractIDResolved(), CurrentWorkorder.ListOfTravelRatesSelected(), Nothing, True)
                r.SelectedValue = ss

                'combo Tax Sale:
                r = TryCast(e.Item.FindControl("cbWorkorderItemPartTaxCodeID"), RadComboBox)
                Util.ComboPopulateBizList(BizType.TaxCode, r, True, Nothing, False)
                r.SelectedValue = st

                'Travel start date
                Dim dpstart As RadDateTimePicker = TryCast(e.Item.FindControl("dtServiceStartDate"), RadDateTimePicker)
                dpstart.DbSelectedDate = CType(e.Item.DataItem, WorkorderItemTravel).TravelStartDate

                'Travel stop date
                dpstart = TryCast(e.Item.FindControl("dtServiceStopDate"), RadDateTimePicker)
                dpstart.DbSelectedDate = CType(e.Item.DataItem, WorkorderItemTravel).TravelStopDate

                Dim rs As System.Web.UI.WebControls.TextBox = TryCast(e.Item.FindControl("tbServiceDetails"), System.Web.UI.WebControls.TextBox)
                rs.Text = CType(e.Item.DataItem, WorkorderItemTravel).TravelDetails

                Dim dataItemEdit As GridEditFormItem = TryCast(e.Item, GridEditFormItem)
                dataItemEdit("ID").Style.Add(HtmlTextWriterStyle.Width, "180px")

            End If

        ElseIf TypeOf e.Item Is GridDataItem Then
            Dim id As String = CType(e.Item.DataItem, WorkorderItemTravel).UserID.ToString
            Dim ss As String = CType(e.Item.DataItem, WorkorderItemTravel).TravelRateID.ToString
            Dim st As String = CType(e.Item.DataItem, WorkorderItemTravel).TaxRateSaleID.ToString

            'Cell renderer - Scheduled User
            Dim r As System.Web.UI.WebControls.Label = TryCast(e.Item.FindControl("lblScheduledUser"), System.Web.UI.WebControls.Label)
            r.Text = Util.GetBizObjectName(BizType.User, id)

            r = TryCast(e.Item.FindControl("lblServiceRate"), System.Web.UI.WebControls.Label)
            r.Text = Util.GetBizObjectName(BizType.TravelRate, ss)

            r = TryCast(e.Item.FindControl("lblWorkorderItemPartTaxCodeID"), System.Web.UI.WebControls.Label)
            r.Text = Util.GetBizObjectName(BizType.TaxCode, st)

            'Travel start date
            r = TryCast(e.Item.FindControl("lblServiceStartDate"), System.Web.UI.WebControls.Label)
            r.Text = CType(e.Item.DataItem, WorkorderItemTravel).TravelStartDate.ToString

            'Travel stop date
            r = TryCast(e.Item.FindControl("lblServiceStopDate"), System.Web.UI.WebControls.Label)
            r.Text = CType(e.Item.DataItem, WorkorderItemTravel).TravelStopDate.ToString

            r = TryCast(e.Item.FindControl("lblServiceDetails"), System.Web.UI.WebControls.Label)
            r.Text = Server.HtmlEncode(CType(e.Item.DataItem, WorkorderItemTravel).TravelDetails)

            Dim isESBAutoBanked As Boolean = CType(e.Item.DataItem, WorkorderItemTravel).ServiceBankID <> Guid.Empty
            Dim showEstimateService As Boolean = (Me.ESB IsNot Nothing) AndAlso Not isESBAutoBanked

            Dim rm As GridDataItem = TryCast(e.Item, GridDataItem)
            If isESBAutoBanked Then
                rm("DeleteColumn").Controls.Clear()
                rm("ColumnEstimate").Controls.Clear()
                rm("EditColumn").Controls.Clear()

            ElseIf Not showEstimateService Then
                'Hide the estimate column
                rm("ColumnEstimate").Controls.Clear()
            End If

        End If

        Dim rd As RadDateTimePicker = CType(e.Item.FindControl("dtServiceStartDate"), RadDateTimePicker)
        If rd IsNot Nothing Then
            rd.SharedCalendar = Me.rc1
            rd.SharedTimeView = Me.rt1
        End If

        rd = CType(e.Item.FindControl("dtServiceStopDate"), RadDateTimePicker)
        If rd IsNot Nothing Then
            rd.SharedCalendar = Me.rc1
            rd.SharedTimeView = Me.rt1
        End If
        '//end of Travel
    End Sub

    Protected Sub gridTravel_ItemCreated(sender As Object, e As Telerik.Web.UI.GridItemEventArgs)
        If TypeOf e.Item Is GridEditFormItem Then
            Dim editform As GridEditFormItem = TryCast(e.Item, GridEditFormItem)
            Dim rd As RadDateTimePicker = CType(editform.FindControl("dtServiceStartDate"), RadDateTimePicker)
            If rd IsNot Nothing Then
                rd.SharedCalendar = Me.rc1
                rd.SharedTimeView = Me.rt1
            End If

            rd = CType(editform.FindControl("dtServiceStopDate"), RadDateTimePicker)
            If rd IsNot Nothing Then
                rd.SharedCalendar = Me.rc1
                rd.SharedTimeView = Me.rt1
            End If
        End If
    End Sub

    Private Sub updateTravelR(ByVal e As GridCommandEventArgs)

        Dim rd As Hashtable = Util.GridExtractValues(e.Item)
        If Not rd("ID") Is Nothing Then

            Dim l As WorkorderItemTravel = CurrentWorkorderItem.Travels(rd("ID").ToString)

            Dim r As RadComboBox = TryCast(e.Item.FindControl("cbScheduledUserEdit"), RadComboBox)
            l.UserID = Util.ComboValue(r)

            r = TryCast(e.Item.FindControl("cbScheduledUserServiceRateEdit"), RadComboBox)
            l.TravelRateID = Util.ComboValue(r)
            r = TryCast(e.Item.FindControl("cbWorkorderItemPartTaxCodeID"), RadComboBox)
            l.TaxRateSaleID = Util.ComboValue(r)

            Dim rds0 As RadDateTimePicker = CType(e.Item.FindControl("dtServiceStartDate"), RadDateTimePicker)
            Dim rds1 As RadDateTimePicker = CType(e.Item.FindControl("dtServiceStopDate"), RadDateTimePicker)
            ' Same date rule as labor: both written when both or neither are set, otherwise only
            ' the one given.
            If rds0.DbSelectedDate IsNot Nothing AndAlso rds1.DbSelectedDate IsNot Nothing OrElse rds0.DbSelectedDate Is Nothing AndAlso rds1.DbSelectedDate Is Nothing Then
                l.TravelStopDate = rds1.DbSelectedDate
                l.TravelStartDate = rds0.DbSelectedDate
            Else
                'One or the other
                If rds0.DbSelectedDate Is Nothing Then
                    l.TravelStopDate = rds1.DbSelectedDate
                Else
                    l.TravelStartDate = rds0.DbSelectedDate
                End If
            End If

            ' The travel grid reuses the labor column names for its rate and no-charge quantities.
            l.TravelRateQuantity = Util.ParseDecimal(rd("WorkorderItemLaborServiceRateQuantity"))
            l.NoChargeQuantity = Util.ParseDecimal(rd("WorkorderItemPartNoChargeQuantity"))
            l.Distance = Util.ParseDecimal(rd("WorkorderItemTravelDistance"))
            Dim rt As TextBox = TryCast(e.Item.FindControl("tbServiceDetails"), TextBox)
            l.TravelDetails = rt.Text
            Util.GridCheckForBrokenRule(l, e)

        End If
    End Sub


    Protected Sub gridTravel_ItemCommand(ByVal source As Object, ByVal e As Telerik.Web.UI.GridCommandEventArgs)
        Select Case e.CommandName
            Case CT.GridAction.UPDATE
                updateTravelR(e)
                Exit Select
            Case CT.GridAction.CANCEL

                e.Canceled = True

                'The final item will be inserted now
                e.Item.OwnerTableView.InsertItem(CurrentWorkorderItem.Travels.Add(CurrentWorkorderItem))
                Exit Select
            Case CT.GridAction.INSERT
                updateTravelR(e)
                Exit Select
            Case CT.GridAction.DELETE

                Dim rd As Hashtable = Util.GridExtractValues(e.Item)
                If rd("ID") Is Nothing Then Exit Select
                Dim IDDeletedItem As Guid = New Guid(rd("ID").ToString)
                CurrentWorkorderItem.Travels.Remove(IDDeletedItem)
                Exit Select
            Case CT.GridAction.REMOVE
                If TypeOf e.Item Is GridDataInsertItem Then
                    Dim rd As Hashtable = Util.GridExtractValues(e.Item)
                    If rd("ID") Is Nothing Then Exit Select
                    Dim IDDeletedItem As Guid = New Guid(rd("ID").ToString)
                    CurrentWorkorderItem.Travels.Remove(IDDeletedItem)
                End If
                Exit Select

            Case CT.GridAction.SERVICECREDIT

                Dim rd As Hashtable = Util.GridExtractValues(e.Item)
                Dim l As WorkorderItemTravel = CurrentWorkorderItem.Travels(rd("ID").ToString)
                If l.TravelRateID = Guid.Empty Then Exit Select 'Don't perform any logic if the critical field is left blank
                If l.TravelRateQuantity = 0 Then Exit Select 'Don't perform any logic if there's no data at all in this row

                If l.ServiceBankID <> Guid.Empty Then Exit Select 'this line is already banked

                Dim workingOnThis As TypeAndID = Nothing
                If IsNormalLabor Then
                    workingOnThis = New TypeAndID(RootObjectTypes.Unit, CurrentWorkorderItem.UnitID)
                End If
                If workingOnThis Is Nothing Then
                    If ESB Is Nothing Then Exit Select
                    workingOnThis = ESB
                End If

                'Determine the rates which apply (normal vs specific contract)
                Dim ppr As Contract = CurrentWorkorder.ContractResolved()
                Dim rtl As RatePickList
                If ppr Is Nothing Then
                    'No contract = use default rate list
                    rtl = RatePickList.GetList(True)
                Else
                    rtl = RatePickList.GetListWithContract(CurrentWorkorder.ContractResolved().ID)
                End If

                Dim rateObj As RatePickList.RatePickListInfo = rtl(l.TravelRateID)
                Dim dEstimatedCreditValue As Decimal = rateObj.Charge

                Dim alreadyBanked As Guid = ServiceBankCheckAlreadyBanked.GetBankID(l.ID, RootObjectTypes.WorkorderItemTravel)

                If alreadyBanked <> Guid.Empty Then
                    l.ApplyServiceBankID(alreadyBanked)
                Else
                    l.ApplyToServiceBank(workingOnThis, dEstimatedCreditValue, Util.LocaleText("WorkorderManualCreditSourceMessage") & "#" & CurrentWorkorder.WorkorderService.ServiceNumber.ToString)
                End If

                gridTravel.Rebind()

                Exit Select
        End Select
    End Sub

#End Region

#Region "MiscExpense"


    Protected Sub gridExpense_NeedDataSource(ByVal source As Object, ByVal e As Telerik.Web.UI.GridNeedDataSourceEventArgs)

        gridExpense.DataSource = CurrentWorkorderItem.Expenses
    End Sub
    Protected Sub gridExpense_ItemDataBound(sender As Object, e As Telerik.Web.UI.GridItemEventArgs)
        '//Misc expense
        If TypeOf e.Item Is GridEditFormItem Then
            Dim id As String = CType(e.Item.DataItem, WorkorderItemMiscExpense).UserID.ToString
            Dim st As String = CType(e.Item.DataItem, WorkorderItemMiscExpense).ChargeTaxCodeID.ToString
            If e.Item.IsInEditMode Then
                'combo user:
                Dim r2 As RadComboBox = TryCast(e.Item.FindControl("cbScheduledUserEdit"), RadComboBox)
                Util.ComboPopulateBizList(BizType.User, r2, True, Guid.Empty, CurrentWorkorder.ListOfMiscExpenseUsersSelected(), Nothing, True)
                r2.SelectedValue = id

                'combo Tax Sale:
                r2 = TryCast(e.Item.FindControl("cbWorkorderItemPartTaxCodeID"), RadComboBox)
                Util.ComboPopulateBizList(BizType.TaxCode, r2, True, Nothing, False)
                r2.SelectedValue = st


                Dim rs As System.Web.UI.WebControls.TextBox = TryCast(e.Item.FindControl("tbServiceDetails"), System.Web.UI.WebControls.TextBox)
                rs.Text = CType(e.Item.DataItem, WorkorderItemMiscExpense).Description

                Dim dataItemEdit As GridEditFormItem = TryCast(e.Item, GridEditFormItem)
                dataItemEdit("ID").Style.Add(HtmlTextWriterStyle.Width, "180px")
            End If
        ElseIf TypeOf e.Item Is GridDataItem Then
            Dim id As String = CType(e.Item.DataItem, WorkorderItemMiscExpense).UserID.ToString
            Dim st As String = CType(e.Item.DataItem, WorkorderItemMiscExpense).ChargeTaxCodeID.ToString

            'Cell renderer - Scheduled User
            Dim r2 As System.Web.UI.WebControls.Label = TryCast(e.Item.FindControl("lblScheduledUser"), System.Web.UI.WebControls.Label)
            r2.Text = Util.GetBizObjectName(BizType.User, id)

            r2 = TryCast(e.Item.FindControl("lblWorkorderItemPartTaxCodeID"), System.Web.UI.WebControls.Label)
            r2.Text = Util.GetBizObjectName(BizType.TaxCode, st)

            r2 = TryCast(e.Item.FindControl("lblServiceDetails"), System.Web.UI.WebControls.Label)
            r2.Text = Server.HtmlEncode(CType(e.Item.DataItem, WorkorderItemMiscExpense).Description)

        End If
        '//end of Misc exp
    End Sub

    Private Sub updateExpenseR(ByVal e As GridCommandEventArgs)

        Dim rd As Hashtable = Util.GridExtractValues(e.Item)
        If Not rd("ID") Is Nothing Then


            Dim l As WorkorderItemMiscExpense = CurrentWorkorderItem.Expenses(rd("ID").ToString)

            Dim r0 As RadComboBox = TryCast(e.Item.FindControl("cbScheduledUserEdit"), RadComboBox)
            l.UserID = Util.ComboValue(r0)

            r0 = TryCast(e.Item.FindControl("cbWorkorderItemPartTaxCodeID"), RadComboBox)
            l.ChargeTaxCodeID = Util.ComboValue(r0)

            Dim r1 As TextBox = TryCast(e.Item.FindControl("tbServiceDetails"), TextBox)
            l.Description = r1.Text

            'value
            l.TotalCost = Util.ParseDecimal(rd("WorkorderItemExpenseTotal"))
            l.TaxPaid = Util.ParseDecimal(rd("WorkorderItemMiscExpenseTaxAmount"))
            l.ChargeAmount = Util.ParseDecimal(rd("WorkorderItemMiscExpenseCharge"))
            l.Name = Util.ObjectToString(rd("WorkorderItemMiscExpenseExpenseName"))
            l.ReimburseUser = Util.ParseBool(rd("WorkorderItemMiscExpenseReimburseUser"))
            l.ChargeToClient = Util.ParseBool(rd("WorkorderItemMiscExpenseChargeToClient"))
            Util.GridCheckForBrokenRule(l, e)
        End If
    End Sub
    Protected Sub gridExpense_ItemCommand(ByVal source As Object, ByVal e As Telerik.Web.UI.GridCommandEventArgs)

        Select Case e.CommandName

            Case CT.GridAction.UPDATE
                updateExpenseR(e)
                Exit Select
            Case CT.GridAction.CANCEL

                e.Canceled = True
                'The final item will be inserted now
                e.Item.OwnerTableView.InsertItem(CurrentWorkorderItem.Expenses.Add(CurrentWorkorderItem))
                Exit Select
            Case CT.GridAction.INSERT
                updateExpenseR(e)
                Exit Select
            Case CT.GridAction.DELETE

                Dim rd As Hashtable = Util.GridExtractValues(e.Item)
                If Not rd("ID") Is Nothing Then


                    Dim IDDeletedItem As New Guid(rd("ID").ToString)
                    CurrentWorkorderItem.Expenses.Remove(IDDeletedItem)
                End If
                Exit Select
            Case CT.GridAction.REMOVE
                If TypeOf e.Item Is GridDataInsertItem Then
                    Dim rd As Hashtable = Util.GridExtractValues(e.Item)
                    If rd("ID") Is Nothing Then Exit Select
                    Dim idDeletedItem As New Guid(rd("ID").ToString)
                    CurrentWorkorderItem.Expenses.Remove(idDeletedItem)
                End If
                Exit Select
        End Select
    End Sub

#End Region

#Region "Loan"

    Protected Sub gridLoan_NeedDataSource(ByVal source As Object, ByVal e As Telerik.Web.UI.GridNeedDataSourceEventArgs)

        gridLoan.DataSource = CurrentWorkorderItem.Loans
    End Sub
    Protected Sub gridLoan_ItemDataBound(sender As Object, e As Telerik.Web.UI.GridItemEventArgs)


        '//Loaner - start
        If TypeOf e.Item Is GridEditFormItem Then

            Dim idL As String = CType(e.Item.DataItem, WorkorderItemLoan).LoanItemID.ToString
            Dim st As String = CType(e.Item.DataItem, WorkorderItemLoan).TaxCodeID.ToString
            Dim sr As Integer = CInt(CType(e.Item.DataItem, WorkorderItemLoan).Rate)

            If e.Item.IsInEditMode Then

                'combo LoanerID
                Dim rc As RadComboBox = TryCast(e.Item.FindControl("cbLoanItemID"), RadComboBox)
                Util.ComboPopulateBizList(BizType.LoanItem, rc, True, Guid.Empty, CurrentWorkorder.ListOfLoanItemsSelected(), Nothing, True)
                rc.SelectedValue = idL

                'Tax Sale:
                rc = TryCast(e.Item.FindControl("cbWorkorderItemPartTaxCodeID"), RadComboBox)
                Util.ComboPopulateBizList(BizType.TaxCode, rc, True, Nothing, False)
                rc.SelectedValue = st


                'loaner start date
                Dim dateRadi As RadDateTimePicker = TryCast(e.Item.FindControl("dtLoanDateOut"), RadDateTimePicker)
                dateRadi.DbSelectedDate = CType(e.Item.DataItem, WorkorderItemLoan).OutDate


                'loaner end date due
                dateRadi = TryCast(e.Item.FindControl("dtLoanDateDue"), RadDateTimePicker)
                dateRadi.DbSelectedDate = CType(e.Item.DataItem, WorkorderItemLoan).DueDate

                'loaner end date returned
                dateRadi = TryCast(e.Item.FindControl("dtLoanDateReturned"), RadDateTimePicker)
                dateRadi.DbSelectedDate = CType(e.Item.DataItem, WorkorderItemLoan).ReturnDate

                'tbNotes
                Dim tbx As TextBox = TryCast(e.Item.FindControl("tbNotes"), TextBox)
                tbx.Text = CType(e.Item.DataItem, WorkorderItemLoan).Notes

                'qty
                tbx = TryCast(e.Item.FindControl("tbLoanQuantity"), TextBox)
                tbx.Text = CType(e.Item.DataItem, WorkorderItemLoan).Quantity.ToString(Globalization.CultureInfo.InvariantCulture)

                'price normal or repair
                rc = TryCast(e.Item.FindControl("cbRate"), RadComboBox)
                Util.ComboInitializeNonBiz(rc, NonBizType.LoanItemRates, sr)

                Dim dataItemEdit As GridEditFormItem = TryCast(e.Item, GridEditFormItem)
                dataItemEdit("ID").Style.Add(HtmlTextWriterStyle.Width, "180px")

            End If

        ElseIf TypeOf e.Item Is GridDataItem Then

            Dim idL As String = CType(e.Item.DataItem, WorkorderItemLoan).LoanItemID.ToString
            Dim st As String = CType(e.Item.DataItem, WorkorderItemLoan).TaxCodeID.ToString
            Dim sr As Integer = CInt(CType(e.Item.DataItem, WorkorderItemLoan).Rate)

            'LoanerID
            Dim rl As System.Web.UI.WebControls.Label = TryCast(e.Item.FindControl("lblLoanItemID"), System.Web.UI.WebControls.Label)
            rl.Text = Util.GetBizObjectName(BizType.LoanItem, idL)

            rl = TryCast(e.Item.FindControl("lblWorkorderItemPartTaxCodeID"), System.Web.UI.WebControls.Label)
            rl.Text = Util.GetBizObjectName(BizType.TaxCode, st)

            'loaner start date
            rl = TryCast(e.Item.FindControl("lblLoanDateOut"), System.Web.UI.WebControls.Label)
            rl.Text = CType(e.Item.DataItem, WorkorderItemLoan).OutDate.ToString

            'loaner end date due
            rl = TryCast(e.Item.FindControl("lblLoanDateDue"), System.Web.UI.WebControls.Label)
            rl.Text = CType(e.Item.DataItem, WorkorderItemLoan).DueDate.ToString

            'loaner end date returned
            rl = TryCast(e.Item.FindControl("lblLoanDateReturned"), System.Web.UI.WebControls.Label)
            rl.Text = CType(e.Item.DataItem, WorkorderItemLoan).ReturnDate.ToString

            'notes
            rl = TryCast(e.Item.FindControl("lblNotes"), System.Web.UI.WebControls.Label)
            rl.Text = Server.HtmlEncode(CType(e.Item.DataItem, WorkorderItemLoan).Notes)

            'price normal or repair
            rl = TryCast(e.Item.FindControl("lblRate"), System.Web.UI.WebControls.Label)
            rl.Text = Util.GetNonBizName(NonBizType.LoanItemRates, sr)

            'qty
            rl = TryCast(e.Item.FindControl("lblLoanQuantity"), System.Web.UI.WebControls.Label)
            rl.Text = CType(e.Item.DataItem, WorkorderItemLoan).Quantity.ToString(Globalization.CultureInfo.InvariantCulture)

        End If


        Dim rw As RadDateTimePicker = CType(e.Item.FindControl("dtLoanDateOut"), RadDateTimePicker)
        If rw IsNot Nothing Then
            rw.SharedCalendar = Me.rc1
            rw.SharedTimeView = Me.rt1
        End If

        rw = CType(e.Item.FindControl("dtLoanDateDue"), RadDateTimePicker)
        If rw IsNot Nothing Then
            rw.SharedCalendar = Me.rc1
            rw.SharedTimeView = Me.rt1
        End If

        rw = CType(e.Item.FindControl("dtLoanDateReturned"), RadDateTimePicker)
        If rw IsNot Nothing Then
            rw.SharedCalendar = Me.rc1
            rw.SharedTimeView = Me.rt1
        End If

        '//Loaner - end

    End Sub


    Protected Sub gridLoan_ItemCreated(sender As Object, e As Telerik.Web.UI.GridItemEventArgs)
        If TypeOf e.Item Is GridEditFormItem Then
            Dim editform As GridEditFormItem = TryCast(e.Item, GridEditFormItem)
            Dim rd As RadDateTimePicker = CType(editform.FindControl("dtLoanDateOut"), RadDateTimePicker)
            If rd IsNot Nothing Then
                rd.SharedCalendar = Me.rc1
                rd.SharedTimeView = Me.rt1
            End If

            rd = CType(editform.FindControl("dtLoanDateDue"), RadDateTimePicker)
            If rd IsNot Nothing Then
                rd.SharedCalendar = Me.rc1
                rd.SharedTimeView = Me.rt1
            End If

            rd = CType(editform.FindControl("dtLoanDateReturned"), RadDateTimePicker)
            If rd IsNot Nothing Then
                rd.SharedCalendar = Me.rc1
                rd.SharedTimeView = Me.rt1
            End If
        End If
    End Sub

    Private Sub updateLoanR(ByVal e As GridCommandEventArgs)
        Dim rd As Hashtable = Util.GridExtractValues(e.Item)
        If rd("ID") Is Nothing Then Exit Sub
        Dim l As WorkorderItemLoan = CurrentWorkorderItem.Loans(rd("ID").ToString)

        Dim r0 As RadComboBox = TryCast(e.Item.FindControl("cbLoanItemID"), RadComboBox)
        l.LoanItemID = Util.ComboValue(r0)

        r0 = TryCast(e.Item.FindControl("cbWorkorderItemPartTaxCodeID"), RadComboBox)
        l.TaxCodeID = Util.ComboValue(r0)

        r0 = TryCast(e.Item.FindControl("cbRate"), RadComboBox)
        l.Rate = cb2e(Of LoanItemRates).[get](r0)

        Dim r4 As TextBox = TryCast(e.Item.FindControl("tbLoanQuantity"), TextBox)
        l.Quantity = Util.ParseDecimal(r4.Text)

        Dim rdl As RadDateTimePicker = CType(e.Item.FindControl("dtLoanDateOut"), RadDateTimePicker)
        l.OutDate = rdl.DbSelectedDate

        rdl = CType(e.Item.FindControl("dtLoanDateDue"), RadDateTimePicker)
        l.DueDate = rdl.DbSelectedDate

        rdl = CType(e.Item.FindControl("dtLoanDateReturned"), RadDateTimePicker)
        l.ReturnDate = rdl.DbSelectedDate

        Dim r1 As TextBox = TryCast(e.Item.FindControl("tbNotes"), TextBox)
        l.Notes = r1.Text
        l.Charges = Util.ParseDecimal(rd("WorkorderItemLoanCharge"))
        Util.GridCheckForBrokenRule(l, e)
    End Sub


    Protected Sub gridLoan_ItemCommand(ByVal source As Object, ByVal e As Telerik.Web.UI.GridCommandEventArgs)
        Select Case e.CommandName
            Case CT.GridAction.UPDATE
                updateLoanR(e)
                Exit Select
            Case CT.GridAction.CANCEL
                'perform insert of WorkorderItemLoan
                e.Canceled = True
                'The final item will be inserted now
                e.Item.OwnerTableView.InsertItem(CurrentWorkorderItem.Loans.Add(CurrentWorkorderItem))
                Exit Select
            Case CT.GridAction.INSERT
                updateLoanR(e)
                Exit Select
            Case CT.GridAction.DELETE
                Dim rd As Hashtable = Util.GridExtractValues(e.Item)
                If rd("ID") Is Nothing Then Exit Select
                Dim idDeletedItem As New Guid(rd("ID").ToString)
                CurrentWorkorderItem.Loans.Remove(idDeletedItem)
                Exit Select
            Case CT.GridAction.REMOVE
                If TypeOf e.Item Is GridDataInsertItem Then
                    Dim rd As Hashtable = Util.GridExtractValues(e.Item)
                    If rd("ID") Is Nothing Then Exit Select
                    Dim idDeletedItem As New Guid(rd("ID").ToString)
                    CurrentWorkorderItem.Loans.Remove(idDeletedItem)
                End If
                Exit Select
        End Select
    End Sub

    Dim loanItem As GridEditableItem

    Protected Sub gridLoan_InsertCommand(ByVal source As Object, ByVal e As Telerik.Web.UI.GridCommandEventArgs)

        loanItem = TryCast(e.Item, GridEditableItem)
    End Sub

    Protected Sub cbRate_SelectedIndexChanged(o As Object, e As Telerik.Web.UI.RadComboBoxSelectedIndexChangedEventArgs)
        UpdateGridLoanerCostCheck()
    End Sub
    Protected Sub tbloanerqty_TextChanged(sender As Object, e As System.EventArgs)
        UpdateGridLoanerCostCheck()
    End Sub
    Private Sub UpdateGridLoanerCostCheck()

        Dim editItem As GridEditFormItem
        If gridLoan.EditItems.Count > 0 Then
            ' In edit mode the form is the data row's EditFormItem; in insert mode it is the
            ' insert item itself.
            editItem = CType(gridLoan.EditItems(0), GridDataItem).EditFormItem
        Else
            editItem = TryCast(gridLoan.MasterTableView.GetInsertItem(), GridEditFormItem)
        End If

        Dim newLoanItem As RadComboBox = TryCast(editItem.FindControl("cbLoanItemID"), RadComboBox)

        Dim newLoanItemRate As RadComboBox = TryCast(editItem.FindControl("cbRate"), RadComboBox)
        Dim newQuantity As TextBox = TryCast(editItem.FindControl("tbLoanQuantity"), TextBox)

        Dim loanItemID As Guid = Util.ComboValue(newLoanItem)
        Dim loanItemRate As LoanItemRates = cb2e(Of LoanItemRates).[get](newLoanItemRate)
        Dim loanItemQuantity As Decimal = Util.ParseDecimal(newQuantity.Text)

        ' Rate 0 means none is picked, so the charge is left unchanged.
        If CInt(loanItemRate) = 0 Then Exit Sub

        Dim newRateSet As LoanItemPickList = LoanItemPickList.GetOneLoanItem(loanItemID)
        ' Charge is quantity times rate value, e.g. 2 × 15.00 = 30.00.
        Dim newRateValue As Decimal = loanItemQuantity * newRateSet.RateValue(loanItemID, loanItemRate)

        Dim lblWSC As Telerik.Web.UI.GridTextBoxColumnEditor = TryCast(editItem.EditManager.GetColumnEditor("WorkorderItemLoanCharge"), GridTextBoxColumnEditor)

        lblWSC.Text = newRateValue.ToString(Globalization.CultureInfo.InvariantCulture)

    End Sub


#End Region

#Region "Outside Service"

    Private Sub initOutsideServiceTab()
        'Only service workorders can be outside serviced
        If Not CurrentWorkorder.IsServiceWorkorder Then Exit Sub

        Dim os As WorkorderItemOutsideService = CurrentWorkorderItem.OutsideService

        'Show in panels
        Util.ComboInitialize(cbSentTo, BizType.Vendor, os.VendorSentToID)
        Util.ComboInitialize(cbSentVia, BizType.Vendor, os.VendorSentViaID)

        edRMA.Text = os.RMANumber


        ' Amounts are written with "." decimals regardless of the user's culture.
        edRepairCost.Text = os.RepairCost.ToString(Globalization.CultureInfo.InvariantCulture)
        edRepairPrice.Text = os.RepairPrice.ToString(Globalization.CultureInfo.InvariantCulture)
        edTrackingNumber.Text = os.TrackingNumber
        edShippingCost.Text = os.ShippingCost.ToString(Globalization.CultureInfo.InvariantCulture)
        edShippingPrice.Text = os.ShippingPrice.ToString(Globalization.CultureInfo.InvariantCulture)

        dtSent.DbSelectedDate = os.DateSent
        dtETA.DbSelectedDate = os.DateETA
        dtReturned.DbSelectedDate = os.DateReturned

        edOutsideServiceNotes.Text = os.Notes
    End Sub

    Private Sub updateOutsideService()
        'Only service workorders can be outside serviced
        If Not CurrentWorkorder.IsServiceWorkorder Then Exit Sub

        'If the user doesn't have rights then don't update so they don't get an illegal write
        If AyaBizUtils.Right(RightsType.OutsideService) < 3 Then Exit Sub

        'Get the object
        Dim os As WorkorderItemOutsideService = CurrentWorkorderItem.OutsideService

        os.VendorSentToID = Util.ComboValue(cbSentTo)
        os.VendorSentViaID = Util.ComboValue(cbSentVia)

        os.RMANumber = edRMA.Text
        os.RepairCost = Util.ParseDecimal(edRepairCost.Text)
        os.RepairPrice = Util.ParseDecimal(edRepairPrice.Text)
        os.TrackingNumber = edTrackingNumber.Text
        os.ShippingCost = Util.ParseDecimal(edShippingCost.Text)
        os.ShippingPrice = Util.ParseDecimal(edShippingPrice.Text)
        os.DateSent = dtSent.DbSelectedDate
        os.DateETA = dtETA.DbSelectedDate
        os.DateReturned = dtReturned.DbSelectedDate
        os.Notes = edOutsideServiceNotes.Text

    End Sub

#End Region


#Region "cbSentTo"

    Protected Sub cbSentTo_ItemsRequested(ByVal o As Object, ByVal e As RadComboBoxItemsRequestedEventArgs)
        Util.ComboPopulateBizList(BizType.Vendor, cbSentTo, False, CurrentWorkorderItem.OutsideService.VendorSentToID, Nothing, Nothing, False)
    End Sub

    Protected Sub cbSentVia_ItemsRequested(ByVal o As Object, ByVal e As RadComboBoxItemsRequestedEventArgs)
        Util.ComboPopulateBizList(BizType.Vendor, cbSentVia, False, CurrentWorkorderItem.OutsideService.VendorSentViaID, Nothing, Nothing, False)
    End Sub
#End Region

#Region "Get Warranty Info"

    Public Function GetWarrantyInfo(ByVal sUnitID As String) As String
        'Get the warranty status of the passed unit
        Dim oUnitID As Guid = New Guid(sUnitID)
        ' sUnitID must parse as a Guid; Guid.Empty returns an empty string.
        If oUnitID = Guid.Empty Then Return ""

        Dim sWstring As String = ""
        Dim u As GARRATO.GarroNex.BLL.Unit = GARRATO.GarroNex.BLL.Unit.GetItem(oUnitID)

        ' Warranty status is added only while the workorder is neither closed nor
        ' service-completed. The unit history is appended after a newline either way.
        If Not CurrentWorkorder.Closed AndAlso Not CurrentWorkorder.ServiceCompleted Then

            Dim sExpiry As String = ""
            If u.WarrantyExpiryDateResolved IsNot Nothing Then
                sExpiry = DirectCast(u.WarrantyExpiryDateResolved, Date).ToLongDateString()
            End If
            Select Case u.WarrantyStatusResolved
                Case WarrantyStatus.None ' Standard unit, no warranty
                    sWstring = Util.LocaleText("WarrantyNo")
                Case WarrantyStatus.Active ' Warranty active
                    sWstring = String.Format(Util.LocaleText("WarrantyYes"), sExpiry)
                Case WarrantyStatus.Expired ' Warranty expired
                    sWstring = String.Format(Util.LocaleText("WarrantyExpired"), sExpiry, u.WarrantyTermsResolved)
            End Select
        End If

        Return sWstring & ControlChars.NewLine & u.History
    End Function

#End Region

#Region "Toolbar"

    Private Sub Toolbar()

        Select Case Master.AyMessage.MessageType

            Case AYMessageType.UpdateObject
                'Background response messages
                Select Case Master.AyMessage.Message

                    Case CT.OnSaveAll
                        'Set all part flags so that any parts left to use mark themselves as used
                        CurrentWorkorder.SetAllPartsUsed()

                        gridParts.Rebind()
                        Exit Select

                    Case CT.OnProviderListChanged
                        'create labor from the selected scheduled users
                        If gridScheduledUsers.SelectedItems.Count > 0 Then
                            ' Adds one labor line per selected scheduled-user row; nothing happens
                            ' when no row is selected.
                            For Each oItem As GridDataItem In gridScheduledUsers.SelectedItems
                                Dim iID As New Guid(oItem("ID").Text)

                                CurrentWorkorder.CreateLaborFromScheduledUser(CurrentWorkorderItemID, iID)

                            Next
                            gridLabor.Rebind()
                        End If

                        Exit Select

                    Case Else
                        Exit Select

                End Select

                Exit Select

            Case AYMessageType.ToolBarClick


                'Toolbar clicks
                Select Case Master.AyMessage.Message

                    Case CT.Click.CLOSEME
                        DoExit()

                    Case CT.Click.SAVE

                        SaveData()

                    Case CT.Click.SAVEEXIT

                        If SaveData() Then DoExit()

                    Case CT.Click.KILL

                        ' A non-deletable workorder ignores the click, and the page stays open.
                        If CurrentWorkorder.IsDeleteable Then
                            ' CSLA: ApplyEdit commits the open edit level, Delete marks the object
                            ' deleted, and Save performs the delete.
                            CurrentWorkorder.ApplyEdit()
                            CurrentWorkorder.Delete()
                            CurrentWorkorder.Save()
                            DoExit()
                        End If
                        Exit Select

                    Case CT.Click.LOG

                        Util.PopupAlert(Me.Page, Util.RecordHistoryText(CurrentWorkorder.Creator, CurrentWorkorder.Modifier, CurrentWorkorder.Created, CurrentWorkorder.Modified), CT.IMG.INFO)
                        Exit Select

                End Select

            Case AYMessageType.Print
                ' Reports load the workorder from the database by ID, so they are refused while
                ' there are unsaved edits.
                If CurrentWorkorder.IsDirty Then
                    Util.PopupAlert(Me.Page, Util.LocaleText("CannotRunReportWhileEditing"), "")
                Else

                    'Report menu click, is formatted as follows:
                    'val = rptRequestingControlName + "," + rptName;  

                    Dim scompare() As String = Master.AyMessage.Message.Split(","c)
                    ' A first part equal to CT.Click.DETAILREPORT selects the detailed data set;
                    ' scompare(1) is the report name.
                    Dim bIsDetailReport As Boolean = scompare(0) = CT.Click.DETAILREPORT

                    Select Case CurrentWorkorder.WorkorderType
                        Case WorkorderTypes.Service
                            Dim sx As String = "" ' sign workorder object guid
                            ' Only signable service workorders pass their ID for signing;
                            ' otherwise an empty string is passed.
                            If CurrentWorkorder.IsSignable Then sx = CurrentWorkorder.ID.ToString
                            If Not bIsDetailReport Then
                                Util.Report(Me.Page, scompare(1), WorkorderServiceList.ReportKey, WorkorderServiceList.GetListForSingleItem(CurrentWorkorder.ID), sx)
                            Else
                                Util.Report(Me.Page, scompare(1), WorkorderServiceDetailedReportData.ReportKey, WorkorderServiceDetailedReportData.GetItem(CurrentWorkorder.ID), sx)
                            End If
                            Exit Select
                        Case WorkorderTypes.PreventiveMaintenance
                            If Not bIsDetailReport Then
                                Util.Report(Me.Page, scompare(1), WorkorderPMList.ReportKey, WorkorderPMList.GetListForSingleItem(CurrentWorkorder.ID))
                            Else
                                Util.Report(Me.Page, scompare(1), WorkorderPMDetailedReportData.ReportKey, WorkorderPMDetailedReportData.GetItem(CurrentWorkorder.ID))
                            End If
                            Exit Select
                        Case WorkorderTypes.Quote
                            If Not bIsDetailReport Then
                                Util.Report(Me.Page, scompare(1), WorkorderQuoteList.ReportKey, WorkorderQuoteList.GetListForSingleItem(CurrentWorkorder.ID))
                            Else
                                Util.Report(Me.Page, scompare(1), WorkorderQuoteDetailedReportData.ReportKey, WorkorderQuoteDetailedReportData.GetItem(CurrentWorkorder.ID))
                            End If
                            Exit Select
                    End Select

                End If

            Case Else
                Exit Select

        End Select


    End Sub

#End Region

#Region "Data save"

    'Returns true on successful save so page can exit if called for
    'return false if there are errors
    Private Function SaveData() As Boolean

        'Has anything been changed?
        If Not CurrentWorkorder.IsDirty Then Return True
        ' An unsavable workorder returns False with its broken rules listed.
        If CurrentWorkorder.IsSavable Then
            mWorkorder.Save()
            'Clear session flags
            Session.Remove(CSK.CurrentWorkorder & Request.QueryString(QS.ID))
            ' The stored item selection is forgotten too, so the next read falls back to the first
            ' item.
            CheckIfStaleRelativeParentAndCloseIfSoClear()
            'refresh the workorder so errors go, invalidate session objects
            mWorkorder = Nothing
            ' Clearing mWorkorder and ey makes the next CurrentWorkorder read load the saved state
            ' again.
            ey = Nothing
            Master.SetErrors("")
            'reset the title
            displayTitle()
            Return True
        Else
            Master.SetErrors(Util.WorkorderBrokenRuleFinder(mWorkorder))
            Return False
        End If
    End Function

#End Region

#Region "Exit events"

    Private Sub DoExit()
        ' The session copy and item selection are removed before closing, so a reopened page loads
        ' fresh.
        Session.Remove(CSK.CurrentWorkorder & Request.QueryString(QS.ID))
        CheckIfStaleRelativeParentAndCloseIfSoClear()
        CloseMe()
    End Sub

    Private Sub CheckIfStaleRelativeParentAndCloseIfSoClear()
        ' Throws when the ID is missing; otherwise only removes the stored item selection for this
        ' workorder.
        If String.IsNullOrEmpty(Request.QueryString(QS.ID)) Then
            Throw New ApplicationException("NoTickLockRecord")
        End If

        'forget the current workorder item of this workorder
        Session.Remove("CurrentWorkorderItemID" & Request.QueryString(QS.ID))
    End Sub

    Protected Sub btnProject_Click(ByVal sender As Object, ByVal e As EventArgs)
        Util.OpenEditWindow(Me.Page, RootObjectTypes.Project, CurrentWorkorder.ProjectID)
    End Sub

#End Region

End Class
