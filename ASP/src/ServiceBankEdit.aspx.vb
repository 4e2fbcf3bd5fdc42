Imports GARRATO.GarroNex.BLL
Imports Telerik.Web.UI
Imports System.Web.UI.WebControls

Partial Class ServiceBankEdit
    Inherits BaseThemePage
    Implements System.Web.SessionState.IRequiresSessionState

#Region "PAGE LOAD"
    ''' <summary>
    ''' A client or head-office account, or a user whose ServiceBank right is below 2, is passed to
    ''' Util.Denied before anything else runs.
    ''' </summary>
    Protected Sub Page_Load(sender As Object, e As EventArgs)
        'Deny access if service account or less security level
        If Util.CurrentUser.IsClientOrHeadOfficeAccount OrElse AyaBizUtils.Right("Object.ServiceBank") < 2 Then Util.Denied(Context)


        ' Grid setup runs only on the first full page request. Postbacks and AJAX callbacks keep
        ' the grid as already configured.
        If Not IsPostBack AndAlso Not IsAjaxCallback Then 'only run this stuff once on initial load
            Util.GridInitEditable("ServiceBank", Grid, "ServiceBank")
        End If

        If Not IsAjaxCallback Then
            Util.Localize(Page)
            ' FKtype must be an integer value of RootObjectTypes and FKID a Guid string. A missing
            ' key makes ToString throw NullReferenceException, and a malformed value makes
            ' Int32.Parse or New Guid throw FormatException.
            Me.Title = Util.LocaleText("report_title_ASSETServiceBank") & " " & _
                Util.GetBizObjectName(CType(Int32.Parse(Request.QueryString("FKtype").ToString), GARRATO.GarroNex.BLL.RootObjectTypes).ToString, New Guid(Request.QueryString("FKID").ToString))
            'Reports menu
            'If user level is less than 2 then remove report menu
            If AyaBizUtils.Right("Object.Report") < 2 Then
                ' Items(0) is treated as the reports menu both here and in ReportFillList below.
                mnu.Items(0).Visible = False
                ' Return only skips filling the report list, because nothing else follows in this
                ' method.
                Return
            End If
            Util.ReportFillList(mnu.Items(0), GARRATO.GarroNex.BLL.ServiceBankList.ReportKey, "")
        End If


    End Sub
#End Region


#Region "GRID"


    Protected Sub Grid_NeedDataSource(ByVal source As Object, ByVal e As GridNeedDataSourceEventArgs)
        ' The list is fetched fresh each time the grid asks for data, using the same query-string
        ' keys as the title.
        Grid.DataSource = GARRATO.GarroNex.BLL.ServiceBankList.GetList(CType(Int32.Parse(Request.QueryString("FKtype").ToString), GARRATO.GarroNex.BLL.RootObjectTypes), New Guid(Request.QueryString("FKID").ToString), "")
    End Sub
    Protected Sub Grid_ItemDataBound(ByVal sender As Object, ByVal e As GridItemEventArgs)

        Dim editedItem As GridEditableItem = TryCast(e.Item, GridEditableItem)
        ' Edit and insert forms get localized text each time they are bound.
        If Not editedItem Is Nothing AndAlso e.Item.IsInEditMode Then
            Dim item As GridEditableItem = CType(e.Item, GridEditableItem)
            Util.Localize(item)
        End If

        Dim dataitem As Telerik.Web.UI.GridDataItem = TryCast(e.Item, Telerik.Web.UI.GridDataItem)

        If Not dataitem Is Nothing Then
            Dim info As GARRATO.GarroNex.BLL.ServiceBankList.ServiceBankListInfo = CType(e.Item.DataItem, GARRATO.GarroNex.BLL.ServiceBankList.ServiceBankListInfo)

            Dim rval As GridNameValueCellItem = info.LT_ServiceBank_Label_SourceRootObjectType
            Dim dataBoundItem As GridDataItem = TryCast(e.Item, GridDataItem)
            ' Rows in edit mode keep their cells unchanged and get no link.
            If e.Item.IsInEditMode Then
                Return
            End If
            Dim col As GridColumn = e.Item.OwnerTableView.Columns.FindByUniqueName("LT_ServiceBank_Label_SourceRootObjectType")
            ' The column's first control must be a HyperLink. If it is not, hyperLink is Nothing
            ' and the lines below cannot set it.
            Dim hyperLink As System.Web.UI.WebControls.HyperLink = TryCast(dataBoundItem(col).Controls(0), System.Web.UI.WebControls.HyperLink)

            ' Source types other than these two keep the link's existing URL; only the text and
            ' target are changed below.
            Select Case rval.RootObjectType
                Case RootObjectTypes.WorkOrder
                    Dim id As Guid
                    'Lookup ID based on vanity or fetch if not in vanity table
                    id = WorkorderIDFetcher.GetWorkorderByRelative(RootObjectTypes.WorkOrder, rval.Value)
                    hyperLink.NavigateUrl = "BIZ/workorder.aspx?tabid=workorder&ID=" & id.ToString

                Case RootObjectTypes.ServiceBank
                    hyperLink.NavigateUrl = ""
            End Select
            hyperLink.Text = rval.Display
            ' A named target makes every link opened from this grid reuse one browser window.
            hyperLink.Target = "new"


        End If

    End Sub
#Region "Insert/Update"

    ''' <summary>
    ''' Every submitted form builds a new ServiceBank entry for the record named in the query
    ''' string; no existing entry is loaded.
    ''' </summary>
    Protected Sub Grid_UpdateCommand(ByVal source As Object, ByVal e As GridCommandEventArgs)
        Dim editedItem As GridEditFormItem = TryCast(e.Item, GridEditFormItem)
        If editedItem Is Nothing Then Return

        Dim item As GridEditFormItem = TryCast(e.Item, GridEditFormItem)


        Dim Field_Description As TextBox = TryCast(item.FindControl("Field_Description"), TextBox)
        Dim Field_Currency As TextBox = TryCast(item.FindControl("Field_Currency"), TextBox)
        Dim Field_Hours As TextBox = TryCast(item.FindControl("Field_Hours"), TextBox)
        Dim Field_Incidents As TextBox = TryCast(item.FindControl("Field_Incidents"), TextBox)
        Dim Field_EffectiveDate As RadDateTimePicker = TryCast(item.FindControl("Field_EffectiveDate"), RadDateTimePicker)

        Dim cbo As GARRATO.GarroNex.BLL.ServiceBank = GARRATO.GarroNex.BLL.ServiceBank.NewItem
        cbo.AppliesToRootObjectID = New Guid(Request.QueryString("FKID").ToString)
        cbo.AppliesToRootObjectType = CType(Int32.Parse(Request.QueryString("FKtype").ToString), GARRATO.GarroNex.BLL.RootObjectTypes)
        cbo.Currency = Util.ParseDecimal(Field_Currency.Text)
        cbo.Incidents = Util.ParseDecimal(Field_Incidents.Text)
        cbo.Hours = Util.ParseDecimal(Field_Hours.Text)
        cbo.EffectiveDate = Field_EffectiveDate.DbSelectedDate
        cbo.Description = Util.ObjectToString(Field_Description.Text)
        ' When the entry is not savable the command is cancelled, so the form stays open with the
        ' typed values.
        If cbo.IsSavable() Then
            cbo.Save()
        Else
            e.Canceled = True
        End If

    End Sub
#End Region
    Protected Sub Grid_ItemCommand(source As Object, e As GridCommandEventArgs)
        'Add some default values to insert mode
        If e.CommandName = RadGrid.InitInsertCommandName Then
            ' The built-in insert is cancelled and the insert form is opened by hand, so the
            ' effective date can be filled in before the form shows.
            e.Canceled = True
            e.Item.OwnerTableView.InsertItem()
            Dim editableItem As GridEditableItem = e.Item.OwnerTableView.GetInsertItem()
            Dim item As GridEditFormItem = TryCast(editableItem, GridEditFormItem)
            Dim Field_EffectiveDate As RadDateTimePicker = TryCast(item.FindControl("Field_EffectiveDate"), RadDateTimePicker)
            ' The default is the current working date and time from the business layer.
            Field_EffectiveDate.DbSelectedDate = GARRATO.GarroNex.BLL.DBUtil.CurrentWorkingDateTime

        End If

    End Sub
#End Region
#Region "REPORTS"
    Protected Sub mnu_ItemClick(sender As Object, e As Telerik.Web.UI.RadMenuEventArgs)
        'Reports menu
        If CType(e.Item, ControlItem).Value.StartsWith(WebConstants.cReportCodeBase) Then
            'Fiddle with the page to click button to force print dialog
            Dim a() As String = CType(e.Item, ControlItem).Value.Split(","c)
            ' The item value is expected in the form "RPT,<id>", and the second comma-separated
            ' part is passed on; a value with no comma throws IndexOutOfRangeException. The data
            ' is fetched again instead of being taken from the grid, so it reflects the stored
            ' list at the moment of the click.
            Util.Report(Me.Page, a(1), GARRATO.GarroNex.BLL.ServiceBankList.ReportKey, GARRATO.GarroNex.BLL.ServiceBankList.GetList(CType(Int32.Parse(Request.QueryString("FKtype").ToString), GARRATO.GarroNex.BLL.RootObjectTypes), New Guid(Request.QueryString("FKID").ToString), ""))
        End If

    End Sub
#End Region

End Class
