Imports GARRATO.GarroNex.BLL
Imports Telerik.Web.UI
Imports System.Data.SqlClient
Imports System.Web.UI.WebControls

Public Class UnitMeterReadings
    Inherits BaseThemePage

    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs)

        ' Client and head office accounts are always denied. Other users need a Unit right of 2 or
        ' more.
        If Util.CurrentUser.IsClientOrHeadOfficeAccount OrElse AyaBizUtils.Right(Rights.Unit) < 2 Then
            Util.Denied(Context)
        End If

        ' Grid settings are loaded only on the first full request. Postbacks and AJAX callbacks
        ' keep the grid's existing state.
        If Not IsPostBack Then
            If Not IsAjaxCallback Then
                Util.GridInitEditable("UnitMeterReadings", Grid, "UnitMeterReadings")
            End If
        End If

        ' Localization, the title and the report menu are skipped on AJAX callbacks.
        If Not IsAjaxCallback Then
            Util.Localize(Page)
            Me.Title = Util.LocaleText("UnitMeterReadings") & "-" & UnitNameFetcher.GetUnitNameFromUnitID(New Guid(Request.QueryString(WebConstants.QSParam.ID).ToString))

            'Reports 
            If AyaBizUtils.Right(Rights.Report) < 2 Then
                ' Items(0) is the report menu. It is hidden when the Report right is below 2.
                mnu.Items(0).Visible = False
            Else
                Util.ReportFillList(mnu.Items(0), UnitMeterReadingList.ReportKey, "")
            End If
        End If


    End Sub

    Protected Sub Grid_NeedDataSource(ByVal source As Object, ByVal e As GridNeedDataSourceEventArgs)
        Grid.DataSource = UnitMeterReadingList.GetList(New Guid(Request.QueryString(WebConstants.QSParam.ID).ToString), "")
    End Sub

    Protected Sub Grid_ItemDataBound(ByVal sender As Object, ByVal e As GridItemEventArgs)

        If TypeOf e.Item Is GridEditableItem Then
            'Localize editable
            If e.Item.IsInEditMode Then
                Dim edititem As GridEditableItem = CType(e.Item, GridEditableItem)
                Util.Localize(edititem)
            End If
        End If

        If TypeOf e.Item Is GridDataItem Then
            Dim irow As UnitMeterReadingList.UnitMeterReadingListInfo = CType(e.Item.DataItem, UnitMeterReadingList.UnitMeterReadingListInfo)
            Dim value As GridNameValueCellItem = irow.LT_UnitMeterReading_Label_WorkorderItemID
            Dim boundItem As GridDataItem = TryCast(e.Item, GridDataItem)

            'bail if edit mode
            If e.Item.IsInEditMode Then Exit Sub

            ' The link cell is looked up only for rows that are not in edit mode.
            Dim column As GridColumn = e.Item.OwnerTableView.Columns.FindByUniqueName(WebConstants.GridWorkorderItemLabelColName)
            Dim link As HyperLink = TryCast(boundItem(column).Controls(0), HyperLink)

            ' Guid.Empty means the reading has no work order item, so the cell's link is blanked.
            If value.Value <> Guid.Empty Then
                ' The link opens the parent work order, found from the work order item, in a new
                ' window.
                Dim WorkorderID As Guid = WorkorderIDFetcher.GetWorkorderByRelative(RootObjectTypes.WorkorderItem, value.Value)
                link.NavigateUrl = "~/workorder.aspx?" & WebConstants.QSParam.ID & "=" & WorkorderID.ToString
                link.Text = value.Display
                link.Target = WebConstants.cStrTarget_Blank
            Else
                link.NavigateUrl = ""
                link.Text = ""
            End If
        End If


    End Sub


    ''' <summary>
    ''' This always saves a new reading built from the edit form. No existing reading is loaded or
    ''' changed.
    ''' </summary>
    Protected Sub Grid_UpdateCommand(ByVal source As Object, ByVal e As GridCommandEventArgs)
        If TypeOf e.Item Is GridEditFormItem Then
            Dim editedItem As GridEditFormItem = TryCast(e.Item, GridEditFormItem)
            Dim txtDesc As TextBox = TryCast(editedItem.FindControl("Description"), TextBox)
            Dim txtMeter As TextBox = TryCast(editedItem.FindControl("Meter"), TextBox)
            Dim dtDate As RadDateTimePicker = TryCast(editedItem.FindControl("MeterDate"), RadDateTimePicker)
            Dim obj As UnitMeterReading = UnitMeterReading.NewItem
            obj.UnitID = New Guid(Request.QueryString(WebConstants.QSParam.ID).ToString)
            ' When the Other query parameter is present, the reading is tied to that work order
            ' item.
            If Request.QueryString(WebConstants.QSParam.Other) IsNot Nothing Then obj.WorkorderItemID = New Guid(Request.QueryString(WebConstants.QSParam.Other).ToString)
            obj.MeterDate = dtDate.DbSelectedDate
            obj.Meter = Util.ParseLong(txtMeter.Text)
            obj.Description = Util.ObjectToString(txtDesc.Text)
            obj.Save()
        End If
    End Sub

    Protected Sub Grid_ItemCommand(source As Object, e As GridCommandEventArgs)
        'Set some values for new record
        If e.CommandName = RadGrid.InitInsertCommandName Then
            ' The default insert is cancelled and the insert item is opened here, so its date
            ' picker can be prefilled with the current working time.
            e.Canceled = True
            'Have to call this! Otherwise unit of work crap won't work
            e.Item.OwnerTableView.InsertItem()

            Dim NewItem As GridEditableItem = e.Item.OwnerTableView.GetInsertItem
            Dim editedItem As GridEditFormItem = TryCast(NewItem, GridEditFormItem)
            Dim dtDate As RadDateTimePicker = TryCast(editedItem.FindControl("MeterDate"), RadDateTimePicker)
            dtDate.DbSelectedDate = DBUtil.CurrentWorkingDateTime
        End If
    End Sub


    Protected Sub mnu_ItemClick(sender As Object, e As RadMenuEventArgs)
        If e.Item.Value.StartsWith(WebConstants.cReportCodeBase) Then
            Dim code() As String = e.Item.Value.Split(","c)
            ' The menu value is comma separated and its second part is the report code. The report
            ' gets the unit's full reading list.
            Util.Report(Me.Page, code(1), UnitMeterReadingList.ReportKey, UnitMeterReadingList.GetList(New Guid(Request.QueryString(WebConstants.QSParam.ID).ToString), ""))
        End If
    End Sub

End Class
