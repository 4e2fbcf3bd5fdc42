Imports System
Imports System.Collections.Generic
Imports Telerik.Web.UI
Imports GARRATO.GarroNex.BLL
Imports System.Web.UI
Imports System.Web.UI.WebControls

Partial Class HeadOfficeEdit
    Inherits BaseEditPage


    Public mHeadOffice As HeadOffice
    Private mShowCustomFields As Boolean


    ''' <summary>
    ''' Returns the record being edited. It is cached in mHeadOffice for the request and in Session
    ''' across postbacks. A new object is loaded or created only when Session holds none, or when
    ''' the query string names a different ID.
    ''' </summary>
    Protected ReadOnly Property CurrentHeadOffice() As HeadOffice
        Get
            If Not mHeadOffice Is Nothing Then
                Return mHeadOffice
            End If

            'Retrieve ID from querystring
            Dim sID As String = Request.QueryString(A.M.A(22856))
            Dim gID As Guid = Guid.Empty
            If Not String.IsNullOrEmpty(sID) Then
                Guid.TryParse(sID, gID)
            End If

            'Try to fetch object from Session if available
            mHeadOffice = CType(Session(A.M.A(97067)), HeadOffice)

            'Retrieve fresh if necessary
            If mHeadOffice Is Nothing OrElse (gID <> Guid.Empty AndAlso mHeadOffice.ID <> gID) Then
                Try
                    If (gID <> Guid.Empty) Then
                        mHeadOffice = HeadOffice.GetItem(gID)
                    Else
                        mHeadOffice = HeadOffice.NewItem
                    End If
                    Session(A.M.A(97067)) = mHeadOffice
                Catch ex As System.Security.SecurityException
                    ' A SecurityException while fetching or creating the record closes the page.
                    CloseMe()
                End Try
            End If

            Return mHeadOffice
        End Get
    End Property

    Protected Sub Page_Init()
        ' Rights levels: below 2 is denied, 2 is read-only (see Page_Load), and 3 or more can
        ' edit.
        If Util.CurrentUser.IsClientOrHeadOfficeAccount OrElse AyaBizUtils.Right(A.M.A(29891)) < 2 Then Util.Denied(Context)

        ' Custom field controls are built during Init so they exist before posted values are
        ' loaded. The result decides the column layout in Page_Load.
        mShowCustomFields = Util.ShowCustomFields(A.M.A(97088), Nothing, CustomFields, phCustom, False, rc1.ID, rt1.ID)
    End Sub

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        If Not IsPostBack AndAlso Not IsAjaxCallback Then
            ' Drops any object left in Session by an earlier visit, so this first request loads
            ' the record named in the query string, or a new one when no ID is given.
            Session.Remove(A.M.A(97067))

            If Not mShowCustomFields Then
                divC1.Attributes.Add(A.M.A(45793), A.M.A(60951))
                divC2.Attributes.Add(A.M.A(45793), A.M.A(60951))
            Else
                divC1.Attributes.Add(A.M.A(45793), A.M.A(61579))
                divC2.Attributes.Add(A.M.A(45793), A.M.A(61579))
            End If

            Dim newMenuItem As New RadMenuItem
            newMenuItem.ToolTip = Util.LocaleText(A.M.A(79970))
            newMenuItem.ImageUrl = A.M.A(80029)
            newMenuItem.NavigateUrl = A.M.A(80080) & CurrentHeadOffice.ID.ToString & A.M.A(80131) & CInt(RootObjectTypes.HeadOffice).ToString
            newMenuItem.Target = A.M.A(12577)
            Master.Menu.Items.Add(newMenuItem)

            If CurrentHeadOffice.CanWiki Then
                Util.WikiPageInsertMenuItem(Master.Menu, RootObjectTypes.HeadOffice, CurrentHeadOffice.ID)
            End If

            'Disable controls if user is read only
            If AyaBizUtils.Right(A.M.A(29891)) < 3 Then
                Util.SetReadOnly(Me)
            End If
        End If
    End Sub

    Protected Sub Page_LoadComplete(ByVal sender As Object, ByVal e As System.EventArgs)
        If IsPostBack AndAlso Not IsAjaxCallback Then
            ' Posted edits are copied into the object before DataToUI and before toolbar messages.
            ' That way a save sees what the user typed. Read-only users' posted values are
            ' ignored.
            If AyaBizUtils.Right(A.M.A(29891)) > 2 Then DataFromUI()
        End If

        If Not IsAjaxCallback Then
            Util.Localize(Page)
            DataToUI()
        End If


        ' Toolbar and print messages run last, after the object holds the posted edits.
        If Not Master.AyMessage Is Nothing Then ProcessAyMessages()
    End Sub

    Private Sub DataToUI()
        Dim DisplayObject As HeadOffice = CurrentHeadOffice
        ckActive.Checked = DisplayObject.Active
        edName.Text = DisplayObject.Name
        ' A new record has no name yet, so a fixed localized title is shown instead.
        If String.IsNullOrEmpty(DisplayObject.Name) Then
            Page.Title = Util.LocaleText(A.M.A(97109))
        Else
            Page.Title = DisplayObject.Name
        End If

        hlWebAddress.NavigateUrl = Util.StringToHTTP(DisplayObject.WebAddress)
        hlWebAddress.Text = Util.LocaleText(A.M.A(97134))
        edWebAddress.Text = DisplayObject.WebAddress
        dtContractExpires.DbSelectedDate = DisplayObject.ContractExpires
        ckUsesBanking.Checked = DisplayObject.UsesBanking
        hlUsesBanking.Text = Util.LocaleText(A.M.A(97181))
        If DisplayObject.UsesBanking Then
            ' The banking link is set only when banking is used. Otherwise its URL is cleared so
            ' an earlier value does not stay.
            hlUsesBanking.NavigateUrl = A.M.A(97230) & DisplayObject.ID.ToString & A.M.A(80131) & CInt(RootObjectTypes.HeadOffice).ToString
            hlUsesBanking.Target = A.M.A(12577)
        Else
            hlUsesBanking.NavigateUrl = ""
        End If
        Util.ComboPopulateAndInitializeBizList(cbRegion, A.M.A(47638), DisplayObject.RegionID, False)
        Util.ComboPopulateAndInitializeBizList(cbContractID, A.M.A(97279), DisplayObject.ContractID, True)
        Util.ComboPopulateAndInitializeBizList(cbClientGroup, A.M.A(97296), DisplayObject.ClientGroupID, False)
        edDeliveryAddress.Text = DisplayObject.MailToAddress.DeliveryAddress
        edCity.Text = DisplayObject.MailToAddress.City
        edStateProv.Text = DisplayObject.MailToAddress.StateProv
        edPostal.Text = DisplayObject.MailToAddress.Postal

        hlCountryCode.Text = Util.LocaleText(A.M.A(97319))
        edCountryCode.Text = DisplayObject.MailToAddress.CountryCode

        edPDeliveryAddress.Text = DisplayObject.GoToAddress.DeliveryAddress
        edPCity.Text = DisplayObject.GoToAddress.City
        edPStateProv.Text = DisplayObject.GoToAddress.StateProv
        edPPostal.Text = DisplayObject.GoToAddress.Postal

        hlPCountryCode.Text = Util.LocaleText(A.M.A(97319))
        edPCountryCode.Text = DisplayObject.GoToAddress.CountryCode
        edNotes.Text = DisplayObject.Notes

        edAccountNumber.Text = DisplayObject.AccountNumber
        edContact.Text = DisplayObject.Contact
        edEmail.Text = DisplayObject.Email
        edPhone1.Text = DisplayObject.Phone1
        edPhone2.Text = DisplayObject.Phone2
        edPhone3.Text = DisplayObject.Phone3
        edPhone4.Text = DisplayObject.Phone4
        edPhone5.Text = DisplayObject.Phone5
        edContactNotes.Text = DisplayObject.ContactNotes

        Util.ShowCustomFields(A.M.A(97088), DisplayObject, CustomFields, phCustom, False, rc1.ID, rt1.ID)

        ' Assumes the reports menu is item 0. It is hidden when the right is below 2.
        If AyaBizUtils.Right(A.M.A(31920)) < 2 Then
            ' Disable reports
            Master.Menu.Items(0).Visible = False
        Else
            Util.ReportFillList(Master.Menu.Items(0), HeadOfficeList.ReportKey, HeadOfficeListDetailed.ReportKey)
        End If
    End Sub

    Private Sub DataFromUI()
        Dim DisplayObject As HeadOffice = CurrentHeadOffice
        DisplayObject.Active = ckActive.Checked
        DisplayObject.Name = edName.Text
        DisplayObject.WebAddress = edWebAddress.Text
        DisplayObject.ContractExpires = dtContractExpires.SelectedDate
        DisplayObject.UsesBanking = ckUsesBanking.Checked
        DisplayObject.RegionID = Util.ComboValue(cbRegion)
        DisplayObject.ClientGroupID = Util.ComboValue(cbClientGroup)
        DisplayObject.ContractID = Util.ComboValue(cbContractID)

        DisplayObject.MailToAddress.DeliveryAddress = edDeliveryAddress.Text
        DisplayObject.MailToAddress.City = edCity.Text
        DisplayObject.MailToAddress.StateProv = edStateProv.Text
        DisplayObject.MailToAddress.Postal = edPostal.Text
        DisplayObject.MailToAddress.CountryCode = edCountryCode.Text

        DisplayObject.GoToAddress.DeliveryAddress = edPDeliveryAddress.Text
        DisplayObject.GoToAddress.City = edPCity.Text
        DisplayObject.GoToAddress.StateProv = edPStateProv.Text
        DisplayObject.GoToAddress.Postal = edPPostal.Text
        DisplayObject.GoToAddress.CountryCode = edPCountryCode.Text

        DisplayObject.Notes = edNotes.Text

        DisplayObject.AccountNumber = edAccountNumber.Text
        DisplayObject.Contact = edContact.Text
        DisplayObject.Email = edEmail.Text
        DisplayObject.Phone1 = edPhone1.Text
        DisplayObject.Phone2 = edPhone2.Text
        DisplayObject.Phone3 = edPhone3.Text
        DisplayObject.Phone4 = edPhone4.Text
        DisplayObject.Phone5 = edPhone5.Text
        DisplayObject.ContactNotes = edContactNotes.Text

        Util.GetCustomFields(A.M.A(97088), DisplayObject, phCustom)
    End Sub

    Private Sub ProcessAyMessages()
        Select Case Master.AyMessage.MessageType
            Case AYMessageType.ToolBarClick
                Select Case Master.AyMessage.Message
                    Case A.M.A(51654)
                        CloseItem()
                    Case A.M.A(2177)
                        SaveItem()
                    Case A.M.A(2214)
                        If SaveItem() Then
                            CloseItem()
                        End If
                    Case A.M.A(2136)
                        Try
                            HeadOffice.DeleteItem(CurrentHeadOffice.ID)
                        Catch ex As Exception
                            Master.SetErrors(Util.ReportSQLError(ex))
                            ' Leaves the page open with the error shown instead of closing.
                            Exit Select
                        End Try
                        CloseItem()
                    Case A.M.A(97370)
                        If SaveItem() Then
                            ' Clears both Session entries and the cached field before redirecting,
                            ' so the next load cannot reuse the saved record.
                            Session.Remove(A.M.A(97067))
                            Session.Remove(A.M.A(97413))
                            mHeadOffice = Nothing
                            Response.Redirect(A.M.A(97428))
                        End If
                    Case A.M.A(51508)
                        Util.PopupAlert(Page, Util.RecordHistoryText(CurrentHeadOffice.Creator, CurrentHeadOffice.Modifier, CurrentHeadOffice.Created, CurrentHeadOffice.Modified), A.M.A(2633))
                End Select

            Case AYMessageType.Print
                'A print selection for standard reports
                Dim sSplit As String() = Master.AyMessage.Message.Split(Global.System.Convert.ToChar(44))
                If sSplit(0) <> A.M.A(48548) Then
                    Util.Report(Page, sSplit(1), HeadOfficeList.ReportKey, HeadOfficeList.GetListForSingleItem(CurrentHeadOffice.ID))
                Else
                    Util.Report(Page, sSplit(1), HeadOfficeListDetailed.ReportKey, HeadOfficeListDetailed.GetListForSingleItem(CurrentHeadOffice.ID))
                End If
        End Select
    End Sub

    'Returns true if we can leave this page 
    Private Function SaveItem() As Boolean
        ' A record with no changes counts as saved, so save-and-close just closes.
        If Not CurrentHeadOffice.IsDirty Then Return True


        If CurrentHeadOffice.IsSavable Then
            ' The CSLA Save returns a new instance. Both the field and the Session copy must be
            ' replaced, or later edits would go to the old object.
            mHeadOffice = CType(mHeadOffice.Save, HeadOffice)
            Session(A.M.A(97067)) = mHeadOffice
            Master.SetErrors("")
            Return True
        Else
            Master.SetErrors(mHeadOffice.BrokenRulesText)
            Return False
        End If
    End Function

    Private Sub CloseItem()
        ' Both Session entries are removed before closing, so a later visit starts fresh.
        Session.Remove(A.M.A(97067))
        Session.Remove(A.M.A(97413))
        CloseMe()
    End Sub

End Class
