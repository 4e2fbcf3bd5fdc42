Imports System.Text
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

Imports GARRATO.GarroNex.BLL
Imports Telerik.Web.UI

Partial Public Class maingrid
    Inherits BaseThemePage

    ''' <summary>
    ''' Set only by RadMenu1_ItemClick so that Page_LoadComplete rebinds during an AJAX request.
    ''' Page_LoadComplete clears it again.
    ''' </summary>
    Dim _FilterSignalRebind As Boolean


    Private _QueryStringListType As String = ""
    Private _TheRootObjectType As RootObjectTypes

    'These dictionaries hold information about the items displayed in the grid,
    'They are corresponding dictionaries. They are stored in cache to avoid hitting reflection
    'every time the page loads
    Private _dicDisplayAttributes As Dictionary(Of String, DisplayAttribute)
    Private _dicSqlColumnName As Dictionary(Of String, SqlColumnNameAttribute)
    'if you use this to sort then dicDisplayAttributes won't match it's index to item index for
    '_DictColorFieldPointers, it's a hassle to manage two data sources but faster than resorting this for each
    '_iteration and item binding.  I am not dealing with sorts right now mostly because there is no way in SQL server to page
    'with a sort, as in the ROW_NUMBER() method I am using, so it would have to be sorted client side which is probably ok
    'but I'll do that later

    Private _GridXMLLayout As String = "" 'The XMl defining the grid layout

    Dim _DataList As Object 'List datasetData.DataContext
    Dim _IsDirty As Boolean

    'Current list type
    Dim _UserGridLastView As UIUserGridLastViews
    'Current saved filter list
    Dim _FilterPickList As GridFilterPickList

    'Current grid root object type
    Dim _CurrentListRootObjectType As RootObjectTypes
    'When there is a filter on the grid and rows have color this will be true.
    'This is the case where colors apply for fields to draw a border color around the cell
    Private _DictHasColorFields As Boolean
    'Holds the fields that have a color associated
    Private _DictHasColorFieldPointers As New Dictionary(Of String, String)

#Region " Page controls"
    'Toolbar drop downs
    Private ReadOnly Property cmbGridFilter() As DropDownList
        Get
            Return DirectCast(tbMain.Items.FindItemByValue(A.M.A(105198)).FindControl(A.M.A(105211)), DropDownList)
        End Get
    End Property

    Private ReadOnly Property cmbGridLimit() As DropDownList
        Get
            Return DirectCast(tbMain.Items.FindItemByValue(A.M.A(105176)).FindControl(A.M.A(105187)), DropDownList)
        End Get
    End Property

#End Region

#Region " Base Pages - Page events"
    Protected Sub Page_Load(sender As Object, e As EventArgs)

        ' AJAX requests skip the rest of Page_Load, including the account check and localization.
        If RadAjaxManager1.IsAjaxRequest Then Return


        ' Client and head office accounts are denied before anything else runs.
        If Util.CurrentUser.IsClientOrHeadOfficeAccount Then Util.Denied(Context)

        'Localize
        Util.Localize(Page)

        'Save out our MRU list if needed
        If AyaBizUtils.MRU.IsDirty Then
            AyaBizUtils.MRU.Save()
        End If

        'None of the following section should run again if an async server callback
        'is happening
        If IsPostBack OrElse IsAjaxCallback Then
            ' Limit items are added only on the first GET; postbacks rely on view state to keep
            ' them and the user's choice.
            Return
        End If

        Dim cmbLimit As DropDownList = cmbGridLimit
        cmbLimit.Items.Add(New ListItem(Util.LocaleText("GridLimit25"), "25"))
        cmbLimit.Items.Add(New ListItem(Util.LocaleText("GridLimit100"), "100"))
        cmbLimit.Items.Add(New ListItem(Util.LocaleText("GridLimit500"), "500"))
        ' -1 means no row limit and is passed as an integer to ListFactory.GetList.
        cmbLimit.Items.Add(New ListItem(Util.LocaleText("GridLimitAll"), "-1"))
        cmbLimit.SelectedValue = "100"
        If AyaBizUtils.REGTO = "Example Registrant Inc." Then
            cmbLimit.SelectedValue = "-1"
        End If
    End Sub

    Protected Sub Page_LoadComplete(sender As Object, e As EventArgs)
        'Setting the datasource is dirty, avoid if not that much is changing

        If RadAjaxManager1.IsAjaxRequest AndAlso Not _FilterSignalRebind Then Return


        ' Cleared so later requests do not rebind unless asked to again.
        _FilterSignalRebind = False
        ' SetTBVisibility must run before SetDataGridColumns. It calls SetGridDatasource, which
        ' fills _DataList and _dicDisplayAttributes, and the column loop reads both.
        SetTBVisibility()
        SetDataGridColumns()

        Util.GridSetLayout(cmbGridLimit, Grid) 'Do this before setting the grid because if a report is loading it changes the grid layout

        Grid.DataSource = _DataList
        Grid.DataBind() 'MUST always re-bind else state of grid not mananged, 
        SetColumnLastViewDate()

        SetTBItemStates()

    End Sub

#End Region

#Region " Private Methods"

    Private ReadOnly Property QueryString_ListType() As String
        Get
            ' Read once per request. A missing parameter leaves the field empty, so it is looked
            ' up again on each access.
            If _QueryStringListType = "" Then _QueryStringListType = Request.QueryString(_ListType)
            Return _QueryStringListType
        End Get
    End Property

    Private Property GridRootObjectType() As RootObjectTypes
        Get
            ' Read from session once per page instance. The setter writes only to session, so
            ' later gets in the same request return the first value read.
            If _TheRootObjectType = Nothing Then
                _TheRootObjectType = DirectCast(Session(_CurrentListRootObjectType_SessionName), RootObjectTypes)
            End If
            Return _TheRootObjectType
        End Get
        Set(value As RootObjectTypes)
            Session(_CurrentListRootObjectType_SessionName) = value
        End Set

    End Property


    Private Function GetCachedDisplayAttributeDictionary(objectType As System.Type) As Dictionary(Of String, DisplayAttribute)
        If Cache(_CacheKey_DisplayAttribute & objectType.Name) Is Nothing Then
            'This is expensive so cache this
            Cache.Insert(_CacheKey_DisplayAttribute & objectType.Name, AyaBizUtils.GetDisplayAttributes(objectType), Nothing, System.Web.Caching.Cache.NoAbsoluteExpiration, TimeSpan.FromHours(2))
        End If
        Return CType(Cache(_CacheKey_DisplayAttribute & objectType.Name), Dictionary(Of String, DisplayAttribute))
    End Function

    Private Function GetCachedSqlColumnNameAttributeDictionary(objectType As System.Type) As Dictionary(Of String, SqlColumnNameAttribute)
        If Cache(Cachekey_SQLColumnNameAttribute & objectType.Name) Is Nothing Then
            'This is expensive so cache this
            Cache.Insert(Cachekey_SQLColumnNameAttribute & objectType.Name, AyaBizUtils.GetSqlColumnNameAttributes(objectType), Nothing, System.Web.Caching.Cache.NoAbsoluteExpiration, TimeSpan.FromHours(2))
        End If
        Return CType(Cache(Cachekey_SQLColumnNameAttribute & objectType.Name), Dictionary(Of String, SqlColumnNameAttribute))
    End Function


    Private Sub RestoreDataListAndDictionaries()
        ' The list must still be in cache under user ID, prefix and list type. If the entry has
        ' expired, _DataList is Nothing and the GetType call throws.
        _DataList = Cache(Util.CurrentUserID.ToString & _CacheKey_ListPrefix & Me.QueryString_ListType)
        _dicDisplayAttributes = GetCachedDisplayAttributeDictionary(_DataList.GetType)
        _dicSqlColumnName = GetCachedSqlColumnNameAttributeDictionary(_DataList.GetType)
    End Sub

    Private Sub SetGridDatasource()
        Dim cmbFilters As DropDownList = cmbGridFilter
        'Set the list retrieval string
        Dim strViewXML As String
        Dim blnRefreshList As Boolean

        ' The search list takes its view XML straight from the search box and never forces a
        ' reload by itself.
        Select Case QueryString_ListType

            Case _FILTER_QUERYSTRING_NAME
                Dim searchTextBox As TextBox = DirectCast(tbMain.Items.FindItemByValue(A.M.A(105531)).FindControl(A.M.A(75886)), TextBox)
                blnRefreshList = False
                strViewXML = searchTextBox.Text
            Case Else

                'Save filter ID and viewXML in _CurrentListKey to session
                '----------------------------------------------------------------------------------
                'BEGIN SAVE filterID AND view xml BLOCK
                '---------------------------------------------------------------------------------
                Dim ulv As UIUserGridLastView = GridUserLastView(QueryString_ListType)
                ' The combo value must be a GUID string, or New Guid throws.
                Dim filterID = New Guid(cmbFilters.SelectedValue)

                ' A new ViewXML is built and the list reloaded from the database when the selected
                ' filter differs from the last view or the view has no XML yet (a user with no
                ' stored view). Otherwise the stored ViewXML is reused.
                If ulv.FilterID <> filterID OrElse String.IsNullOrEmpty(ulv.ViewXML) Then
                    ulv.FilterID = filterID

                    'Ok, so stupid, but we need to save the current column layout in case we are changing to a filter that is not the no filter
                    'because the current column may not reflect the columns that we should load for said filter.  Yeah that is about as an
                    'edge condition as you can get.
                    Dim sbc = New StringBuilder
                    ' Writes one item element per ViewOrder row, with one element per column
                    ' holding its value. For example, a column X holding 3 gives <X value="3"/>.
                    sbc.Append("<?xml version=""1.0"" standalone=""yes""?>")
                    sbc.Append("<" & _COLVIEWTAG & ">")
                    Dim dtViewOrder As DataTable = ulv.ViewOrder
                    For Each vr As DataRow In dtViewOrder.Rows
                        sbc.Append("<" & _COLVIEWITEMTAG & ">")
                        For Each c As DataColumn In dtViewOrder.Columns
                            sbc.Append("<")
                            sbc.Append(c.ColumnName)
                            sbc.Append(" value=""")
                            sbc.Append(System.Security.SecurityElement.Escape(vr(c).ToString))
                            sbc.Append("""/>")
                        Next

                        sbc.Append("</" & _COLVIEWITEMTAG & ">")
                    Next

                    ' Filter groups are added only for an ID found in this user's pick list. Any
                    ' other ID gives XML with the column order alone.
                    If UserGridFilterPickList.Contains(filterID) Then

                        Dim filteredColumns As GridFilterPickList.GridFilterPickListInfo = UserGridFilterPickList(filterID)
                        Dim dtColumnInfo As DataTable = filteredColumns.ViewFilter

                        For Each drGroup As DataRow In dtColumnInfo.Rows
                            ' Groups with no child filter rows are skipped, so an empty filter
                            ' group is never written.
                            If drGroup.GetChildRows(_COLVIEWFILTERTAG).GetLength(0) >= 1 Then
                                sbc.Append("<" & _COLVIEWFILTERGROUPTAG & ">")
                                For Each c As DataColumn In dtColumnInfo.Columns
                                    sbc.Append("<")
                                    sbc.Append(c.ColumnName)
                                    sbc.Append(" value=""")
                                    sbc.Append(System.Security.SecurityElement.Escape(drGroup(c).ToString))
                                    sbc.Append("""/>")
                                Next

                                sbc.Append("<" & _COLVIEWFILTERTAG & ">")
                                For Each drName As DataRow In drGroup.GetChildRows(_COLVIEWFILTERTAG)
                                    sbc.Append("<" & _COLVIEWFILTERITEMTAG & ">")
                                    For Each c As DataColumn In drName.Table.Columns
                                        sbc.Append("<")
                                        sbc.Append(c.ColumnName)
                                        sbc.Append(" value=""")
                                        sbc.Append(System.Security.SecurityElement.Escape(drName(c).ToString))
                                        sbc.Append("""/>")
                                    Next
                                    sbc.Append("</" & _COLVIEWFILTERITEMTAG & ">")

                                Next
                                sbc.Append("</" & _COLVIEWFILTERTAG & "></" & _COLVIEWFILTERGROUPTAG & ">")

                            End If

                        Next

                    End If

                    sbc.Append("</" & _COLVIEWTAG & ">")
                    ' Forces the reload below even when a cached list already exists.
                    blnRefreshList = True
                    strViewXML = sbc.ToString

                    ' Stored back on the last view, so the next request with the same filter takes
                    ' the Else branch and reuses it.
                    ulv.ViewXML = strViewXML

                Else
                    blnRefreshList = False
                    strViewXML = GridUserLastView(QueryString_ListType).ViewXML

                End If

        End Select

        _GridXMLLayout = strViewXML

        'the global user list cache is keyed off the user's ID value + _DICKEY_ListPrefix
        If _IsDirty OrElse blnRefreshList OrElse Cache(_CacheKey_ListPrefix & Util.CurrentUserID.ToString & QueryString_ListType) Is Nothing Then
            'Get the list's data to the cache
            'Key off the currentuser id and the grid name
            'cache this so we can avoid hitting the DB
            Dim cmbLimit As DropDownList = cmbGridLimit
            ' The list is cached per user and list type, with a 20 minute sliding expiry. A limit
            ' of -1 is passed to GetList for the "all rows" choice.
            Cache.Insert(Util.CurrentUserID.ToString & _CacheKey_ListPrefix & QueryString_ListType, ListFactory.GetList(QueryString_ListType, strViewXML, Convert.ToInt32(cmbLimit.SelectedValue)), Nothing, System.Web.Caching.Cache.NoAbsoluteExpiration, TimeSpan.FromMinutes(20))
        End If

        _DataList = Cache(Util.CurrentUserID.ToString & _CacheKey_ListPrefix & QueryString_ListType)

        'Restore dictionaries for grid output from cache to save CPU
        _dicDisplayAttributes = GetCachedDisplayAttributeDictionary(_DataList.GetType)
        _dicSqlColumnName = GetCachedSqlColumnNameAttributeDictionary(_DataList.GetType)


        ' Kept in session so later requests, such as toolbar clicks and filter menu calls, can
        ' read it without fetching the list again.
        GridRootObjectType = DirectCast(AyaBizUtils.GetBizObjectStaticPropertyValue(_DataList, "BaseObjectType"), RootObjectTypes)

    End Sub

#End Region

#Region " Grid filter related - filters picklist in toolbar"
    ''' <summary>
    ''' Add unsaved filter item to filter drop-down
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub AddNoFilterItem()
        Dim cmbDDL As DropDownList = cmbGridFilter

        'Add unsaved filter item to filter drop-down
        cmbDDL.Items.Add(New ListItem(Util.LocaleText("UnsavedFilterDotted"), GridFilter.UnsavedFilterID.ToString))
        ' This matches ulv.FilterID being set to UnsavedFilterID when a column filter is applied.
        cmbDDL.SelectedValue = GridFilter.UnsavedFilterID.ToString
    End Sub


    Private ReadOnly Property GridUserLastView() As UIUserGridLastViews
        Get
            If _UserGridLastView Is Nothing Then

                _UserGridLastView = Util.gGridLastViews
            End If
            Return _UserGridLastView
        End Get

    End Property

    Private ReadOnly Property UserGridFilterPickList() As GridFilterPickList
        Get

            If _FilterPickList Is Nothing Then

                'Get current grid filter picklist for this user
                If Cache(_NEW_FILTER_LIST_CACHEKEY & Util.CurrentUserID.ToString) Is Nothing Then
                    _FilterPickList = GridFilterPickList.GetList(Util.CurrentUser)
                    Cache.Insert(_NEW_FILTER_LIST_CACHEKEY & Util.CurrentUserID.ToString, _FilterPickList, Nothing, System.Web.Caching.Cache.NoAbsoluteExpiration, TimeSpan.FromMinutes(20))
                Else
                    _FilterPickList = CType(Cache(_NEW_FILTER_LIST_CACHEKEY & Util.CurrentUserID.ToString), GridFilterPickList)
                End If


            End If
            Return _FilterPickList

        End Get

    End Property


#End Region

    Private Sub SetLimitComboValue()

    End Sub

#Region " Toolbar related"

#Region " Toolbar controls visibility"
    ''' <summary>
    ''' Set visiblity of submenu items
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetTBVisibility()
        Dim blnVisible As Boolean = True

        ' The search list hides the saved filter drop-down, and shows sorting and the search box
        ' instead.
        If QueryString_ListType = _FILTER_QUERYSTRING_NAME Then
            blnVisible = False
        End If


        'Set filter DDL visibility  if on search list then make it happen
        If blnVisible Then
            SetFilterfilterDDLState(GridUserLastView(QueryString_ListType).FilterID)
            tbMain.Items.FindItemByValue(A.M.A(105198)).Visible = True
        Else
            tbMain.Items.FindItemByValue(A.M.A(105198)).Visible = False
        End If


        If QueryString_ListType = _CALENDAR_QUERYSTRING_NAME Then
            Grid.ClientSettings.AllowExpandCollapse = True
        Else
            Grid.ClientSettings.AllowExpandCollapse = False
        End If

        If QueryString_ListType = _FILTER_QUERYSTRING_NAME Then
            Grid.AllowSorting = True
            tbMain.Items.FindItemByValue(A.M.A(106057)).Visible = True
            tbMain.Items.FindItemByValue(A.M.A(105531)).Visible = True
        Else
            Grid.AllowSorting = False
            tbMain.Items.FindItemByValue(A.M.A(106057)).Visible = False
            tbMain.Items.FindItemByValue(A.M.A(105531)).Visible = False
        End If

        If QueryString_ListType = _PMLIST_QUERYSTRING_NAME Then
            tbMain.Items.FindItemByValue(A.M.A(106116)).Visible = False

        Else
            tbMain.Items.FindItemByValue(A.M.A(106116)).Visible = False
        End If


        ' Shown only for this list type and with Workorder rights above 2. The QuoteGenWO handler
        ' casts the selected row to WorkorderQuoteListInfo.
        If QueryString_ListType = _WORKORDER_CALENDAR_QUERYSTRING_NAME AndAlso AyaBizUtils.Right("Object.WorkorderService") > 2 Then
            tbMain.Items.FindItemByValue(A.M.A(106095)).Visible = True
        Else
            tbMain.Items.FindItemByValue(A.M.A(106095)).Visible = False
        End If

        ' The PMGenWO handler casts the selected row to WorkorderPMListInfo, so this item must
        ' appear only on PMList.
        If QueryString_ListType = "PMList" AndAlso AyaBizUtils.Right("Object.WorkorderService") > 2 Then
            tbMain.Items.FindItemByValue(A.M.A(106116)).Visible = True
        Else
            tbMain.Items.FindItemByValue(A.M.A(106116)).Visible = False
        End If

        ' This must run after SetFilterfilterDDLState, because it reads the filter ID selected in
        ' the combo. It must also run before the report and edit-menu code below, which read
        ' _DataList.
        SetGridDatasource()


        'Reports menu visibility by rights
        If AyaBizUtils.Right("Object.Report") < 2 Then
            tbMain.Items.FindItemByValue(A.M.A(25319)).Visible = False
        Else
            tbMain.Items.FindItemByValue(A.M.A(25319)).Visible = True
            Util.ReportFillList(tbMain.Items.FindItemByValue(A.M.A(25319)), Convert.ToString(AyaBizUtils.GetBizObjectStaticPropertyValue(_DataList, "ReportKey")), Convert.ToString(AyaBizUtils.GetBizObjectStaticPropertyValue(_DataList, "ListKey")))
        End If

        Util.MRUFillList(tbMain.Items.FindItemByValue(A.M.A(106185)))


        ' Read from the current list for the rights check below, while the Select reads the
        ' session-backed GridRootObjectType.
        _CurrentListRootObjectType = DirectCast(AyaBizUtils.GetBizObjectStaticPropertyValue(_DataList, "BaseObjectType"), RootObjectTypes)


        Select Case GridRootObjectType


            ' These root types never show the edit menu, whatever the user's rights.
            Case RootObjectTypes.Vendor, RootObjectTypes.WorkorderItemPart, RootObjectTypes.User, RootObjectTypes.Contract, RootObjectTypes.ScheduleMarker, RootObjectTypes.WorkorderItemPartRequest, RootObjectTypes.ClientServiceRequest, RootObjectTypes.SearchResult, RootObjectTypes.WorkorderItem

                tbMain.Items.FindItemByValue(A.M.A(45475)).Visible = False

            Case Else
                tbMain.Items.FindItemByValue(A.M.A(45475)).Visible = (AyaBizUtils.Right(_CurrentListRootObjectType) > 2)

        End Select
    End Sub
#End Region


#Region " Toolbar - SetFilterfilterDDLState"

    ''' <summary>
    ''' Sets filterDDL visibility according to required rights of the 
    ''' filter list is shown 
    ''' </summary>
    ''' <param name="filterID">filter identifier</param>
    ''' <remarks></remarks>
    Private Sub SetFilterfilterDDLState(ByVal filterID As Guid)
        Dim cmbDDL As DropDownList = cmbGridFilter
        ' A posted selection overrides the passed filter ID. The passed ID is used only when the
        ' combo is still empty, as on first load.
        If String.IsNullOrEmpty(cmbDDL.SelectedValue) = False Then
            filterID = New Guid(cmbDDL.SelectedValue)
        End If
        ' Rebuilt each time so the items match the pick list for the current list type.
        cmbDDL.Items.Clear()

        Dim filterFoundInUserGridFilters As Boolean = False

        cmbDDL.Items.Add(New ListItem(Util.LocaleText("NofilterDotted"), GridFilter.NoFilterID.ToString))

        If filterID = GridFilter.NoFilterID Then
            cmbDDL.SelectedValue = GridFilter.NoFilterID.ToString
            filterFoundInUserGridFilters = True
        End If

        For Each item As KeyValuePair(Of String, Guid) In UserGridFilterPickList.GetListOfGridKey(QueryString_ListType)
            cmbDDL.Items.Add(New ListItem(item.Key, item.Value.ToString))
            If item.Value = filterID Then
                cmbDDL.SelectedValue = item.Value.ToString
                filterFoundInUserGridFilters = True
            End If
        Next

        ' If the ID is neither "no filter" nor a saved filter but the last view has a filter, it
        ' is an ad hoc filter, so the Unsaved item is added and selected.
        If Not filterFoundInUserGridFilters Then

            If GridUserLastView(QueryString_ListType).HasFilter Then
                AddNoFilterItem()
            Else
                cmbDDL.SelectedValue = GridFilter.NoFilterID.ToString
            End If


        End If

    End Sub

#End Region

#End Region

#Region " Grid column load - SetDataGridColumns, column add functions"


    ''' <summary>
    ''' Sets datagrid columns
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetDataGridColumns()

        'Start from scratch every time
        Grid.MasterTableView.Columns.Clear()
        ' Columns are rebuilt on every full bind. Unique names equal the property keys that
        ' ItemCreated and ItemDataBound look up.
        Grid.ClientSettings.Resizing.ResizeGridOnColumnResize = False

        'Set values for active filter
        _DictHasColorFieldPointers.Clear()
        _DictHasColorFields = False

        'Set view order for column creation
        For Each dicItem As KeyValuePair(Of String, DisplayAttribute) In _dicDisplayAttributes

            ' The ID column is never added, not even as a hidden column.
            If dicItem.Key = "ID" Then Continue For

            ' Workorder-typed columns are checked against WorkorderService rights for the report
            ' columns, and against the grid's own root type otherwise.
            Dim da As RootObjectTypes = dicItem.Value.RootObjectType
            If da = RootObjectTypes.Workorder Then
                If (GridRootObjectType = RootObjectTypes.WorkorderService OrElse GridRootObjectType = RootObjectTypes.WorkorderItem) AndAlso dicItem.Key = "O_WorkorderWithWorkorderItemReport" Then
                    da = RootObjectTypes.WorkorderService
                ElseIf dicItem.Key = "O_WorkorderReport" Then
                    da = RootObjectTypes.WorkorderService
                Else
                    da = GridRootObjectType
                End If
            End If

            ' Level 1 adds the column hidden rather than leaving it out, so cell lookups by unique
            ' name, such as colour pointer fields, still find it.
            If AyaBizUtils.Right(da) = 1 Then
                'No rights to this column, keep it hidden
                AddColumnHidden(dicItem.Key)
            Else
                Select Case dicItem.Value.DisplayAs
                    Case DisplayType.Hidden
                        'M2M field that isn't displayed or some other hidden field
                        AddColumnHidden(dicItem.Key)
                    Case DisplayType.Button
                        If Util.ObjectCanOpenInWBI(dicItem.Key) Then
                            AddColumnLink(dicItem.Key)
                        Else
                            ' Link columns that cannot open here are shown as plain bound text.
                            AddColumnBound(dicItem.Key, "g")
                        End If

                    Case DisplayType.DateOnly
                        ' For example, "n0" shows 1234.5678 as 1,235 in en-US, and "c3" shows 12.5
                        ' as $12.500.
                        AddColumnBound(dicItem.Key, "d")

                    Case DisplayType.DateTime
                        AddColumnBound(dicItem.Key, "G")
                    Case DisplayType.DateTimeFormatLongWeekday
                        AddColumnBound(dicItem.Key, "f")
                    Case DisplayType.TrueFalse
                        AddColumnCheckBox(dicItem.Key)
                    Case DisplayType.CurrencyWholeNumber
                        AddColumnBound(dicItem.Key, "c0")
                    Case DisplayType.EditableText
                        AddColumnBound(dicItem.Key, "g")
                    Case DisplayType.Currency
                        AddColumnBound(dicItem.Key, "c3")
                    Case DisplayType.MultiLineText
                        AddColumnBound(dicItem.Key, "g")
                    Case DisplayType.WholeNumber
                        'OK so this IS quantity of parts which is just whole numbers...
                        'it makes me a little nervous for instance do fractional part qty values get rounded by the db?
                        'it seems not so maybe they are in separate fields??  That would make sense I guess, cause you can't
                        'just lop off the fractional part like that, it must get it's own column.
                        AddColumnBound(dicItem.Key, "n0")
                    Case DisplayType.URL_Web
                        AddColumnHyperLink(dicItem.Key)
                    Case DisplayType.Link_WorkOrder
                        AddColumnHyperLink(dicItem.Key)
                    Case DisplayType.Link_Calendar
                        AddColumnHyperLink(dicItem.Key)
                    Case DisplayType.ListClientServiceRequestPriority
                        AddColumnBound(dicItem.Key, Nothing)
                    Case DisplayType.ValueList
                        AddListItemColumn(dicItem.Key, "ValueListTranslation", False)

                    Case DisplayType.Tendency
                        AddListItemColumn(dicItem.Key, "TendencyTranslation", False)

                    Case DisplayType.ServiceWorkorderStatus
                        AddListItemColumn(dicItem.Key, "ServiceWorkorderStatusTranslation", False)

                    Case DisplayType.ListPurchaseOrderStatus
                        AddListItemColumn(dicItem.Key, "PurchaseOrderStatusTranslation", False)

                    Case DisplayType.LookupList
                        AddListItemColumn(dicItem.Key, "LT_Common_Label_Name", True)

                    Case DisplayType.ListQuoteStatusTypes
                        AddListItemColumn(dicItem.Key, "EstimateStatusTranslation", False)

                    Case DisplayType.PartSupplyType
                        AddListItemColumn(dicItem.Key, "PartSupplyTypeTranslation", False)
                    Case DisplayType.Text
                        AddColumnBound(dicItem.Key, Nothing)

                End Select
            End If

            ' A colour pointer is recorded even for hidden columns. It maps the column key to the
            ' name of the column holding the colour.
            If dicItem.Value.Color Then
                _DictHasColorFields = True
                _DictHasColorFieldPointers(dicItem.Key) = dicItem.Value.ColorField
            End If

        Next

    End Sub
    Private Sub AddColumnHidden(ByVal dataFieldName As String)
        Dim col As GridBoundColumn = New GridBoundColumn
        Grid.MasterTableView.Columns.Add(col)
        col.DataField = dataFieldName

        col.UniqueName = dataFieldName
        col.Display = False


    End Sub

    Private Sub AddListItemColumn(ByVal dataFieldName As String, ByVal URLparam As String, ByVal blnIsListLookup As Boolean)

        Dim colTemp As GridTemplateColumn = New GridTemplateColumn
        Grid.MasterTableView.Columns.Add(colTemp)
        colTemp.ItemTemplate = New ListItemTemplate(dataFieldName, URLparam, blnIsListLookup)
        colTemp.HeaderText = GetDisplayAttributeText(dataFieldName)
        colTemp.UniqueName = dataFieldName
    End Sub


    Private Function AddColumnCheckBox(ByVal dataFieldName As String) As GridCheckBoxColumn
        Dim colTemp As GridCheckBoxColumn = New GridCheckBoxColumn
        Grid.MasterTableView.Columns.Add(colTemp)
        colTemp.UniqueName = dataFieldName
        colTemp.HeaderText = GetDisplayAttributeText(dataFieldName)
        colTemp.DataField = dataFieldName
        Return colTemp

    End Function

    Private Function AddColumnHyperLink(ByVal dataFieldName As String) As GridHyperLinkColumn
        Dim colTemp As GridHyperLinkColumn = New GridHyperLinkColumn
        Grid.MasterTableView.Columns.Add(colTemp)
        colTemp.UniqueName = dataFieldName

        colTemp.HeaderText = GetDisplayAttributeText(dataFieldName)

        colTemp.DataNavigateUrlFields = New String() {dataFieldName}
        Return colTemp


    End Function

    Private Function AddColumnBound(ByVal dataFieldName As String, ByVal formatString As String) As GridBoundColumn
        Dim colTemp As GridBoundColumn = New GridBoundColumn
        Grid.MasterTableView.Columns.Add(colTemp)
        colTemp.HeaderText = GetDisplayAttributeText(dataFieldName)

        colTemp.DataField = dataFieldName
        colTemp.UniqueName = dataFieldName

        If Not String.IsNullOrEmpty(formatString) Then
            colTemp.DataFormatString = formatString

        End If

        ' ForceExtractValue Always makes Telerik extract the value even though the column is
        ' read-only.
        colTemp.ReadOnly = True
        colTemp.ForceExtractValue = Telerik.Web.UI.GridForceExtractValues.Always
        Return colTemp

    End Function

    Private Function AddColumnLink(ByVal dataFieldName As String) As GridHyperLinkColumn
        'Add link column, the url is set on item data bound
        Dim col As GridHyperLinkColumn = New GridHyperLinkColumn
        Grid.MasterTableView.Columns.Add(col)

        col.HeaderText = GetDisplayAttributeText(dataFieldName)
        col.DataNavigateUrlFields = New String() {dataFieldName}
        col.UniqueName = dataFieldName

        ' ItemDataBound checks for the text "Link" to tell these columns apart from
        ' AddColumnHyperLink columns. Changing it changes how their URLs are built.
        col.Text = "Link"
        Return col

    End Function

    Private Function GetDisplayAttributeText(ByVal DisplayAttributeValue As String) As String
        ' For example, "LT_Client_Label_Name" looks up "Client_Label" followed by
        ' FIELD_NAME_SEPARATOR_TEXT. Every "_Name" in the key is replaced.
        If DisplayAttributeValue.StartsWith("LT_") Then
            Return Util.LocaleText(DisplayAttributeValue.Replace("LT_", "").Replace("_Name", Common.FIELD_NAME_SEPARATOR_TEXT))
        Else
            Return DisplayAttributeValue
        End If
    End Function

#End Region

    Protected Sub Grid_NeedDataSource(source As Object, e As GridNeedDataSourceEventArgs)

    End Sub


    Protected Sub Grid_ItemDataBound(sender As Object, e As GridItemEventArgs)
        Dim di As GridDataItem = TryCast(e.Item, GridDataItem)
        If di Is Nothing Then Return

        If _DictHasColorFields Then


            Dim dataItem As GridDataItem = TryCast(e.Item, GridDataItem)
            For Each coloritem As KeyValuePair(Of String, String) In _DictHasColorFieldPointers
                If coloritem.Value <> "FIXED" Then

                    'For each of these fields, if active then a color border is shown
                    Dim iBorderColor As Integer = Util.ParseInt(dataItem(coloritem.Value).Text)
                    If iBorderColor = 0 Then
                        Continue For
                    End If

                    dataItem(coloritem.Key).BorderColor = System.Drawing.Color.FromArgb(iBorderColor)
                    dataItem(coloritem.Key).BorderWidth = System.Web.UI.WebControls.Unit.Pixel(2)

                Else
                    'For each of these fields, if active then background color for cell is set to whatever is indicated by the
                    'supplemental collumn
                    Dim c As System.Drawing.Color = Nothing

                    'ok this is obviously only good for this implementation - it's going to need to be redesigned
                    'for:  clientservicerequest partbackorder colors
                    ' partwarehouse colors (same)
                    Select Case coloritem.Key
                        ' Only Priority gets a background colour. A priority not listed here
                        ' leaves c as the empty colour.
                        Case "LT_ClientServiceRequest_Label_Priority"
                            Select Case DirectCast(DataBinder.GetPropertyValue(e.Item.DataItem, coloritem.Key), ClientServiceRequestPriority)
                                Case ClientServiceRequestPriority.NotUrgent
                                    c = System.Drawing.Color.Green
                                Case ClientServiceRequestPriority.ASAP
                                    c = System.Drawing.Color.Orange
                                Case ClientServiceRequestPriority.Emergency
                                    c = System.Drawing.Color.Red
                            End Select

                            dataItem(coloritem.Key).BackColor = c
                            dataItem(coloritem.Key).ForeColor = Util.InvertColor(c)

                    End Select

                End If
            Next

        End If

        For Each col As GridColumn In e.Item.OwnerTableView.Columns
            Dim hlc As GridHyperLinkColumn = TryCast(col, GridHyperLinkColumn)
            If hlc Is Nothing Then Continue For

            Dim hl As GridHyperLinkColumn = TryCast(col, GridHyperLinkColumn)
            ' Columns made by AddColumnLink build their URL from a GridNameValueCellItem. All
            ' other hyperlink columns fall through to the prefix handling below.
            If hl.Text = "Link" Then
                'get hyperlink
                Dim h As HyperLink = TryCast(di(col).Controls(0), HyperLink)
                h.NavigateUrl = ""
                h.Text = ""
                'get data
                Dim datafield = ""

                If hl.DataNavigateUrlFields.Length > 0 Then
                    datafield = hl.DataNavigateUrlFields(0)
                End If

                Dim ngv As GridNameValueCellItem = TryCast(DataBinder.GetPropertyValue(e.Item.DataItem, datafield), GridNameValueCellItem)
                ' An empty GUID leaves the cell blank, because the URL and text were cleared
                ' above.
                If ngv.Value = Guid.Empty Then Continue For

                ' Workorder items, labor, travel and part requests open their parent workorder,
                ' which is found through WorkorderIDFetcher.
                If ngv.RootObjectType = RootObjectTypes.WorkorderItem Then
                    Dim woID As Guid = WorkorderIDFetcher.GetWorkorderByRelative(RootObjectTypes.WorkorderItem, ngv.Value)
                    h.NavigateUrl = "EditItem.aspx?type=9&ID=" & woID.ToString
                Else

                    Select Case ngv.RootObjectType

                        Case RootObjectTypes.Client, RootObjectTypes.HeadOffice, RootObjectTypes.Part, RootObjectTypes.Project, RootObjectTypes.Workorder, RootObjectTypes.Unit, RootObjectTypes.Contract, RootObjectTypes.UnitModel, RootObjectTypes.Contact, RootObjectTypes.PartWarehouse, RootObjectTypes.PurchaseOrder, RootObjectTypes.ClientServiceRequest, RootObjectTypes.Memo
                            h.NavigateUrl = ngv.RootObjectType.ToString() & _WBIEdit & ngv.Value.ToString()

                        Case RootObjectTypes.WorkorderQuote, RootObjectTypes.WorkorderPreventiveMaintenance
                            ' Quotes and PM items open the same edit page, with rot carrying the
                            ' root object type as an integer.
                            h.NavigateUrl = "EditItem.aspx?type=9&ID=" & ngv.Value.ToString() & "&rot=" & CInt(ngv.RootObjectType).ToString()

                        Case RootObjectTypes.User
                            h.NavigateUrl = "UserEdit.aspx?ID=" & ngv.Value.ToString()

                        Case RootObjectTypes.WorkorderItemLabor, RootObjectTypes.WorkorderItemTravel, RootObjectTypes.WorkorderItemPartRequest
                            Dim woID As Guid = WorkorderIDFetcher.GetWorkorderByRelative(ngv.RootObjectType, ngv.Value)
                            h.NavigateUrl = "EditItem.aspx?type=9&ID=" & woID.ToString

                        Case RootObjectTypes.PartInventoryAdjustment
                            h.NavigateUrl = "AdjustmentEdit.aspx?ID=" & ngv.Value.ToString()

                        Case Else
                            h.NavigateUrl = ""

                    End Select
                End If

                h.Text = _OpenInNewWindowHyperLinkPrefix & HttpUtility.HtmlEncode(ngv.Display) & _OpenInNewWindowHyperLinkSuffix
                h.Target = "_blank"
                Continue For
            End If
            'This handles customization of the additional columns

            Dim h1 As HyperLink = TryCast(di(col).Controls(0), HyperLink)
            ' The link text is the URL with the view prefix removed.
            h1.Text = _OpenInNewWindowHyperLinkPrefix & HttpUtility.HtmlEncode(h1.NavigateUrl.Replace(_WBIViewPrefix, "")) & _OpenInNewWindowHyperLinkSuffix
            ' URLs containing the edit marker get the edit prefix and all others get the view
            ' prefix. The StartsWith checks keep a prefix from being added twice.
            If h1.NavigateUrl.Contains(_WBIEditNoPrefix) Then
                If Not h1.NavigateUrl.StartsWith(_WBIEditPrefix) Then h1.NavigateUrl = _WBIEditPrefix & h1.NavigateUrl

            Else
                If Not h1.NavigateUrl.StartsWith(_WBIViewPrefix) Then h1.NavigateUrl = _WBIViewPrefix & h1.NavigateUrl
            End If


            h1.Target = "_blank"

        Next

    End Sub


    Protected Sub tbMain_ItemClick(sender As Object, e As RadMenuEventArgs)
        ' Report items have the report code value ("RPT,<id>", Util.ReportFillList) and are
        ' handled before the Select.
        If e.Item.Value.StartsWith(_REPORTTEMPLATE_SELECT_LISTITEM) Then
            RunReport(e.Item.Value)
            Return

        End If

        If e.Item.Value.StartsWith(_Report_MRU_Selected) Then

            ' MRU values are the prefix followed by the text form of a TypeAndID.
            Dim mruData As TypeAndID = TypeAndID.Parse(e.Item.Value.Replace(_Report_MRU_Selected, ""))
            Util.OpenEditWindow(Page, mruData.RootObjectType, mruData.ID)

            Return
        End If

        Select Case e.Item.Value


            Case "MnuEdit"

                If GridRootObjectType = RootObjectTypes.WorkorderService OrElse GridRootObjectType = RootObjectTypes.WorkorderQuote OrElse GridRootObjectType = RootObjectTypes.WorkorderPreventiveMaintenance Then
                    Response.Write("<script language=javascript>setTimeout(""window.open('wbi/EditWorkorder.aspx')"",100)</script>")
                    Return
                End If

                If GridRootObjectType = RootObjectTypes.Memo Then

                    Dim newMemo As Memo = Memo.NewItem()
                    ' The unsaved memo is kept in session under the key plus its ID, which is also
                    ' passed to EditMemo.aspx.
                    Session.Add(_EditMemoSessionKey & newMemo.ID.ToString(), newMemo)
                    Response.Write("<script language=javascript>setTimeout(""window.open('wbi/EditMemo.aspx?ID=" & newMemo.ID.ToString & "')"",100)</script>")

                    Return

                End If

                If GridRootObjectType = RootObjectTypes.WorkorderItem Then Return

                ' For example, a Client grid opens "ClientCollectionPrint".
                Dim ROP As String = GridRootObjectType.ToString & "CollectionPrint"
                Response.Write("<script language=javascript>setTimeout(""window.open('" & ROP & "')"",100)</script>")


            Case "OpenWorkorder1" 'open wo
                Dim WONoTextBox As TextBox = DirectCast(tbMain.Items.FindItemByValue("txtOpenWorkorder").FindControl("txtWorkorder"), TextBox)
                Util.DirectOpenWO(Page, WONoTextBox.Text, WorkorderTypes.Service)

            Case "OpenWorkorder2"
                Dim pmNoSearchTextBox As TextBox = DirectCast(tbMain.Items.FindItemByValue("txtOpenWorkorder").FindControl("txtWorkorder"), TextBox)
                Util.DirectOpenWO(Page, pmNoSearchTextBox.Text, WorkorderTypes.PreventiveMaintenance)

            Case "OpenWorkorder3"
                Dim quoteNoTextBox As TextBox = DirectCast(tbMain.Items.FindItemByValue("txtOpenWorkorder").FindControl("txtWorkorder"), TextBox)
                Util.DirectOpenWO(Page, quoteNoTextBox.Text, WorkorderTypes.Quote)
            Case "PrintGrid"
                ' _IsDirty lives only for this request. It makes the SetGridDatasource call from
                ' Page_LoadComplete reload the list from the database even when it is cached.
                _IsDirty = True

            Case "WikiItem"
                Util.OpenWikiPage(Page, New TypeAndID(RootObjectTypes.Global, Address.GlobalAddressID))
            Case "QuoteGenWO"
                ' With no row selected, nothing happens.
                If Grid.SelectedItems.Count < 1 Then Return
                'Get current list and id and open an appropriate edit form
                'If you can't KILL THE PROGRAM! -- well you should never see this if it's properly disabled.
                RestoreDataListAndDictionaries()
                ' ItemIndex of the first selected row is used as an index into the cached list.
                ' This only picks the right record while the cached list still has the same order
                ' and contents as the rows on screen. Sorting is switched on only for the search
                ' list.
                Dim ro As WorkorderQuoteList.WorkorderQuoteListInfo = CType(DirectCast(_DataList, IList)(Grid.SelectedItems(0).ItemIndex), WorkorderQuoteList.WorkorderQuoteListInfo)
                Dim nwo As Workorder = Workorder.NewServiceWorkorderFromQuote(ro.LT_O_WorkorderQuote.Value)
                ' CSLA Save returns the saved object, so the returned instance is kept and its ID
                ' is used to open the edit window.
                nwo = CType(nwo.Save, Workorder)

                Util.OpenEditWindow(Page, RootObjectTypes.Workorder, nwo.ID)

            Case "PMGenWO"

                If Grid.SelectedItems.Count < 1 Then Return
                'Get current list and id and open an appropriate edit form
                'If you can't KILL THE PROGRAM! -- well you should never see this if it's properly disabled.
                RestoreDataListAndDictionaries()
                Dim ro As WorkorderPMList.WorkorderPMListInfo = CType(DirectCast(_DataList, IList)(Grid.SelectedItems(0).ItemIndex), WorkorderPMList.WorkorderPMListInfo)

                'Fucking concurrency leaving dupe PM's created if clicked too fast, argh!
                If ro.LT_Common_Label_Active Then

                    Dim wo As Workorder = Workorder.NewServiceWorkorderFromPM(ro.LT_O_WorkorderPreventiveMaintenance.Value)
                    wo = CType(wo.Save, Workorder)

                    Util.OpenEditWindow(Page, RootObjectTypes.Workorder, wo.ID)

                End If

        End Select

    End Sub


#Region " Handle On-Load Setting of Filter dropdown, grid layout"
    Private Sub RunReport(reportValue As String)

        SetGridDatasource()

        Dim vals As String = reportValue
        ' The value must be "kind,id"; without a comma, vals2(1) throws.
        Dim vals2() As String = vals.Split(","c)

        ' The select-list template fetches the list again with the current layout and row limit,
        ' and passes it to the report.
        If vals2(0) = _REPORTTEMPLATE_SELECT_LISTITEM Then

            Dim ROPtypeName As String = QueryString_ListType
            Dim cmbDDL As DropDownList = cmbGridLimit
            Util.Report(Page, vals2(1), _CacheKey_ListPrefix & ROPtypeName, ListFactory.GetList(ROPtypeName, _GridXMLLayout, Convert.ToInt32(cmbDDL.SelectedValue)))
        Else
            Util.Report(Page, vals2(1), _CacheKey_ListPrefix & QueryString_ListType, Nothing)
        End If

    End Sub

#End Region 'On-Load


    Protected Sub Grid_ItemCreated(sender As Object, e As GridItemEventArgs)


        Dim header As GridHeaderItem = TryCast(e.Item, GridHeaderItem)

        If header Is Nothing Then Return

        'Add filtered column indicator
        If header Is Nothing Then Return

        Dim ulv As UIUserGridLastView = GridUserLastView(QueryString_ListType)
        ' The search list gets no filter icons.
        If ulv.GridKey = _FILTER_QUERYSTRING_NAME Then Return

        If _dicSqlColumnName Is Nothing Then
            'This hapens on page load if you filter by a column then sort by a column that is being filtered by but wasn't filtered before the page load
            RestoreDataListAndDictionaries()
        End If

        For Each xcol As GridColumn In Grid.MasterTableView.Columns
            ' Every grid column's unique name must also be a key in the SQL column dictionary, or
            ' this indexer throws.
            Dim sp As SqlColumnNameAttribute = _dicSqlColumnName(xcol.UniqueName)

            ' WON columns get no filter icon.
            If sp IsNot Nothing AndAlso sp.SqlColumnName = "WON" Then Continue For

            ' Filter icons go on non-custom columns, plus custom columns whose name contains
            ' Workorder.Number.
            If xcol.UniqueName.IndexOf("Custom") = -1 OrElse xcol.UniqueName.IndexOf("Workorder.Number") <> -1 Then

                Dim imgSorted As New System.Web.UI.WebControls.Image
                imgSorted.ImageUrl = "pics/sortdescending.gif"
                If ulv.HasFilter AndAlso ulv.IsFiltered(xcol.UniqueName) Then
                    imgSorted.ImageUrl = "pics/filter.png"
                End If
                ' showfiltermenu gets the column's unique name, which comes back as the second
                ' part of the AJAX argument.
                imgSorted.Attributes.Add("onclick", "showfiltermenu(event,'" & xcol.UniqueName & "');")
                header(xcol.UniqueName).Controls.Add(imgSorted)
            End If
        Next

    End Sub

#Region " Grid filter related - filters login pick list"

    Protected Sub RadAjaxManager1_AjaxRequest(sender As Object, e As AjaxRequestEventArgs)
        Dim vals As String = e.Argument
        ' The argument must contain a colon, with the column key after it. Without one, vals2(1)
        ' throws.
        Dim vals2() As String = vals.Split(":"c)
        Dim strFilter = vals2(1)

        RadMenu1.Items.Clear()

        RadMenu1.DefaultGroupSettings.Flow = ItemFlow.Vertical

        RadMenu1.CollapseAnimation.Type = AnimationType.None
        RadMenu1.CollapseAnimation.Duration = 0

        RadMenu1.ExpandAnimation.Type = AnimationType.None
        RadMenu1.ExpandAnimation.Duration = 0
        RadMenu1.ExpandDelay = 0

        ' DataValueField carries the column name through to RadMenu1_ItemClick.
        RadMenu1.DataValueField = strFilter

        AddMenuItemWithCommand(Util.LocaleText("CommandFilter"), "#")
        AddMenuItemWithCommand(Util.LocaleText("ClearSort"), "NoSort")
        AddMenuItemWithCommand(Util.LocaleText("ClearFilter"), "NoFilter")


        'PROBLEM:  if you use this to sort or filter then dicDisplayAttributes won't match it's index to item index for
        '_DictColorFieldPointers, it's a hassle to manage two data sources but faster than resorting this for each
        '_iteration and item binding.  I am not dealing with sorts right now mostly because there is no way in SQL server to page
        'with a sort, as in the ROW_NUMBER() method I am using, so it would have to be sorted client side which is probably ok
        'but I'll do that later
        Dim filterValueListType As CompareType = _dicDisplayAttributes(strFilter).CompareAs
        Dim strFilterType As System.Type = GridFilterHelper.GetColumnDataType(strFilter, _DataList.GetType())
        If strFilterType Is Nothing Then Throw New ApplicationException("Column data type returned as null for column """ & strFilter & """. Object Type : " & _DataList.GetType.ToString & ".  You need to add code to the grid filter to return the correct type.")

        If filterValueListType <> CompareType.NoLiteralPickListItems AndAlso (strFilterType = GetType(String) OrElse strFilterType.ToString = "System.Enum") Then

            'add items for filter
            AddMenuItemWithCommand("=", _OPEQUAL)

            AddMenuItemWithCommand("<>", _OPNOTEQUAL)
            AddMenuItemWithCommand(">", _OPGREATERTHAN)
            AddMenuItemWithCommand(">=", _OPGREATERTHANOREQUAL)
            AddMenuItemWithCommand("<", _OPLESSTHAN)
            AddMenuItemWithCommand("<=", _OPLESSTHANOREQUAL)

        ElseIf strFilterType = GetType(DateTime) OrElse strFilterType = GetType(Object) Then

            AddMenuItemWithCommand("= " & Util.LocaleText("DateToday") & " ", _OPEQUAL & _DATETIME_TODAY_CODE)
            AddMenuItemWithCommand("= " & Util.LocaleText("DateYesterday") & " ", _OPEQUAL & _DATETIME_YESTERDAY_CODE)
            AddMenuItemWithCommand("= " & Util.LocaleText("DateThisMonth") & " ", _OPEQUAL & _DATETIME_THISMONTH_CODE)
            AddMenuItemWithCommand("= " & Util.LocaleText("DateLastMonth") & " ", _OPEQUAL & _DATETIME_LASTMONTH_CODE)
            AddMenuItemWithCommand("= " & Util.LocaleText("YearToDate") & " ", _OPEQUAL & _DATETIME_YEARTODATE_CODE)
            AddMenuItemWithCommand("= " & Util.LocaleText("DateCurCalYear") & " ", _OPEQUAL & _DATETIME_CURRENTCALENDARYEAR_CODE)
            AddMenuItemWithCommand("= " & Util.LocaleText("DateLastCalYear") & " ", _OPEQUAL & _DATETIME_LASTCALENDARYEAR_CODE)
            AddMenuItemWithCommand("= " & Util.LocaleText("DateCurQtr") & " ", _OPEQUAL & _DATETIME_CURRENTQUARTER_CODE)

            AddMenuItemWithCommand("= " & Util.LocaleText("DateLastQtr") & " ", _OPEQUAL & _DATETIME_LASTQUARTER_CODE)
            AddMenuItemWithCommand("= " & Util.LocaleText("DateYearQtr1") & " ", _OPEQUAL & _DATETIME_YEAR_Q1_CODE)

            AddMenuItemWithCommand("= " & Util.LocaleText("DateYearQtr2") & " ", _OPEQUAL & _DATETIME_YEAR_Q2_CODE)
            AddMenuItemWithCommand("= " & Util.LocaleText("DateYearQtr3") & " ", _OPEQUAL & _DATETIME_YEAR_Q3_CODE)
            AddMenuItemWithCommand("= " & Util.LocaleText("DateYearQtr4") & " ", _OPEQUAL & _DATETIME_YEAR_Q4_CODE)
            AddMenuItemWithCommand("= " & Util.LocaleText("DateLast7Days") & " ", _OPEQUAL & _DATETIME_LAST7DAYS_CODE)
            AddMenuItemWithCommand("= " & Util.LocaleText("DateNext7Days") & " ", _OPEQUAL & _DATETIME_NEXT7DAYS_CODE)
            AddMenuItemWithCommand("= " & Util.LocaleText("DateLast14Days") & " ", _OPEQUAL & _DATETIME_LAST14DAYS_CODE)
            AddMenuItemWithCommand("= " & Util.LocaleText("DateNext14Days") & " ", _OPEQUAL & _DATETIME_NEXT14DAYS_CODE)

        ElseIf strFilterType = GetType(Decimal) OrElse strFilterType = GetType(Integer) OrElse strFilterType = GetType(Long) Then

            'add items for filter
            AddMenuItemWithCommand(">" & _DECIMAL_GREATERTHANZERO_DISPLAY, _OPGREATERTHAN & _DECIMAL_GREATERTHANZERO_CODE)
            AddMenuItemWithCommand("<" & _DECIMAL_LESSTHANZERO_DISPLAY, _OPLESSTHAN & _DECIMAL_LESSTHANZERO_CODE)
            AddMenuItemWithCommand(_DECIMAL_ZEROVALUE_DISPLAY, _OPEQUAL & _DECIMAL_ZEROVALUE_CODE)

        End If

        Dim item As RadMenuItem = New RadMenuItem
        item.IsSeparator = True
        RadMenu1.Items.Add(item)
        ' Distinct column values follow the separator. The display text is the dictionary key,
        ' which ItemClick uses to get back the raw value.
        Dim uVals As SortedDictionary(Of String, Object) = GridFilterHelper.GetUniqueColumnValues(strFilter, _DataList)
        For Each itemL As KeyValuePair(Of String, Object) In uVals
            AddMenuItemWithCommand(itemL.Key, _OPSINGLEVALUE)
        Next

        RadMenu1.DefaultGroupSettings.Height = System.Web.UI.WebControls.Unit.Empty

        ' The count covers commands, operators, the separator and values. Over 12 items, the menu
        ' height is capped at 300 pixels.
        If RadMenu1.Items.Count > 12 Then
            RadMenu1.DefaultGroupSettings.Height = System.Web.UI.WebControls.Unit.Pixel(300)
        End If


        ' Refreshes the filter icons on the client after the menu is rebuilt.
        ScriptManager.RegisterStartupScript(Page, GetType(Page), "setfilteredstate", "setimageforfiltered();", True)

    End Sub

    Private Sub AddMenuItemWithCommand(displayText As String, commandvalue As String)
        Dim item As RadMenuItem = New RadMenuItem()
        item.Text = displayText
        item.Value = commandvalue
        ' Commands are bold and single values are plain. ItemClick tells them apart by the value,
        ' not by the style.
        If commandvalue <> _OPSINGLEVALUE Then item.Font.Bold = True
        RadMenu1.Items.Add(item)
    End Sub


    Protected Sub RadMenu1_ItemClick(sender As Object, e As RadMenuEventArgs)
        Dim ulv As UIUserGridLastView = GridUserLastView(QueryString_ListType)
        Dim filtermenu As RadContextMenu = DirectCast(sender, RadContextMenu)
        Dim strColumn As String = filtermenu.DataValueField

        If _dicSqlColumnName Is Nothing Then
            'This happens on page load if you filter by a column then sort by a column that is being filtered by but wasn't filtered before the page load
            RestoreDataListAndDictionaries()
        End If

        Dim strFilterType As System.Type = GridFilterHelper.GetColumnDataType(strColumn, _DataList.GetType())
        If strFilterType Is Nothing Then Throw New ApplicationException("Column data type returned as null for column """ & strColumn & """. Object Type : " & _DataList.GetType.ToString & ".  You need to add code to the grid filter to return the correct type.")

        Dim sp As SqlColumnNameAttribute = _dicSqlColumnName(strColumn)
        Dim uVals As SortedDictionary(Of String, Object) = GridFilterHelper.GetUniqueColumnValues(strColumn, _DataList)


        If String.IsNullOrEmpty(e.Item.Value) Then
            Throw New ApplicationException("Command value cannot be null or empty")
        End If

        Dim newItem As GridFilterHelper.AyFilterItem
        If e.Item.Value <> _OPSINGLEVALUE Then
            newItem = New GridFilterHelper.AyFilterItem(_OPSINGLEVALUEKEY, e.Item.Value, Nothing)
        Else
            ' The clicked text must match a key in uVals exactly, or a KeyNotFoundException is
            ' thrown.
            Dim oKey As Object = uVals(e.Item.Text)

            newItem = New GridFilterHelper.AyFilterItem(_OPSINGLEVALUE, e.Item.Text, oKey)
        End If

        Dim filters = New List(Of GridFilterHelper.AyFilterItem)
        filters.Add(newItem)

        ' The new filter is merged into the last view's XML. FilterID is set to Unsaved so the
        ' next load shows the unsaved item instead of a saved filter.
        Dim newXML As String = GridFilterHelper.UpdateSortFilterXML(ulv.ViewXML, strColumn, filters, strFilterType, sp)
        ulv.ViewXML = newXML
        ulv.FilterID = GridFilter.UnsavedFilterID

        ' Without this flag, Page_LoadComplete returns early on the AJAX request and the new
        ' filter is not shown.
        _FilterSignalRebind = True
        Grid.MasterTableView.Rebind()

        AddNoFilterItem()

    End Sub


#End Region

#Region " Handle subsequent change of Filter dropdown, grid layout"
    Private Sub SetColumnLastViewDate()

    End Sub

    ''' <summary>
    ''' Set toolbar items states
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetTBItemStates()

    End Sub

#End Region

    Protected Sub ctx_ItemClick(sender As Object, e As Telerik.Web.UI.RadMenuEventArgs)

        Dim sAggPos As String = Request.Form("aggPos")
        Dim sDataField As String = Request.Form("agDataField")

        Dim sValue As String = e.Item.Value

    End Sub
End Class
