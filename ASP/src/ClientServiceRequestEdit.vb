Imports GARRATO.GarroNex.BLL

''' <summary>
''' Client portal page of one service request: a client (or head office) account enters or edits a
''' request (title, reference, requested by, unit, details, priority); staff see it read only.
''' Query string: id (existing request) or newClienrtid (new request for that client).
''' </summary>
Public Class ClientServiceRequestEdit
    Inherits BaseThemePage

    Protected WithEvents RadMenuItem8 As Telerik.Web.UI.RadMenuItem
    Protected WithEvents RadMenuItem9 As Telerik.Web.UI.RadMenuItem
    Protected WithEvents RadMenuItem5 As Telerik.Web.UI.RadMenuItem
    Protected WithEvents RadMenuItem10 As Telerik.Web.UI.RadMenuItem
    Protected WithEvents RadMenuItem1 As Telerik.Web.UI.RadMenuItem
    Protected WithEvents RadMenuItem2 As Telerik.Web.UI.RadMenuItem
    Protected WithEvents RadMenuItem3 As Telerik.Web.UI.RadMenuItem
    Protected WithEvents RadMenu1 As Telerik.Web.UI.RadMenu
    Protected WithEvents phErrors As PlaceHolder
    Protected WithEvents divError As HtmlGenericControl
    Protected WithEvents lblClient As Label
    Protected WithEvents lblCreated As Label
    Protected WithEvents lblStatus As Label
    Protected WithEvents litCSRInfoText As Literal
    Protected WithEvents Label2 As Label
    Protected WithEvents edTitle As TextBox
    Protected WithEvents Label1 As Label
    Protected WithEvents edRef As TextBox
    Protected WithEvents Label4 As Label
    Protected WithEvents edRequestedBy As TextBox
    Protected WithEvents Label3 As Label
    Protected WithEvents cbUnit As Telerik.Web.UI.RadComboBox
    Protected WithEvents Label6 As Label
    Protected WithEvents edDetails As TextBox
    Protected WithEvents rbPriorities As RadioButtonList
    Protected WithEvents form1 As HtmlForm
    Protected WithEvents pnlclfoot As Panel
    Protected WithEvents pnlclhead As Panel
    Protected WithEvents rsm As Telerik.Web.UI.RadScriptManager

    ''' <summary>
    ''' Prefix of the session key that holds the request being edited. The rest of the key is the id
    ''' query value or, for a new request, "new" followed by the newClienrtid value, so each request
    ''' and each new-request client gets its own slot.
    ''' </summary>
    Private Const SK_CSR As String = "ClientServiceRequestEdit."
    ''' <summary>
    ''' Cached for the rest of the HTTP request once CurrentRequest has resolved it; Save replaces
    ''' it with the object returned by saving.
    ''' </summary>
    Private mRequest As ClientServiceRequest

    Private ReadOnly Property CurrentRequest() As ClientServiceRequest
        Get
            If mRequest IsNot Nothing Then Return mRequest
            Dim id As String = Request.QueryString(Util.ID_PARAM)
            Dim newClient As String = Request.QueryString("newClienrtid")
            Dim key As String = SK_CSR & If(id, "new" & newClient)
            mRequest = TryCast(Session(key), ClientServiceRequest)
            ' A first (non-postback) visit always reloads from the store or makes a fresh request,
            ' replacing any session copy. Postbacks reuse the session copy and reload only when
            ' the session no longer has it.
            If mRequest Is Nothing OrElse Not IsPostBack Then
                ' The chosen query value must be a Guid string, or the New Guid call below throws.
                If Not String.IsNullOrEmpty(id) Then
                    mRequest = ClientServiceRequest.GetItem(New Guid(id))
                Else
                    mRequest = ClientServiceRequest.NewItem(New Guid(newClient))
                End If
                Session(key) = mRequest
            End If
            Return mRequest
        End Get
    End Property

    Private ReadOnly Property CanEdit() As Boolean
        Get
            ' Both conditions are needed: a staff user sees even an editable request read only,
            ' and a client account cannot change a request that is not editable.
            Return Util.CurrentUser.IsClientOrHeadOfficeAccount AndAlso CurrentRequest.IsEditable
        End Get
    End Property

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        ' Checked on every load before anything else; a right value below 2 hands the request to
        ' Util.Denied.
        If AyaBizUtils.Right("Object.ClientServiceRequest") < 2 Then Util.Denied(Context)
        Util.Localize(Me.Page)
        ' Fields are filled only on the first visit; on postbacks the controls keep the posted
        ' values, which ReadFields copies back into the request.
        If Not IsPostBack Then ShowRequest()
        ' Runs on postbacks too, so the form stays read only after each round trip.
        If Not CanEdit Then Util.SetReadOnly(form1)
    End Sub

    Private Sub ShowRequest()
        Dim r As ClientServiceRequest = CurrentRequest
        Title = Util.LocaleText("O.ClientServiceRequest")
        lblClient.Text = NameFetcher.GetName(RootObjectTypes.Client, r.ClientID)
        lblCreated.Text = r.Created
        lblStatus.Text = Util.LocaleText("ClientServiceRequestStatus." & r.Status.ToString())
        If Util.IntegrationData.HasCSRInfoText Then litCSRInfoText.Text = Util.StringWebify(Util.IntegrationData.CSRInfoText)
        edTitle.Text = r.Title
        edRef.Text = r.ClientRef
        edRequestedBy.Text = r.RequestedBy
        edDetails.Text = r.Details
        cbUnit.Items.Clear()
        For Each kv As KeyValuePair(Of Guid, String) In PickListFactory.GetList("", "clientunits:" & r.ClientID.ToString(), True, True, False)
            ' The entry keyed by Guid.Empty gets blank text, so that choice shows as empty; each
            ' value is the Guid string, which ComboValue reads back in ReadFields.
            cbUnit.Items.Add(New Telerik.Web.UI.RadComboBoxItem(If(kv.Key = Guid.Empty, "", kv.Value), kv.Key.ToString()))
        Next
        cbUnit.SelectedValue = r.UnitID.ToString()
        rbPriorities.Items.Clear()
        For Each p As ClientServiceRequestPriority In [Enum].GetValues(GetType(ClientServiceRequestPriority))
            ' Each priority's value is its integer as a string, so selecting
            ' CInt(r.Priority).ToString() picks the matching entry, and ReadFields parses it back
            ' to the enum.
            rbPriorities.Items.Add(New ListItem(ClientServiceRequest.PriorityLocalized(p), CInt(p).ToString()))
        Next
        rbPriorities.SelectedValue = CInt(r.Priority).ToString()
        SetErrors("")
    End Sub

    Private Sub ReadFields()
        Dim r As ClientServiceRequest = CurrentRequest
        r.Title = edTitle.Text
        r.ClientRef = edRef.Text
        r.RequestedBy = edRequestedBy.Text
        r.Details = Util.ParseMultiLineText(edDetails.Text)
        r.UnitID = Util.ComboValue(cbUnit)
        ' With no radio button chosen, the request keeps its current priority.
        If Not String.IsNullOrEmpty(rbPriorities.SelectedValue) Then r.Priority = CType(Integer.Parse(rbPriorities.SelectedValue), ClientServiceRequestPriority)
    End Sub

    Private Sub SetErrors(ByVal errors As String)
        phErrors.Controls.Clear()
        divError.Visible = Not String.IsNullOrEmpty(errors)
        ' The broken-rule text is localized before it is made HTML-ready; an empty string hides
        ' the box instead.
        If divError.Visible Then phErrors.Controls.Add(New LiteralControl(Util.StringWebify(Util.BrokenRuleCollectionLocalizer(errors))))
    End Sub

    Private Function Save() As Boolean
        ' Returning True for a read-only viewer lets the save and close commands still redirect
        ' without writing anything.
        If Not CanEdit Then Return True
        ReadFields()
        ' Invalid data stops before any store call and leaves the request in the session so the
        ' user can correct it.
        If Not CurrentRequest.IsValid Then
            SetErrors(CurrentRequest.BrokenRulesText)
            Return False
        End If
        Try
            ' Keeping the returned object means CurrentRequest.ID in the save redirect is the
            ' saved request's id, which gives a new request its id query value.
            mRequest = CType(CurrentRequest.Save(), ClientServiceRequest)
        Catch ex As Exception
            SetErrors(Util.ReportSQLError(ex))
            Return False
        End Try
        ' Built the same way as the key in CurrentRequest, so the saved request's session copy is
        ' dropped and the redirect loads it fresh.
        Session.Remove(SK_CSR & If(Request.QueryString(Util.ID_PARAM), "new" & Request.QueryString("newClienrtid")))
        Return True
    End Function

    Protected Sub RadMenu1_ItemClick(ByVal sender As Object, ByVal e As Telerik.Web.UI.RadMenuEventArgs)
        Select Case e.Item.Value
            Case Util.DOSAVE
                If Save() Then Response.Redirect("clientservicerequestedit.aspx?id=" & CurrentRequest.ID.ToString())
            Case Util.DOCLOSE
                If Save() Then Response.Redirect("clientservicerequests.aspx")
            Case Util.DODELETE
                ' Delete applies only to a stored request the user may edit; otherwise the command
                ' just returns to the list.
                If CanEdit AndAlso Not CurrentRequest.IsNew Then ClientServiceRequest.DeleteItem(CurrentRequest.ID)
                Response.Redirect("clientservicerequests.aspx")
        End Select
    End Sub

End Class
