Public Class LoanItemEdit
Inherits BaseEditPage
#Region "Properties and page locals"
    Public mLoanItem As GARRATO.GarroNex.BLL.LoanItem
    Private _showCustomFields As Boolean


    Protected ReadOnly Property CurrentLoanItem() As GARRATO.GarroNex.BLL.LoanItem
        Get
            If mLoanItem Is Nothing Then
                Dim StrId As String = Request.QueryString("loanitemid")
                Dim Id As Guid = Guid.Empty
                If Not String.IsNullOrEmpty(StrId) Then
                    Guid.TryParse(StrId, Id)
                End If
                ' The session slot holds one loan item per session, whatever the id on the URL. A
                ' URL with no id reuses the cached object.
                mLoanItem = Session("LoanItemEdit-mLoanItem")
                If Not (mLoanItem Is Nothing) Then
                    ' A cached object for a different id is discarded and the URL's record is
                    ' loaded instead.
                    If (Id <> Guid.Empty) AndAlso (mLoanItem.ID <> Id) Then
                        'We have an ID on the URL and a cached copy of something but they aren't the same!  (should be impossible)
                        GoTo FreshLoad
                    End If
                    Return mLoanItem
                End If
FreshLoad:
                Try
                    If Id <> Guid.Empty Then
                        mLoanItem = GARRATO.GarroNex.BLL.LoanItem.GetItem(Id)
                    Else
                        mLoanItem = GARRATO.GarroNex.BLL.LoanItem.NewItem()
                    End If
                    Session("LoanItemEdit-mLoanItem") = mLoanItem
                Catch ex As Security.SecurityException
                    CloseMe()
                End Try
            End If
            Return mLoanItem
        End Get
    End Property

#End Region

#Region "Page events"
    Protected Sub Page_Init()
        'Access check
        If Util.CurrentUser.IsClientOrHeadOfficeAccount OrElse GARRATO.GarroNex.BLL.AyaBizUtils.Right(GARRATO.GarroNex.BLL.RootObjectTypes.LoanItem) < 2 Then Util.Denied(Context)
        '----------------
        _showCustomFields = Util.ShowCustomFields("LoanItem", Nothing, Me.CustomFields, Me.phCustom, False, Me.rc1.ID, Me.rt1.ID)
    End Sub

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        If Not IsPostBack Then
            If IsAjaxCallback Then Return
            ' On a fresh, non-callback open, the cached object is dropped so the record is reread
            ' rather than showing leftovers from an earlier visit. Ajax callbacks return first so
            ' they keep it.
            Session.Remove("LoanItemEdit-mLoanItem")
            'Hide calendar if custom dates not defined
            If _showCustomFields = False Then
                Me.rc1.Visible = False
                Me.divC1.Attributes.Add("class", "LayoutColumn")
                Me.divC2.Attributes.Add("class", "LayoutColumn")
            Else
                Me.rc1.Visible = True
                Me.divC1.Attributes.Add("class", "LayoutColumnHalfPageWide")
                Me.divC2.Attributes.Add("class", "LayoutColumnHalfPageWide")
            End If
            'Access check
            If GARRATO.GarroNex.BLL.AyaBizUtils.Right(GARRATO.GarroNex.BLL.RootObjectTypes.LoanItem) < 3 Then Util.SetReadOnly(Me)
        End If
    End Sub
    Protected Sub Page_LoadComplete(ByVal sender As Object, ByVal e As System.EventArgs)
        If IsPostBack AndAlso Not IsAjaxCallback Then
            ' Posted edits are copied into the object before LoadData rewrites the controls.
            ' Without this order, every postback would overwrite the user's input with stored
            ' values. Only rights above 2 save, matching the read-only view set below 3.
            If GARRATO.GarroNex.BLL.AyaBizUtils.Right(GARRATO.GarroNex.BLL.RootObjectTypes.LoanItem) > 2 Then SaveToObject()
        End If
        If Not IsAjaxCallback Then
            Util.Localize(Page)
            LoadData()
            Page.Title = Util.LocaleText("LoanItem") & " - " & CurrentLoanItem.Name & " " & CurrentLoanItem.Serial
            'ad menu to select to edit info stored in wiki
            If CurrentLoanItem.CanWiki Then Util.WikiPageInsertMenuItem(Me.Master.Menu, GARRATO.GarroNex.BLL.RootObjectTypes.LoanItem, CurrentLoanItem.ID)
        End If
        If (Master.AyMessage IsNot Nothing) Then
            ' Toolbar messages run after SaveToObject, so Save and Refresh act on what the user
            ' just typed.
            ProcessMessage()
        End If
    End Sub
#End Region

#Region "Data"
    Private Sub LoadData()
        Dim oLoanItem As GARRATO.GarroNex.BLL.LoanItem = CurrentLoanItem
        Util.ComboPopulateAndInitializeBizList(cbRegion, "Region", oLoanItem.RegionID, True) '(required flag doesn't matter as readonly on pick list combo state)
        edName.Text = oLoanItem.Name
        edSerial.Text = oLoanItem.Serial
        edNotes.Text = oLoanItem.Notes
        ckActive.Checked = oLoanItem.Active
        edRateHour.Text = oLoanItem.RateHour.ToString(GARRATO.GarroNex.BLL.Consts.DecimalDisplayFormat)
        edRateHalfDay.Text = oLoanItem.RateHalfDay.ToString(GARRATO.GarroNex.BLL.Consts.DecimalDisplayFormat)
        edRateDay.Text = oLoanItem.RateDay.ToString(GARRATO.GarroNex.BLL.Consts.DecimalDisplayFormat)
        edRateWeek.Text = oLoanItem.RateWeek.ToString(GARRATO.GarroNex.BLL.Consts.DecimalDisplayFormat)
        edRateMonth.Text = oLoanItem.RateMonth.ToString(GARRATO.GarroNex.BLL.Consts.DecimalDisplayFormat)
        edRateYear.Text = oLoanItem.RateYear.ToString(GARRATO.GarroNex.BLL.Consts.DecimalDisplayFormat)


        Util.ShowCustomFields("LoanItem", oLoanItem, Me.CustomFields, Me.phCustom, False, Me.rc1.ID, Me.rt1.ID)

        'Access check
        If GARRATO.GarroNex.BLL.AyaBizUtils.Right("Object.Report") < 2 Then
            ' Without report rights, the first menu item (the report list) is hidden.
            Me.Master.Menu.Items(0).Visible = False
        Else
            Util.ReportFillList(Me.Master.Menu.Items(0), GARRATO.GarroNex.BLL.LoanItemList.ReportKey, "")
        End If
        '---------------------
    End Sub

    Private Sub SaveToObject()
        Dim oLoanItem As GARRATO.GarroNex.BLL.LoanItem = CurrentLoanItem
        oLoanItem.RegionID = Util.ComboValue(cbRegion)
        oLoanItem.Name = edName.Text
        oLoanItem.Serial = edSerial.Text
        oLoanItem.Notes = edNotes.Text
        oLoanItem.Active = ckActive.Checked
        oLoanItem.RateHour = Util.ParseDecimal(edRateHour.Text)
        oLoanItem.RateHalfDay = Util.ParseDecimal(edRateHalfDay.Text)
        oLoanItem.RateDay = Util.ParseDecimal(edRateDay.Text)
        oLoanItem.RateWeek = Util.ParseDecimal(edRateWeek.Text)
        oLoanItem.RateMonth = Util.ParseDecimal(edRateMonth.Text)
        oLoanItem.RateYear = Util.ParseDecimal(edRateYear.Text)
        Util.GetCustomFields("LoanItem", oLoanItem, Me.phCustom)

    End Sub
#End Region

#Region "Message handling"
    Private Sub ProcessMessage()
        Select Case Master.AyMessage.MessageType
            Case AYMessageType.ToolBarClick
                Select Case Master.AyMessage.Message
                    Case GARRATO.GarroNex.BLL.AyaBizUtils.CommonIcon.Close
                        CloseForm()
                    Case "New"
                        IsItemSaved()
                    Case "Save"
                        If IsItemSaved() = True Then
                            CloseForm()
                        End If
                    Case GARRATO.GarroNex.BLL.AyaBizUtils.CommonIcon.Delete
                        Try
                            GARRATO.GarroNex.BLL.LoanItem.DeleteItem(CurrentLoanItem.ID)
                        Catch ex As Exception
                            Master.SetErrors(Util.ReportSQLError(ex))
                            ' On a failed delete the form stays open to show the error.
                            Return
                        End Try
                        CloseForm()
                    Case GARRATO.GarroNex.BLL.AyaBizUtils.CommonIcon.Refresh
                        ' Reload only after a successful save, so invalid edits stay on screen
                        ' with their errors.
                        If IsItemSaved() = True Then
                            'Get new instance of object and reload the fields
                            Dim RefreshId As Guid = CurrentLoanItem.ID
                            Session.Remove("LoanItemEdit-mLoanItem")
                            mLoanItem = Nothing
                            Response.Redirect("LoanItemEdit.aspx?loanitemid=" & RefreshId.ToString())
                        End If
                    Case GARRATO.GarroNex.BLL.AyaBizUtils.CommonIcon.Audit
                        Util.PopupAlert(Page, Util.RecordHistoryText(CurrentLoanItem.Creator, CurrentLoanItem.Modifier, CurrentLoanItem.Created, CurrentLoanItem.Modified), " ")
                End Select
            Case AYMessageType.Print 'Must have either a print or send message type in order to print or send documents for this object from reports list on this page.
                ' The message is expected to hold at least two comma-separated parts, with the
                ' output verb second.
                Dim s As String() = Master.AyMessage.Message.Split(","c) 'SendOnly or verb from standard bitmapmenu SendMenuInteractiveWord, SendMenuInteractivePDF, etc.
                If (s(0) <> "SendOnly") Then 'If the verb is SendOnly the user has changed the destination to Email so avoid opening the document after save occurs
                    Util.Report(Page, s(1), GARRATO.GarroNex.BLL.LoanItemList.ReportKey, GARRATO.GarroNex.BLL.LoanItemList.GetListForSingleItem(CurrentLoanItem.ID))
                End If
        End Select
    End Sub

    Private Function IsItemSaved() As Boolean
        ' An unchanged record counts as saved, and nothing is written.
        If Not CurrentLoanItem.IsDirty Then Return True
        If CurrentLoanItem.IsSavable Then
            ' Save returns a new instance, so both the field and the session copy must be replaced
            ' or later edits go to a stale object.
            mLoanItem = CType(mLoanItem.Save(), GARRATO.GarroNex.BLL.LoanItem)
            Session("LoanItemEdit-mLoanItem") = mLoanItem
            Master.SetErrors("")
            Return True
        Else
            'Inform user of invalid fields
            Master.SetErrors(mLoanItem.BrokenRulesText)
            Return False 'leave new record dialog and current data open so the user can fix invalid fields
        End If
    End Function

    Private Sub CloseForm()
        'will abandon any old object so no need to dispose of it
        Session.Remove("LoanItemEdit-mLoanItem")
        CloseMe()
    End Sub
#End Region

End Class
