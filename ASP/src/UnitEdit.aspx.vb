Imports System
Imports System.Collections.Generic

Imports System.Web.UI

Imports GARRATO.GarroNex.BLL

Partial Public Class UnitEdit
    Inherits BaseEditPage
    Implements System.Web.SessionState.IRequiresSessionState

    ''' <summary>
    ''' Caches the unit for this request. Across postbacks the working copy lives in
    ''' Session("UnitEDIT").
    ''' </summary>
    Public mUnit As Unit
    Protected ReadOnly Property CurrentUnit() As Unit
        Get
            If Not (mUnit Is Nothing) Then Return mUnit
            Dim id As Guid = Guid.Empty
            Dim sParam As String = Request.QueryString("id")
            If Not String.IsNullOrEmpty(sParam) Then Guid.TryParse(sParam, id)
            mUnit = Session("UnitEDIT")
            ' With no id in the query string, the session copy is reused, so a new unsaved unit
            ' survives postbacks. A session copy whose ID differs from the query id is replaced.
            If (mUnit Is Nothing) OrElse (id <> Guid.Empty AndAlso mUnit.ID <> id) Then
                Try
                    If id <> Guid.Empty Then
                        mUnit = Unit.GetItem(id)
                    Else
                        mUnit = Unit.NewItem()
                    End If
                    Session("UnitEDIT") = mUnit
                Catch ex As System.Security.SecurityException
                    CloseMe()
                End Try
            End If
            Return mUnit
        End Get
    End Property
    Private mShowCustomFields As Boolean
    Protected Sub Page_Init()
        ' Rights below 2 are denied, 2 is read-only (Page_Load), and 3 or more may save
        ' (Page_LoadComplete).
        If Util.CurrentUser.IsClientOrHeadOfficeAccount OrElse (AyaBizUtils.Right("Object.Unit") < 2) Then Util.Denied(Context)
        ' Custom field controls are built during Init so they exist before posted values are
        ' loaded. The result only chooses the CSS class of the two column divs in Page_Load.
        mShowCustomFields = Util.ShowCustomFields("Unit", Nothing, Me.CustomFields, Me.phCustom, False, Me.rc1.ID, Me.rt1.ID)

    End Sub
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As EventArgs)
        If Not Me.IsPostBack AndAlso Not Me.IsAjaxCallback Then
            ' This must run before the first CurrentUnit read below. Otherwise a copy left in
            ' session for the same id would be shown instead of a fresh load.
            Session.Remove("UnitEDIT")
            If Not mShowCustomFields Then
                Me.divC1.Attributes.Add("class", "cWKPCallWin")
                Me.divC2.Attributes.Add("class", "cWKPCallWin")
            Else
                Me.divC1.Attributes.Add("class", "cWKPCallWinF")
                Me.divC2.Attributes.Add("class", "cWKPCallWinF")
            End If
            Dim item As New Telerik.Web.UI.RadMenuItem()
            item.ToolTip = Util.LocaleText("zCALLHISTORY")
            item.ImageUrl = "iconCalendar.gif"
            ' This first read of CurrentUnit creates or loads the unit for this page.
            item.NavigateUrl = "Schedule.aspx?unit=" + Me.CurrentUnit.ID.ToString() + "&type=" + CInt(RootObjectTypes.Unit).ToString()
            item.Target = "_blank"
            Master.Menu.Items.Add(item)
            If (Me.CurrentUnit.CanWiki()) Then
                Util.WikiPageInsertMenuItem(Me.Master.Menu, RootObjectTypes.Unit, Me.CurrentUnit.ID)
            End If
            If (AyaBizUtils.Right("Object.Unit") < 3) Then
                Util.SetReadOnly(Me)
            End If
        End If
    End Sub
    Protected Sub Page_LoadComplete(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Posted form values are copied into the unit before the toolbar message is handled below,
        ' so save uses what the user typed. Read-only users skip this, so their posted values are
        ' never applied.
        If Me.IsPostBack AndAlso Not Me.IsAjaxCallback AndAlso AyaBizUtils.Right("Object.Unit") > 2 Then
            SaveData()
        End If
        If Not Me.IsAjaxCallback Then
            Util.Localize(Me.Page)
            ' Runs after SaveData, so the page redisplays the unit as it now stands, including
            ' unsaved edits.
            Me.RefreshDisplay()
        End If
        If Not Master.AyMessage Is Nothing Then AjaxCallBack()
    End Sub

    Private Sub RefreshDisplay()
        Dim Unit As Unit = Me.CurrentUnit
        Me.Title = Util.LocaleText("Unit") & ": " & Unit.Serial

        Util.ComboInitialize(Me.cbReplacedByUnitID, "Unit", Unit.ReplacedByUnitID)
        Util.ComboInitialize(Me.cbUnitModelID, "UnitModel", Unit.UnitModelID)
        Util.ComboInitialize(Me.cbParentID, "Unit", Unit.ParentID)
        Util.ComboInitialize(Me.cbPurchasedFromID, "Client", Unit.PurchasedFromID)
        Util.ComboInitialize(Me.cbClientID, "ClientH", Unit.ClientID)

        Me.edSerial.Text = Unit.Serial
        Me.edDescription.Text = Unit.Description
        Me.edReceiptNumber.Text = Unit.Receipt
        Me.edWarrantyLength.Text = Unit.WarrantyLength.ToString
        Me.edWarrantyTerms.Text = Unit.WarrantyTerms

        Me.ckActive.Checked = Unit.Active

        Me.ckUsesBanking.Checked = Unit.UsesBanking
        Me.hlUsesBanking.Text = Util.LocaleText("UsesBanking")
        If (Unit.UsesBanking) Then
            Me.hlUsesBanking.NavigateUrl = "HourBank.aspx?unit=" + Unit.ID.ToString + "&type=" + CInt(RootObjectTypes.Unit).ToString()
            Me.hlUsesBanking.Target = "_blank"
        Else
            Me.hlUsesBanking.NavigateUrl = ""
        End If
        Me.ckMetered.Checked = Unit.Metered
        Me.hlMetered.Text = Util.LocaleText("Metered")
        If (Unit.Metered) Then
            Me.hlMetered.NavigateUrl = "Meter.aspx?unitid=" & Me.CurrentUnit.ID.ToString
            Me.hlMetered.Target = "_blank"
        Else
            Me.hlMetered.NavigateUrl = ""
        End If
        Me.ckBoughtHere.Checked = Unit.BoughtHere
        Me.ckUnitOverrideWarranty.Checked = Unit.OverrideModelWarranty
        Me.ckLifeTimeWarranty.Checked = Unit.LifeTimeWarranty
        Me.ckUnitHasOwnAddress.Checked = Unit.UnitHasOwnAddress
        Me.dtPurchasedDate.DbSelectedDate = Unit.PurchasedDate
        'Physical and Notes
        'Physical address
        Me.edPDeliveryAddress.Text = Unit.GoToAddress.DeliveryAddress
        Me.edPCity.Text = Unit.GoToAddress.City
        Me.edPStateProv.Text = Unit.GoToAddress.StateProv
        Me.edPPostal.Text = Unit.GoToAddress.Postal
        Me.hlPCountryCode.Text = Util.LocaleText("CountryCode")
        Me.edPCountryCode.Text = Unit.GoToAddress.CountryCode

        Me.edNotes.Text = Unit.Notes
        Me.edText1.Text = Unit.Text1
        Me.edText2.Text = Unit.Text2
        Me.edText3.Text = Unit.Text3
        Me.edText4.Text = Unit.Text4
        Util.ShowCustomFields("Unit", Unit, Me.CustomFields, Me.phCustom, False, Me.rc1.ID, Me.rt1.ID)

        If (AyaBizUtils.Right("Object.Report") < 2) Then
            ' Menu item 0 is taken to be the report menu.
            Master.Menu.Items(0).Visible = False
        Else
            Util.ReportFillList(Master.Menu.Items(0), UnitList.ReportKey, "")
        End If

    End Sub
    Private Sub SaveData()
        Dim Unit As Unit = Me.CurrentUnit
        Unit.ReplacedByUnitID = Util.ComboValue(Me.cbReplacedByUnitID)
        Unit.UnitModelID = Util.ComboValue(Me.cbUnitModelID)
        Unit.ParentID = Util.ComboValue(Me.cbParentID)
        Unit.PurchasedFromID = Util.ComboValue(Me.cbPurchasedFromID)
        Unit.ClientID = Util.ComboValue(Me.cbClientID)

        Unit.Serial = Me.edSerial.Text
        Unit.Description = Me.edDescription.Text
        Unit.Receipt = Me.edReceiptNumber.Text
        Unit.WarrantyLength = Util.ParseInt(Me.edWarrantyLength.Text)
        Unit.WarrantyTerms = Me.edWarrantyTerms.Text

        Unit.Active = Me.ckActive.Checked

        Unit.UsesBanking = Me.ckUsesBanking.Checked
        Unit.Metered = Me.ckMetered.Checked
        Unit.BoughtHere = Me.ckBoughtHere.Checked
        Unit.OverrideModelWarranty = Me.ckUnitOverrideWarranty.Checked
        Unit.LifeTimeWarranty = Me.ckLifeTimeWarranty.Checked
        Unit.UnitHasOwnAddress = Me.ckUnitHasOwnAddress.Checked
        Unit.PurchasedDate = Me.dtPurchasedDate.DbSelectedDate
        Unit.Text1 = Me.edText1.Text
        Unit.Text2 = Me.edText2.Text
        Unit.Text3 = Me.edText3.Text
        Unit.Text4 = Me.edText4.Text
        'physical address
        Unit.GoToAddress.DeliveryAddress = Me.edPDeliveryAddress.Text
        Unit.GoToAddress.City = Me.edPCity.Text
        Unit.GoToAddress.StateProv = Me.edPStateProv.Text
        Unit.GoToAddress.Postal = Me.edPPostal.Text
        Unit.GoToAddress.CountryCode = Me.edPCountryCode.Text
        Unit.Notes = Me.edNotes.Text
        Util.GetCustomFields("Unit", Unit, Me.phCustom)
    End Sub


    Protected Sub cbReplacedByUnitID_ItemsRequested(ByVal o As Object, ByVal e As Telerik.Web.UI.RadComboBoxItemsRequestedEventArgs)
        Util.ComboPopulateBizList("Unit", Me.cbReplacedByUnitID, True, e, False)
    End Sub
    Protected Sub cbUnitModelID_ItemsRequested(ByVal o As Object, ByVal e As Telerik.Web.UI.RadComboBoxItemsRequestedEventArgs)
        Util.ComboPopulateBizList("UnitModel", Me.cbUnitModelID, True, e, False)
    End Sub
    Protected Sub cbParentID_ItemsRequested(ByVal o As Object, ByVal e As Telerik.Web.UI.RadComboBoxItemsRequestedEventArgs)
        Util.ComboPopulateBizList("Unit", Me.cbParentID, True, e, False)
    End Sub
    Protected Sub cbPurchasedFromID_ItemsRequested(ByVal o As Object, ByVal e As Telerik.Web.UI.RadComboBoxItemsRequestedEventArgs)
        Util.ComboPopulateBizList("Client", Me.cbPurchasedFromID, True, e, False)
    End Sub
    Protected Sub cbClientID_ItemsRequested(ByVal o As Object, ByVal e As Telerik.Web.UI.RadComboBoxItemsRequestedEventArgs)
        Util.ComboPopulateBizList("ClientH", Me.cbClientID, True, e, True)
    End Sub

    Private Sub AjaxCallBack()
        Select Case (Me.Master.AyMessage.MessageType)
            Case AYMessageType.ToolBarClick
                Select Case (Me.Master.AyMessage.Message)
                    Case "cancel"
                        Me.EditCancel()
                    Case "saveonly"
                        Me.AttemptEditSave()
                    Case "save"
                        ' The page closes only when the save passed its rules. On failure the
                        ' broken rules stay on screen.
                        If Me.AttemptEditSave() Then Me.EditCancel()
                    Case "delete"
                        Try
                            Unit.DeleteItem(Me.CurrentUnit.ID)
                        Catch ex As Exception
                            Me.Master.SetErrors(Util.ReportSQLError(ex))
                            Exit Sub
                        End Try
                        Me.EditCancel()
                    Case "saveandnew"
                        'Saves and opens a new unit page in edit mode
                        If Me.AttemptEditSave() Then
                            ' Both the session copy and the cached field are cleared. With no id
                            ' in the redirect URL, CurrentUnit would otherwise reuse the unit just
                            ' saved instead of creating a new one.
                            Session.Remove("UnitEDIT")
                            mUnit = Nothing
                            Response.Redirect("UnitEdit.aspx")
                        End If
                    Case "recordhistory" ' Show recordchangehistory
                        Util.PopupAlert(Me.Page, Util.RecordHistoryText(Me.CurrentUnit.Creator, Me.CurrentUnit.Modifier, Me.CurrentUnit.Created, Me.CurrentUnit.Modified), ": ")
                End Select
            Case AYMessageType.Print
                ' The message is expected as "kind,key". Element 1 is read, so a message without a
                ' comma throws. Items of kind "custom" produce no report here.
                Dim sParams As String() = Me.Master.AyMessage.Message.Split(","c)
                If sParams(0) <> "custom" Then Util.Report(Me.Page, sParams(1), UnitList.ReportKey, UnitList.GetListForSingleItem(Me.CurrentUnit.ID))
        End Select
    End Sub

    Private Function AttemptEditSave() As Boolean
        ' An unchanged unit counts as saved, so "save" still closes the page.
        If Not (Me.CurrentUnit.IsDirty) Then Return True 'Nothing changed
        'save the changes to the database
        If Me.CurrentUnit.IsSavable Then
            ' Save returns a new object, so both the field and the session must point to it.
            ' Otherwise later edits apply to the stale instance.
            mUnit = CType(Me.mUnit.Save, Unit)
            Session("UnitEDIT") = mUnit
            Master.SetErrors("")
            Return True
        End If
        ' mUnit is always set here because CurrentUnit was read above.
        Master.SetErrors(Me.mUnit.BrokenRulesText)
        Return False
    End Function
    Private Sub EditCancel()
        ' The session copy is dropped so the next open loads fresh from the database.
        Session.Remove("UnitEDIT")
        Me.CloseMe()
    End Sub
    Protected Sub btnUnitModelID_Click(ByVal sender As Object, ByVal e As EventArgs)
        Util.OpenEditWindow(Me.Page, "UnitModel", Me.CurrentUnit.UnitModelID)
    End Sub

#Region "Standard page template code"
    Protected ReadOnly Property Profile() As System.Web.Profile.DefaultProfile
        Get
            Return Context.Profile
        End Get
    End Property
    Protected ReadOnly Property ApplicationInstance() As ASP.global_asax
        Get
            Return Context.ApplicationInstance
        End Get
    End Property
#End Region

End Class
