Imports Telerik.Web.UI
Imports GARRATO.GarroNex.BLL
Imports System.Data.SqlClient

Partial Public Class FollowUpSelector
    Inherits BaseThemePage

    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Users with FollowUp right below 2 are denied, and below 3 the New button is hidden, so
        ' level 2 can only open existing follow-ups.
        If AyaBizUtils.Right(Rights.FollowUp) < 2 Then Util.Denied(Context)

        If Not IsPostBack Then Me.FillCombo()

        If AyaBizUtils.Right(Rights.FollowUp) < 3 Then
            btnNew.Visible = False
        End If

    End Sub

    Private Sub FillCombo()

        cbScheduleMarkerID.Items.Clear()

        Dim l As FollowUpPickList = FollowUpPickList.GetList(New Guid(Request.QueryString(WebConstants.QSParam.ID).ToString))
        For Each pli As FollowUpPickList.FollowUpPickListInfo In l
            cbScheduleMarkerID.Items.Add(New RadComboBoxItem(pli.Name, pli.ID.ToString))
        Next
        cbScheduleMarkerID.SelectedIndex = 0
    End Sub

    Protected Sub btnOK_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs)
        Dim akey As Guid = Util.ComboValue(cbScheduleMarkerID)
        ' Guid.Empty means nothing is selected, so no edit window opens.
        If akey <> Guid.Empty Then
            Util.OpenEditWindow(Me, RootObjectTypes.ScheduleMarker, akey)
        End If
    End Sub

    Protected Sub btnNew_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs)
        Dim obj As ScheduleMarker = ScheduleMarker.NewItem

        obj.FollowID = New Guid(Request.QueryString(WebConstants.QSParam.ID).ToString)
        obj.FollowType = CType(Integer.Parse(Request.QueryString(WebConstants.QSParam.Type).ToString), RootObjectTypes)
        obj.ScheduleMarkerSourceType = ScheduleMarkerSourceTypes.User
        obj.SourceID = Util.CurrentUserID
        obj.StartDate = DBUtil.CurrentWorkingDateTime
        ' A new follow-up starts at the current working time and lasts one hour.
        obj.StopDate = DBUtil.CurrentWorkingDateTime.AddHours(1)

        ' The new marker is not saved here. The marker page gets it from the cache under its ID, and
        ' the entry expires two minutes after its last access.
        Cache.Insert(Util.SESSION_SCHEDULEMARKER & obj.ID.ToString, obj, Nothing, System.Web.Caching.Cache.NoAbsoluteExpiration, TimeSpan.FromMinutes(2))

        ' Passing True ends this response, so nothing after the redirect runs.
        Response.Redirect("~/schedulemarkeredit.aspx?" & WebConstants.QSParam.Action & "=" & WebConstants.QSAction.Edit & "&" & WebConstants.QSParam.ID & "=" & obj.ID.ToString, True)

    End Sub

End Class
