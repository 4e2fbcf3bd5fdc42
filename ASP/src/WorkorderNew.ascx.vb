Imports GARRATO.GarroNex.BLL

Public Class WorkorderNew
    Inherits BaseThemePage

    Private mTABLETYPE As RootObjectTypes
    Dim mWORKORDERTYPE As WorkorderTypes
    Protected rsm As Telerik.Web.UI.RadScriptManager
    Protected rfd As Telerik.Web.UI.RadFormDecorator
    Protected btnClient As System.Web.UI.WebControls.Label
    Protected cbClient As Telerik.Web.UI.RadComboBox
    Protected edSearch As System.Web.UI.WebControls.TextBox
    Protected btnSearch As System.Web.UI.WebControls.ImageButton
    Protected lblTemplate As System.Web.UI.WebControls.Label
    Protected cbTemplates As Telerik.Web.UI.RadComboBox
    Protected btnCancel As System.Web.UI.WebControls.ImageButton
    Protected btnRefresh As System.Web.UI.WebControls.ImageButton
    Protected btnOK As System.Web.UI.WebControls.ImageButton
    Protected form1 As System.Web.UI.HtmlControls.HtmlForm
    Private mClientID As Guid = Guid.Empty
    Private mTemplateID As Guid = Guid.Empty
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)

        'Permissions checks
        If Util.CurrentUser.IsClientOrHeadOfficeAccount Then
            Util.Denied(Me.Context)
        End If

        btnClient.Text = Util.LocaleText("Client")

        Select Case TableType
            Case RootObjectTypes.Workorder
                If AyaBizUtils.Right(RootObjectTypes.WorkorderService) < AuthLevels.Write Then Util.Denied(Me.Context)
                lblTemplate.Text = Util.LocaleText("Generic template")
                mWORKORDERTYPE = WorkorderTypes.Service
            Case RootObjectTypes.WorkorderPreventiveMaintenance
                If AyaBizUtils.Right(RootObjectTypes.WorkorderPreventiveMaintenance) < AuthLevels.Write Then Util.Denied(Me.Context)
                lblTemplate.Text = Util.LocaleText("Generic template")
                mWORKORDERTYPE = WorkorderTypes.PreventiveMaintenance
            Case RootObjectTypes.WorkorderItem
                If AyaBizUtils.Right(RootObjectTypes.WorkorderItem) < AuthLevels.Write Then Util.Denied(Me.Context)
                lblTemplate.Text = Util.LocaleText("Internal Task Template")
                mWORKORDERTYPE = WorkorderTypes.Service
        End Select


        If IsPostBack Then
            mClientID = Util.ComboValue(cbClient)
            mTemplateID = Util.ComboValue(cbTemplates)
        End If

        'Combo's
        If Not String.IsNullOrEmpty(edSearch.Text) Then
            Dim SRL As SearchResultList = SearchResultList.GetPickListForObjectType(edSearch.Text, RootObjectTypes.Client)
            Dim CL As ClientPickList = ClientPickList.GetList(SRL.ListPickListID, True)

            Dim SORTDV As System.Data.DataView
            Dim SORTDT As System.Data.DataTable
            SORTDT = New System.Data.DataTable
            SORTDT.Columns.Add("Name")
            SORTDT.Columns.Add("ID", GetType(System.Guid))
            Dim SORTDR As System.Data.DataRow
            SORTDR = SORTDT.NewRow
            SORTDR("Name") = "Select a client"
            SORTDR("ID") = Guid.Empty
            SORTDT.Rows.Add(SORTDR)
            For Each clientInfo As ClientPickList.ClientPickListInfo In CL
                SORTDR = SORTDT.NewRow
                SORTDR("Name") = clientInfo.Name
                SORTDR("ID") = clientInfo.ID
                SORTDT.Rows.Add(SORTDR)
            Next
            SORTDV = SORTDT.DefaultView
            SORTDV.Sort = "Name"
            cbClient.DataSource = SORTDV
            cbClient.DataValueField = "ID"
            cbClient.DataTextField = "Name"
            cbClient.DataBind()

        Else
            PopulateClients()
        End If


        cbClient.SelectedValue = mClientID.ToString
        PopulateTemplates()


    End Sub



    Private Sub PopulateClients()

        Util.ComboPopulateBizList("EMPTY", cbClient, True, Nothing, True)

    End Sub

    Private Sub PopulateTemplates()

        cbTemplates.Items.Clear()
        Dim TL As TemplatePickList = TemplatePickList.GetList(mWORKORDERTYPE, True)
        For Each templateInfo As TemplatePickList.TemplatePickListInfo In TL
            cbTemplates.Items.Add(New Telerik.Web.UI.RadComboBoxItem(templateInfo.Description, templateInfo.ID.ToString))
        Next

        ' WO base default template see if has chosen from client
        If mWORKORDERTYPE = WorkorderTypes.Service Then
            cbTemplates.SelectedValue = TemplateServiceResolver.ResolveTemplate(mClientID, Util.CurrentUserID).ToString
        Else
            cbTemplates.SelectedIndex = 0   '(Return value should be "none")
        End If


    End Sub

    Private ReadOnly Property TableType() As RootObjectTypes
        Get
            Dim o = mTABLETYPE
            If o = 0 Then
                Dim ot = Session("OBJECTTYPE")
                If ot Is Nothing Then
                    Return RootObjectTypes.Workorder
                End If
                mTABLETYPE = Session("OBJECTTYPE")
            End If
            If mTABLETYPE <> RootObjectTypes.Workorder AndAlso _
                        mTABLETYPE <> RootObjectTypes.WorkorderPreventiveMaintenance AndAlso _
                        mTABLETYPE <> RootObjectTypes.WorkorderItem Then
                mTABLETYPE = RootObjectTypes.Workorder
            End If

            Return mTABLETYPE
        End Get
    End Property

    Protected Sub btnOK_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs)

        'Check that client has been selected
        If mClientID = Guid.Empty Then Return 'just leaves and client will include it, there probably is a validator for this but it doesn't matter really




        Dim newWorkorder As Workorder = Nothing
        If mTemplateID <> Guid.Empty Then
            newWorkorder = Workorder.NewItem(mTemplateID, mClientID)

        Else
            'TEMPLATE WAS NOT CHOSEN so use default generic template
            Select Case TableType
                Case RootObjectTypes.Workorder
                    newWorkorder = Workorder.NewItem(WorkorderTypes.Service)
                Case RootObjectTypes.WorkorderPreventiveMaintenance
                    newWorkorder = Workorder.NewItem(WorkorderTypes.PreventiveMaintenance)
                Case RootObjectTypes.WorkorderItem
                    'NOT AN ERROR THIS TIME FOR INTERNALS
                    newWorkorder = Workorder.NewItem(WorkorderTypes.Service)
            End Select
            newWorkorder.ClientID = mClientID

        End If

        'Set scheduling data that may have come from a scheduling passthrough
        'If so, tricky bit here is to pass it along since page is closed and opened in different page
        'Current methodology is to encapsulate it into a strange format parse it here back into 

        'Internal tasks just take the first item but that's all there are, should change that for sure in future
        If Request.QueryString("techid") IsNot Nothing Then
            With newWorkorder.WorkorderItems(0).ScheduledUsers.Add(newWorkorder.WorkorderItems(0))
                .UserID = New Guid(Request.QueryString("techid").ToString)
                Dim x As String = Request.QueryString("dt").ToString
                .StartDate = TranslateDateCode(x)
                .StopDate = TranslateDateCode(x).AddMinutes(30)
            End With
        End If

        Cache.Insert(CSK.CurrentWorkorder & newWorkorder.ID.ToString, newWorkorder, Nothing, Web.Caching.Cache.NoAbsoluteExpiration, TimeSpan.FromMinutes(2))
        Response.Redirect("~" & "/workorder.aspx?id=" & newWorkorder.ID.ToString, True)

    End Sub


    Private Function TranslateDateCode(ByVal code As String) As Date
        'this converts the strange date representation back into a real date then applies the it to startdate and stopdate of the scheduleduser item
        'Format is 2010-12-3-4-5 which is year-month-day-hour-minute which I thought was strange when implemented but it's as good as any i guess so
        'have to strip the format for UI thing cause month's start with 0 and are off by one

        Dim a() As String = code.Split("-")
        Dim d As New Date(Util.ParseInt(a(0)), Util.ParseInt(a(1)) + 1, Util.ParseInt(a(2)), Util.ParseInt(a(3)), Util.ParseInt(a(4)), 1)
        Return d
    End Function
    Protected Sub btnSearch_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs)

    End Sub

End Class
