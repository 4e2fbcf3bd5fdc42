Partial Public Class ScheduleMarkerEdit
    Inherits BaseEditPage
    Implements System.Web.SessionState.IRequiresSessionState
    Public mScheduleMarker As GARRATO.GarroNex.BLL.ScheduleMarker

#Region "Properties"

    ''' <summary>
    ''' Resolves the marker in a fixed order: this request's field, then the session copy, then a
    ''' one-time cache entry keyed by the query ID, and finally a load by ID or a new item.
    ''' </summary>
    Protected ReadOnly Property CurrentScheduleMarker() As GARRATO.GarroNex.BLL.ScheduleMarker
        Get
            If Not mScheduleMarker Is Nothing Then Return mScheduleMarker
            Dim strID As String = Request.QueryString(Util.ID_PARAM)
            Dim idToOpen As Guid = Guid.Empty
            If Not String.IsNullOrEmpty(strID) Then
                idToOpen = New Guid(strID)
            End If

            mScheduleMarker = CType(Session(Util.SESSION_SCHEDULEMARKER), GARRATO.GarroNex.BLL.ScheduleMarker)

            'Has another Modal been navigated to in the meantime?
            If Not mScheduleMarker Is Nothing AndAlso idToOpen <> Guid.Empty AndAlso mScheduleMarker.ID <> idToOpen Then
                ' The session copy is dropped only when the query names a different ID; with no ID
                ' in the query the session copy is always reused.
                mScheduleMarker = Nothing
            End If

            'Connect to cache if it exists
            If mScheduleMarker Is Nothing Then
                ' The cache key is the session constant plus the raw query ID text, so with no ID
                ' the key is the constant alone.
                mScheduleMarker = CType(Cache(Util.SESSION_SCHEDULEMARKER & strID), GARRATO.GarroNex.BLL.ScheduleMarker)
                If Not mScheduleMarker Is Nothing Then
                    Session(Util.SESSION_SCHEDULEMARKER) = mScheduleMarker
                    ' The cache entry is removed once moved into the session, so it is picked up
                    ' by one page load only.
                    Cache.Remove(Util.SESSION_SCHEDULEMARKER & strID)
                End If
            End If
            If mScheduleMarker Is Nothing Then
                Try
                    If idToOpen <> Guid.Empty Then
                        mScheduleMarker = GARRATO.GarroNex.BLL.ScheduleMarker.GetItem(idToOpen)
                    Else
                        mScheduleMarker = GARRATO.GarroNex.BLL.ScheduleMarker.NewItem()
                    End If
                    Session(Util.SESSION_SCHEDULEMARKER) = mScheduleMarker
                Catch ex As System.Security.SecurityException
                    ' On a security failure the field stays Nothing, so this property returns
                    ' Nothing.
                    CloseMe()
                End Try

            End If
            Return mScheduleMarker
        End Get
    End Property

#End Region

#Region "Page Events"
    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs)
        'SECURITY CHECK FIRST
        'This page requires a local user login with sufficient rights to schedule markers
        If Util.CurrentUser.IsClientOrHeadOfficeAccount OrElse GARRATO.GarroNex.BLL.AyaBizUtils.Right(Util.SCHEDULEMARKER_TOKEN) < 2 Then
            Util.Denied(Context)
        End If

        ' Postbacks are handled in Page_LoadComplete, after control events have run.
        If IsPostBack Then Return
        Util.Localize(Me.Page)

        'Set deletable flag on Master page
        Util.SetDeletable(Page, GARRATO.GarroNex.BLL.RootObjectTypes.ScheduleMarker)

        SetControlValues()

        ' Rights below 2 are denied above, 2 gives a read-only page, and 3 or more allows editing.
        If GARRATO.GarroNex.BLL.AyaBizUtils.Right(Util.SCHEDULEMARKER_TOKEN) < 3 Then
            Util.SetReadOnly(Me)
        End If
    End Sub
    Protected Sub Page_LoadComplete(ByVal sender As Object, ByVal e As System.EventArgs)
        If IsPostBack Then
            ' Form values are copied into the marker before the message is handled, except for
            ' delete, which discards the marker without writing the form into it.
            If Me.Master.AyMessage Is Nothing OrElse Me.Master.AyMessage.Message <> Util.DODELETE Then UpdateData()
            If Master.AyMessage IsNot Nothing Then CatchMessage()
            Util.Localize(Page)
            SetControlValues()
        End If
    End Sub

    Private Sub SetControlValues()
        Dim st As GARRATO.GarroNex.BLL.ScheduleMarker = CurrentScheduleMarker

        If st.FollowID <> Guid.Empty Then
            Me.Title = Util.LocaleText("ScheduleMarkerFromJob")
            btnOpenFollowObject.Visible = True
            btnOpenFollowObject.Text = GARRATO.GarroNex.BLL.NameFetcher.GetItem(New GARRATO.GarroNex.BLL.TypeAndID(mScheduleMarker.FollowType, mScheduleMarker.FollowID)).RecordName
        Else
            Me.Title = Util.LocaleText("ScheduleMarkerMain")
        End If

        ' The combo must be filled before LoadSourceToSelect can pick the current entry.
        LoadSourceCB()
        LoadSourceToSelect()
        edName.Text = st.Name
        dtStart.DbSelectedDate = st.StartDate
        dtStop.DbSelectedDate = st.StopDate

        edNotes.Text = st.Notes
        cp.SetPreselectedColor(Util.COLOR_PICKER_FALLBACK, st.ARGB)
        ckCompleted.Checked = st.Completed
    End Sub
    Private Sub UpdateData()
        Dim st As GARRATO.GarroNex.BLL.ScheduleMarker = CurrentScheduleMarker
        SaveSourceSelect(st)
        st.Name = edName.Text
        st.Notes = edNotes.Text

        st.StartDate = dtStart.DbSelectedDate
        st.StopDate = dtStop.DbSelectedDate

        st.ARGB = Util.ParseInt(cp.SelectedValue)

        st.Completed = ckCompleted.Checked
    End Sub


    Private Sub LoadSourceCB()

        Me.cbSource.Items.Clear()
        Dim dt As Data.DataTable = Nothing
        ' A marker that follows another record offers only user sources; global, group, resource
        ' and work item sources are listed only when FollowID is empty.
        If CurrentScheduleMarker.FollowID = Guid.Empty Then
            'Global
            AddSourceToComboBox(Util.LocaleText("ScheduleMarkerGlobalSource"), Util.BOZO_SCHEDULEMARKER_SOURCE_GLOBAL & "," & GARRATO.GarroNex.BLL.ScheduleMarker.ScheduleMarkerGlobalSourceID.ToString())

            'Groups
            If CurrentScheduleMarker.ScheduleMarkerSourceType = GARRATO.GarroNex.BLL.ScheduleMarkerSourceTypes.ScheduleableUserGroup Then
                dt = Util.GetDataBiz(Util.AYAOBJECT_GZGROUP, CurrentScheduleMarker.SourceID, True, Guid.Empty, Nothing, False)
            Else
                dt = Util.GetDataBiz(Util.AYAOBJECT_GZGROUP, Guid.Empty, True, Guid.Empty, Nothing, False)
            End If

            For Each dr As DataRow In dt.Rows

                ' Values are packed as "type,ID", and SaveSourceSelect splits on the comma, so the
                ' type tokens must never contain a comma.
                AddSourceToComboBox(Util.LocaleText("ScheduleMarkerSourceGroup") & Util.MULTISELECTDELIMITER & dr(Util.COL_NAME).ToString, Util.BOZO_SCHEDULEMARKER_SOURCE_GZGROUP & "," & dr(Util.COL_ID).ToString)
            Next
        End If
        ''''''''''''''''''''''''''''''''''''''''''''''''''''
        'users
        If CurrentScheduleMarker.ScheduleMarkerSourceType = GARRATO.GarroNex.BLL.ScheduleMarkerSourceTypes.User Then
            dt = Util.GetDataBiz(Util.AYAOBJECT_GZUSER, CurrentScheduleMarker.SourceID, True, Guid.Empty, Nothing, True)
        Else
            dt = Util.GetDataBiz(Util.AYAOBJECT_GZUSER, Guid.Empty, True, Guid.Empty, Nothing, True)
        End If

        For Each dr As DataRow In dt.Rows

            AddSourceToComboBox(Util.LocaleText("ScheduleMarkerSourceUser") & Util.MULTISELECTDELIMITER & dr(Util.COL_NAME).ToString, Util.BOZO_SCHEDULEMARKER_SOURCE_GZUSER & "," & dr(Util.COL_ID).ToString)
        Next

        If CurrentScheduleMarker.FollowID = Guid.Empty Then
            ''''''''''''''''''''''''''''''''''''''''''''''''''
            'resources 
            If CurrentScheduleMarker.ScheduleMarkerSourceType = GARRATO.GarroNex.BLL.ScheduleMarkerSourceTypes.DispatchZone Then
                dt = Util.GetDataBiz(Util.AYAOBJECT_GZRESOURCE, CurrentScheduleMarker.SourceID, True, Guid.Empty, Nothing, True)
            Else
                dt = Util.GetDataBiz(Util.AYAOBJECT_GZRESOURCE, Guid.Empty, True, Guid.Empty, Nothing, True)
            End If

            For Each dr As DataRow In dt.Rows

                AddSourceToComboBox(Util.LocaleText("ScheduleMarkerSourceResource") & Util.MULTISELECTDELIMITER & dr(Util.COL_NAME).ToString, Util.BOZO_SCHEDULEMARKER_SOURCE_GZRESOURCE & "," & dr(Util.COL_ID).ToString)
            Next

            ''''''''''''''''''''''''''''''''''''''''''''''''''
            'workorder items 
            If CurrentScheduleMarker.ScheduleMarkerSourceType = GARRATO.GarroNex.BLL.ScheduleMarkerSourceTypes.Regional Then
                dt = Util.GetDataBiz(Util.AYAOBJECT_JOBPART, CurrentScheduleMarker.SourceID, True, Guid.Empty, Nothing, False)
            Else
                dt = Util.GetDataBiz(Util.AYAOBJECT_JOBPART, Guid.Empty, True, Guid.Empty, Nothing, False)
            End If
            For Each dr As DataRow In dt.Rows

                AddSourceToComboBox(Util.LocaleText("ScheduleMarkerSourceWOItem") & Util.MULTISELECTDELIMITER & dr(Util.COL_NAME).ToString, Util.BOZO_SCHEDULEMARKER_SOURCE_JOBPART & "," & dr(Util.COL_ID).ToString)
            Next
        End If
    End Sub


    'Source select handlers
    Private Sub SaveSourceSelect(ByVal S As GARRATO.GarroNex.BLL.ScheduleMarker)
        'so it's packed something like this GZUSER,13912837641-1234-5687
        'so strip type from data coming in
        Dim idstring() As String = cbSource.SelectedValue.Split(","c)
        ' An item must be selected and its value must have the form "type,ID", or the split yields
        ' no second element.
        S.SourceID = New Guid(idstring(1))
        ' An unknown type prefix leaves the source type unchanged even though SourceID has already
        ' been replaced.
        Select Case idstring(0)
            Case Util.BOZO_SCHEDULEMARKER_SOURCE_GLOBAL
                S.ScheduleMarkerSourceType = GARRATO.GarroNex.BLL.ScheduleMarkerSourceTypes.Global
            Case Util.BOZO_SCHEDULEMARKER_SOURCE_GZRESOURCE
                S.ScheduleMarkerSourceType = GARRATO.GarroNex.BLL.ScheduleMarkerSourceTypes.DispatchZone
            Case Util.BOZO_SCHEDULEMARKER_SOURCE_GZGROUP
                S.ScheduleMarkerSourceType = GARRATO.GarroNex.BLL.ScheduleMarkerSourceTypes.ScheduleableUserGroup
            Case Util.BOZO_SCHEDULEMARKER_SOURCE_JOBPART
                S.ScheduleMarkerSourceType = GARRATO.GarroNex.BLL.ScheduleMarkerSourceTypes.Regional
            Case Util.BOZO_SCHEDULEMARKER_SOURCE_GZUSER
                S.ScheduleMarkerSourceType = GARRATO.GarroNex.BLL.ScheduleMarkerSourceTypes.User
        End Select
    End Sub
    Private Sub AddSourceToComboBox(ByVal displayText As String, ByVal dataValueField As String)
        ' Any entry whose value contains the empty Guid text is dropped, whatever its source type.
        If dataValueField.IndexOf(Guid.Empty.ToString) = -1 Then
            Me.cbSource.Items.Add(New Telerik.Web.UI.RadComboBoxItem(displayText, dataValueField))
        End If
    End Sub
    Private Sub LoadSourceToSelect()
        'Match type and ID and select proper source
        Dim sourcePrefix As String = ""
        Select Case CurrentScheduleMarker.ScheduleMarkerSourceType
            Case GARRATO.GarroNex.BLL.ScheduleMarkerSourceTypes.Global
                sourcePrefix = Util.BOZO_SCHEDULEMARKER_SOURCE_GLOBAL & ","
            Case GARRATO.GarroNex.BLL.ScheduleMarkerSourceTypes.DispatchZone
                sourcePrefix = Util.BOZO_SCHEDULEMARKER_SOURCE_GZRESOURCE & ","
            Case GARRATO.GarroNex.BLL.ScheduleMarkerSourceTypes.ScheduleableUserGroup
                sourcePrefix = Util.BOZO_SCHEDULEMARKER_SOURCE_GZGROUP & ","
            Case GARRATO.GarroNex.BLL.ScheduleMarkerSourceTypes.Regional
                sourcePrefix = Util.BOZO_SCHEDULEMARKER_SOURCE_JOBPART & ","
            Case GARRATO.GarroNex.BLL.ScheduleMarkerSourceTypes.User
                sourcePrefix = Util.BOZO_SCHEDULEMARKER_SOURCE_GZUSER & ","
        End Select
        'we instantiate a temp here because we cannot use indexof with the combobox items for some reason
        'Code fails to get index with items inside collection??? workaround below
        Dim Temp As New Telerik.Web.UI.RadComboBoxItem("ScheduleMarkerSourceUser", sourcePrefix & CurrentScheduleMarker.SourceID.ToString)
        'workaround:
        'iterate the items looking for a match
        For Each item As Telerik.Web.UI.RadComboBoxItem In cbSource.Items
            ' With no matching value the combo's selection is left as it was.
            If item.Value = Temp.Value Then
                Me.cbSource.SelectedIndex = item.Index
                Exit For
            End If
        Next
    End Sub

    Private Sub CatchMessage()
        ' Only tool bar clicks from the master page are acted on; all other message types are
        ' ignored.
        Select Case Master.AyMessage.MessageType
            Case AYMessageType.ToolBarClick  'A tool bar click is coming from master page
            Case Else
                Return
        End Select
        Select Case Master.AyMessage.Message

            Case Util.DODELETE
                GARRATO.GarroNex.BLL.ScheduleMarker.DeleteItem(CurrentScheduleMarker.ID)
                DoDelete()
            Case Util.DOSAVE
                DoSave()
            Case Util.DOCLOSE
                ' Close happens only after a successful save; with broken rules the page stays
                ' open showing the errors.
                If DoSave() Then DoDelete()
            Case Util.DOREFRESH
                DoDelete()
            Case Util.DONEW
                If DoSave() Then
                    ' The session copy and field are cleared first, because a load with no ID
                    ' would otherwise reuse the saved marker instead of creating a new one.
                    Session.Remove(Util.SESSION_SCHEDULEMARKER)
                    mScheduleMarker = Nothing
                    Response.Redirect("~/schedulemarkeredit.aspx")
                End If
            Case Util.DOHISTORY
                Util.PopupAlert(Page, Util.RecordHistoryText(CurrentScheduleMarker.Creator, CurrentScheduleMarker.Modifier, CurrentScheduleMarker.Created, CurrentScheduleMarker.Modified))
        End Select
    End Sub

    Private Function DoSave() As Boolean
        ' A marker with no changes counts as saved, so close and new go ahead without a save.
        If Not CurrentScheduleMarker.IsDirty Then Return True
        If CurrentScheduleMarker.IsSavable Then
            ' CSLA Save returns a new instance, so both the field and the session must point to
            ' it, or later edits would go to the old object.
            mScheduleMarker = CType(mScheduleMarker.Save(), GARRATO.GarroNex.BLL.ScheduleMarker)
            Session(Util.SESSION_SCHEDULEMARKER) = mScheduleMarker
            Master.SetErrors("")
            Return True
        Else
            ' The marker stays in the session unsaved, so the user can correct it and retry.
            Master.SetErrors(mScheduleMarker.BrokenRulesText)
            Return False
        End If
    End Function

    ''' <summary>
    ''' This does not delete the record; it only clears the session copy and closes the page.
    ''' </summary>
    Private Sub DoDelete()
        Session.Remove(Util.SESSION_SCHEDULEMARKER)
        CloseMe()
    End Sub

#End Region

    Protected Sub btnOpenFollowObject_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Util.OpenEditWindow(Me, CurrentScheduleMarker.FollowType, CurrentScheduleMarker.FollowID)
    End Sub

End Class
