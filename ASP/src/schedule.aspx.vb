' Shows a schedule and lets the user pick whose entries to view, then create markers or work
' orders from a toolbar. Every load refuses client and head-office accounts and copies the
' dropdown choice into the schedule provider. It also localizes the menu, saves and refills the
' MRU list, and shows the create items according to access rights. Only the first, non-postback
' load fills the user list and sets the active day. Toolbar clicks compute noon of the active day,
' then either store a new marker in session or build a query string, and write a CloseAddNew
' script call to the response.
Imports Infragistics.WebUI.WebSchedule
Imports Infragistics.WebUI.Shared
Imports CSLA
Imports System.Web.UI.WebControls
Imports Telerik.Web.UI
Imports GARRATO.GarroNex.BLL
Imports GARRATO.GarroNex.DAL

Public Class schedule
    Inherits BaseThemePage
    ''' <summary>
    ''' A new provider is created for each request, so its active user must be restored from the
    ''' dropdown on every load.
    ''' </summary>
    Private ays As New AyaScheduleProvider

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)

        If (Util.CurrentUser.IsClientOrHeadOfficeAccount) Then
            Util.Denied(Context)
        End If


        Dim ddl As DropDownList = CType(CType(tbMain.FindItemByValue("users"), RadMenuItem).FindControl("cbSchedUsers"), DropDownList)
        ' An empty selection leaves the provider's active user unchanged; on a postback the
        ' dropdown keeps its prior selection.
        If ddl.SelectedValue <> "" Then
            ays.ActiveUserID = New Guid(ddl.SelectedValue)
        End If
        ' Copies the active user ID as text into activeuserid for the rendered page.
        activeuserid.Value = ays.ActiveUserID.ToString
        ays.WebScheduleInfo = info
        'Menu bar localization
        Util.Localize(tbMain)
        'save anything in the MRU cache before redirect then
        If AyaBizUtils.MRU.IsDirty Then
            Dim tmp As BusinessCollectionBase
            tmp = AyaBizUtils.MRU.Save
        End If

        'Populate the MRU list
        Util.MRUFillList(tbMain.Items.FindItemByValue("mru"))

        'only display the option to create new scheduleMarker if the user has write permissions
        CType(tbMain.Items.FindItemByValue("newworkorderitem"), RadMenuItem).Visible = AyaBizUtils.Right(RootObjectTypes.ScheduleMarker) > AyaBizUtils.AccessLevels.Limited
        ' Both create items require an access level strictly above Limited, so Limited access
        ' hides them.
        CType(tbMain.Items.FindItemByValue("newworkorder"), RadMenuItem).Visible = AyaBizUtils.Right(RootObjectTypes.WorkOrder) > AyaBizUtils.AccessLevels.Limited

        'only download the user list once - first time in and never later on (if you hit refresh do not refill everything)
        If IsPostBack Then Exit Sub

        'refill data on first usage only
        FillCombo()

        'Set the selected user
        info.ActiveDayUtc = New Infragistics.WebUI.Shared.SmartDate(DBUtil.CurrentWorkingDateTime)

    End Sub

    Private Sub FillCombo()

        'Fill the user listing
        Dim ddl As DropDownList = CType(CType(tbMain.FindItemByValue("users"), RadMenuItem).FindControl("cbSchedUsers"), DropDownList)
        ' Clearing first keeps repeated fills from duplicating entries.
        ddl.Items.Clear()

        Dim dt As DataTable = Util.GetDataBiz("schedulableusers", Guid.Empty, True, Guid.Empty, Nothing, True)
        For Each dr As DataRow In dt.Rows
            ' Rows with an empty ID are skipped, so Guid.Empty cannot appear among the real users.
            If CType(dr(dbname.ID), Guid) <> Guid.Empty Then
                ddl.Items.Add(New ListItem(dr(dbname.Name).ToString, dr(dbname.ID).ToString))
            End If
        Next

        ' Appended last, this Guid.Empty entry is the show-all choice and is the only item
        ' carrying that value.
        ddl.Items.Add(New ListItem("RES_ShowAll", Guid.Empty.ToString))

        ' Schedulable users start on their own schedule; everyone else starts on the show-all
        ' entry.
        If Util.CurrentUser.IsScheduleable Then
            ays.ActiveUserID = Util.CurrentUserID
        Else
            ays.ActiveUserID = Guid.Empty
        End If

        ddl.SelectedValue = ays.ActiveUserID.ToString
    End Sub


    Protected Sub cbSchedUsers_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim ddl As DropDownList = CType(CType(tbMain.FindItemByValue("users"), RadMenuItem).FindControl("cbSchedUsers"), DropDownList)
        If ddl.SelectedValue <> "" Then
            ays.ActiveUserID = New Guid(ddl.SelectedValue)
        End If
    End Sub


    Protected Sub tbMain_ItemClick(ByVal sender As Object, ByVal e As Telerik.Web.UI.RadMenuEventArgs)
        ' Values with this prefix carry a type and ID once the prefix is removed. They open an
        ' edit window and return before any date work.
        If e.Item.Value.StartsWith("addschedulableuserid") Then
            Dim ids As TypeAndID = TypeAndID.Parse(e.Item.Value.Replace("addschedulableuserid", ""))
            Util.OpenEditWindow(Page, ids.RootObjectType, ids.ID)
            Exit Sub
        End If

        ' Falls back to the current working date when no day is active. Otherwise ActiveDayUtc is
        ' converted to local time.
        Dim dt As DateTime = DBUtil.CurrentWorkingDateTime
        If Not info.ActiveDayUtc.IsEmpty Then
            dt = info.ActiveDayUtc.Value.ToLocalTime
        End If
        ' Only the date is kept, and the time is set to noon: an active time of 23:40 becomes
        ' 12:00 on the same day.
        Dim dt2 As New DateTime(dt.Year, dt.Month, dt.Day, 12, 0, 0)


        Select Case e.Item.Value
            Case "newworkorderitem"
                Dim nsm As ScheduleMarker = ScheduleMarker.NewItem
                nsm.StartDate = dt2
                ' The new marker covers 12:00 to 12:30 and is tied to the active user only when
                ' that user is not the show-all entry.
                nsm.StopDate = dt2.AddMinutes(30)
                If ays.ActiveUserID <> Guid.Empty Then
                    nsm.SourceID = ays.ActiveUserID
                    nsm.ScheduleMarkerSourceType = ScheduleMarkerSourceTypes.User
                End If
                ' The marker itself is kept in session, and only its ID goes into the response
                ' script.
                Session(Constants.Session_NewItem) = nsm
                Response.Write("var arg = {}; arg.id='" & nsm.ID.ToString & "'; CloseAddNew(arg);")
            Case "newworkorder"
                Session(Constants.Session_Type) = RootObjectTypes.WorkOrder
                Dim qs As String = ""
                If ays.ActiveUserID <> Guid.Empty Then
                    ' The active user ID sits in the middle of the three PresetFields slots.
                    qs = "&PresetFields=0," & ays.ActiveUserID.ToString() & ",0"
                End If
                ' The month is written one lower than DateTime.Month, so March gives 2. Hour and
                ' minute are always 12 and 0 because dt2 is noon.
                qs &= "&PresetSTime=" & dt2.Year.ToString() & "," & (dt2.Month - 1).ToString() & "," & dt2.Day.ToString() & "," & dt2.Hour.ToString() & "," & dt2.Minute.ToString()
                Response.Write("var arg = {}; arg.id='" & qs & "'; CloseAddNew(arg);")
            Case "stickyupdate"
                Dim tb As TextBox = CType(CType(tbMain.Items.FindItemByValue("quickfindtext"), ControlItem).FindControl("tbAyaType"), TextBox)
                ' Each of the three quick-find cases opens a work order from the same text box;
                ' they differ only in work order type: Service here, PreventiveMaintenance and
                ' Quote below.
                Util.DirectOpenWO(Page, tb.Text, WorkorderTypes.Service)
            Case "stickystop"
                Dim tb As TextBox = CType(CType(tbMain.Items.FindItemByValue("quickfindtext"), ControlItem).FindControl("tbAyaType"), TextBox)
                Util.DirectOpenWO(Page, tb.Text, WorkorderTypes.PreventiveMaintenance)
            Case "scheduleridreplace"
                Dim tb As TextBox = CType(CType(tbMain.Items.FindItemByValue("quickfindtext"), ControlItem).FindControl("tbAyaType"), TextBox)
                Util.DirectOpenWO(Page, tb.Text, WorkorderTypes.Quote)
            Case "gowiki"
                ' Opens the wiki page tied to the global address ID.
                Util.OpenWikiPage(Page, New TypeAndID(RootObjectTypes.WikiPage, Address.GlobalAddressID))
        End Select
    End Sub


End Class
