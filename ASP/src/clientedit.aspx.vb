#Region " Imports "

Imports GARRATO
Imports GARRATO.GarroNex
Imports GARRATO.GarroNex.BLL
Imports Telerik.Web.UI
Imports System.Web.UI

#End Region

Partial Class ClientEdit
    Inherits BaseEditPage

#Region " Privates "

    Public mClient As BLL.Client
    Private mShowCustomFields As Boolean

#End Region

#Region " Properties "

    ''' <summary>
    ''' Load a specific Client information object or create a new one
    ''' and hold it in mClient for reference throughout
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Protected ReadOnly Property CurrentClient() As BLL.Client
        Get
            If Not (mClient Is Nothing) Then
                Return mClient
            End If

            'Get the ID if any from the query string
            Dim strIncomingID As String = Request.QueryString(ApplicationAssumptions.QueryStringClientID)
            Dim incomingID As Guid = Guid.Empty
            If Not String.IsNullOrEmpty(strIncomingID) Then
                ' A malformed id is treated the same as no id.
                Guid.TryParse(strIncomingID, incomingID)
            End If
            mClient = CType(Session(SK_Client), BLL.Client)
            If Not (mClient Is Nothing) Then
                ' A request without an id reuses whatever client is in session. Only a different
                ' non-empty id replaces it.
                If (incomingID <> Guid.Empty AndAlso mClient.ID <> incomingID) Then
                    'Different client requested so load it below
                Else
                    'Same client maybe with changes so return that
                    Return mClient
                End If
            End If

            'Not in session, either load or create 
            Try
                ' An empty id means a new record; any other id loads that client from the data
                ' store.
                If incomingID <> Guid.Empty Then
                    'Existing Object
                    mClient = BLL.Client.GetItem(incomingID)
                Else
                    'New object
                    mClient = BLL.Client.NewItem
                End If
                Session.Item(SK_Client) = mClient
            Catch ex As System.Security.SecurityException
                ' A SecurityException closes the page instead of propagating, and the session
                ' entry is left as it was.
                CloseMe()
            End Try

            Return mClient

        End Get
    End Property

#End Region

#Region " Standard page methods "


    ''' <summary>
    ''' Check security restrictions and deny access
    ''' if user doesn't have access
    ''' </summary>
    ''' <remarks></remarks>
    Protected Sub Page_Init()
        If Util.CurrentUser.IsClientOrHeadOfficeAccount OrElse GarroNex.BLL.AyaBizUtils.Right(GarroNex.BLL.RootObjectTypes.Client) < GarroNex.BLL.AyaBizUtils.AccessLevels.Read Then
            Util.Denied(Context)
        End If
        ' Built in Init on postbacks so any controls it adds to phCustom exist before posted
        ' values are loaded into them.
        If Not Me.IsCallback AndAlso (Me.IsPostBack) Then
            mShowCustomFields = Util.ShowCustomFields(BizObject.Client, Nothing, Me.CustomFields, Me.phCustom, False, rc1.ID, rt1.ID)
        End If
    End Sub

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)

        ' Dropping the session copy must happen before CurrentClient is first read, or a dirty
        ' object from an earlier visit would be shown instead of a fresh load.
        If Not Me.IsPostBack AndAlso Not Me.IsAjaxCallback Then
            'Make sure stale session dirty object is removed
            Session.Remove(SK_Client)

            ' On a first request Page_Init builds no custom fields (LoadUI does), so only ask
            ' whether any is visible.
            mShowCustomFields = Util.ShowCustomFields(BizObject.Client)
            If Not mShowCustomFields Then
                divC1.Attributes.Add(Constants.Style, StyleV3)
                divC2.Attributes.Add(Constants.Style, StyleV3)
            Else
                divC1.Attributes.Add(Constants.Style, StyleV2)
                divC2.Attributes.Add(Constants.Style, StyleV2)
            End If

            'Create menu items
            Dim mnuNew As New RadMenuItem
            mnuNew.ToolTip = Util.LocaleText("wbimenId3057")
            mnuNew.ImageUrl = "~/Images/addUser.png"
            ' This is the first read of CurrentClient on a fresh request; it loads or creates the
            ' client and stores it in session.
            mnuNew.NavigateUrl = "/Modules/Service/clientedit.aspx?client=" & Me.CurrentClient.ID.ToString & "&Tab=3"
            mnuNew.Target = AppTarget
            Master.Menu.Items.Add(mnuNew)

            'Menu item: Add WO

            Dim itmWO As New RadMenuItem
            itmWO.ToolTip = Util.LocaleText("wbimenId846")
            itmWO.ImageUrl = "~/Images/addBlue.png"
            itmWO.NavigateUrl = "/Modules/Service/workorderedit.aspx?cid=" & Me.CurrentClient.ID.ToString
            itmWO.Target = AppTarget
            Master.Menu.Items.Add(itmWO)

            If Me.CurrentClient.CanWiki Then
                Util.WikiPageInsertMenuItem(Master.Menu, RootObjectTypes.Client, Me.CurrentClient.ID)
            End If


            ' Read-only is applied only on the first request. On postbacks the rights check in
            ' Page_LoadComplete stops edits from being written back.
            If GarroNex.BLL.AyaBizUtils.Right(GarroNex.BLL.RootObjectTypes.Client) < GarroNex.BLL.AyaBizUtils.AccessLevels.Modify Then
                Util.SetReadOnly(Me)
            End If
        End If


    End Sub


    Protected Sub Page_LoadComplete(ByVal sender As Object, ByVal e As System.EventArgs)


        ' UnloadUI runs before LoadUI and HandleAyMessage, so posted edits reach the object before
        ' the page redraws from it and before Save reads it.
        If IsPostBack AndAlso Not Me.IsAjaxCallback Then
            If GarroNex.BLL.AyaBizUtils.Right(GarroNex.BLL.RootObjectTypes.Client) >= BLL.AyaBizUtils.AccessLevels.Modify Then
                UnloadUI()   'unload page values into object
            End If
        End If

        If Not (Me.IsAjaxCallback) Then
            'Localize page
            Util.Localize(Me.Page)

            'Load page values from object
            LoadUI()

        End If

        'Handle any toolbar button pushes, these come through as AyMessages
        If Not (Master.AyMessage Is Nothing) Then
            HandleAyMessage()
        End If

    End Sub


    ''' <summary>
    ''' UI is loaded from data source here
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub LoadUI()
        With CurrentClient
            ' mClient is already set by the CurrentClient call on the With line.
            ckActive.Checked = mClient.Active
            edName.Text = .Name

            'Set the window/tab name to the Client Name
            If String.IsNullOrEmpty(.Name) Then
                Me.Title = Util.LocaleText("wbimenId2637") 'new client
            Else
                Me.Title = .Name
            End If

            hlWebAddress.NavigateUrl = Util.StringToHTTP(.WebAddress)
            hlWebAddress.Text = Util.LocaleText("clientedit_WebAddress")
            edWebAddress.Text = .WebAddress

            ckBillHeadOffice.Checked = .BillHeadOffice
            dtContractExpires.DbSelectedDate = .ContractExpires
            ckUsesBanking.Checked = .UsesBanking
            ckSendNotification.Checked = .SendNotifications

            hlUsesBanking.Text = Util.LocaleText("clientedit_UsesBanking")
            If .UsesBanking Then
                hlUsesBanking.NavigateUrl = "/modules/services/Rpts/passthrough.aspx?rpt=ClientPartsUsageSummary&client=" & .ID.ToString & "&Tab=3"
                hlUsesBanking.Target = AppTarget
            Else
                hlUsesBanking.NavigateUrl = ""
            End If

            'Combos
            Util.ComboPopulateAndInitializeBizList(cbRegion, "Qlst_Region", .RegionID, True)
            Util.ComboPopulateAndInitializeBizList(cbDispatchZone, "84", .DispatchZoneID, True)
            Util.ComboPopulateAndInitializeBizList(cbClientGroup, "Qlst_ClientGroup", .ClientGroupID, False)
            Util.ComboPopulateAndInitializeBizList(cbHeadOffice, "Qlst_HeadOffice", .HeadOfficeID, True)
            Util.ComboPopulateAndInitializeBizList(cbContractID, "Qlst_Contract", .ContractID, True)

            ' LoadUI runs on every postback as well, so the list is cleared first to avoid
            ' duplicate entries.
            cbTemplate.Items.Clear()
            'Fill the template list
            Dim tl As TemplatePickList = TemplatePickList.GetList(WorkorderTypes.TemplateService, True)
            For Each ti As TemplatePickList.TemplatePickListInfo In tl
                cbTemplate.Items.Add(New RadComboBoxItem(ti.Description, ti.ID.ToString))
            Next

            cbTemplate.SelectedValue = .DefaultServiceTemplateID.ToString

            edDeliveryAddress.Text = .MailToAddress.DeliveryAddress
            edCity.Text = .MailToAddress.City
            edStateProv.Text = .MailToAddress.StateProv
            edPostal.Text = .MailToAddress.Postal

            hlCountryCode.Text = Util.LocaleText("clientedit_CountryCode")
            edCountryCode.Text = .MailToAddress.CountryCode

            edPDeliveryAddress.Text = .GoToAddress.DeliveryAddress
            edPCity.Text = .GoToAddress.City
            edPStateProv.Text = .GoToAddress.StateProv
            edPPostal.Text = .GoToAddress.Postal


            hlPCountryCode.Text = Util.LocaleText("clientedit_CountryCode")
            edPCountryCode.Text = .GoToAddress.CountryCode

            edNotes.Text = .Notes
            edPopUpNotes.Text = .PopUpNotes
            edTechNotes.Text = .TechNotes
            edAccountNumber.Text = .AccountNumber

            edContact.Text = .Contact
            edEmail.Text = .Email
            edPhone1.Text = .Phone1
            edPhone2.Text = .Phone2
            edPhone3.Text = .Phone3
            edPhone4.Text = .Phone4
            edPhone5.Text = .Phone5
            edContactNotes.Text = .ContactNotes


            'CUSTOM FIELDS
            Util.ShowCustomFields(BizObject.Client, mClient, Me.CustomFields, Me.phCustom, False, rc1.ID, rt1.ID)


            'REPORTS ON OBJECT MENU IF USER HAS RIGHTS
            If GarroNex.BLL.AyaBizUtils.Right(GarroNex.BLL.RootObjectTypes.Report) >= BLL.AyaBizUtils.AccessLevels.Read Then
                ' Page_Load only appends menu items, so it does not move the item at index 0.
                Util.ReportFillList(Master.Menu.Items(0), BLL.ClientList.ReportKey, BLL.ClientListDetailed.ReportKey)  'Menu item Parameters
            Else
                Master.Menu.Items(0).Visible = False
            End If


        End With
    End Sub

    ''' <summary>
    ''' UnLoadUI puts page info into business object for updating or save
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub UnLoadUI()
        With CurrentClient

            .Active = ckActive.Checked
            .Name = edName.Text


            .WebAddress = edWebAddress.Text
            .BillHeadOffice = ckBillHeadOffice.Checked
            ' SelectedDate is Nothing when the picker is empty.
            .ContractExpires = dtContractExpires.SelectedDate
            .UsesBanking = ckUsesBanking.Checked
            .SendNotifications = ckSendNotification.Checked
            .RegionID = Util.ComboValue(cbRegion)
            .DispatchZoneID = Util.ComboValue(cbDispatchZone)
            .ClientGroupID = Util.ComboValue(cbClientGroup)
            .HeadOfficeID = Util.ComboValue(cbHeadOffice)
            .ContractID = Util.ComboValue(cbContractID)
            .DefaultServiceTemplateID = Util.ComboValue(cbTemplate)
            .MailToAddress.DeliveryAddress = edDeliveryAddress.Text
            .MailToAddress.City = edCity.Text
            .MailToAddress.StateProv = edStateProv.Text
            .MailToAddress.Postal = edPostal.Text
            .MailToAddress.CountryCode = edCountryCode.Text

            .GoToAddress.DeliveryAddress = edPDeliveryAddress.Text
            .GoToAddress.City = edPCity.Text
            .GoToAddress.StateProv = edPStateProv.Text
            .GoToAddress.Postal = edPPostal.Text
            .GoToAddress.CountryCode = edPCountryCode.Text

            .Notes = edNotes.Text
            .PopUpNotes = edPopUpNotes.Text
            .TechNotes = edTechNotes.Text
            .AccountNumber = edAccountNumber.Text
            .Contact = edContact.Text
            .Email = edEmail.Text
            .Phone1 = edPhone1.Text
            .Phone2 = edPhone2.Text
            .Phone3 = edPhone3.Text
            .Phone4 = edPhone4.Text
            .Phone5 = edPhone5.Text
            .ContactNotes = edContactNotes.Text

            'CUSTOM FIELDS CHECK
            Util.GetCustomFields(BizObject.Client, mClient, phCustom)

        End With
    End Sub

#End Region

#Region " Toolbar AyaMessages "

    Private Sub HandleAyMessage()
        Select Case Master.AyMessage.MessageType
            Case AYMessageType.ToolBarClick
                Select Case Master.AyMessage.Message
                    Case Util.AyConst.Cancel
                        'return to whence it came
                        CancelMe()
                    Case Util.AyConst.Save
                        'save and stay on the page
                        Save()

                    Case Util.AyConst.SaveAndNew
                        'save and close
                        If Save() Then
                            'return to whence it came
                            CancelMe()
                        End If

                    Case Util.AyConst.Delete
                        'delete, close page if successful
                        Try
                            BLL.Client.DeleteItem(CurrentClient.ID)
                        Catch ex As Exception
                            Master.SetErrors(Util.ReportSQLError(ex))
                            ' Leaving here skips CancelMe, so the page stays open with the error
                            ' shown.
                            Exit Select
                        End Try

                        'go away
                        CancelMe()

                    Case Util.AyConst.Duplicate
                        'save and new
                        If Save() Then
                            'Dont' hang on to the old 
                            Session.Remove(SK_Client)
                            Session.Remove(SK_ClientEdit)
                            mClient = Nothing
                            Response.Redirect("clientedit.aspx")
                        End If

                    Case Util.AyConst.HistoryClick
                        Util.PopupAlert(Page, Util.RecordHistoryText(CurrentClient.Creator, CurrentClient.Modifier, CurrentClient.Created, CurrentClient.Modified), "wbiTitleHistory")
                End Select
            Case AYMessageType.Print

                'Print an object specific report
                Dim ayMessageStringParts As String() = Master.AyMessage.Message.Split(","c)
                ' The message is expected as "name,parameter"; with no comma, index 1 below
                ' throws.
                Dim ReportName As String = ayMessageStringParts(0)

                ' Any report other than the default uses the summary list; the default uses the
                ' detailed list.
                If ReportName <> "WbidefaultReport" Then

                    Util.Report(Page, ayMessageStringParts(1), BLL.ClientList.ReportKey, BLL.ClientList.GetListForSingleItem(CurrentClient.ID))
                Else
                    Util.Report(Page, ayMessageStringParts(1), BLL.ClientListDetailed.ReportKey, BLL.ClientListDetailed.GetListForSingleItem(CurrentClient.ID))
                End If
        End Select
    End Sub


    ''' <summary>
    ''' Save does not redirect to parent, calling process must do this based on return value
    ''' </summary>
    ''' <returns>True if successful, False if broken rules or exceptions</returns>
    Private Function Save() As Boolean

        'Nothing to do if not dirty
        If Not CurrentClient.IsDirty Then Return True

        'check broken rules
        If CurrentClient.IsSavable Then

            'Save was successful
            mClient = CType(mClient.Save, BLL.Client)
            ' CSLA Save returns a new instance. It has to replace both mClient and the session
            ' copy, or later edits would go to the stale object.
            Session.Item(SK_Client) = mClient

            'clear any previous errors (i.e. from previous save attempt)
            Master.SetErrors("")
            Return True
        Else
            'Something was broken, display the errors to the user
            Master.SetErrors(mClient.BrokenRulesText)

        End If
        Return False

    End Function

    ''' <summary>
    ''' Clear the session objects and then close (go back to previous) page or to CloseMePath if set
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CancelMe()
        ' Session is cleared before closing so the next visit loads fresh data rather than this
        ' edited copy.
        Session.Remove(SK_Client)
        Session.Remove(SK_ClientEdit)
        CloseMe()
    End Sub

#End Region

End Class
